Imports System.Data.SqlServerCe

''' <summary>
''' Start of the program and its shared state: the global forms and services, the mode, date,
''' settings, colour and message values the forms hand to each other, and the procedures for the
''' program folder, version, settings and colours.
''' </summary>
Public Module modMain

#Region "Enums"
    Public Enum coreSystemType
        zeiterfassung
        firstRun
        planist
    End Enum

    Public Enum swGlobalHelpEnum
        Main
        FirstRun
        CategoryView
        CategoryEdit
        Outlook
        Save
        Export
        Settings
        Statistik
        Info
        Registry
        PlanEdit
        NewTime
        DupEntry
    End Enum

    Public Enum coreChoiceEnum
        ja
        nein
        vorhanden
    End Enum

    Public Enum actInvModeEnum
        KundeProjektAuftrag
        KundeProjekt
        Kunde
    End Enum

    ''' <summary>
    ''' Screen orientation for modeLandscape.ChangeMode; the program supports portrait only.
    ''' </summary>
    Public Enum Orientation
        Portrait
    End Enum
#End Region

#Region "Forms and services"
    Public frmMain As frm_Main
    Public frmHelp As frm_Help
    Public frmError As frm_errorDisplay
    Public frmCategory As frm_CategorysNew
    Public frmSettings As frm_Settings
    Public frmExport As frm_Export
    Public frmData As frm_Database
    Public frmStats As frm_Stats
    Public frmDateSelect As frm_selectYearMonth

    Public DBaseHandling As int_pW_Database
    Public License As pocketWorks.dev.License
    Public int_pW_LanguageText As int_pW_LanguageText
    Public int_pW_ColorSetter As pocketWorks.int.ColorSelector.frm_pWColorSelector
    Public modeLandscape As New ScreenMode
    ''' <summary>
    ''' Key material handed to the licence check.
    ''' </summary>
    Public barrRPN() As Byte
#End Region

#Region "Modes and actions"
    Public swtCoreSystem As coreSystemType
    Public swGlobalHelp As swGlobalHelpEnum
    Public coreChoice As coreChoiceEnum
    Public actInvoiceMode As actInvModeEnum
    Public swtAction As Integer
    Public swtActionIndex As Integer
    Public intCategoryIdx As Integer
    Public swCatSenderMain As Boolean
    Public swFirstRun As Boolean
    Public swtFirstRun As Boolean
    Public advlTempIndex As Integer
    Public advlSelTempIndex As Integer
#End Region

#Region "Dates and choices"
    Public actDate As Date
    Public wkFrom As Date
    Public wkTo As Date
    Public wkFromSave As Date
    Public wkToSave As Date
    Public wkBreak As TimeSpan
    Public newDateTimeFrom As Date
    Public actPosDateFrom As Date
    Public actPosDateTo As Date
    Public choosenDate As Date
    Public choosenValue As String
    Public choosenBetrag As String
    Public choosenInvoicable As Boolean
#End Region

#Region "Settings"
    Public actPlanZeit As String
    Public actPlanSamstag As Boolean
    Public actPlanSonntag As Boolean
    Public actBreak As String
    Public actSound As Boolean
    Public actCustomerName As String
    Public actCustomerKey As Integer
    Public actCustomerStdSatz As String
    Public actWorkName As String
    Public actWorkKey As Integer
    Public intDecimal As String
#End Region

#Region "Colors"
    Public retBackColor As Color
    Public retButtonColor As Color
    Public retMenuColor As Color
    Public retTableBackColor As Color
    Public retTableHeaderColor As Color
    Public retTableSelectedColor As Color
#End Region

#Region "Messages, version and errors"
    Public msgText As String
    Public msgHeader As String
    Public msgDelMessage As String
    Public msgDelHeader As String
    Public msgDelMessagePlan As String
    Public msgDeleteErrorStd As String
    Public msgDuplicateFrom As String
    Public msgDuplicateTo As String
    Public msgDuplicateHeader As String
    Public msgStandardDay As String

    Public actVersion As String
    Public actVersionDB As String

    Public wkExceptionModule As String
    Public wkExceptionAction As String
    Public wkSQLException As SqlCeException
#End Region

#Region "Start"
    Public Sub Main()
        startUp()
        Application.Run(frmMain)
    End Sub

    ''' <summary>
    ''' Everything the start needs before the main form runs. The error form comes first, because
    ''' creating the database may already show it; frmHelp and frmCategory must exist before
    ''' frmMain loads, because the first run shows the help from frmMain's Load.
    ''' </summary>
    Public Sub startUp()
        frmError = New frm_errorDisplay

        DBaseHandling = New int_pW_Database

        loadStandards()
        loadColor()

        ' The month shown first is the current one, from the 1st at 00:00.
        actDate = New Date(Date.Today.Year, Date.Today.Month, 1)
        swtCoreSystem = coreSystemType.zeiterfassung
        swGlobalHelp = swGlobalHelpEnum.Main
        ' The first day of the new sample data is opened on the first load.
        swFirstRun = swtFirstRun
        intDecimal = System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator

        frmMain = New frm_Main
        frmHelp = New frm_Help
        frmCategory = New frm_CategorysNew
    End Sub
