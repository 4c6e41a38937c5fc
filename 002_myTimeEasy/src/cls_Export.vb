' Exports one month of recorded work from a SQL Server Compact database to a file the user picks
' in a save dialog, either as nested XML or as semicolon-separated CSV. Export walks three nested
' readers: the customers that have header rows in the month, each customer's header rows in date
' order, and the time-sheet rows for that customer on each header's day. All output is collected
' in a StringBuilder and written to disk only after every reader has finished. Errors are caught,
' kept in LastException and reported to the caller as a False result.
Option Strict On
Option Explicit On
Imports System.Windows.Forms
Imports System.Data.SqlServerCe
Imports System.IO
Imports System.Text
Public Class cls_Export

    ''' <summary>
    ''' Connection supplied by the caller; it is never opened or closed here, so it must already be
    ''' open when Export runs or ExecuteReader fails into the Catch.
    ''' </summary>
    Private dbCon As SqlCeConnection
    Private dlgSave As SaveFileDialog
    Private strXMLext As String = ".xml"
    Private strCSVext As String = ".csv"
    Private strDecNumber As String = System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator
    ''' <summary>
    ''' Current culture's currency decimal separator, read once when the instance is created; it
    ''' replaces the "." that SqlDecimal.ToString produces, so 12.50 becomes "12,50" under a culture
    ''' that uses a comma.
    ''' </summary>
    Private strDecCurrency As String = System.Globalization.NumberFormatInfo.CurrentInfo.CurrencyDecimalSeparator
    ''' <summary>
    ''' Holds the exception from the most recent failed Export; a later successful call does not
    ''' clear it.
    ''' </summary>
    Private _LastException As Exception

    ''' <summary>
    ''' The caller's connection object is stored as is, and one SaveFileDialog is created for the
    ''' lifetime of this instance.
    ''' </summary>
    Sub New(ByRef dbConnection As SqlCeConnection)
        dbCon = dbConnection
        dlgSave = New SaveFileDialog
    End Sub

    ''' <summary>
    ''' Selects the report layout; WORKREPORT is the only case handled by Export.
    ''' </summary>
    Enum ExportType
        WORKREPORT
    End Enum

    Public ReadOnly Property LastException() As Exception
        Get
            Return _LastException
        End Get
    End Property

    ''' <summary>
    ''' Returns True only when the dialog is confirmed and the file is written; a cancelled dialog
    ''' returns the default False without touching LastException. Year and Month form the "yyyy-MM"
    ''' key matched against the first seven characters of fldFrom.
    ''' </summary>
    Friend Function Export(ByVal TypeID As ExportType, ByVal Year As Integer, ByVal Month As Integer) As Boolean
        Dim strExportfile As New StringBuilder
        ' Filter entries are 1-based, so FilterIndex 1 is XML and 2 is CSV; the chosen index later
        ' decides the output format.
        dlgSave.Filter = "XML|*" & strXMLext & "|CSV|*" & strCSVext
        Select Case TypeID
            Case cls_Export.ExportType.WORKREPORT
                ' Month is zero-padded, so Month 3 gives a suggested name ending in "-03"; the
                ' extension comes from the selected filter.
                dlgSave.FileName = "WRK-" & CStr(Year) & "-" & Month.ToString.PadLeft(2, "0"c)
        End Select
        ' Everything that can fail sits inside the Try so that database, parsing and file errors
        ' all end up in LastException.
        If dlgSave.ShowDialog = Windows.Forms.DialogResult.OK Then
            Try
                ' The three commands share the one connection and are reused on every loop pass,
                ' with only their text and parameters replaced.
                Dim CmdMainHeaders As New SqlCeCommand
                CmdMainHeaders.CommandType = CommandType.Text
                CmdMainHeaders.Connection = dbCon
                Dim CmdSheet As New SqlCeCommand
                CmdSheet.CommandType = CommandType.Text
                CmdSheet.Connection = dbCon
                Dim CmdHeaders As New SqlCeCommand
                CmdHeaders.CommandType = CommandType.Text
                CmdHeaders.Connection = dbCon
                Dim SdrMainHeaders As SqlCeDataReader
                ' Initialised to Nothing because it is tested after the Select block, where it may
                ' never have been assigned.
                Dim SdrHeaders As SqlCeDataReader = Nothing
                Dim SdrSheet As SqlCeDataReader
                Select Case TypeID
                    Case cls_Export.ExportType.WORKREPORT
                        If dlgSave.FilterIndex = 1 Then
                            strExportfile.Append("<?xml version=""1.0"" encoding=""utf-8"" ?>")
                            strExportfile.Append(vbCrLf)
                            strExportfile.Append("<workreport>")
                            strExportfile.Append(vbCrLf)
                            ' CONVERT style 20 renders fldFrom as "yyyy-mm-dd hh:mi:ss", so
                            ' nvarchar(7) keeps "yyyy-mm"; GROUP BY returns each customer with
                            ' headers in that month once, sorted by name.
                            CmdMainHeaders.CommandText = "SELECT fldCustomer FROM tblWorkHeader WHERE CONVERT(nvarchar(7), fldFrom, 20) = '" & _
                                Year.ToString & "-" & Month.ToString.PadLeft(2, "0"c) & "' GROUP BY fldCustomer ORDER BY fldCustomer ASC"
                            SdrMainHeaders = CmdMainHeaders.ExecuteReader
                            'MAIN
                            Do While SdrMainHeaders.Read
                                strExportfile.Append("   <customer>")
                                strExportfile.Append(vbCrLf)
                                ' SecurityElement.Escape replaces XML special characters such as &
                                ' and < so free-text names cannot break the document.
                                strExportfile.Append("       <CustomerName>" & Security.SecurityElement.Escape(SdrMainHeaders.GetSqlString(0).ToString) & "</CustomerName>")
                                strExportfile.Append(vbCrLf)
                                CmdHeaders.CommandText = "SELECT * FROM tblWorkHeader WHERE CONVERT(nvarchar(7), fldFrom, 20) = '" & _
                                    Year.ToString & "-" & Month.ToString.PadLeft(2, "0"c) & "' AND fldCustomer = @Customer ORDER BY fldFrom ASC"
                                ' The parameter list is cleared before each reuse; otherwise every
                                ' pass would add another @Customer parameter to the same command.
                                CmdHeaders.Parameters.Clear()
                                CmdHeaders.Parameters.Add(New SqlCeParameter("@Customer", SdrMainHeaders.GetSqlString(0).ToString))
                                SdrHeaders = CmdHeaders.ExecuteReader
                                'SUBMAIN
                                Do While SdrHeaders.Read
                                    strExportfile.Append("       <day>")
                                    strExportfile.Append(vbCrLf)
                                    ' Column 1 of the header row is its date; ToShortDateString
                                    ' follows the current culture, so the text differs between
                                    ' machines.
                                    strExportfile.Append("           <Date>" & SdrHeaders.GetSqlDateTime(1).Value.ToShortDateString & "</Date>")
                                    strExportfile.Append(vbCrLf)
                                    ' Keeps the first five characters of column 2; a value shorter
                                    ' than five characters makes Substring throw, and the Catch
                                    ' turns that into a False result.
                                    strExportfile.Append("           <TimeSum>" & SdrHeaders.GetSqlString(2).ToString.Substring(0, 5) & "</TimeSum>")
                                    strExportfile.Append(vbCrLf)
                                    ' Rebuilds the header's day as "yyyy-mm-dd" (day 7 of month 3
                                    ' ends in "-03-07") and compares it with the first ten
                                    ' characters of fldFrom, picking that customer's time-sheet
                                    ' rows starting on the same day.
                                    CmdSheet.CommandText = "SELECT * FROM tblTimeSheet WHERE CONVERT(nvarchar(10), fldFrom, 20) = '" & _
                                        CStr(SdrHeaders.GetSqlDateTime(1).Value.Year) & "-" & SdrHeaders.GetSqlDateTime(1).Value.Month.ToString.PadLeft(2, "0"c) & "-" & _
                                        SdrHeaders.GetSqlDateTime(1).Value.Day.ToString.PadLeft(2, "0"c) & "' AND fldCustomer = @Customer ORDER BY fldFrom ASC"
                                    CmdSheet.Parameters.Clear()
                                    CmdSheet.Parameters.Add(New SqlCeParameter("@Customer", SdrMainHeaders.GetSqlString(0).ToString))
                                    SdrSheet = CmdSheet.ExecuteReader
                                    'SUBMODUS
                                    Do While SdrSheet.Read
                                        ' Each time-sheet row becomes one position element nested
                                        ' inside the day it belongs to.
                                        strExportfile.Append("           <position>")
                                        strExportfile.Append(vbCrLf)
                                        ' Column 0 is the start and column 1 the end, each written
                                        ' as short date plus short time in the current culture.
                                        strExportfile.Append("               <From>" & SdrSheet.GetSqlDateTime(0).Value.ToShortDateString & " " & SdrSheet.GetSqlDateTime(0).Value.ToShortTimeString & "</From>")
                                        strExportfile.Append(vbCrLf)
                                        strExportfile.Append("               <To>" & SdrSheet.GetSqlDateTime(1).Value.ToShortDateString & " " & SdrSheet.GetSqlDateTime(1).Value.ToShortTimeString & "</To>")
                                        strExportfile.Append(vbCrLf)
                                        ' Column 11 is the break, 2 the position time and 8 the
                                        ' hourly wage; these three are written without XML
                                        ' escaping.
                                        strExportfile.Append("               <Break>" & SdrSheet.GetSqlString(11).ToString & "</Break>")
                                        strExportfile.Append(vbCrLf)
                                        strExportfile.Append("               <PositionTime>" & SdrSheet.GetSqlString(2).ToString & "</PositionTime>")
                                        strExportfile.Append(vbCrLf)
                                        strExportfile.Append("               <HourlyWage>" & SdrSheet.GetSqlDecimal(8).ToString.Replace(".", strDecCurrency) & "</HourlyWage>")
                                        strExportfile.Append(vbCrLf)
                                        ' Columns 3 to 6 hold project, work, contract and
                                        ' description and are escaped because they are free text.
                                        strExportfile.Append("               <Project>" & Security.SecurityElement.Escape(SdrSheet.GetSqlString(3).ToString) & "</Project>")
                                        strExportfile.Append(vbCrLf)
                                        strExportfile.Append("               <Work>" & Security.SecurityElement.Escape(SdrSheet.GetSqlString(4).ToString) & "</Work>")
                                        strExportfile.Append(vbCrLf)
                                        strExportfile.Append("               <Contract>" & Security.SecurityElement.Escape(SdrSheet.GetSqlString(5).ToString) & "</Contract>")
                                        strExportfile.Append(vbCrLf)
                                        strExportfile.Append("               <Description>" & Security.SecurityElement.Escape(SdrSheet.GetSqlString(6).ToString) & "</Description>")
                                        strExportfile.Append(vbCrLf)
                                        strExportfile.Append("           </position>")
                                        strExportfile.Append(vbCrLf)
                                    Loop
                                    ' Each reader is closed before its command is re-executed on
                                    ' the next outer pass.
                                    SdrSheet.Close()
                                    strExportfile.Append("       </day>")
                                    strExportfile.Append(vbCrLf)
                                Loop
                                SdrHeaders.Close()
                                strExportfile.Append("   </customer>")
                                strExportfile.Append(vbCrLf)
                            Loop
                            SdrMainHeaders.Close()
                            strExportfile.Append("</workreport>")
                            strExportfile.Append(vbCrLf)
                        Else
                            ' CSV header with eleven quoted, semicolon-separated fields; every
                            ' data row below must keep the same eleven-field order.
                            strExportfile.Append("""Customer"";""Date"";""From"";""To"";""Break"";""Time"";""HourlyWage"";""Project"";""Work"";""Contract"";""Description""")
                            strExportfile.Append(vbCrLf)
                            CmdMainHeaders.CommandText = "SELECT fldCustomer FROM tblWorkHeader WHERE CONVERT(nvarchar(7), fldFrom, 20) = '" & _
                                Year.ToString & "-" & Month.ToString.PadLeft(2, "0"c) & "' GROUP BY fldCustomer ORDER BY fldCustomer ASC"
                            SdrMainHeaders = CmdMainHeaders.ExecuteReader
                            'MAIN
                            Do While SdrMainHeaders.Read
                                CmdHeaders.CommandText = "SELECT * FROM tblWorkHeader WHERE CONVERT(nvarchar(7), fldFrom, 20) = '" & _
                                    Year.ToString & "-" & Month.ToString.PadLeft(2, "0"c) & "' AND fldCustomer = @Customer ORDER BY fldFrom ASC"
                                CmdHeaders.Parameters.Clear()
                                CmdHeaders.Parameters.Add(New SqlCeParameter("@Customer", SdrMainHeaders.GetSqlString(0).ToString))
                                SdrHeaders = CmdHeaders.ExecuteReader
                                'SUBMAIN
                                Do While SdrHeaders.Read
                                    ' One summary row per header: customer in field 1, date in
                                    ' field 2, the five-character time sum in field 6, and "" in
                                    ' the other eight fields. Embedded quotes are doubled, so A"B
                                    ' is written as "A""B".
                                    strExportfile.Append(""""c & SdrMainHeaders.GetSqlString(0).ToString.Replace("""", """""") & """;""" & _
                                                         SdrHeaders.GetSqlDateTime(1).Value.ToShortDateString & """;""""" & _
                                                         ";""""" & _
                                                         ";""""" & _
                                                         ";""" & SdrHeaders.GetSqlString(2).ToString.Substring(0, 5) & _
                                                         """;""""" & _
                                                         ";""""" & _
                                                         ";""""" & _
                                                         ";""""" & _
                                                         ";""""")
                                    strExportfile.Append(vbCrLf)
                                    CmdSheet.CommandText = "SELECT * FROM tblTimeSheet WHERE CONVERT(nvarchar(10), fldFrom, 20) = '" & _
                                        CStr(SdrHeaders.GetSqlDateTime(1).Value.Year) & "-" & SdrHeaders.GetSqlDateTime(1).Value.Month.ToString.PadLeft(2, "0"c) & "-" & _
                                        SdrHeaders.GetSqlDateTime(1).Value.Day.ToString.PadLeft(2, "0"c) & "' AND fldCustomer = @Customer ORDER BY fldFrom ASC"
                                    CmdSheet.Parameters.Clear()
                                    CmdSheet.Parameters.Add(New SqlCeParameter("@Customer", SdrMainHeaders.GetSqlString(0).ToString))
                                    SdrSheet = CmdSheet.ExecuteReader
                                    'SUBMODUS
                                    Do While SdrSheet.Read
                                        ' Detail rows take the customer from column 7 of the
                                        ' time-sheet row and the date from the header row, then
                                        ' fill the remaining fields in header order using the same
                                        ' columns as the XML branch.
                                        strExportfile.Append(""""c & SdrSheet.GetSqlString(7).ToString.Replace("""", """""") & """;""" & _
                                                             SdrHeaders.GetSqlDateTime(1).Value.ToShortDateString & """;""" & _
                                                             SdrSheet.GetSqlDateTime(0).Value.ToShortTimeString & """;""" & _
                                                             SdrSheet.GetSqlDateTime(1).Value.ToShortTimeString & """;""" & _
                                                             SdrSheet.GetSqlString(11).ToString & """;""" & _
                                                             SdrSheet.GetSqlString(2).ToString & """;""" & _
                                                             SdrSheet.GetSqlDecimal(8).ToString.Replace(".", strDecCurrency) & """;""" & _
                                                             SdrSheet.GetSqlString(3).ToString.Replace("""", """""") & """;""" & _
                                                             SdrSheet.GetSqlString(4).ToString.Replace("""", """""") & """;""" & _
                                                             SdrSheet.GetSqlString(5).ToString.Replace("""", """""") & """;""" & _
                                                             SdrSheet.GetSqlString(6).ToString.Replace("""", """""") & """")
                                        strExportfile.Append(vbCrLf)
                                    Loop
                                    SdrSheet.Close()
                                Loop
                                SdrHeaders.Close()
                            Loop
                            SdrMainHeaders.Close()
                        End If
                End Select
                If SdrHeaders IsNot Nothing Then SdrHeaders.Close()
                ' StreamWriter with only a path creates or overwrites the file and writes UTF-8,
                ' matching the encoding named in the XML declaration.
                Using swExportFile = New StreamWriter(dlgSave.FileName)
                    swExportFile.Write(strExportfile)
                End Using
                Export = True
            Catch ex As Exception
                ' The exception is kept so the caller can inspect it through LastException after
                ' seeing False.
                _LastException = ex
                Export = False
            End Try
        End If
    End Function

End Class
