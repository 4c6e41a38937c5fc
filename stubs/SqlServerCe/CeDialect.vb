' Stands in for the SQL dialect of SQL Server Compact (System.Data.SqlServerCe): turns the statements the
' program writes into statements SQLite accepts, stores every DateTime value in one sortable text form and
' types the values read back by the declared column types.
Imports System.Globalization
Imports System.Text.RegularExpressions

' A statement as it goes to SQLite, with what the command needs around it.
Friend Class CeStatement
    Public Text As String
    ' Parameters whose values go into DateTime columns or are compared with them.
    Public ReadOnly DateParams As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    ' Declared types of the select list (for expressions, which SQLite gives no type); Nothing for SELECT *.
    Public Types As List(Of String)
    Public ChangesSchema As Boolean
End Class

Friend Module CeDialect
    Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

    Friend Function Translate(sql As String, con As SqlCeConnection) As CeStatement
        Dim t = Tokenize(sql)
        Dim st As New CeStatement
        If IsTok(t, 0, "CREATE") Then
            st.ChangesSchema = True
            If IsTok(t, 1, "TABLE") Then CreateTable(t)
        Else
            ' DELETE tbl WHERE ... (without FROM)
            If IsTok(t, 0, "DELETE") AndAlso Not IsTok(t, 1, "FROM") Then t.Insert(1, " FROM")
            Dim cols = con.Columns(TableOf(t))
            If IsTok(t, 0, "SELECT") Then st.Types = SelectTypes(t, cols)
            If IsTok(t, 0, "INSERT") Then InsertDates(t, cols, st)
            CompareDates(t, cols, st)
            Functions(t)
        End If
        st.Text = String.Concat(t)
        Return st
    End Function

    ' int IDENTITY (seed, step) PRIMARY KEY becomes an auto-numbered key (SQLite numbers from 1); nVarChar
    ' compares without case.
    Private Sub CreateTable(t As List(Of String))
        Dim i = 3
        While i < t.Count
            If IsTok(t, i, "IDENTITY") AndAlso IsTok(t, i + 1, "(") Then
                t.RemoveRange(i, CloseOf(t, i + 1) - i + 1)
                If IsTok(t, i - 1, "int") Then t(i - 1) = " INTEGER"
                If IsTok(t, i, "PRIMARY") AndAlso IsTok(t, i + 1, "KEY") Then t.Insert(i + 2, " AUTOINCREMENT")
            ElseIf IsTok(t, i, "nvarchar") Then
                If IsTok(t, i + 1, "(") Then i = CloseOf(t, i + 1)
                t.Insert(i + 1, " COLLATE NOCASE")
            End If
            i += 1
        End While
    End Sub

    Private Function SelectTypes(t As List(Of String), cols As List(Of String())) As List(Of String)
        Dim types As New List(Of String)
        Dim f = FromIndex(t)
        For Each a In Args(t, 1, If(f < 0, t.Count, f))
            If Text(t, a(0), a(1)) = "*" Then Return Nothing
            types.Add(ExpressionType(t, a(0), a(1), cols))
        Next
        Return types
    End Function

    ' The declared type SQL Server Compact gives the expression t(a..b-1).
    Private Function ExpressionType(t As List(Of String), a As Integer, b As Integer, cols As List(Of String())) As String
        If b - a = 1 Then Return DeclOf(cols, Tx(t, a))
        If IsTok(t, a + 1, "(") AndAlso CloseOf(t, a + 1) = b - 1 Then
            Select Case Tx(t, a).ToUpperInvariant()
                Case "COUNT", "DATEPART" : Return "int"
                Case "SUM", "MIN", "MAX" : Return ExpressionType(t, a + 2, b - 1, cols)
                Case "CONVERT"
                    Dim g = Args(t, a + 2, b - 1)(0)
                    Return Text(t, g(0), g(1))
            End Select
        End If
        Return ""
    End Function

    ' INSERT INTO tbl [(columns)] VALUES (...): values for DateTime columns get the stored form.
    Private Sub InsertDates(t As List(Of String), cols As List(Of String()), st As CeStatement)
        Dim names As New List(Of String)
        Dim i = 3
        If IsTok(t, 3, "(") Then
            i = CloseOf(t, 3)
            For Each a In Args(t, 4, i)
                names.Add(Text(t, a(0), a(1)))
            Next
            i += 1
        Else
            For Each c In cols
                names.Add(c(0))
            Next
        End If
        If Not IsTok(t, i, "VALUES") OrElse Not IsTok(t, i + 1, "(") Then Return
        Dim vals = Args(t, i + 2, CloseOf(t, i + 1))
        For k = 0 To Math.Min(names.Count, vals.Count) - 1
            If IsDate(DeclOf(cols, names(k))) AndAlso vals(k)(1) - vals(k)(0) = 1 Then ToDate(t, vals(k)(0), st)
        Next
    End Sub

    ' dateColumn = value, dateColumn >= value, ... (in SET and WHERE): the value gets the stored form.
    Private Sub CompareDates(t As List(Of String), cols As List(Of String()), st As CeStatement)
        For i = 0 To t.Count - 3
            If IsDate(DeclOf(cols, Tx(t, i))) AndAlso Array.IndexOf({"=", "<", ">", "<=", ">=", "<>", "!="}, Tx(t, i + 1)) >= 0 Then ToDate(t, i + 2, st)
        Next
    End Sub

    Private Sub ToDate(t As List(Of String), i As Integer, st As CeStatement)
        Dim s = Tx(t, i)
        If s.StartsWith("'") Then
            t(i) = t(i).Substring(0, t(i).Length - s.Length) & "'" & CStr(DateText(s.Substring(1, s.Length - 2).Replace("''", "'"))) & "'"
        ElseIf s.StartsWith("@") Then
            st.DateParams.Add(s)
        End If
    End Sub

    ' CONVERT(nvarchar(n), x, 20), CONVERT(INT, x[, style]) and DATEPART(year|month, x) in SQLite's terms.
    Private Sub Functions(t As List(Of String))
        For i = t.Count - 2 To 0 Step -1
            Dim name = Tx(t, i).ToUpperInvariant()
            If (name <> "CONVERT" AndAlso name <> "DATEPART") OrElse Not IsTok(t, i + 1, "(") Then Continue For
            Dim c = CloseOf(t, i + 1)
            Dim a = Args(t, i + 2, c)
            Dim first = Text(t, a(0)(0), a(0)(1)).ToLowerInvariant()
            Dim x = Text(t, a(1)(0), a(1)(1))
            Dim repl As String = Nothing
            If name = "DATEPART" Then
                If first = "year" Then repl = "CAST(strftime('%Y', " & x & ") AS INTEGER)"
                If first = "month" Then repl = "CAST(strftime('%m', " & x & ") AS INTEGER)"
            ElseIf first.StartsWith("int") Then
                repl = "CAST(" & x & " AS INTEGER)"
            ElseIf first.StartsWith("nvarchar") Then
                ' style 20 is yyyy-mm-dd hh:mi:ss; nvarchar(n) keeps its first n characters
                If a.Count > 2 AndAlso Text(t, a(2)(0), a(2)(1)) = "20" Then x = "strftime('%Y-%m-%d %H:%M:%S', " & x & ")"
                repl = "substr(" & x & ", 1, " & Regex.Match(first, "\d+").Value & ")"
            End If
            If repl IsNot Nothing Then
                Dim lead = If(t(i).StartsWith(" "), " ", "")
                t.RemoveRange(i, c - i + 1)
                t.Insert(i, lead & repl)
            End If
        Next
    End Sub

    ' The value for a DateTime column in its stored form yyyy-MM-ddTHH:mm:ss.
    Friend Function DateText(v As Object) As Object
        If v Is Nothing OrElse TypeOf v Is DBNull Then Return DBNull.Value
        Dim d = If(TypeOf v Is DateTime, CDate(v), ParseDate(CStr(v)))
        Return d.ToString("yyyy-MM-dd'T'HH:mm:ss", Inv)
    End Function

    Private Function ParseDate(s As String) As DateTime
        Dim d As DateTime
        ' the end of the day, as the time lists offer it, is the next day's midnight
        If s.Trim() = "24:00" Then Return New DateTime(1900, 1, 2)
        If DateTime.TryParse(s.Trim(), Inv, DateTimeStyles.NoCurrentDateDefault, d) Then
            ' a time alone lies on 1900-01-01, as SQL Server Compact stores it
            If d.Date = DateTime.MinValue Then d = New DateTime(1900, 1, 1) + d.TimeOfDay
            Return d
        End If
        Throw New SqlCeException("The conversion of '" & s & "' to a date/time value failed.", Nothing, s, "")
    End Function

    ' A value read from SQLite, typed as SQL Server Compact returns the declared type.
    Friend Function Typed(v As Object, decl As String) As Object
        If v Is Nothing OrElse TypeOf v Is DBNull Then Return DBNull.Value
        Select Case Kind(decl)
            Case "datetime"
                If TypeOf v Is DateTime Then Return DateTime.SpecifyKind(CDate(v), DateTimeKind.Unspecified)
                Return ParseDate(CStr(v))
            Case "bit" : Return CBool(v)
            Case "int" : Return Convert.ToInt32(v, Inv)
            Case "text" : Return Convert.ToString(v, Inv)
            Case "numeric"
                ' numeric(p, s) keeps s decimals, so 50 reads back as 50.00
                Dim m = Regex.Match(decl, ",\s*(\d+)")
                Dim scale = If(m.Success, CInt(m.Groups(1).Value), 0)
                Return Decimal.Round(Convert.ToDecimal(v, Inv), scale, MidpointRounding.AwayFromZero) + New Decimal(0, 0, 0, False, CByte(scale))
        End Select
        Return v
    End Function

    Friend Function ClrType(decl As String) As Type
        Select Case Kind(decl)
            Case "datetime" : Return GetType(DateTime)
            Case "bit" : Return GetType(Boolean)
            Case "int" : Return GetType(Integer)
            Case "text" : Return GetType(String)
            Case "numeric" : Return GetType(Decimal)
        End Select
        Return GetType(Object)
    End Function

    Private Function IsDate(decl As String) As Boolean
        Return Kind(decl) = "datetime"
    End Function

    Private Function Kind(decl As String) As String
        Dim d = If(decl, "").Trim().ToLowerInvariant()
        For Each k In {"datetime", "bit", "int", "numeric"}
            If d.StartsWith(k) Then Return k
        Next
        If d.Contains("char") Then Return "text"
        Return ""
    End Function

    Private Function DeclOf(cols As List(Of String()), name As String) As String
        Dim c = cols.Find(Function(x) String.Equals(x(0), name, StringComparison.OrdinalIgnoreCase))
        Return If(c Is Nothing, "", c(1))
    End Function

    Private Function TableOf(t As List(Of String)) As String
        If IsTok(t, 0, "INSERT") Then Return Tx(t, 2)
        If IsTok(t, 0, "UPDATE") Then Return Tx(t, 1)
        Dim f = FromIndex(t)
        Return If(f < 0, Nothing, Tx(t, f + 1))
    End Function

    ' Tokens keep one leading space where the text had white space; string literals stay whole.
    Private Function Tokenize(sql As String) As List(Of String)
        Dim t As New List(Of String)
        Dim i = 0
        Do
            Dim lead = ""
            Do While i < sql.Length AndAlso Char.IsWhiteSpace(sql(i))
                lead = " "
                i += 1
            Loop
            If i >= sql.Length Then Exit Do
            Dim c = sql(i)
            Dim j = i + 1
            If c = "'"c Then
                Do While j < sql.Length AndAlso (sql(j) <> "'"c OrElse (j + 1 < sql.Length AndAlso sql(j + 1) = "'"c))
                    If sql(j) = "'"c Then j += 1
                    j += 1
                Loop
                j = Math.Min(j + 1, sql.Length)
            ElseIf Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "@"c Then
                Do While j < sql.Length AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse sql(j) = "_"c OrElse sql(j) = "."c)
                    j += 1
                Loop
            ElseIf j < sql.Length AndAlso "<>!".IndexOf(c) >= 0 AndAlso "=>".IndexOf(sql(j)) >= 0 Then
                j += 1
            End If
            t.Add(lead & sql.Substring(i, j - i))
            i = j
        Loop
        Return t
    End Function

    Private Function Tx(t As List(Of String), i As Integer) As String
        Return If(i >= 0 AndAlso i < t.Count, t(i).Trim(), "")
    End Function

    Private Function IsTok(t As List(Of String), i As Integer, word As String) As Boolean
        Return String.Equals(Tx(t, i), word, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Function Text(t As List(Of String), a As Integer, b As Integer) As String
        Return String.Concat(t.GetRange(a, b - a)).Trim()
    End Function

    Private Function CloseOf(t As List(Of String), open As Integer) As Integer
        Dim depth = 0
        For k = open To t.Count - 1
            If Tx(t, k) = "(" Then depth += 1
            If Tx(t, k) = ")" Then depth -= 1
            If depth = 0 Then Return k
        Next
        Return t.Count
    End Function

    ' The comma-separated parts of t(a..b-1) as {start, end} pairs.
    Private Function Args(t As List(Of String), a As Integer, b As Integer) As List(Of Integer())
        Dim r As New List(Of Integer())
        Dim depth = 0
        Dim s = a
        For k = a To b - 1
            If Tx(t, k) = "(" Then depth += 1
            If Tx(t, k) = ")" Then depth -= 1
            If depth = 0 AndAlso Tx(t, k) = "," Then
                r.Add({s, k})
                s = k + 1
            End If
        Next
        r.Add({s, b})
        Return r
    End Function

    Private Function FromIndex(t As List(Of String)) As Integer
        Dim depth = 0
        For k = 0 To t.Count - 1
            If Tx(t, k) = "(" Then depth += 1
            If Tx(t, k) = ")" Then depth -= 1
            If depth = 0 AndAlso IsTok(t, k, "FROM") Then Return k
        Next
        Return -1
    End Function
End Module