#End Region

#Region "Procedures"
    ''' <summary>
    ''' The program's folder, without a trailing "\".
    ''' </summary>
    Public Function AppPath() As String
        Return System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
    End Function

    ''' <summary>
    ''' actVersion is the bare assembly version, e.g. 1.0.0.0, the form stored in tblSettings.
    ''' </summary>
    Public Sub getVersion()
        actVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString()
    End Sub

    ''' <summary>
    ''' Reads the settings row (fldKey = 1) and the default customer and work type into their
    ''' globals. Runs at start and again after a backup or restore changed the database.
    ''' </summary>
    Public Sub loadStandards()
        Dim cmd As SqlCeCommand
        Dim rdr As SqlCeDataReader

        Try
            cmd = New SqlCeCommand("SELECT * FROM tblSettings where fldKey = @key", DBaseHandling.conDatabase)
            cmd.Parameters.AddWithValue("@key", 1)
            rdr = cmd.ExecuteReader()
            While rdr.Read()
                actPlanZeit = Format(rdr("flddefTime"), "HH:mm")
                actPlanSamstag = rdr("fldSaturday")
                actPlanSonntag = rdr("fldSunday")
                actBreak = Format(rdr("fldBreak"), "HH:mm")
                actSound = rdr("fldSound")
                actInvoiceMode = rdr("fldInvoice")
            End While
            rdr.Close()

            cmd = New SqlCeCommand("SELECT * FROM tblKunden where fldStandard = @standard", DBaseHandling.conDatabase)
            cmd.Parameters.AddWithValue("@standard", 1)
            rdr = cmd.ExecuteReader()
            While rdr.Read()
                actCustomerKey = rdr("fldKey")
                actCustomerName = rdr("fldCompanyName")
                actCustomerStdSatz = rdr("fldStdSatz")
            End While
            rdr.Close()

            cmd = New SqlCeCommand("SELECT * FROM tblProjectWork where fldStandard = @standard", DBaseHandling.conDatabase)
            cmd.Parameters.AddWithValue("@standard", 1)
            rdr = cmd.ExecuteReader()
            While rdr.Read()
                actWorkKey = rdr("fldKey")
                actWorkName = rdr("fldPrjWork")
            End While
            rdr.Close()
        Catch expSQL As SqlCeException
            wkExceptionModule = "modMain"
            wkExceptionAction = "select standards"
            wkSQLException = expSQL
            frmError.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the six colours from int_colorcfg.xml, the file the colour selector edits:
    ''' &lt;colors&gt;&lt;color name="retBackColor"&gt;#RRGGBB&lt;/color&gt;...&lt;/colors&gt;.
    ''' </summary>
    Public Sub loadColor()
        Dim xmlColors As New System.Xml.XmlDocument
        Dim reader As New System.IO.StreamReader(AppPath() & "\int_colorcfg.xml")
        xmlColors.Load(reader)
        reader.Close()

        For Each xmlColor As System.Xml.XmlElement In xmlColors.SelectNodes("/colors/color")
            Select Case xmlColor.GetAttribute("name")
                Case "retBackColor"
                    retBackColor = ColorTranslator.FromHtml(xmlColor.InnerText)
                Case "retButtonColor"
                    retButtonColor = ColorTranslator.FromHtml(xmlColor.InnerText)
                Case "retMenuColor"
                    retMenuColor = ColorTranslator.FromHtml(xmlColor.InnerText)
                Case "retTableBackColor"
                    retTableBackColor = ColorTranslator.FromHtml(xmlColor.InnerText)
                Case "retTableHeaderColor"
                    retTableHeaderColor = ColorTranslator.FromHtml(xmlColor.InnerText)
                Case "retTableSelectedColor"
                    retTableSelectedColor = ColorTranslator.FromHtml(xmlColor.InnerText)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Draws the image on its back colour, so transparent parts show that colour.
    ''' </summary>
    Public Function FakeTransparency(ByVal img As Image, ByVal backColor As Color) As Image
        Dim bmp As New Bitmap(img.Width, img.Height)
        Dim g As Graphics = Graphics.FromImage(bmp)
        g.Clear(backColor)
        g.DrawImage(img, 0, 0, img.Width, img.Height)
        g.Dispose()
        Return bmp
    End Function
#End Region

End Module
