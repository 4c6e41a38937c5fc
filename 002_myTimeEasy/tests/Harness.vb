Imports System.Reflection
Imports System.Threading

''' <summary>
''' Test helpers: every test body runs on one UI thread; the program is started the way Sub Main
''' starts it; the modal dialogs and message boxes it opens are answered in turn, as a user would.
''' </summary>
Public Module Harness

    Private uiThread As Thread
    Private ReadOnly work As New System.Collections.Concurrent.BlockingCollection(Of Action)

    ''' <summary>Runs body on the single UI thread and rethrows what it threw.</summary>
    Public Sub OnUi(ByVal body As Action)
        SyncLock work
            If uiThread Is Nothing Then
                uiThread = New Thread(Sub()
                                          For Each a As Action In work.GetConsumingEnumerable()
                                              a()
                                          Next
                                      End Sub)
                uiThread.IsBackground = True
                uiThread.SetApartmentState(ApartmentState.STA)
                uiThread.Start()
            End If
        End SyncLock
        Dim failure As Exception = Nothing
        Using done As New ManualResetEventSlim(False)
            work.Add(Sub()
                         Try
                             body()
                         Catch ex As Exception
                             failure = ex
                         Finally
                             done.Set()
                         End Try
                     End Sub)
            If Not done.Wait(TimeSpan.FromMinutes(2)) Then Throw New TimeoutException("the UI thread did not come back")
        End Using
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ''' <summary>
    ''' Runs act; each modal form that opens meanwhile is handed to the next answer in turn. Fails
    ''' when a dialog opens that no answer is left for, or when answers are left over.
    ''' </summary>
    Public Sub WithDialogs(ByVal act As Action, ByVal ParamArray answers() As Action(Of Form))
        Dim pending As New Queue(Of Action(Of Form))(answers)
        Dim handled As New List(Of Form)
        Dim unexpected As String = Nothing
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 40}
        AddHandler timer.Tick, Sub()
                                   ' a form shown again (the program reuses its dialogs) is a new dialog
                                   handled.RemoveAll(Function(x) Not x.Visible)
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                       If f.Modal AndAlso f.Visible AndAlso Not handled.Contains(f) Then
                                           handled.Add(f)
                                           If pending.Count = 0 Then
                                               unexpected = If(unexpected, f.GetType().Name & " """ & f.Text & """ " & DialogText(f))
                                               f.DialogResult = DialogResult.Cancel
                                               f.Close()
                                           Else
                                               pending.Dequeue()(f)
                                               If Not f.Visible Then handled.Remove(f)
                                           End If
                                           Exit For
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Try
            act()
            Application.DoEvents()
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
        If unexpected IsNot Nothing Then Throw New Exception("unexpected dialog: " & unexpected)
        If pending.Count > 0 Then Throw New Exception(pending.Count & " dialog answer(s) not used")
    End Sub

    ''' <summary>
    ''' Starts the program as Sub Main does, without its message loop (the test's dialogs run their
    ''' own): on a fresh folder the database is created anew. answers answer what the start shows.
    ''' </summary>
    Public Sub StartProgram(ByVal fresh As Boolean, ByVal ParamArray answers() As Action(Of Form))
        If frmMain IsNot Nothing Then
            For Each f As Form In New Form() {frmMain, frmHelp, frmCategory, frmError}
                f.Dispose()
            Next
            DBaseHandling.conDatabase.Close()
        End If
        If fresh Then IO.File.Delete(AppPath() & "\db_myTimeEasy.sdf")
        startUp()
        WithDialogs(Sub() frmMain.Show(), answers)
    End Sub

    ''' <summary>Closes a dialog as its window's close box does.</summary>
    Public ReadOnly CloseIt As Action(Of Form) = Sub(f) f.Close()

    ''' <summary>Starts on a fresh database and closes the two first-run help screens.</summary>
    Public Sub StartFresh()
        StartProgram(True, CloseIt, CloseIt)
    End Sub

    ''' <summary>The texts a form shows (a message box's message), for asserts.</summary>
    Public Function DialogText(ByVal f As Control) As String
        Dim s As String = f.Text
        For Each c As Control In f.Controls
            s &= " " & DialogText(c)
        Next
        Dim msg = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If msg IsNot Nothing Then s &= " " & CStr(msg.GetValue(f))
        Return s
    End Function

    ''' <summary>An answer that records the message box's text and presses the given button.</summary>
    Public Function Press(ByVal result As DialogResult, Optional ByVal seen As List(Of String) = Nothing) As Action(Of Form)
        Return Sub(f)
                   If seen IsNot Nothing Then seen.Add(DialogText(f))
                   f.DialogResult = result
                   f.Close()
               End Sub
    End Function

    ''' <summary>Raises a control's Click as a tap on it does.</summary>
    Public Sub Tap(ByVal c As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, New Object() {EventArgs.Empty})
        Application.DoEvents()
    End Sub

    ''' <summary>Presses the toolbar button that shows the given image.</summary>
    Public Sub TapToolbar(ByVal bar As ToolBar, ByVal imageIndex As Integer)
        Dim b As ToolBarButton = bar.Buttons.Cast(Of ToolBarButton).First(Function(x) x.ImageIndex = imageIndex AndAlso x.Visible)
        GetType(ToolBar).GetMethod("OnButtonClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(bar, New Object() {New ToolBarButtonClickEventArgs(b)})
        Application.DoEvents()
    End Sub

    ''' <summary>Finds a named control (also one created at run time) on a form.</summary>
    Public Function Find(Of T As Control)(ByVal f As Control, ByVal name As String) As T
        Return CType(f.Controls.Find(name, True).First(), T)
    End Function

End Module
