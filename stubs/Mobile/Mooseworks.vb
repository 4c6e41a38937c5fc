' Stands in for the Mooseworks controls: MwLabel, MwTextBox and MwBorderStyle, with the members the program uses.

Namespace Mooseworks

    Public Enum MwBorderStyle
        None = 0
        Shadow = 3
    End Enum

    ' A label; TextAlign, BorderStyle, Text and the rest are Label's own.
    Public Class MwLabel
        Inherits Label

        Public Property BorderColor As Color
        Public Property BorderShadowColor As Color
        Public Property BorderSize As Short
        Public Property MaxLimit As Double
        Public Property MinLimit As Double
    End Class

    ' A text box whose TextAlign is a ContentAlignment and whose BorderStyle is an MwBorderStyle.
    Public Class MwTextBox
        Inherits TextBox

        Private _borderStyle As MwBorderStyle = MwBorderStyle.Shadow
        Private _textAlign As ContentAlignment = ContentAlignment.TopLeft

        Public Property BorderColor As Color
        Public Property BorderShadowColor As Color
        Public Property BorderSize As Short
        Public Property MaxLimit As Double
        Public Property MinLimit As Double

        Public Property ReadOnlyText As Boolean
            Get
                Return [ReadOnly]
            End Get
            Set(value As Boolean)
                [ReadOnly] = value
            End Set
        End Property

        Public Shadows Property BorderStyle As MwBorderStyle
            Get
                Return _borderStyle
            End Get
            Set(value As MwBorderStyle)
                _borderStyle = value
                MyBase.BorderStyle = If(value = MwBorderStyle.None, System.Windows.Forms.BorderStyle.None, System.Windows.Forms.BorderStyle.FixedSingle)
            End Set
        End Property

        Public Shadows Property TextAlign As ContentAlignment
            Get
                Return _textAlign
            End Get
            Set(value As ContentAlignment)
                _textAlign = value
                Dim v As Integer = CInt(value)
                If (v And &H222) <> 0 Then
                    MyBase.TextAlign = HorizontalAlignment.Center
                ElseIf (v And &H444) <> 0 Then
                    MyBase.TextAlign = HorizontalAlignment.Right
                Else
                    MyBase.TextAlign = HorizontalAlignment.Left
                End If
            End Set
        End Property
    End Class

End Namespace
