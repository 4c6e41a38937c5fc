''' <summary>
''' Fills a SQL Server Compact database with default sample rows, using localized texts from a
''' language file: key counters, customers, a project, a contract, work types, travel costs, two day
''' records, three timesheet entries and a settings row. insTmpData only calls insertStandards,
''' while updateStandardsToMYTIME runs again just the project, contract and cost sections. Each
''' section has its own Try block, so a SqlCeException stops only the rest of that section, and the
''' next section runs after the error dialog closes. Every statement is built by string
''' concatenation into the shared sSQL field and run through a new command stored in cmdInsert.
''' Error details reach frm_errorDisplay through the module-level variables wkExceptionModule,
''' wkExceptionAction and wkSQLException, which are set just before ShowDialog.
''' </summary>
Public Class int_pW_CreateData_Standards
    ''' <summary>
    ''' Holds the text of the statement being built, and is overwritten for each insert, so after a
    ''' failure it still holds the statement that raised the exception.
    ''' </summary>
    Private sSQL As String
    ''' <summary>
    ''' Replaced by a new command for every statement; no parameters are added, because all values
    ''' are already inlined in sSQL.
    ''' </summary>
    Private cmdInsert As SqlServerCe.SqlCeCommand
    ''' <summary>
    ''' Created once per instance and reused by every catch block; ShowDialog blocks until the user
    ''' closes it, then execution continues with the next section.
    ''' </summary>
    Private frmError As New frm_errorDisplay()

    ''' <summary>
    ''' Entry point that takes a typed connection. ExecuteNonQuery needs that connection to be open,
    ''' and the target tables must already exist.
    ''' </summary>
    Sub insTmpData(ByVal conDatabase As System.Data.SqlServerCe.SqlCeConnection)
        Me.insertStandards(conDatabase)
    End Sub

    ''' <summary>
    ''' Doubles each single quote so a localized text stays inside its quoted SQL literal, e.g. the
    ''' value O'Neil becomes O''Neil and the statement reads 'O''Neil'. Only texts from the language
    ''' file pass through here; numbers and fixed strings are concatenated directly.
    ''' </summary>
    Private Function QuoteSql(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' The parameter is untyped, so the command constructors below bind to it late. No return value
    ''' is assigned, so the function returns Nothing.
    ''' </summary>
    Public Function insertStandards(ByVal condatabase)


        ' Replaces the shared language object in modMain each time this runs; every getMessage
        ' call below reads from this new instance.
        modMain.int_pW_LanguageText = New int_pW_LanguageText("myTimeEasy", int_pW_LanguageText.FileType.TEXT)

        'insert customer

        Try
            ' The key counter for customers starts at 5 because this section inserts customers
            ' with keys 1 to 4. The integer is turned into the string "5" by & and then quoted, as
            ' are all numeric values in these statements.
            sSQL = "INSERT INTO tblKeys ("
            sSQL += "fldKeyType, fldNext"
            sSQL += ") VALUES ('"
            sSQL += "customer', '"
            sSQL += 5 & "')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()

            ' Values map by position to the column list: fldKey 1, fldOID 0, fldStandard 1,
            ' fldKundenNr 'True', then company, last name and fldStdSatz 50. This is the only
            ' customer whose fldStandard is 1.
            sSQL = "INSERT INTO tblKunden ("
            sSQL += "fldKey, fldOID, fldStandard, fldKundenNr, fldCompanyName, fldLastName, fldStdSatz"
            sSQL += ") VALUES ('"
            sSQL += "1', '"
            sSQL += 0 & "', '"
            sSQL += 1 & "', '"
            sSQL += "True', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("Kunde1Company")) & "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("Kunde1Lastname")) & "', '"
            sSQL += 50 & "')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()

            ' Customers 2 to 4 share one shape: fldStandard 0, an empty fldKundenNr and the same
            ' rate of 50, with names taken from the matching Kunde keys.
            sSQL = "INSERT INTO tblKunden ("
            sSQL += "fldKey, fldOID, fldStandard, fldKundenNr, fldCompanyName, fldLastName, fldStdSatz"
            sSQL += ") VALUES ('"
            sSQL += "2', '"
            sSQL += 0 & "', '"
            sSQL += 0 & "', '"
            sSQL += "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("Kunde2Company")) & "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("Kunde2Lastname")) & "', '"
            sSQL += 50 & "')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()

            sSQL = "INSERT INTO tblKunden ("
            sSQL += "fldKey, fldOID, fldStandard, fldKundenNr, fldCompanyName, fldLastName, fldStdSatz"
            sSQL += ") VALUES ('"
            sSQL += "3', '"
            sSQL += 0 & "', '"
            sSQL += 0 & "', '"
            sSQL += "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("Kunde3Company")) & "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("Kunde3Lastname")) & "', '"
            sSQL += 50 & "')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()


            sSQL = "INSERT INTO tblKunden ("
            sSQL += "fldKey, fldOID, fldStandard, fldKundenNr, fldCompanyName, fldLastName, fldStdSatz"
            sSQL += ") VALUES ('"
            sSQL += "4', '"
            sSQL += 0 & "', '"
            sSQL += 0 & "', '"
            sSQL += "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("Kunde4Company")) & "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("Kunde4Lastname")) & "', '"
            sSQL += 50 & "')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()

        Catch ex As SqlServerCe.SqlCeException
            ' No transaction wraps these statements, so any rows inserted before the failure stay
            ' in the table, including the tblKeys row.
            wkExceptionModule = Me.GetType.FullName()
            wkExceptionAction = "insert standard customer"
            wkSQLException = ex
            frmError.ShowDialog()
        End Try

        'insert projekt
        Try
            ' The project counter is set to 2 because only project key 1 is inserted.
            sSQL = "INSERT INTO tblKeys ("
            sSQL += "fldKeyType, fldNext"
            sSQL += ") VALUES ('"
            sSQL += "project', '"
            sSQL += 2 & "')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()

            ' The single default project has fldStandard 1 and cost center '10001', the same cost
            ' center used by the default contract.
            sSQL = "INSERT INTO tblProject ("
            sSQL += "fldKey, fldStandard, fldPrjShort, fldPrjName, fldPrjDesc, fldPrjKostenst"
            sSQL += ") VALUES ('"
            sSQL += 1 & "', '"
            sSQL += 1 & "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("ProjektShort")) & "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("ProjektName")) & "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("ProjektDesc")) & "', '"
            sSQL += "10001')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()
        Catch ex As SqlServerCe.SqlCeException
            wkExceptionModule = Me.GetType.FullName()
            wkExceptionAction = "insert standard project"
            wkSQLException = ex
            frmError.ShowDialog()
        End Try

        'insert contract
        Try
            ' The contract counter is 2 for the same reason as the project: one contract row with
            ' key 1 follows.
            sSQL = "INSERT INTO tblKeys ("
            sSQL += "fldKeyType, fldNext"
            sSQL += ") VALUES ('"
            sSQL += "contract', '"
            sSQL += 2 & "')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()

            ' fldContractNo gets the fixed text '20050801'; the name and description come from the
            ' language file.
            sSQL = "INSERT INTO tblContract ("
            sSQL += "fldKey, fldStandard, fldContract, fldContractNo, fldDesc, fldKostenst"
            sSQL += ") VALUES ('"
            sSQL += 1 & "', '"
            sSQL += 1 & "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("ContractName")) & "', '"
            sSQL += "20050801" & "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("ContractDesc")) & "', '"
            sSQL += "10001')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()
        Catch ex As SqlServerCe.SqlCeException
            wkExceptionModule = Me.GetType.FullName()
            wkExceptionAction = "insert standard contract"
            wkSQLException = ex
            frmError.ShowDialog()
        End Try


        'insert projekt work
        Try
            ' The work counter is 5 because work rows 1 to 4 are inserted below.
            sSQL = "INSERT INTO tblKeys ("
            sSQL += "fldKeyType, fldNext"
            sSQL += ") VALUES ('"
            sSQL += "work', '"
            sSQL += 5 & "')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()

            'tblProjectWork
            sSQL = "INSERT INTO tblProjectWork ("
            ' Work rows 1, 2 and 4 leave fldStandard out, so they get whatever default the table
            ' defines for that column.
            sSQL += "fldKey, fldPrjWork"
            sSQL += ") VALUES ('"
            sSQL += "1', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("WorkName1")) & "')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()

            sSQL = "INSERT INTO tblProjectWork ("
            sSQL += "fldKey, fldPrjWork"
            sSQL += ") VALUES ('"
            sSQL += "2', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("WorkName2")) & "')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()

            sSQL = "INSERT INTO tblProjectWork ("
            ' Only work row 3 sets fldStandard to 1, which makes it the default work type.
            sSQL += "fldKey, fldStandard, fldPrjWork"
            sSQL += ") VALUES ('"
            sSQL += "3', '"
            sSQL += 1 & "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("WorkName3")) & "')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()

            sSQL = "INSERT INTO tblProjectWork ("
            sSQL += "fldKey, fldPrjWork"
            sSQL += ") VALUES ('"
            sSQL += "4', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("WorkName4")) & "')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()
        Catch ex As SqlServerCe.SqlCeException
            wkExceptionModule = Me.GetType.FullName()
            wkExceptionAction = "insert standard work"
            wkSQLException = ex
            frmError.ShowDialog()
        End Try

        'insert kosten

        Try
            ' The cost counter is 7 because cost rows 1 to 6 are inserted below.
            sSQL = "INSERT INTO tblKeys ("
            sSQL += "fldKeyType, fldNext"
            sSQL += ") VALUES ('"
            sSQL += "kosten', '"
            sSQL += 7 & "')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()

            ' Row 1 is the default cost entry with amount 10; rows 2 to 4 follow with 20, 30 and
            ' 40 and fldStandard 0.
            sSQL = "INSERT INTO tblReisekosten ("
            sSQL += "fldKey, fldStandard, fldBetrag, fldKosten"
            sSQL += ") VALUES ('"
            sSQL += 1 & "', '"
            sSQL += 1 & "', '"
            sSQL += 10 & "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("Reisek1")) & "')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()

            sSQL = "INSERT INTO tblReisekosten ("
            sSQL += "fldKey, fldStandard, fldBetrag, fldKosten"
            sSQL += ") VALUES ('"
            sSQL += 2 & "', '"
            sSQL += 0 & "', '"
            sSQL += 20 & "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("Reisek2")) & "')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()

            sSQL = "INSERT INTO tblReisekosten ("
            sSQL += "fldKey, fldStandard, fldBetrag, fldKosten"
            sSQL += ") VALUES ('"
            sSQL += 3 & "', '"
            sSQL += 0 & "', '"
            sSQL += 30 & "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("Reisek3")) & "')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()

            sSQL = "INSERT INTO tblReisekosten ("
            sSQL += "fldKey, fldStandard, fldBetrag, fldKosten"
            sSQL += ") VALUES ('"
            sSQL += 4 & "', '"
            sSQL += 0 & "', '"
            sSQL += 40 & "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("Reisek4")) & "')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()

            ' Rows 5 and 6 leave fldBetrag out, so they carry only a description and whatever
            ' default the table gives the amount.
            sSQL = "INSERT INTO tblReisekosten ("
            sSQL += "fldKey, fldStandard, fldKosten"
            sSQL += ") VALUES ('"
            sSQL += 5 & "', '"
            sSQL += 0 & "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("Reisek5")) & "')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()

            sSQL = "INSERT INTO tblReisekosten ("
            sSQL += "fldKey, fldStandard, fldKosten"
            sSQL += ") VALUES ('"
            sSQL += 6 & "', '"
            sSQL += 0 & "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("Reisek6")) & "')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()

        Catch ex As SqlServerCe.SqlCeException
            wkExceptionModule = Me.GetType.FullName()
            wkExceptionAction = "insert standard work"
            wkSQLException = ex
            frmError.ShowDialog()
        End Try


        'insert tblday
        Try
            ' The two day rows use days 1 and 2 of the current month. Format "s" gives the
            ' sortable pattern yyyy-MM-ddTHH:mm:ss. Day 1 runs from 08:00 to 17:00, a span of 9
            ' hours, so fldTimeDiff is '9:00'. Its fldNetto of 450 equals 200 + 250, the two
            ' timesheet entries inserted below for that day. Date.Now is read again for each
            ' value.
            sSQL = "INSERT INTO tblDay ("
            sSQL += "fldFrom, fldTo, fldNetto, fldTimeDiff"
            sSQL += ") VALUES ('"
            sSQL += Format(New Date(Date.Now.Year, Date.Now.Month, 1, 8, 0, 0), "s") & "', '"
            sSQL += Format(New Date(Date.Now.Year, Date.Now.Month, 1, 17, 0, 0), "s") & "', '"
            sSQL += 450 & "', '"
            sSQL += "9:00')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()

            ' Day 2 runs from 07:00 to 19:00, a span of 12 hours, so fldTimeDiff is '12:00'. Its
            ' fldNetto of 600 matches the single timesheet entry inserted below for that day.
            sSQL = "INSERT INTO tblDay ("
            sSQL += "fldFrom, fldTo, fldNetto, fldTimeDiff"
            sSQL += ") VALUES ('"
            sSQL += Format(New Date(Date.Now.Year, Date.Now.Month, 2, 7, 0, 0), "s") & "', '"
            sSQL += Format(New Date(Date.Now.Year, Date.Now.Month, 2, 19, 0, 0), "s") & "', '"
            sSQL += 600 & "', '"
            sSQL += "12:00')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()
        Catch ex As SqlServerCe.SqlCeException
            wkExceptionModule = Me.GetType.FullName()
            wkExceptionAction = "insert daily values"
            wkSQLException = ex
            frmError.ShowDialog()
        End Try

        'insert timesheet
        Try
            ' fldWork and fldCustomer store the localized names themselves, not keys, so they only
            ' match the rows above if the same language file is loaded. fldProject, fldContract
            ' and fldText are empty strings. Entry 1 runs from 08:00 to 12:00, 4 hours at rate 50,
            ' giving fldNetto 4 × 50 = 200.
            sSQL = "INSERT INTO tblTimeSheet ("
            sSQL += "fldFrom, fldTo, fldTimeDiff, fldStdSatz, fldNetto, fldProject, fldWork, fldContract, fldText, fldCustomer"
            sSQL += ") VALUES ('"
            sSQL += Format(New Date(Date.Now.Year, Date.Now.Month, 1, 8, 0, 0), "s") & "', '"
            sSQL += Format(New Date(Date.Now.Year, Date.Now.Month, 1, 12, 0, 0), "s") & "', '"
            sSQL += "04:00" & "', '"
            sSQL += 50 & "', '"
            sSQL += 200 & "', '"
            sSQL += "" & "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("WorkName1")) & "', '"
            sSQL += "" & "', '"
            sSQL += "" & "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("Kunde4Company")) & "')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()

            ' Entry 2 runs from 12:00 to 17:00, 5 hours at rate 50, giving fldNetto 250; together
            ' with entry 1 this makes the 450 stored for day 1.
            sSQL = "INSERT INTO tblTimeSheet ("
            sSQL += "fldFrom, fldTo, fldTimeDiff, fldStdSatz, fldNetto, fldProject, fldWork, fldContract, fldText, fldCustomer"
            sSQL += ") VALUES ('"
            sSQL += Format(New Date(Date.Now.Year, Date.Now.Month, 1, 12, 0, 0), "s") & "', '"
            sSQL += Format(New Date(Date.Now.Year, Date.Now.Month, 1, 17, 0, 0), "s") & "', '"
            sSQL += "05:00" & "', '"
            sSQL += 50 & "', '"
            sSQL += 250 & "', '"
            sSQL += "" & "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("WorkName3")) & "', '"
            sSQL += "" & "', '"
            sSQL += "" & "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("Kunde1Company")) & "')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()

            ' Entry 3 runs from 07:00 to 19:00 on day 2, 12 hours at rate 50, giving fldNetto 600,
            ' the same value as the day 2 row in tblDay.
            sSQL = "INSERT INTO tblTimeSheet ("
            sSQL += "fldFrom, fldTo, fldTimeDiff, fldStdSatz, fldNetto, fldProject, fldWork, fldContract, fldText, fldCustomer"
            sSQL += ") VALUES ('"
            sSQL += Format(New Date(Date.Now.Year, Date.Now.Month, 2, 7, 0, 0), "s") & "', '"
            sSQL += Format(New Date(Date.Now.Year, Date.Now.Month, 2, 19, 0, 0), "s") & "', '"
            sSQL += "12:00" & "', '"
            sSQL += 50 & "', '"
            sSQL += 600 & "', '"
            sSQL += "" & "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("WorkName3")) & "', '"
            sSQL += "" & "', '"
            sSQL += "" & "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("Kunde1Company")) & "')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()


            'insert system table
            getVersion()
            ' getVersion is called just before so that actVersion is set; it becomes the tenth
            ' value. With no column list, the 14 values map by position to the table's column
            ' order, so they must match that order and count exactly. This insert shares the
            ' timesheet Try block, so a failing timesheet insert also skips the settings row.
            sSQL = "INSERT INTO tblSettings VALUES ('"
            sSQL += 1 & "', '"
            sSQL += "8:00" & "', '"
            sSQL += 0 & "', '"
            sSQL += 0 & "', '"
            sSQL += 0 & "', '"
            sSQL += 0 & "', '"
            sSQL += 0 & "', '"
            sSQL += 16 & "', '"
            sSQL += 0 & "', '"
            sSQL += actVersion & "', '"
            sSQL += 0 & "', '"
            sSQL += "0:00" & "', '"
            sSQL += 1 & "', '"
            sSQL += 0 & "')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()


        Catch ex As SqlServerCe.SqlCeException
            wkExceptionModule = Me.GetType.FullName()
            ' The action text shown in the dialog names only the settings insert, even though this
            ' catch also receives failures from the timesheet inserts above.
            wkExceptionAction = "insert system table"
            wkSQLException = ex
            frmError.ShowDialog()
        End Try


    End Function

    ''' <summary>
    ''' Inserts only the project, contract and cost defaults, with the same keys, counters and texts
    ''' as insertStandards. Customers, work types, day rows, timesheet entries and settings are left
    ''' as they are. If any insert fails, for example because the table rejects a row that already
    ''' exists, the error dialog appears and the next section still runs.
    ''' </summary>
    Public Function updateStandardsToMYTIME(ByVal condatabase)

        ' Loads the language texts again so the inserted names follow the current language file,
        ' as in insertStandards.
        modMain.int_pW_LanguageText = New int_pW_LanguageText("myTimeEasy", int_pW_LanguageText.FileType.TEXT)

        'insert projekt
        Try
            ' The project counter is set to 2, matching the single project row with key 1 that
            ' follows.
            sSQL = "INSERT INTO tblKeys ("
            sSQL += "fldKeyType, fldNext"
            sSQL += ") VALUES ('"
            sSQL += "project', '"
            sSQL += 2 & "')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()

            sSQL = "INSERT INTO tblProject ("
            sSQL += "fldKey, fldStandard, fldPrjShort, fldPrjName, fldPrjDesc, fldPrjKostenst"
            sSQL += ") VALUES ('"
            sSQL += 1 & "', '"
            sSQL += 1 & "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("ProjektShort")) & "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("ProjektName")) & "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("ProjektDesc")) & "', '"
            sSQL += "10001')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()
        Catch ex As SqlServerCe.SqlCeException
            wkExceptionModule = Me.GetType.FullName()
            wkExceptionAction = "insert standard project"
            wkSQLException = ex
            frmError.ShowDialog()
        End Try

        'insert contract
        Try
            ' The contract counter is set to 2 for the one contract row inserted with key 1.
            sSQL = "INSERT INTO tblKeys ("
            sSQL += "fldKeyType, fldNext"
            sSQL += ") VALUES ('"
            sSQL += "contract', '"
            sSQL += 2 & "')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()

            sSQL = "INSERT INTO tblContract ("
            sSQL += "fldKey, fldStandard, fldContract, fldContractNo, fldDesc, fldKostenst"
            sSQL += ") VALUES ('"
            sSQL += 1 & "', '"
            sSQL += 1 & "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("ContractName")) & "', '"
            sSQL += "20050801" & "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("ContractDesc")) & "', '"
            sSQL += "10001')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()
        Catch ex As SqlServerCe.SqlCeException
            wkExceptionModule = Me.GetType.FullName()
            wkExceptionAction = "insert standard contract"
            wkSQLException = ex
            frmError.ShowDialog()
        End Try

        'insert kosten
        Try
            ' The cost counter is set to 7 because the six cost rows below use keys 1 to 6, with
            ' the same amounts 10 to 40 as insertStandards.
            sSQL = "INSERT INTO tblKeys ("
            sSQL += "fldKeyType, fldNext"
            sSQL += ") VALUES ('"
            sSQL += "kosten', '"
            sSQL += 7 & "')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()

            sSQL = "INSERT INTO tblReisekosten ("
            sSQL += "fldKey, fldStandard, fldBetrag, fldKosten"
            sSQL += ") VALUES ('"
            sSQL += 1 & "', '"
            sSQL += 1 & "', '"
            sSQL += 10 & "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("Reisek1")) & "')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()

            sSQL = "INSERT INTO tblReisekosten ("
            sSQL += "fldKey, fldStandard, fldBetrag, fldKosten"
            sSQL += ") VALUES ('"
            sSQL += 2 & "', '"
            sSQL += 0 & "', '"
            sSQL += 20 & "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("Reisek2")) & "')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()

            sSQL = "INSERT INTO tblReisekosten ("
            sSQL += "fldKey, fldStandard, fldBetrag, fldKosten"
            sSQL += ") VALUES ('"
            sSQL += 3 & "', '"
            sSQL += 0 & "', '"
            sSQL += 30 & "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("Reisek3")) & "')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()

            sSQL = "INSERT INTO tblReisekosten ("
            sSQL += "fldKey, fldStandard, fldBetrag, fldKosten"
            sSQL += ") VALUES ('"
            sSQL += 4 & "', '"
            sSQL += 0 & "', '"
            sSQL += 40 & "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("Reisek4")) & "')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()

            sSQL = "INSERT INTO tblReisekosten ("
            sSQL += "fldKey, fldStandard, fldKosten"
            sSQL += ") VALUES ('"
            sSQL += 5 & "', '"
            sSQL += 0 & "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("Reisek5")) & "')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()

            sSQL = "INSERT INTO tblReisekosten ("
            sSQL += "fldKey, fldStandard, fldKosten"
            sSQL += ") VALUES ('"
            sSQL += 6 & "', '"
            sSQL += 0 & "', '"
            sSQL += QuoteSql(modMain.int_pW_LanguageText.getMessage("Reisek6")) & "')"
            cmdInsert = New SqlServerCe.SqlCeCommand(sSQL, condatabase)
            cmdInsert.ExecuteNonQuery()

        Catch ex As SqlServerCe.SqlCeException
            ' A failure in any cost insert skips the remaining cost rows; rows and counters
            ' inserted before it stay in the database.
            wkExceptionModule = Me.GetType.FullName()
            wkExceptionAction = "insert standard work"
            wkSQLException = ex
            frmError.ShowDialog()
        End Try

    End Function

End Class
