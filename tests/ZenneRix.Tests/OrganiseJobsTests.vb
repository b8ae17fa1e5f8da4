Imports System.Reflection
Imports System.Windows.Forms
Imports FirebirdSql.Data.Firebird
Imports ZenneRix
Imports ZenneRix.MainModule
Imports DevExpress.XtraTreeList.Nodes

''' <summary>
''' Profiles and properties, tasks and reminders, the Safevault and Safe Info, preferences,
''' Optimize and the Repository Manager, each driven as the user drives it.
''' </summary>
Public Class OrganiseJobsTests
    Inherits VaultTest
    ''' <summary>Answers every message box with the button named answer (else OK) and keeps its text.</summary>
    Private Shared Function AnswerBoxes(answer As String, Optional texts As List(Of String) = Nothing) As Timer
        ' A Windows Forms timer ticks on the UI thread, and a modal message box keeps pumping
        ' messages while it blocks the caller, so this tick still runs and can answer the box. The
        ' 150 ms interval sets how quickly each box is answered.
        Dim watch As New Timer With {.Interval = 150}
        ' The timer goes into the shared Vault.Watchers list and is also returned, so each test
        ' can Stop it itself before it asserts.
        Vault.Watchers.Add(watch)
        AddHandler watch.Tick, Sub()
                                   ' Boxes are matched by runtime type name because their type is
                                   ' not referenced here. ToList takes a snapshot first, since
                                   ' clicking a button closes the box and changes
                                   ' Application.OpenForms during the loop.
                                   For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name = "MessageBoxForm").ToList()
                                       ' The box's text comes from a non-public field read through
                                       ' reflection, and is recorded only when the caller passed a
                                       ' list. If the field is absent, GetField returns Nothing
                                       ' and the GetValue call throws.
                                       texts?.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                                       Dim buttons = f.Controls.OfType(Of Button)().ToList()
                                       ' Mnemonic ampersands are stripped before comparing, so
                                       ' "&Yes" matches "Yes". If no button matches the answer, OK
                                       ' is used, so answering "No" to a box that has only OK
                                       ' presses OK.
                                       Dim b = If(buttons.FirstOrDefault(Function(x) x.Text.Replace("&", "") = answer), buttons.FirstOrDefault(Function(x) x.Text.Replace("&", "") = "OK"))
                                       ' A box with neither the asked-for button nor OK is closed
                                       ' without a click.
                                       If b IsNot Nothing Then b.PerformClick() Else f.Close()
                                   Next
                               End Sub
        ' The timer runs from now until the caller stops it, and answers every box shown in
        ' between.
        watch.Start()
        Return watch
    End Function

    ''' <summary>A click on an in-grid check editor, as the grid raises it.</summary>
    Private Shared Sub ClickEditor(item As Object)
        ' The editor's non-public RaiseClick is invoked with the item itself as the sender, so the
        ' form's handlers run as they would for a grid click.
        item.GetType().GetMethod("RaiseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(item, {item})
    End Sub

    ''' <summary>A user's click on a control (a check box toggles, then raises Click).</summary>
    Private Shared Sub UserClick(c As Control)
        ' Invoking the protected OnClick runs the control's own click behaviour and then its Click
        ' handlers, which a plain Click event raise would skip.
        c.GetType().GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    ''' <summary>Opens a page of the Options dialog by clicking its node.</summary>
    Friend Shared Sub OpenPage(f As frmPref, caption As String)
        ' The page is chosen by the node's column-0 display text; First throws if no node has that
        ' caption.
        f.trvOption.FocusedNode = AllNodes(f.trvOption.Nodes).First(Function(n) n.GetDisplayText(0) = caption)
        ' After the node is focused, the simulated click drives the tree's click handling the way
        ' a user's click does.
        UserClick(f.trvOption)
    End Sub

#Region "Profiles and properties"
    <Fact>
    Public Sub PropertyAndProfileAreCreatedAndAssignedToACabinet()
        Dim main = Vault.Start()
        ' Every confirmation shown while the properties and profile are saved is answered Yes.
        Dim watch = AnswerBoxes("Yes")
        Dim prop As New frmAddProperties
        prop.Show()
        prop.txtProperty.Text = "Client"
        prop.cmbData.Text = "Text"
        prop.btnSave.PerformClick()
        Dim propId = CInt(Scalar("select propertyid from properties where propertyname = 'Client' and datatype = 'Text'"))

        Dim prof As New frmAddProfile
        prof.Show()
        prof.txtProfile.Text = "Invoices"
        Dim view = prof.dgridViewProp
        view.ClearSelection()
        ' Clearing the selection first makes Client the only selected row, so Add moves just that
        ' property into the profile.
        view.SelectRow(Enumerable.Range(0, view.RowCount).First(Function(h) CStr(view.GetRowCellValue(h, "PROPERTYNAME")) = "Client"))
        prof.btnAdd.PerformClick()
        prof.btnSave.PerformClick()
        Dim profId = CInt(Scalar("select profileid from profile where profilename = 'Invoices'"))
        Assert.Equal(propId, CInt(Scalar("select propertyid from profileproperties where profileid = " & profId)))

        ' Properties of My Cabinet, Profile tab: tick the new profile and press OK.
        Dim cabinet = AllNodes(main.trvExplorer.Nodes).First(Function(n) CStr(n.GetValue(0)) = "My Cabinet")
        ' Call New runs folderexists on an object built only for this call; the Profile form it
        ' opens is then found among the open forms.
        Call New clsfolproperties(CStr(cabinet.GetValue(1)), CStr(cabinet.GetValue(0)), CStr(cabinet.GetValue(0)), Nothing, cabinet).folderexists(1)
        ' Single fails the test if the Profile form did not open, or if more than one is open.
        Dim fol = Application.OpenForms.OfType(Of frmFolProfile)().Single()
        Dim grid = fol.dgridviewprof
        ' The grid row of the new profile is focused so the editor click below acts on it.
        grid.FocusedRowHandle = Enumerable.Range(0, grid.RowCount).First(Function(h) CInt(grid.GetRowCellValue(h, "ProfileID")) = profId)
        ClickEditor(fol.chkreqfield)
        fol.btnOk.PerformClick()
        ' Pending messages after OK are pumped before the database is read.
        Application.DoEvents()
        ' The watcher stops before the check, so no later box is answered on the test's behalf.
        watch.Stop()
        Assert.Equal(1, CInt(Scalar("select count(*) from folderprofile where folderid = 'FD00000002' and profileid = " & profId)))
        Vault.Stop()
    End Sub
#End Region

#Region "Tasks and reminders"
    <Fact>
    Public Sub TaskIsCreatedListedSnoozedDoneAndDeleted()
        Dim main = Vault.Start()
        ' Setting the module to Task before FillTabPage makes the tab list tasks, so the grid row
        ' count below counts tasks.
        main.strModule = "Task"
        main.FillTabPage()
        ' The handler is registered before the click because the click shows the task form modally
        ' and blocks until it closes.
        WhenShown(Of frmTask)(Sub(f)
                                  f.txtTaskTitle.Text = "Pay the rent"
                                  f.cmdSave.PerformClick()
                              End Sub)
        main.btnNewTask.PerformClick()
        Dim row = dtPersonalTask.Select("TASKTITLE = 'Pay the rent'").Single()
        Dim id = CStr(row("TASKID"))
        ' A fresh vault lists only this new task.
        Assert.Equal(1, main.gvActiveView.RowCount)

        Dim reminder As New frmReminder(id, "Pay the rent", Date.MinValue)
        reminder.Show()
        reminder.cmbSnooze.Text = "15 Mins"
        reminder.cmdClose.PerformClick()
        ' Snoozing is expected to store a row whose id is the task's id with "TK" replaced by
        ' "RD"; that row carries the same title.
        Assert.Equal("Pay the rent", CStr(Scalar("select tasktitle from tasks where taskid = '" & id.Replace("TK", "RD") & "'")))

        ' Done acts on the focused row, which is the only task listed.
        main.btnMarkDone.PerformClick()
        Assert.Equal("D", CStr(Scalar("select status from tasks where taskid = '" & id & "'")))

        ' The Yes on the delete confirmation is set up before the click that shows it.
        Vault.ClickWhenShown(Of frmMessageYesNo)(Function(f) f.btnYes)
        main.btnDeleteTask.PerformClick()
        Assert.Equal(0, CInt(Scalar("select count(*) from tasks where taskid = '" & id & "'")))
        Vault.Stop()
    End Sub

    <Fact>
    Public Sub TaskWithAReminderForNowPopsItsReminder()
        Dim main = Vault.Start()
        main.strModule = "Task"
        main.FillTabPage()
        ' When the second is 51 or later this waits, in 500 ms sleeps, for the next minute. Saving
        ' the task and the ticks below then fall inside one minute; a rollover in between would
        ' miss the match. The wait is at most about ten seconds.
        Do While Now.Second > 50 ' the reminder is for this minute, and the timer matches the minute
            Threading.Thread.Sleep(500)
        Loop
        WhenShown(Of frmTask)(Sub(f)
                                  f.txtTaskTitle.Text = "Call the bank"
                                  f.cbxReminder.Checked = True
                                  f.cmdSave.PerformClick()
                              End Sub)
        main.btnNewTask.PerformClick()
        ' One second lets several ticks of the program's own handler fall inside the five-second
        ' wait.
        main.tmrReminder.Interval = 1000 ' its interval is a minute; the tick is the program's
        Dim until = Now.AddSeconds(5)
        ' DoEvents lets the timer ticks run; the loop ends when a reminder opens or five seconds
        ' pass.
        Do Until Application.OpenForms.OfType(Of frmReminder)().Any() OrElse Now > until
            Application.DoEvents()
        Loop
        Dim shown = Application.OpenForms.OfType(Of frmReminder)().ToList()
        ' Reminders are disposed before the assertion so none stays open after a failure. First
        ' throws if no reminder appeared.
        shown.ForEach(Sub(r) r.Dispose())
        Assert.Equal("Call the bank", shown.First().txtTask.Text)
        Vault.Stop()
    End Sub
#End Region

#Region "Safevault and Safe Info"
    <Fact>
    Public Sub SafevaultPasswordLoginSecuredFileAndSafeInfoExport()
        Dim main = Vault.Start()
        Dim watch = AnswerBoxes("No") ' no recovery disk: the user confirms unticking it with No
        WhenShown(Of frmPassword)(Sub(f)
                                      f.txtNPassword.Text = "secret1"
                                      f.txtCPassword.Text = "secret1"
                                      f.txtQuestion.Text = "Pet?"
                                      f.txtAnswer.Text = "Rex"
                                      f.ChkRecovery.Checked = False
                                      f.btnOk.PerformClick()
                                  End Sub)
        ' Setting the password alone does not log in.
        Assert.False(SafeLogin())
        Assert.NotEqual("", CStr(Scalar("select loginstring from setting")))
        ' With the passphrase cleared, the login dialog must supply it again for SafeLogin to
        ' succeed.
        passPhrase = ""
        WhenShown(Of frmLogin)(Sub(f)
                                   f.txtpasswd.Text = "secret1"
                                   f.btnOk.PerformClick()
                               End Sub)
        Assert.True(SafeLogin())

        Dim src = Path.Combine(Vault.DataFolder, "note.txt")
        File.WriteAllText(src, "my bank pin")
        Dim server As New clsFileServer
        Assert.True(server.DoAction(clsFileServer.Action.Upload, src, "FD00000001\FL00000009.txt"))
        Dim stored = Path.Combine(strMainPath, "FD00000001", "FL00000009.txt")
        ' Once logged in, an upload stores the file without its plain text, and a download gives
        ' the plain text back.
        Assert.DoesNotContain("my bank pin", File.ReadAllText(stored))
        Dim back = Path.GetTempPath() & "Melranex\FL00000009.txt"
        Assert.True(server.DoAction(clsFileServer.Action.Download, "FD00000001\FL00000009.txt", back))
        Assert.Equal("my bank pin", File.ReadAllText(back))
        ' Change Master Password with a wrong current password: A104 is answered, and the password stays.
        WhenShown(Of frmPassword)(Sub(f)
                                      f.txtCurrPass.Text = "wrong12"
                                      f.txtNPassword.Text = "secret2"
                                      f.txtCPassword.Text = "secret2"
                                      f.txtQuestion.Text = "Pet?"
                                      f.txtAnswer.Text = "Rex"
                                      f.btnOk.PerformClick()
                                      ' Close covers the case where the form stays open after its
                                      ' OK is refused.
                                      f.Close()
                                  End Sub)
        WhenShown(Of frmPref)(Sub(f)
                                  OpenPage(f, "Safevault")
                                  f.btnChangePass.PerformClick()
                                  f.Close()
                              End Sub)
        main.miPreferences.PerformClick()
        ' The refused change leaves the passphrase as it was.
        Assert.Equal("secret1", passPhrase)
        File.Delete(back)
        ' Downloading again after deleting the copy shows the stored file still opens with the
        ' unchanged password.
        Assert.True(server.DoAction(clsFileServer.Action.Download, "FD00000001\FL00000009.txt", back))
        Assert.Equal("my bank pin", File.ReadAllText(back))

        Dim export = Path.Combine(Vault.DataFolder, "SafeInfo")
        Export_SafeInfo("1", "Banks", export)
        Assert.Contains("Sample Bank", File.ReadAllText(Path.Combine(export, "Banks.xls")))
        ' Printing opens a form whose caption ends with " - Banks".
        Print_SafeInfo(1, "1")
        Assert.Contains(Application.OpenForms.Cast(Of Form)(), Function(f) f.Text.EndsWith(" - Banks"))
        watch.Stop()
        Vault.Stop()
    End Sub
#End Region

#Region "Preferences, columns, Optimize, repositories"
    <Fact>
    Public Sub PreferencesAreWrittenToDvpXml()
        Dim main = Vault.Start()
        Show_Error = True
        Dim texts As New List(Of String)
        Dim watch = AnswerBoxes("OK", texts)
        ' The old value is kept so the assertion can check that one click flipped it.
        Dim before = getXml("ShowProfile")
        WhenShown(Of frmPref)(Sub(f)
                                  OpenPage(f, "General")
                                  ' The inner CheckBox gets the click so that its toggle and its
                                  ' handlers both run.
                                  UserClick(f.chkProfPnl.Controls.OfType(Of CheckBox)().First())
                                  f.btnok.PerformClick()
                              End Sub)
        main.miPreferences.PerformClick()
        ' A check-out folder chosen inside the old one keeps the checked-out files.
        Dim old = Vault.DataFolder & "-out"
        Directory.CreateDirectory(old)
        File.WriteAllText(Path.Combine(old, "plan.txt"), "mine")
        ' The old check-out folder is written to DVP.xml first, so the page opens with it and the
        ' new choice lies inside it.
        editXml("CheckoutPath", old)
        WhenShown(Of frmPref)(Sub(f)
                                  OpenPage(f, "General")
                                  f.txtCheckOutLoc.Text = old & "\Melranex Checked Out Files"
                                  f.btnok.PerformClick()
                              End Sub)
        main.miPreferences.PerformClick()
        watch.Stop()
        Assert.Equal("mine", File.ReadAllText(Path.Combine(old, "Melranex Checked Out Files", "plan.txt")))
        ' A stored "false" in any letter case must become "True"; any other value must become
        ' "False".
        Assert.Equal(If(before.ToLower = "false", "True", "False"), getXml("ShowProfile"))
        Assert.Empty(texts) ' OK sets the Office add-in's LoadBehavior under the keys the installer made
        Vault.Stop()
    End Sub

    <Fact>
    Public Sub ChosenOptimizeIntervalIsReadBackAndKept()
        Dim main = Vault.Start()
        Dim watch = AnswerBoxes("OK")
        Dim shown As String = Nothing
        WhenShown(Of frmPref)(Sub(f)
                                  OpenPage(f, "Repository")
                                  f.ChkOpt.Checked = True
                                  ' Index 2 is read back as "4 months", both from the reopened
                                  ' page and from Optmonth in DVP.xml.
                                  f.cmbOptInterval.SelectedIndex = 2
                                  f.btnok.PerformClick()
                              End Sub)
        main.miPreferences.PerformClick()
        WhenShown(Of frmPref)(Sub(f)
                                  OpenPage(f, "Repository")
                                  shown = f.cmbOptInterval.Text
                                  f.btnok.PerformClick()
                              End Sub)
        main.miPreferences.PerformClick()
        watch.Stop()
        Assert.Equal("4 months", shown)
        Assert.Equal("4 months", getXml("Optmonth"))
        Vault.Stop()
    End Sub

    <Fact>
    Public Sub OptimizeRemovesStrayFilesAndKeepsTheDatabase()
        Dim main = Vault.Start()
        Dim texts As New List(Of String)
        Dim watch = AnswerBoxes("OK", texts)
        ' The file is written straight into the store, never through the program, so Optimize
        ' should remove it.
        Dim stray = Path.Combine(strMainPath, "FD00000002", "FL99999999.txt")
        Directory.CreateDirectory(Path.GetDirectoryName(stray))
        File.WriteAllText(stray, "left over")
        WhenShown(Of frmPref)(Sub(f)
                                  OpenPage(f, "Repository")
                                  f.btnOptNow.PerformClick()
                                  f.Close()
                              End Sub)
        main.miPreferences.PerformClick()
        watch.Stop()
        Assert.False(File.Exists(stray))
        ' Exactly one message box appears, and it carries message A223.
        Assert.Equal({Message("A223")}, texts)
        ' The cabinet's drawer row survives, showing the database was kept.
        Assert.Equal("My Cabinet", CStr(Scalar("select drawername from drawer where drawerid = 'DR00000002'")))
        Vault.Stop()
    End Sub

    <Fact>
    Public Sub RepositoryManagerMakesANewRepository()
        Dim main = Vault.Start()
        Dim texts As New List(Of String)
        Dim watch = AnswerBoxes("OK", texts)
        Dim place = Vault.DataFolder & "-second"
        Directory.CreateDirectory(place)
        WhenShown(Of frmAdd_EditRepository)(Sub(f)
                                                f.txtLoc.Text = place
                                                f.txtDesc.Text = "Second"
                                                ' OK is enabled directly, because typing into the
                                                ' boxes in code does not go through the form's own
                                                ' enabling.
                                                f.btnOk.Enabled = True
                                                f.btnOk.PerformClick()
                                            End Sub)
        ' The Add/Edit handler is already registered, because New inside the manager opens that
        ' form modally.
        WhenShown(Of frmRepository)(Sub(f)
                                        f.btnNew.PerformClick()
                                        f.Close()
                                    End Sub)
        main.miRepMan.PerformClick()
        watch.Stop()
        ' Only message A239 appears while the repository is made.
        Assert.Equal({Message("A239")}, texts)
        Assert.True(File.Exists(Path.Combine(place, "Melranex Data", "Tab", "DVPSDB.FDB")))
        Dim reps As New DataSet
        ' The new repository is listed in the repository XML with CURR "0", next to the current
        ' one.
        reps.ReadXml(xmlDocsRepo)
        Assert.Contains(reps.Tables("tbRep").Rows.Cast(Of DataRow)(), Function(r) CStr(r("DESCRIPTION")) = "Second" AndAlso CStr(r("CURR")) = "0")
        ' The start after Change Repository has written the new location into DVP.xml: the new
        ' repository holds Safe Docs, and the cabinets made in it show with their folders and files.
        main.Dispose()
        ' The old window and the database connection are closed before docslocation is changed, so
        ' the next start opens the new repository.
        fbcon.Close()
        editXml("docslocation", place & "\Melranex Data\")
        main = Vault.Open()
        Dim root = AllNodes(main.trvExplorer.Nodes).First(Function(n) CStr(n.Tag) = "DV")
        ' The first cabinet made in the new repository does not get the id FD00000001.
        Assert.NotEqual("FD00000001", VaultJobsTests.NewCabinetOrFolder(main, root, "Letters"))
        VaultJobsTests.NewCabinetOrFolder(main, root, "Bills")
        VaultJobsTests.NewCabinetOrFolder(main, VaultJobsTests.Node(main, "Letters"), "2024")
        Dim id = VaultJobsTests.AddFile(main, VaultJobsTests.Node(main, "Bills"), VaultJobsTests.TextFile("gas.txt", "gas bill"))
        Assert.Contains("2024", VaultJobsTests.Node(main, "Letters").Nodes.Cast(Of TreeListNode).Select(Function(n) CStr(n.GetValue(0))))
        ' The stored copy lies under strMainPath, in the folder the container row gives, named by
        ' the file id with its extension.
        Assert.Equal("gas bill", File.ReadAllText(Path.Combine(strMainPath, CStr(Scalar("select folderid from container where fileid=@p0", id)), id & ".txt")))
        Assert.Equal("Safe Docs", CStr(Scalar("select drawername from drawer where drawerid = 'DR00000001'")))
        Vault.Stop()
    End Sub
#End Region
End Class
