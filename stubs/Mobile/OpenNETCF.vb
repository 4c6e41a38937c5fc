' Stands in for the OpenNETCF library (Smart Device Framework): the button ButtonEx, the SoundPlayer,
' GuidEx and the enum OpenNETCF.Drawing.ContentAlignment, with the members the program uses.

Namespace OpenNETCF.Drawing

    ' Same values as System.Drawing.ContentAlignment.
    Public Enum ContentAlignment
        MiddleLeft = 16
        MiddleCenter = 32
        MiddleRight = 64
        BottomCenter = 512
    End Enum

End Namespace

Namespace OpenNETCF

    Public Class GuidEx
        Public Shared Function NewGuid() As Guid
            Return Guid.NewGuid()
        End Function
    End Class

End Namespace

Namespace OpenNETCF.Windows.Forms

    ' A button that draws its own background, border, image and text.
    Public Class ButtonEx
        Inherits System.Windows.Forms.Control

        Private _image As Image
        Private _imageAlign As Global.OpenNETCF.Drawing.ContentAlignment = Global.OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        Private _textAlign As Global.OpenNETCF.Drawing.ContentAlignment = Global.OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        Private _borderStyle As System.Windows.Forms.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Private _pressed As Boolean

        Public Property ActiveBackColor As Color
        Public Property ActiveForeColor As Color
        Public Property DisabledBackColor As Color

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.UserPaint Or
                     ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw, True)
        End Sub

        Public Property Image As Image
            Get
                Return _image
            End Get
            Set(value As Image)
                _image = value
                Invalidate()
            End Set
        End Property

        Public Property ImageAlign As Global.OpenNETCF.Drawing.ContentAlignment
            Get
                Return _imageAlign
            End Get
            Set(value As Global.OpenNETCF.Drawing.ContentAlignment)
                _imageAlign = value
                Invalidate()
            End Set
        End Property

        Public Property TextAlign As Global.OpenNETCF.Drawing.ContentAlignment
            Get
                Return _textAlign
            End Get
            Set(value As Global.OpenNETCF.Drawing.ContentAlignment)
                _textAlign = value
                Invalidate()
            End Set
        End Property

        Public Property BorderStyle As System.Windows.Forms.BorderStyle
            Get
                Return _borderStyle
            End Get
            Set(value As System.Windows.Forms.BorderStyle)
                _borderStyle = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            _pressed = True
            Invalidate()
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            _pressed = False
            Invalidate()
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            Invalidate()
            MyBase.OnTextChanged(e)
        End Sub

        Protected Overrides Sub OnEnabledChanged(e As EventArgs)
            Invalidate()
            MyBase.OnEnabledChanged(e)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            Dim r As Rectangle = ClientRectangle
            Dim back As Color = If(Not Enabled, DisabledBackColor, If(_pressed, ActiveBackColor, Color.Empty))
            Dim fore As Color = If(Not Enabled, SystemColors.GrayText, If(_pressed AndAlso ActiveForeColor <> Color.Empty, ActiveForeColor, ForeColor))
            If back.A > 0 Then
                Using b As New SolidBrush(back)
                    g.FillRectangle(b, r)
                End Using
            End If
            If _image IsNot Nothing Then
                Dim p As Point = Place(_imageAlign, r, _image.Size)
                If Enabled Then
                    g.DrawImage(_image, p.X, p.Y, _image.Width, _image.Height)
                Else
                    ControlPaint.DrawImageDisabled(g, _image, p.X, p.Y, Color.Transparent)
                End If
            End If
            If Text <> "" Then
                Dim sz As Size = TextRenderer.MeasureText(g, Text, Font)
                TextRenderer.DrawText(g, Text, Font, New Rectangle(Place(_textAlign, r, sz), sz), fore, TextFormatFlags.NoPadding)
            End If
            Select Case _borderStyle
                Case System.Windows.Forms.BorderStyle.Fixed3D
                    ControlPaint.DrawBorder3D(g, r, If(_pressed, Border3DStyle.Sunken, Border3DStyle.Raised))
                Case System.Windows.Forms.BorderStyle.FixedSingle
                    ControlPaint.DrawBorder(g, r, fore, ButtonBorderStyle.Solid)
            End Select
            MyBase.OnPaint(e)
        End Sub

        ' Top-left corner of an item of size sz aligned in r (2 pixels inside the border).
        Private Shared Function Place(a As Global.OpenNETCF.Drawing.ContentAlignment, r As Rectangle, sz As Size) As Point
            Dim v As Integer = CInt(a)
            r.Inflate(-2, -2)
            Dim x As Integer = r.Left
            Dim y As Integer = r.Top
            If (v And &H222) <> 0 Then x = r.Left + (r.Width - sz.Width) \ 2
            If (v And &H444) <> 0 Then x = r.Right - sz.Width
            If (v And &H70) <> 0 Then y = r.Top + (r.Height - sz.Height) \ 2
            If (v And &H700) <> 0 Then y = r.Bottom - sz.Height
            Return New Point(x, y)
        End Function
    End Class

    ' Plays a .wav file where it exists; does nothing where it does not.
    Public Class SoundPlayer
        Public Property SoundLocation As String = ""

        Public Sub Play()
            If IO.File.Exists(SoundLocation) Then
                Dim player As New System.Media.SoundPlayer(SoundLocation)
                player.Play()
            End If
        End Sub
    End Class

End Namespace
