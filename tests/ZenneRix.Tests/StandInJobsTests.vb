Imports System.Reflection
Imports System.Windows.Forms
Imports DevExpress.XtraGrid
Imports ZenneRix
Imports ZenneRix.MainModule
Imports DevExpress.XtraTreeList.Nodes

''' <summary>
''' Jobs that hang on what the grid, tree and editor controls do for a click or a key (in-place
''' rename, check cells, check lists, focus and selection), each driven by the user's keys and
''' clicks on the controls.
''' </summary>
Public Class StandInJobsTests
    Inherits AnsweredJobsTest

    ''' <summary>A left click in the middle of the grid cell of the row handle under the column captioned caption.</summary>
    Private Shared Sub ClickCell(cells As DataGridView, row As Integer, caption As String)
        Dim r = cells.GetCellDisplayRectangle(cells.Columns.Cast(Of DataGridViewColumn)().First(Function(c) c.HeaderText = caption).Index, row, False)
        ClickAt(cells, r.X + r.Width \ 2, r.Y + r.Height \ 2)
    End Sub

    Private Shared Function Cells(main As frmMain) As DataGridView
        Return main.tabcMain.SelectedTabPage.Controls.OfType(Of GridControl)().Single().Controls.OfType(Of DataGridView)().Single()
    End Function

#Region "Rename"
    ''' <summary>Edit > Rename (F2) on a grid row: the Enter it sends opens the Name cell's editor; Escape closes
    ''' it and the list keeps the keys; the new name typed and Enter renames the cabinet, and the keys go to the
    ''' tree, which the program selects as it lists the cabinets again.</summary>
    <Fact>
    Public Sub RenameInTheGridOpensTheEditorAndRenamesTheCabinet()
        Dim main = Start()
        SelectRow(main, "My Cabinet")
        Dim grid = Cells(main)
        grid.Focus()
        For Each key In {Keys.Escape, Keys.Enter}
            Click(main.miRename)
            If Not grid.IsCurrentCellInEditMode Then Press(grid, Keys.Enter) ' the Enter it sends (SendKeys reaches no window without a window manager)
            Assert.True(grid.IsCurrentCellInEditMode)
            grid.EditingControl.Text = "Letters"
            Press(grid.EditingControl, key)
            Assert.True(If(key = Keys.Escape, grid.Focused, main.trvExplorer.Focused), "the keys go nowhere")
        Next
        Assert.Equal("Letters", CStr(Scalar("select drawername from drawer where drawerid = 'DR00000002'")))
        Assert.Empty(Boxes)
    End Sub

    ''' <summary>Edit > Rename on a tree node: the Enter it sends opens the node's label editor; the
    ''' new name typed and Enter renames the cabinet.</summary>
    <Fact>
    Public Sub RenameInTheTreeOpensTheEditorAndRenamesTheCabinet()
        Dim main = Start()
        Focus(main, AllNodes(main.trvExplorer.Nodes).First(Function(n) CStr(n.GetValue(0)) = "My Cabinet"))
        blnClickOnGrid = False
        Dim tree = main.trvExplorer.Controls.OfType(Of TreeView)().Single()
        Dim editor = Function() tree.Controls.OfType(Of TextBox)().FirstOrDefault(Function(t) t.Visible)
        Click(main.miRename)
        If editor() Is Nothing Then Press(tree, Keys.Enter)
        Assert.NotNull(editor())
        editor().Text = "Bills"
        Press(editor(), Keys.Enter)
        Assert.Equal("Bills", CStr(Scalar("select drawername from drawer where drawerid = 'DR00000002'")))
        Assert.Empty(Boxes)
    End Sub
#End Region

#Region "Focus and selection"
    ''' <summary>Tasks: two new tasks refill the list; a click on the second row focuses and highlights it
    ''' (no error from the list's Click handler), and Done marks that task done.</summary>
    <Fact>
    Public Sub AClickedTaskIsFocusedHighlightedAndMarkedDone()
        Dim main = Start()
        main.strModule = "Task"
        main.FillTabPage()
        For Each task In {"Pay the rent", "Call the bank"}
            WhenShown(Of frmTask)(Sub(f)
                                      f.txtTaskTitle.Text = task
                                      f.cmdSave.PerformClick()
                                  End Sub)
            Click(main.btnNewTask)
        Next
        Dim view = main.gvActiveView
        Dim row = Enumerable.Range(0, view.RowCount).First(Function(h) h <> view.FocusedRowHandle)
        Dim title = CStr(view.GetRowCellValue(row, "TASKTITLE"))
        Dim grid = Cells(main)
        Dim r = grid.GetCellDisplayRectangle(0, row, False)
        ClickAt(grid, r.X + 40, r.Y + r.Height \ 2)
        Assert.Equal(row, view.FocusedRowHandle)
        Assert.True(grid.Rows(row).Selected AndAlso grid.CurrentCell.RowIndex = row)
        Using shot As New Drawing.Bitmap(grid.Width, grid.Height) ' the focused row is highlighted behind its white title
            grid.DrawToBitmap(shot, New Drawing.Rectangle(0, 0, grid.Width, grid.Height))
            Assert.Equal(Drawing.SystemColors.Highlight.ToArgb(), shot.GetPixel(r.Right - 3, r.Y + r.Height \ 2).ToArgb())
        End Using
        Click(main.btnMarkDone)
        Assert.Equal("D", CStr(Scalar("select status from tasks where tasktitle = @p0", title)))
        Assert.Equal(1, CInt(Scalar("select count(*) from tasks where status = 'C'")))
        Assert.Empty(Boxes)
    End Sub
#End Region

#Region "Scanning"
    ''' <summary>A scanned page is filed as Scan1 in My Cabinet; then, in the same Scan dialog, ticking Append
    ''' (no error), the File Name "..." button, Scan1 picked in the vault and Scan and Save add the
    ''' new page to Scan1 under its profile.</summary>
    <Fact>
    Public Sub PagesAreAppendedToAScannedFile()
        Dim main = Start()
        Dim pages = Vault.DataFolder & "-scanner"
        Directory.CreateDirectory(pages)
        Using page As New Drawing.Bitmap(200, 300)
            page.Save(Path.Combine(pages, "page1.png"))
        End Using
        Environment.SetEnvironmentVariable("EZTWAIN_SCAN_FOLDER", pages)
        Focus(main, AllNodes(main.trvExplorer.Nodes).First(Function(n) CStr(n.GetValue(0)) = "My Cabinet"))
        Answer = "No"
        WhenShown(Of frmScanner)(Sub(f)
                                     f.cmdScan.PerformClick()
                                     f.txtFlname.Text = "Scan1"
                                     f.cmdSave.PerformClick()
                                     Dim tick = f.chkApndToFile.Controls.OfType(Of CheckBox)().Single()
                                     ClickAt(tick, 5, tick.Height \ 2)
                                     WhenShown(Of frmOpenVault)(Sub(v)
                                                                    For Each name In {"Melranex", "My Cabinet", "Scan1"}
                                                                        v.lvdrfl.Items.Cast(Of ListViewItem)().First(Function(i) i.Text.StartsWith(name)).Selected = True
                                                                        If name <> "Scan1" Then GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(v.lvdrfl, {EventArgs.Empty})
                                                                    Next
                                                                    v.btnOk.PerformClick()
                                                                End Sub)
                                     Dim dots = f.cmdFlName.Controls.OfType(Of FlowLayoutPanel)().Single().Controls.OfType(Of Button)().First()
                                     ClickAt(dots, 5, 5)
                                     WhenShown(Of frmCheckin)(Sub(c)
                                                                  c.chkNewVersion.Checked = True
                                                                  c.btnOk.PerformClick()
                                                              End Sub)
                                     f.cmdScan.PerformClick()
                                     f.cmdSave.PerformClick()
                                     f.cmdClose.PerformClick()
                                 End Sub, Function(f) f.chkNewFile.Checked)
        Click(main.miScanDocs)
        Assert.DoesNotContain(Boxes, Function(b) b.Contains("Exception") OrElse b = Message("A270") OrElse b = Message("A261"))
        Dim id = CStr(Scalar("select fileid from container where filename like 'Scan1.%'"))
        Assert.Equal(1, CInt(Scalar("select count(*) from fileversion where fileid starting with @p0", id)))
    End Sub
#End Region

#Region "Tabs and drop-downs"
    ''' <summary>My Cabinet opened in a second tab; File > Close Tab on the first tab shows the list of the
    ''' tab that takes its place.</summary>
    <Fact>
    Public Sub AfterCloseTabTheRemainingTabShowsItsList()
        Dim main = Start()
        main.tabcMain.SelectedTabPage = main.tabcMain.TabPages(main.tabcMain.TabPages.Count - 1) ' the New Tab header
        Focus(main, AllNodes(main.trvExplorer.Nodes).First(Function(n) CStr(n.GetValue(0)) = "My Cabinet"))
        main.tabcMain.SelectedTabPage = main.tabcMain.TabPages(0)
        Click(main.miCloseTab)
        Assert.Equal("My Cabinet", main.tabcMain.SelectedTabPage.Text.Trim())
        Assert.True(main.tabcMain.SelectedTabPage.Visible)
        Assert.Empty(Boxes)
    End Sub

    ''' <summary>Paste of a local file into My Cabinet opens the Import form; Escape in its open profile list
    ''' closes the list, not the form.</summary>
    <Fact>
    Public Sub EscapeInAnOpenListKeepsTheImportForm()
        Dim main = Start()
        Dim file = Path.Combine(Vault.DataFolder & "-in", "memo.txt")
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        IO.File.WriteAllText(file, "memo")
        Dim stillOpen As Boolean
        WhenShown(Of frmOpenDesk)(Sub(d)
                                      d.strPath = {file}
                                      d.Close()
                                      WhenShown(Of frmAddFileFolder)(Sub(f)
                                                                         Dim list = f.cmbProfile.Controls.OfType(Of ComboBox)().Single()
                                                                         list.Focus()
                                                                         list.DroppedDown = True
                                                                         Press(list, Keys.Escape)
                                                                         stillOpen = f.Visible
                                                                         f.btnOk.PerformClick()
                                                                     End Sub)
                                  End Sub)
        Focus(main, AllNodes(main.trvExplorer.Nodes).First(Function(n) CStr(n.GetValue(0)) = "My Cabinet"))
        Click(main.miImportDoc)
        Assert.True(stillOpen)
        Assert.Equal(1, CInt(Scalar("select count(*) from container where filename = 'memo.txt'")))
        Assert.Empty(Boxes)
    End Sub
#End Region

#Region "Check cells and pages"
    ''' <summary>Properties of My Cabinet, Profile tab: a click on the Default box of a second profile runs
    ''' the form's handler (Apply comes on, the old default goes off) and OK saves it as the default.</summary>
    <Fact>
    Public Sub TickingADefaultProfileOfACabinetSavesIt()
        Dim main = Start()
        Scalar("insert into profile (profileid, profilename) values (900, 'Invoices')")
        Focus(main, AllNodes(main.trvExplorer.Nodes).First(Function(n) CStr(n.GetValue(0)) = "My Cabinet"))
        blnClickOnGrid = False
        Click(main.btnProfile)
        Dim f = Application.OpenForms.OfType(Of frmFolProfile)().Single()
        f.tabctrlPref.SelectedTabPage = f.tabpageProfile
        Application.DoEvents()
        Dim view = f.dgridviewprof
        ClickCell(f.dgridProfile.Controls.OfType(Of DataGridView)().Single(), Enumerable.Range(0, view.RowCount).First(Function(h) CInt(view.GetRowCellValue(h, "ProfileID")) = 900), "Default")
        Assert.True(f.btnApply.Enabled)
        f.btnOk.PerformClick()
        Application.DoEvents()
        Assert.Equal("1", CStr(Scalar("select defaultprofile from folderprofile where folderid = 'FD00000002' and profileid = 900")))
        Assert.Equal("0", CStr(Scalar("select defaultprofile from folderprofile where folderid = 'FD00000002' and profileid = 1")))
        Assert.Empty(Boxes)
    End Sub

    ''' <summary>View > Customize Fields shows the saved choice (all six columns ticked); a click unticks
    ''' Description and OK hides its column and saves the choice.</summary>
    <Fact>
    Public Sub CustomizeFieldsShowsTheColumnsAndAClickHidesOne()
        Dim main = Start()
        Dim shown As Boolean() = Nothing
        WhenShown(Of frmColumnChooser)(Sub(f)
                                           Dim list = f.ClboxColumn.Controls.OfType(Of CheckedListBox)().Single()
                                           shown = Enumerable.Range(0, list.Items.Count).Select(Function(i) list.GetItemChecked(i)).ToArray()
                                           Dim r = list.GetItemRectangle(0)
                                           ClickAt(list, r.X + 30, r.Y + r.Height \ 2)
                                           f.btnOk.PerformClick()
                                       End Sub)
        Click(main.miCustomField)
        Assert.Equal(Enumerable.Repeat(True, 6), shown)
        Assert.Equal(-1, main.gvActiveView.Columns("Description").VisibleIndex)
        Assert.Equal("0", CStr(Scalar("select description from selcolumn")))
        Assert.Equal("1", CStr(Scalar("select size1 from selcolumn")))
        Assert.Empty(Boxes)
    End Sub

    ''' <summary>A click on the middle of the Options tree's node of that page.</summary>
    Private Shared Sub ClickPage(f As frmPref, caption As String)
        Dim tree = f.trvOption.Controls.OfType(Of TreeView)().Single()
        Dim r = tree.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = caption).Bounds
        ClickAt(tree, r.X + r.Width \ 2, r.Y + r.Height \ 2)
    End Sub

    ''' <summary>Tools > Options: one click on a page's node in the tree shows that page.</summary>
    <Fact>
    Public Sub OneClickOnAnOptionsPageShowsIt()
        Dim main = Start()
        Dim title As String = Nothing
        WhenShown(Of frmPref)(Sub(f)
                                  ClickPage(f, "Profiles")
                                  title = f.lbltitle.Text
                                  f.Close()
                              End Sub)
        Click(main.miPreferences)
        Assert.Equal("Profiles", title)
        Assert.Empty(Boxes)
    End Sub
#End Region

#Region "Typed values"
    ''' <summary>Characters typed, each handed as the message loop hands it on to the control in f that has
    ''' the keyboard focus (none takes them when none has it): to the form's mnemonics first, unless the
    ''' control takes it as its input.</summary>
    Private Shared Sub TypeText(f As Form, text As String)
        Dim all As Func(Of Control, IEnumerable(Of Control)) = Nothing
        all = Function(c) c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(all(x)))
        Dim target = all(f).LastOrDefault(Function(c) c.Focused)
        For Each ch In If(target Is Nothing, "", text)
            Dim m = System.Windows.Forms.Message.Create(target.Handle, &H102, New IntPtr(AscW(ch)), IntPtr.Zero)
            If target.PreProcessControlMessage(m) = PreProcessControlState.MessageProcessed Then Continue For
            Deliver(target, m)
        Next
        Application.DoEvents()
    End Sub

    ''' <summary>Tools > Options, Others: a click in the days box of filing done tasks, 5 typed and Enter (OK) save 5,
    ''' and the page shows 5 when Options opens again.</summary>
    <Fact>
    Public Sub DaysTypedIntoTheSpinBoxAreSaved()
        Dim main = Start()
        Dim shown As String = Nothing
        For Each time In {1, 2}
            WhenShown(Of frmPref)(Sub(f)
                                      ClickPage(f, "Others")
                                      Dim box = f.spinMark.InnerControl.Controls.OfType(Of TextBox)().Single()
                                      shown = box.Text
                                      If time = 2 Then f.Close() : Return
                                      ClickAt(box, box.Width - 5, 5)
                                      TypeText(f, "5")
                                      Press(box, Keys.Enter)
                                  End Sub)
            Click(main.miPreferences)
        Next
        Assert.Equal("5", getXml("filetaskduration"))
        Assert.Equal("5", shown)
        Assert.Empty(Boxes)
    End Sub

    ''' <summary>Tools > Query Audit Trail, Purge: a date typed in the empty purge date, Tab and Purge; then a
    ''' click on that date, a later one typed, Tab and Purge purge the events older than the later date; then
    ''' the date emptied (a click, Backspace, Tab) and Purge ask for a date.</summary>
    <Fact>
    Public Sub ADateTypedAfterAPurgeIsTheNextPurgeDate()
        Dim main = Start()
        Scalar("insert into auditevent (fileid, eventtime, event) values ('FL00000009', '2020-06-01', 0)")
        WhenShown(Of frmEventViewer)(Sub(f)
                                         f.chkPurge.Checked = True
                                         Dim picker = f.dtpPurgeDate.InnerControl
                                         For Each typed In {New Date(2020, 1, 1).ToShortDateString(), New Date(2021, 1, 1).ToShortDateString(), vbBack}
                                             ClickAt(picker, 10, picker.Height \ 2)
                                             TypeText(f, typed)
                                             Press(picker, Keys.Tab)
                                             ClickAt(f.cmdPurge, 5, 5)
                                         Next
                                         f.Close()
                                     End Sub)
        Click(main.miAuditTrail)
        Assert.Equal(0, CInt(Scalar("select count(*) from auditevent where fileid = 'FL00000009'")))
        Assert.Equal(2, Boxes.Where(Function(b) b.StartsWith("Audit log events older than")).Count())
        Assert.Equal("Enter purge date to performe requested operation", Boxes.Last())
    End Sub

    ''' <summary>New task: "s" typed in the due-date box is the box's, not the Save button's mnemonic: the
    ''' task is not saved.</summary>
    <Fact>
    Public Sub ALetterTypedInADateBoxPressesNoButton()
        Dim main = Start()
        main.strModule = "Task"
        main.FillTabPage()
        Dim open As Boolean
        WhenShown(Of frmTask)(Sub(f)
                                  f.txtTaskTitle.Text = "Water the plants"
                                  ClickAt(f.dtpDueDate.InnerControl, 10, 5)
                                  TypeText(f, "s")
                                  open = Not f.IsDisposed AndAlso f.Visible
                                  f.Close()
                              End Sub)
        main.btnNewTask.PerformClick()
        Assert.True(open)
        Assert.Empty(dtPersonalTask.Select("TASKTITLE = 'Water the plants'"))
    End Sub

    ''' <summary>A task saved with no due date, opened again: F4 drops its calendar down on the current month,
    ''' and the 22nd picked there is saved as the due date at midnight.</summary>
    <Fact>
    Public Sub ADayPickedForATaskWithNoDueDateIsSavedAtMidnight()
        Dim main = Start()
        main.strModule = "Task"
        main.FillTabPage()
        WhenShown(Of frmTask)(Sub(f)
                                  f.txtTaskTitle.Text = "Water the plants"
                                  f.dtpDueDate.EditValue = Nothing
                                  f.cmdSave.PerformClick()
                              End Sub)
        main.btnNewTask.PerformClick()
        Dim shown As Date
        WhenShown(Of frmTask)(Sub(f)
                                  Dim picker = f.dtpDueDate.InnerControl
                                  Press(picker, Keys.F4)
                                  Dim calendar = CType(GetType(DateTimePicker).GetField("month_calendar", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(picker), MonthCalendar)
                                  shown = calendar.SelectionStart
                                  calendar.SetDate(New Date(Today.Year, Today.Month, 22))
                                  f.cmdSave.PerformClick()
                              End Sub)
        Click(main.btnEditTask)
        Assert.Equal(Today.ToString("yyyy-MM"), shown.ToString("yyyy-MM"))
        Assert.Equal(New Date(Today.Year, Today.Month, 22), CDate(dtPersonalTask.Select("TASKTITLE = 'Water the plants'").Single()("DUEDATE")))
    End Sub
#End Region

#Region "Tasks tree and search messages"
    ''' <summary>Tasks: the first click on Filed Tasks in the tree lists the filed tasks.</summary>
    <Fact>
    Public Sub TheFirstClickOnFiledTasksListsThem()
        Dim main = Start()
        Click(main.btnTask)
        ClickNode(main.trvTask, main.trvTask.Nodes(1))
        Assert.Equal("Filed Tasks", main.gvActiveView.GroupPanelText)
        Assert.Empty(Boxes)
    End Sub

    ''' <summary>Search with a saved search focused, Explorer, then Search again: the Search tree lists the
    ''' built-in searches and the saved one, with no error.</summary>
    <Fact>
    Public Sub TheSearchTreeIsListedAgainAfterASavedSearchWasFocused()
        Dim main = Start()
        Scalar("insert into savesearch (ssno, ssname) values (1, 'Invoices')")
        main.setModuleContext("Search")
        main.trvSearch.FocusedNode = main.trvSearch.Nodes(0).Nodes.Cast(Of TreeListNode)().Single(Function(n) CStr(n.GetValue(0)) = "Invoices")
        main.setModuleContext("Explorer")
        main.setModuleContext("Search")
        Assert.Equal(7, main.trvSearch.Nodes(0).Nodes.Count)
        Assert.Empty(Boxes)
    End Sub

    ''' <summary>Search for a name with brackets: the search's thread tells they can't be searched for, in a
    ''' message on the main window's thread, answered there; the main window takes input again.</summary>
    <Fact>
    Public Sub ASearchThreadsMessageShowsOnTheMainWindowsThread()
        Dim main = Vault.Start()
        Dim onMainThread As Boolean?
        WhenShown(Of Form)(Sub(box)
                               onMainThread = Not box.InvokeRequired
                               box.AcceptButton.PerformClick()
                           End Sub, Function(x) x.GetType().Name = "MessageBoxForm")
        RunSearch(main, Sub(f)
                            f.tbxSearchText.Text = "(memo)"
                            f.cbkFileName.Checked = True
                        End Sub)
        Assert.True(onMainThread)
        Assert.True(main.Enabled)
    End Sub
#End Region
End Class
