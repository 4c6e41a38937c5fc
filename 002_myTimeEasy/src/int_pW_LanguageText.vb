''' <summary>
''' The program's texts. The constructor reads the file &lt;appName&gt;_TEXT.txt or &lt;appName&gt;_HELP.txt
''' beside the program: UTF-8, one key=value per line, split at the first "=", lines starting
''' with "#" and blank lines skipped, "\n" in a value is a line break. getMessage returns the text
''' of a key, or the key itself when the file has no such key.
''' The class has the same name as the global variable in modMain, so it sits in a namespace of
''' its own (imported by the project); in the root namespace the forms' calls would bind to the
''' class instead of the variable.
''' </summary>
Namespace Global.LanguageText

    Public Class int_pW_LanguageText

        Public Enum FileType
            TEXT
            HELP
        End Enum

        Private texts As New System.Collections.Generic.Dictionary(Of String, String)

        Public Sub New(ByVal appName As String, ByVal type As FileType)
            Dim reader As New System.IO.StreamReader(myTimeEasy.modMain.AppPath() & "\" & appName & "_" & type.ToString() & ".txt", System.Text.Encoding.UTF8)
            Dim line As String
            line = reader.ReadLine()
            Do Until line Is Nothing
                If line.IndexOf("=") > 0 And Not line.StartsWith("#") Then
                    texts(line.Substring(0, line.IndexOf("="))) = line.Substring(line.IndexOf("=") + 1).Replace("\n", vbCrLf)
                End If
                line = reader.ReadLine()
            Loop
            reader.Close()
        End Sub

        Public Function getMessage(ByVal key As String) As String
            If texts.ContainsKey(key) Then
                Return texts(key)
            End If
            Return key
        End Function

    End Class

End Namespace
