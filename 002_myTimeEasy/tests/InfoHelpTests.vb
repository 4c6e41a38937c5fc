Imports System.Data.SqlServerCe

''' <summary>Colours, help and first steps, info and registration, the error display.</summary>
Public Class InfoHelpTests

    ''' <summary>The texts of the rows the help screen lists.</summary>
    Private Shared Function HelpRows(ByVal f As Form) As List(Of String)
        ' Throws InvalidCastException when the dialog is not a help form, so a look answer that
        ' meets another dialog fails the test through OnUi. Column 1 of each row is read, and row
        ' order is kept, so the asserts below compare topics line by line.
        Return CType(f, frm_Help).advl_Help.DataRows.Cast(Of Resco.Controls.Row).Select(Function(r) CStr(r(1))).ToList()
    End Function

    ''' <summary>Opens a bottom menu and taps its row.</summary>
    Private Shared Sub Menu(ByVal top As MenuItem, ByVal row As Integer)
        ' The top item's click has to come first; the row index passed to ClickCell then counts
        ' within the menu it opened.
        top.PerformClick()
        ' ClickCell reports whether a cell was actually hit, so a wrong row index fails here
        ' rather than silently doing nothing.
        Assert.True(frmMain.advL_MenuSys.ClickCell(row, "txtCell"))
        ' Lets the messages posted by the click run before the caller goes on.
        Application.DoEvents()
    End Sub

    ''' <summary>A form and all the controls inside it.</summary>
    Private Shared Function AllControls(ByVal c As Control) As List(Of Control)
        ' Depth first, each parent before its children, and the starting control itself comes
        ' first.
        Dim all As New List(Of Control) From {c}
        For Each k As Control In c.Controls
            all.AddRange(AllControls(k))
        Next
        Return all
    End Function

    <Fact>
    Public Sub EachScreensHelpShowsItsOwnTopic_FirstStepsToo()
        OnUi(Sub()
                 Dim seen As New List(Of List(Of String))
                 ' Each call appends one list, so the order of seen is the order in which help
                 ' dialogs opened.
                 Dim look As Action(Of Form) = Sub(f)
                                                   seen.Add(HelpRows(f))
                                                   f.Close()
                                               End Sub
                 ' the first run shows the first steps, then the main help: one help form, two topics
                 StartProgram(True, look, look)
                 ' the main toolbar's help toggle (a tap pushes it, then the click comes)
                 frmMain.mainToolBar.Buttons(0).Pushed = True
                 ' TapToolbar picks the first visible button whose image index is 0, which this
                 ' test assumes is the Buttons(0) just pushed.
                 WithDialogs(Sub() TapToolbar(frmMain.mainToolBar, 0), look)
                 ' the settings screen's help, then back without saving
                 WithDialogs(Sub() Menu(frmMain.sysMenuFile, 0),
                             Sub(f)
                                 Dim bar As ToolBar = CType(f, frm_Settings).mainToolBar
                                 ' Posted with BeginInvoke so this answer returns to the dialog
                                 ' timer first. The settings help opened by button 2 is then
                                 ' handed to the next answer (look). The settings form stays
                                 ' visible throughout, so it is not taken for a new dialog.
                                 f.BeginInvoke(New Action(Sub()
                                                              bar.Buttons(2).Pushed = True
                                                              TapToolbar(bar, 2)
                                                              TapToolbar(bar, 0)
                                                          End Sub))
                             End Sub, look)
                 ' Info > First steps
                 WithDialogs(Sub() Menu(frmMain.sysMenuInfo, 0), look)

                 ' Five topics in order: first steps and main help at start-up, main help from the
                 ' toolbar, settings help, and first steps from the Info menu.
                 Assert.Equal(5, seen.Count)
                 Assert.Equal(6, seen(0).Count)
                 Assert.Equal("Welcome! These first steps show how to record your working times.", seen(0)(0))
                 Assert.Equal(12, seen(1).Count)
                 Assert.Equal("Show the previous month.", seen(1)(0))
                 ' The toolbar help must list the same rows as the main help shown at start-up.
                 Assert.Equal(seen(1), seen(2))
                 Assert.Equal(8, seen(3).Count)
                 Assert.Equal("Target working time per day, used when a plan is created.", seen(3)(0))
                 Assert.Equal(seen(0), seen(4))
             End Sub)
    End Sub

    <Fact>
    Public Sub ColoursPickedInTheSelectorAreWrittenAndShownOnTheScreens()
        OnUi(Sub()
                 StartFresh()
                 ' The test changes this file, so its text is saved here and written back in
                 ' Finally, even when an assert fails.
                 Dim file As String = AppPath() & "\int_colorcfg.xml"
                 Dim before As String = IO.File.ReadAllText(file)
                 Try
                     ' Info > Colours: tap the first swatch (the back colour), pick red in the
                     ' colour dialog, OK there, then OK in the selector
                     WithDialogs(Sub() Menu(frmMain.sysMenuInfo, 1),
                                 Sub(f)
                                     ' The swatch is taken as the first button carrying a Tag.
                                     Dim swatch As Button = f.Controls.OfType(Of Button).First(Function(b) b.Tag IsNot Nothing)
                                     Dim ok As Button = f.Controls.OfType(Of Button).First(Function(b) b.Text = "OK")
                                     ' Tap(swatch) blocks inside the modal colour dialog, which
                                     ' the second answer handles. Tap(ok) therefore runs only
                                     ' after that dialog has closed.
                                     f.BeginInvoke(New Action(Sub()
                                                                  Tap(swatch)
                                                                  Tap(ok)
                                                              End Sub))
                                 End Sub,
                                 Sub(f)
                                     ' Mono's colour dialog: its base colours are SmallColorControls
                                     Dim all = AllControls(f)
                                     ' Colours are compared with ToArgb because Color equality
                                     ' also compares the name, so Color.Red would not equal an
                                     ' unnamed red.
                                     Tap(all.First(Function(c) c.GetType().Name = "SmallColorControl" AndAlso
                                                       CType(c.GetType().GetProperty("InternalColor").GetValue(c), Color).ToArgb() = Color.Red.ToArgb()))
                                     Tap(all.OfType(Of Button).First(Function(b) b.Text = "OK"))
                                 End Sub)
                     Dim xml As New Xml.XmlDocument
                     xml.Load(file)
                     ' XPath selects each entry by its name attribute. Only the back colour must
                     ' become red, and the button colour must still read #D4DEEC.
                     Assert.Equal("#FF0000", xml.SelectSingleNode("/colors/color[@name='retBackColor']").InnerText)
                     Assert.Equal("#D4DEEC", xml.SelectSingleNode("/colors/color[@name='retButtonColor']").InnerText)
                     Assert.Equal(Color.Red.ToArgb(), frmMain.BackColor.ToArgb())
                     Assert.Equal(Color.Red.ToArgb(), frmMain.pnlMain.BackColor.ToArgb())
                     Assert.Equal(ColorTranslator.FromHtml("#D4DEEC").ToArgb(), frmMain.cmdZeit.BackColor.ToArgb())
                     ' a screen opened later takes the new colour when it loads
                     Dim helpBack As Color
                     frmMain.mainToolBar.Buttons(0).Pushed = True
                     ' The new help form's back colour is read inside the answer, before Close.
                     WithDialogs(Sub() TapToolbar(frmMain.mainToolBar, 0),
                                 Sub(f)
                                     helpBack = f.BackColor
                                     f.Close()
                                 End Sub)
                     Assert.Equal(Color.Red.ToArgb(), helpBack.ToArgb())
                 Finally
                     IO.File.WriteAllText(file, before)
                 End Try
             End Sub)
    End Sub

    <Fact>
    Public Sub RegistrationShowsVersionAndOwner_RefusesAKey_EmptyKeyCancels()
        OnUi(Sub()
                 StartFresh()
                 ' Declared outside the answer so the form can still be inspected after its dialog
                 ' has closed.
                 Dim info As frm_Info = Nothing
                 Dim shown As String() = Nothing
                 Dim afterRefusal As String = Nothing
                 Dim messages As New List(Of String)
                 ' what a click meets at point p of control c: the version, then OK after the refusal
                 Dim hit = Function(c As Control, p As Point) info.GetChildAtPoint(info.PointToClient(c.PointToScreen(p)))
                 Dim met As New List(Of Control)
                 ' Info > Register (unregistered): a key and OK, refused; then an empty key and OK
                 WithDialogs(Sub() Menu(frmMain.sysMenuInfo, 2),
                             Sub(f)
                                 info = CType(f, frm_Info)
                                 shown = {info.lblLicenseInfo.Text, info.lblOwnerName.Text, info.lblVersNr.Text}
                                 ' The middle of the version label, 10 pixels down.
                                 met.Add(hit(info.lblVersNr, New Point(info.lblVersNr.Width \ 2, 10)))
                                 Dim key = info.dtvLicenseKey.Items("dtvtxtLicenseKey")
                                 ' The first tap with a key opens the refusal message box, which
                                 ' goes to the Press answer; afterRefusal is read once that box
                                 ' has closed. The empty key then ends the dialog without a second
                                 ' message.
                                 f.BeginInvoke(New Action(Sub()
                                                              key.Text = "ABCD-1234-EFGH"
                                                              TapToolbar(info.mainToolBar, 1)
                                                              afterRefusal = info.Visible & " " & key.Text
                                                              ' A point 4 pixels inside the OK button's top-left
                                                              ' corner, in toolbar coordinates.
                                                              met.Add(hit(info.mainToolBar, info.mainToolBar.Buttons(1).Rectangle.Location + New Size(4, 4)))
                                                              key.Text = ""
                                                              TapToolbar(info.mainToolBar, 1)
                                                          End Sub))
                             End Sub, Press(DialogResult.OK, messages))

                 Assert.StartsWith("This copy is not registered.", shown(0))
                 Assert.Equal(Environment.UserName, shown(1))
                 Assert.Contains("Version=" & GetType(frm_Info).Assembly.GetName().Version.ToString(), shown(2))
                 ' Exactly one message box, so the empty key showed none.
                 Assert.Equal(1, messages.Count)
                 Assert.Contains("The licence key is not valid.", messages(0))
                 Assert.Equal("True ABCD-1234-EFGH", afterRefusal)
                 ' Hits in order: the version label lies in pnlInfo, and the OK button is still
                 ' reachable after the refusal.
                 Assert.Equal(New Control() {info.pnlInfo, info.mainToolBar}, met)
                 ' The empty key must close the form with Cancel, and the closed modal form must
                 ' be disposed.
                 Assert.Equal(DialogResult.Cancel, info.DialogResult)
                 Assert.True(info.IsDisposed)
             End Sub)
    End Sub

    <Fact>
    Public Sub ADatabaseErrorShowsTheErrorScreenWithModuleActionAndTheExceptionsFields()
        OnUi(Sub()
                 StartFresh()
                 ' The table is dropped on the program's own open connection, so the settings save
                 ' fails against a missing table.
                 Dim cmd As New SqlCeCommand("drop table tblSettings", DBaseHandling.conDatabase)
                 cmd.ExecuteNonQuery()
                 Dim rows As New List(Of String())
                 Dim settings As Form = Nothing
                 ' File > Settings, OK: the save meets the missing table
                 WithDialogs(Sub() Menu(frmMain.sysMenuFile, 0),
                             Sub(f)
                                 settings = f
                                 Dim bar As ToolBar = CType(f, frm_Settings).mainToolBar
                                 ' Button 1 is the save; the error screen it raises goes to the
                                 ' next answer while the settings form is still open.
                                 f.BeginInvoke(New Action(Sub() TapToolbar(bar, 1)))
                             End Sub,
                             Sub(f)
                                 ' Column 0 holds the field name and column 1 its value.
                                 For Each r As Resco.Controls.Row In CType(f, frm_errorDisplay).advL_Error.DataRows
                                     rows.Add({CStr(r(0)), CStr(r(1))})
                                 Next
                                 f.Close()
                             End Sub)

                 ' The field names must appear exactly in this order, ending with the error item
                 ' rows.
                 Assert.Equal({"ModuleName", "Action", "Source", "Message", "natError", "HResult", "Error Count", "errItem", "errItem 1", "errItem 2", "errItem 3"},
                              rows.Select(Function(r) r(0)).ToArray())
                 Assert.Equal("myTimeEasy.frm_Settings", rows(0)(1))
                 Assert.Equal("update tblSettings", rows(1)(1))
                 Assert.Contains("no such table: tblSettings", rows(3)(1))
                 ' rows(6) is "Error Count", rows(7) the first error item, and rows(8) the
                 ' statement that failed.
                 Assert.Equal("1", rows(6)(1))
                 Assert.Contains("no such table: tblSettings", rows(7)(1))
                 Assert.StartsWith("UPDATE tblSettings set flddefTime = @defTime", rows(8)(1))
                 ' the settings screen closes behind it
                 Assert.False(settings.Visible)
             End Sub)
    End Sub

End Class
