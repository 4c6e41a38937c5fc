' Stands in for Microsoft.WindowsCE.Forms.InputPanel (the soft keyboard of Windows CE). A desktop has its own
' keyboard, so the panel only keeps the Enabled flag the program sets and reads.

Namespace Microsoft.WindowsCE.Forms

    Public Class InputPanel
        Public Property Enabled As Boolean
    End Class

End Namespace
