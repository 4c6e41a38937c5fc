' Opens or creates the local SQL Server Compact database file db_myTimeEasy.sdf in the application
' folder, and keeps its open connection in conDatabase for other classes to use. The constructor
' does all the work. An existing file is opened, and its stored version is read from tblSettings;
' when that differs from actVersion, the standard data may be upgraded and the stored version is
' overwritten. A missing file is created with its full table set, then reopened and filled with
' standard data, and swtFirstRun records which path ran. SqlCe errors are stored in the shared
' wkException fields and shown with frmError, not rethrown.
Imports System.IO
Imports System.Data.SqlServerCe

Imports OpenNETCF
Imports OpenNETCF.Drawing

Imports cylaRia.dev.License

Public Class int_pW_Database

    ''' <summary>
    ''' Replaced by a new instance on each open in connectDataBase or createDatabase. The
    ''' constructor leaves it open for callers and passes it to int_pW_CreateData_Standards.
    ''' </summary>
    Public conDatabase As SqlCeConnection

    Sub New()
        getVersion()

        ' Only the file's presence decides the branch. A file whose creation failed part way also
        ' counts as existing, so it takes the upgrade path on the next start.
        If (existsDataBase) Then
            connectDataBase(True)

            ' Sets actVersionDB from tblSettings. If the query fails, actVersionDB keeps whatever
            ' value it had before, and the comparison below still runs.
            checkDataBaseVersion()

            If actVersion <> actVersionDB Then
                If New System.Version(actVersionDB).CompareTo(New System.Version(1, 0, 1, 0)) = -1 Then
                    Dim dta As New int_pW_CreateData_Standards
                    dta.updateStandardsToMYTIME(Me.conDatabase)
                End If

                ' Runs for any version mismatch, older or newer, so the stored version always ends
                ' up equal to actVersion. This means the upgrade above runs at most once per
                ' database.
                alterTable()
            End If

            swtFirstRun = False
        Else
            ' createDatabase closes its own connection before returning True, which is why the
            ' connection is opened again before the standard data is inserted.
            If (createDatabase) Then
                swtFirstRun = True

                connectDataBase(True)

                ' Standard data is inserted only for a newly created file. Existing files get only
                ' the version-gated update above.
                Dim dta As New int_pW_CreateData_Standards
                dta.insertStandards(Me.conDatabase)
            End If
        End If
    End Sub

    Private Function existsDataBase() As Boolean
        ' Checks the path only, not whether the file is a valid database or has the expected
        ' tables.
        existsDataBase = System.IO.File.Exists(AppPath() & "\db_myTimeEasy.sdf")
    End Function

    ''' <summary>
    ''' Declared without a type, so callers receive an Object that holds the string form of a new
    ''' GuidEx GUID.
    ''' </summary>
    Public ReadOnly Property NewGUID()
        Get
            Return GuidEx.NewGuid.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Builds the empty database and its schema in one pass and returns True only if every CREATE
    ''' TABLE succeeded. On failure the .sdf file remains with whichever tables were already
    ''' created.
    ''' </summary>
    Private Function createDatabase() As Boolean
        Dim DBPath As String = AppPath()
        Try
            Dim engine As New SqlCeEngine("Data Source = " & DBPath & "\db_myTimeEasy.sdf; password = emiTym")
            engine.CreateDatabase()
            ' The engine is needed only to create the file; the tables are then created over a
            ' normal connection.
            engine.Dispose()

            Dim cmd As SqlCeCommand
            Dim connString As String = "Data Source = " & DBPath & _
                       "\db_myTimeEasy.sdf; password = emiTym"
            Me.conDatabase = New SqlCeConnection()
            Me.conDatabase.ConnectionString = connString
            Me.conDatabase.Open()

            ' Each table is built as a string and executed in turn on the same command pattern, so
            ' any single failure jumps to the catch and skips all later tables.
            Dim strSQL As String = "CREATE TABLE tblDay("
            ' fldFrom as primary key allows one tblDay row per start time; inserting a second row
            ' with the same fldFrom fails.
            strSQL = strSQL & "fldFrom DateTime PRIMARY KEY, "
            strSQL = strSQL & "fldTo DateTime, "
            strSQL = strSQL & "fldTimeDiff nVarChar(16), "
            strSQL = strSQL & "fldTimeDiffNetto nVarChar(16), "
            strSQL = strSQL & "fldSpesen Bit Default 0, "
            strSQL = strSQL & "fldNetto numeric (9,2) Default 0)"

            cmd = New SqlCeCommand(strSQL, Me.conDatabase)
            cmd.CommandType = CommandType.Text
            cmd.ExecuteNonQuery()

            strSQL = "CREATE TABLE tblTimeSheet("
            strSQL = strSQL & "fldFrom DateTime, "
            strSQL = strSQL & "fldTo DateTime,"
            strSQL = strSQL & "fldTimeDiff nVarChar(16),"
            strSQL = strSQL & "fldProject nVarChar(100),"
            strSQL = strSQL & "fldWork nVarChar(100),"
            strSQL = strSQL & "fldContract nVarChar(100),"
            strSQL = strSQL & "fldText nVarChar(200),"
            strSQL = strSQL & "fldCustomer nVarChar(100), "
            strSQL = strSQL & "fldStdSatz numeric (9,2) Default 0, "
            ' IDENTITY (0,1) numbers rows from 0 upward in steps of 1; the same pattern is used in
            ' tblSpesen and tblInvoice.
            strSQL = strSQL & "fldAutoID int IDENTITY (0,1) PRIMARY KEY, "
            strSQL = strSQL & "fldNetto numeric (9,2) Default 0, "
            ' Rows inserted without a break get the text '00:00', in the same nVarChar form as
            ' fldTimeDiff.
            strSQL = strSQL & "fldBreak nVarChar(16) Default('00:00'))"

            cmd = New SqlCeCommand(strSQL, Me.conDatabase)
            cmd.CommandType = CommandType.Text
            cmd.ExecuteNonQuery()

            strSQL = "CREATE TABLE tblDaySpesen("
            strSQL = strSQL & "fldFrom DateTime PRIMARY KEY, "
            strSQL = strSQL & "fldAnzahl Int, "
            strSQL = strSQL & "fldBetrag numeric (9,2))"

            cmd = New SqlCeCommand(strSQL, Me.conDatabase)
            cmd.CommandType = CommandType.Text
            cmd.ExecuteNonQuery()

            strSQL = "CREATE TABLE tblSpesen("
            strSQL = strSQL & "fldDate DateTime, "
            strSQL = strSQL & "fldAutoID int IDENTITY (0,1) PRIMARY KEY, "
            strSQL = strSQL & "fldType nVarCHar(100), "
            strSQL = strSQL & "fldBetrag numeric (9,2), "
            strSQL = strSQL & "fldBelegNr nVarChar(40), "
            strSQL = strSQL & "fldText nVarChar(200), "
            strSQL = strSQL & "fldCustomer nVarChar(100))"

            cmd = New SqlCeCommand(strSQL, Me.conDatabase)
            cmd.CommandType = CommandType.Text
            cmd.ExecuteNonQuery()


            strSQL = "CREATE TABLE tblDayPlan("
            strSQL = strSQL & "fldFrom DateTime PRIMARY KEY, "
            strSQL = strSQL & "fldPlan nVarChar(6), "
            strSQL = strSQL & "fldIst nVarChar(6), "
            strSQL = strSQL & "fldDiff nVarChar(6))"

            cmd = New SqlCeCommand(strSQL, Me.conDatabase)
            cmd.CommandType = CommandType.Text
            cmd.ExecuteNonQuery()


            strSQL = "CREATE TABLE tblInvoice("
            strSQL = strSQL & "fldFrom DateTime, "
            strSQL = strSQL & "fldTimeDiff nVarChar(16),"
            strSQL = strSQL & "fldCustomer nVarChar(100), "
            strSQL = strSQL & "fldProject nVarChar(100),"
            strSQL = strSQL & "fldContract nVarChar(100),"
            strSQL = strSQL & "fldBetrag numeric (9,2) Default 0, "
            strSQL = strSQL & "fldAutoID int IDENTITY (0,1) PRIMARY KEY, "
            strSQL = strSQL & "fldTax numeric (5,2) Default 0, "
            strSQL = strSQL & "fldBrutto numeric (9,2) Default 0, "
            strSQL = strSQL & "fldMwSt numeric (9,2) Default 0, "
            strSQL = strSQL & "fldINumber nVarChar(20), "
            strSQL = strSQL & "fldIDate DateTime, "
            strSQL = strSQL & "fldIPayed Bit Default 0, "
            strSQL = strSQL & "fldKundenNr nVarChar(20))"


            cmd = New SqlCeCommand(strSQL, Me.conDatabase)
            cmd.CommandType = CommandType.Text
            cmd.ExecuteNonQuery()

            strSQL = "CREATE TABLE tblWorkHeader("
            strSQL = strSQL & "fldCustomer nVarChar(100), "
            strSQL = strSQL & "fldFrom DateTime, "
            strSQL = strSQL & "fldTimeDiff nVarChar(16))"

            cmd = New SqlCeCommand(strSQL, Me.conDatabase)
            cmd.CommandType = CommandType.Text
            cmd.ExecuteNonQuery()

            strSQL = "CREATE TABLE tblCostHeader("
            strSQL = strSQL & "fldCustomer nVarChar(100), "
            strSQL = strSQL & "fldFrom DateTime, "
            strSQL = strSQL & "fldBetrag numeric (9,2) Default 0)"

            cmd = New SqlCeCommand(strSQL, Me.conDatabase)
            cmd.CommandType = CommandType.Text
            cmd.ExecuteNonQuery()

            strSQL = "CREATE TABLE tblKunden("
            strSQL = strSQL & "fldKey Int, "
            strSQL = strSQL & "fldOID Int, "
            strSQL = strSQL & "fldStandard Bit Default 0, "
            strSQL = strSQL & "fldKundenNr nVarChar(20), "
            strSQL = strSQL & "fldCompanyName nVarChar(100),"
            strSQL = strSQL & "fldLastName nVarChar(100),"
            strSQL = strSQL & "fldStdSatz numeric (9,2))"


            cmd = New SqlCeCommand(strSQL, Me.conDatabase)
            cmd.CommandType = CommandType.Text
            cmd.ExecuteNonQuery()


            strSQL = "CREATE TABLE tblProject("
            strSQL = strSQL & "fldKey Int, "
            strSQL = strSQL & "fldStandard Bit, "
            strSQL = strSQL & "fldPrjCustomer Int, "
            strSQL = strSQL & "fldPrjShort nVarChar(100),"
            strSQL = strSQL & "fldPrjName nVarChar(100),"
            strSQL = strSQL & "fldPrjDesc nVarChar(200),"
            strSQL = strSQL & "fldPrjKostenst nVarChar(50))"


            cmd = New SqlCeCommand(strSQL, Me.conDatabase)
            cmd.CommandType = CommandType.Text
            cmd.ExecuteNonQuery()

            strSQL = "CREATE TABLE tblContract("
            strSQL = strSQL & "fldKey Int, "
            strSQL = strSQL & "fldStandard Bit Default 0, "
            strSQL = strSQL & "fldContract nVarChar(100), "
            strSQL = strSQL & "fldContractNo nVarChar(50), "
            strSQL = strSQL & "fldDesc nVarChar(200), "
            strSQL = strSQL & "fldKostenst nVarChar(50))"


            cmd = New SqlCeCommand(strSQL, Me.conDatabase)
            cmd.CommandType = CommandType.Text
            cmd.ExecuteNonQuery()


            strSQL = "CREATE TABLE tblProjectWork("
            strSQL = strSQL & "fldKey Int, "
            strSQL = strSQL & "fldStandard Bit Default 0, "
            strSQL = strSQL & "fldPrjWork nVarChar(100), "
            strSQL = strSQL & "fldRechnung Bit Default 1, "
            strSQL = strSQL & "fldStdSatz numeric (9,2))"

            cmd = New SqlCeCommand(strSQL, Me.conDatabase)
            cmd.CommandType = CommandType.Text
            cmd.ExecuteNonQuery()

            strSQL = "CREATE TABLE tblReisekosten("
            strSQL = strSQL & "fldKey Int, "
            strSQL = strSQL & "fldStandard Bit Default 0, "
            strSQL = strSQL & "fldKosten nVarChar(100), "
            strSQL = strSQL & "fldBetrag numeric(9, 2) Default 0)"

            cmd = New SqlCeCommand(strSQL, Me.conDatabase)
            cmd.CommandType = CommandType.Text
            cmd.ExecuteNonQuery()

            strSQL = "CREATE TABLE tblKeys("
            strSQL = strSQL & "fldKeyType nVarChar(50), "
            strSQL = strSQL & "fldNext Int)"


            cmd = New SqlCeCommand(strSQL, Me.conDatabase)
            cmd.CommandType = CommandType.Text
            cmd.ExecuteNonQuery()

            ' tblSettings is created with no rows. alterTable later updates only the row with
            ' fldKey = 1, so that row has to be inserted elsewhere for the version to be stored.
            strSQL = "CREATE TABLE tblSettings("
            strSQL = strSQL & "fldKey Integer, "
            strSQL = strSQL & "flddefTime DateTime, "
            strSQL = strSQL & "fldSaturday Bit Default 0, "
            strSQL = strSQL & "fldSunday Bit Default 0, "
            strSQL = strSQL & "fldDayDupCost Bit Default 0, "
            strSQL = strSQL & "fldBusiness Bit Default 0, "
            strSQL = strSQL & "fldcrtContact Bit Default 0, "
            strSQL = strSQL & "fldTax numeric(9, 2) Default 0, "
            strSQL = strSQL & "fldSort Bit Default 0, "
            ' This text is what checkDataBaseVersion reads and trims, and alterTable overwrites.
            strSQL = strSQL & "fldVersion nVarChar(30), "
            strSQL = strSQL & "fldRegistered Bit Default 0, "
            strSQL = strSQL & "fldBreak DateTime, "
            strSQL = strSQL & "fldSound Bit Default 1, "
            strSQL = strSQL & "fldInvoice Integer Default 0)"

            cmd = New SqlCeCommand(strSQL, Me.conDatabase)
            cmd.CommandType = CommandType.Text
            cmd.ExecuteNonQuery()

            strSQL = "CREATE TABLE tblVorschlag("
            ' The suggestion text is itself the key, so inserting the same suggestion twice is
            ' rejected.
            strSQL = strSQL & "fldVorschlag nVarChar(200) PRIMARY KEY)"

            cmd = New SqlCeCommand(strSQL, Me.conDatabase)
            cmd.CommandType = CommandType.Text
            cmd.ExecuteNonQuery()

            ' Closing here leaves conDatabase closed; the constructor reopens it through
            ' connectDataBase.
            Me.conDatabase.Close()

            createDatabase = True
        Catch expSQL As SqlCeException
            ' On failure, the module name and exception are left in the shared fields for frmError
            ' to display. Unlike the other handlers, no wkExceptionAction is set here.
            wkExceptionModule = Me.GetType.FullName
            wkSQLException = expSQL

            frmError.ShowDialog()
            createDatabase = False
        End Try
    End Function

    ''' <summary>
    ''' True opens a new connection; when it cannot be opened, the error screen shows why and the
    ''' result is False. False closes the current one and ignores errors. The constructor does not
    ''' check the result.
    ''' </summary>
    Private Function connectDataBase(ByVal boolStatus As Boolean) As Boolean
        If (boolStatus = True) Then
            Try
                Dim connString As String = "Data Source = " & AppPath() & _
                                "\db_myTimeEasy.sdf; password = emiTym"
                Me.conDatabase = New SqlCeConnection()
                Me.conDatabase.ConnectionString = connString
                Me.conDatabase.Open()

                connectDataBase = True
            Catch expSQL As SqlCeException
                wkExceptionModule = Me.GetType.FullName
                wkExceptionAction = "open database"
                wkSQLException = expSQL

                frmError.ShowDialog()
                connectDataBase = False
            End Try
        ElseIf (boolStatus = False) Then
            ' Errors from Close are swallowed so that closing never interrupts the caller, and the
            ' function's result is not set on this path.
            Try
                Me.conDatabase.Close()

            Catch expSQL As System.Exception
            End Try
        End If
    End Function

    ''' <summary>
    ''' Reads the stored version into actVersionDB and trims it to a bare version string for the
    ''' constructor's comparison.
    ''' </summary>
    Private Sub checkDataBaseVersion()
        Dim cmd As SqlCeCommand
        Dim rdr As SqlCeDataReader

        Try
            cmd = New SqlCeCommand("SELECT * FROM tblSettings", conDatabase)
            rdr = cmd.ExecuteReader()
        Catch expSQL As SqlCeException
            wkExceptionModule = Me.GetType.FullName
            wkExceptionAction = "select tblSettings"
            wkSQLException = expSQL

            frmError.ShowDialog()
            Exit Sub
        End Try

        ' Every row is read and each overwrites actVersionDB, so with several settings rows the
        ' last one returned wins. With no rows, the previous value stays.
        While rdr.Read()
            actVersionDB = rdr("fldVersion")
        End While

        actVersionDB = actVersionDB.Replace(" Version=", "")
        If actVersionDB.IndexOf(" ") = -1 Then
            actVersionDB = actVersionDB
        Else
            actVersionDB = actVersionDB.Substring(0, actVersionDB.IndexOf(" "))
        End If

        rdr.Close()
        rdr.Dispose()
        rdr = Nothing

        cmd.Dispose()
        cmd = Nothing
    End Sub

    ''' <summary>
    ''' Despite its name, this only writes actVersion into the fldVersion column of the settings row
    ''' with fldKey = 1. If that row is missing, nothing is updated and no error is raised.
    ''' </summary>
    Public Sub alterTable()
        Dim cmd As SqlCeCommand
        Dim strSQL As String

        Try
            strSQL = "UPDATE tblSettings "
            strSQL = strSQL & "set fldVersion = @Version"
            strSQL = strSQL & " where fldKey = 1"

            cmd = New SqlCeCommand(strSQL, conDatabase)
            ' The version is passed as a parameter rather than joined into the SQL text, so quotes
            ' or spaces in actVersion cannot break the statement.
            cmd.Parameters.Add(New SqlCeParameter("@Version", actVersion))
            cmd.ExecuteNonQuery()
        Catch expSQL As SqlCeException
            wkExceptionModule = Me.GetType.FullName
            wkExceptionAction = "update tblSettings"
            wkSQLException = expSQL

            frmError.ShowDialog()
        End Try

        ' The command is disposed after the try block, so this also runs when the update failed
        ' and the error screen was shown.
        cmd.Dispose()
        cmd = Nothing
    End Sub

End Class
