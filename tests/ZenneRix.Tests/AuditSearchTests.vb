Imports System.Reflection
Imports System.Windows.Forms
Imports FirebirdSql.Data.Firebird
Imports ZenneRix
Imports ZenneRix.MainModule
Imports DevExpress.XtraTreeList.Nodes

''' <summary>
''' The audit trail of an audited file and its event viewer; the searches other than the full-text
''' one (name, date, profile), the search-result tab and saved searches, each driven as the user does.
''' </summary>
Public Class AuditSearchTests
    Inherits VaultTest
    ''' <summary>
    ''' Takes the one root node whose Tag is "DV" and returns its first child, the node the tests
    ''' treat as My Cabinet. Single throws when no root carries that tag, or more than one does, and
    ''' Nodes(0) throws when that root has no children.
    ''' </summary>
    Private Shared Function Cabinet(main As frmMain) As TreeListNode
        Return main.trvExplorer.Nodes.Cast(Of TreeListNode)().Single(Function(n) CStr(n.Tag) = "DV").Nodes(0)
    End Function

    ''' <summary>Imports a new text file into My Cabinet through File > Import Docs; returns its id.</summary>
    Private Shared Function AddFile(main As frmMain, name As String, text As String, Optional fill As Action(Of frmAddFileFolder) = Nothing) As String
        ' The source file lies beside the vault's data folder, not inside it: for a data folder
        ' /tmp/v1 and the name note.txt, the file goes to /tmp/v1-in/note.txt.
        Dim src = Path.Combine(Vault.DataFolder & "-in", name)
        ' CreateDirectory does nothing when the folder already exists, so repeated imports in one
        ' test share it.
        Directory.CreateDirectory(Path.GetDirectoryName(src))
        File.WriteAllText(src, text)
        ' The import files into the node focused in the tree, so the cabinet is focused before the
        ' menu is clicked.
        Focus(main, Cabinet(main))
        ' Both handlers are registered before the menu click below, since that click is what opens
        ' the dialogs. Setting strPath and closing picks the file in the Import Docs dialog, and
        ' the nested handler waits for the form that follows it.
        WhenShown(Of frmOpenDesk)(Sub(d)
                                      d.strPath = {src.Replace("/", "\")}
                                      d.Close()
                                      WhenShown(Of frmAddFileFolder)(Sub(f)
                                                                         ' With fill Nothing the null-conditional call does
                                                                         ' nothing, and the form's own defaults are filed.
                                                                         fill?.Invoke(f)
                                                                         ' OK comes after fill, so whatever fill typed
                                                                         ' (profile, property values, version note) is part
                                                                         ' of what gets filed.
                                                                         f.btnOk.PerformClick()
                                                                     End Sub)
                                  End Sub)
        main.miImportDoc.PerformClick()
        Application.DoEvents()
        ' The id is looked up by file name alone, so the names imported within one test are kept
        ' distinct.
        Return CStr(Scalar("select fileid from container where filename=@p0", name))
    End Function

    ''' <summary>A left-button double click on the row's first visible cell of the active grid.</summary>
    Private Shared Sub DoubleClickRow(main As frmMain, row As Integer)
        ' The active view's grid control is expected to hold a DataGridView as its first child;
        ' DirectCast throws otherwise.
        Dim grid = DirectCast(main.gvActiveView.GridControl.Controls(0), DataGridView)
        ' The first visible column gives a cell to aim at; the point five pixels in from its
        ' top-left corner lies inside that cell.
        Dim cell = grid.GetCellDisplayRectangle(grid.Columns.Cast(Of DataGridViewColumn)().First(Function(c) c.Visible).Index, row, False)
        Dim e As New MouseEventArgs(MouseButtons.Left, 2, cell.X + 5, cell.Y + 5, 0)
        ' The protected mouse handlers are reached through reflection, called in press, release,
        ' double-click order, each with a click count of 2, so the grid's own handlers run as for
        ' a user.
        For Each m In {"OnMouseDown", "OnMouseUp", "OnMouseDoubleClick"}
            GetType(DataGridView).GetMethod(m, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(grid, {e})
        Next
        Application.DoEvents()
    End Sub

#Region "Audit trail"
    <Fact>
    Public Sub AuditedFileEventsAreRecordedAndListedInTheEventViewer()
        AnswerMessageBoxes()
        Dim main = Vault.Start()
        Show_Error = True
        Dim id = AddFile(main, "note.txt", "audit me")
        ' My Cabinet audits its files: the new file takes the folder's settings.
        Assert.Equal("1", CStr(Scalar("select aadd from audittrail where fileid=@p0", id)))

        Focus(main, Cabinet(main))
        ' SelectRow returns the row index that the double click then opens; opening the file is
        ' what the trail records as a view.
        DoubleClickRow(main, SelectRow(main, "note.txt"))
        SelectRow(main, "note.txt")
        main.miRename.PerformClick()
        ' Writing the new name into the focused row's Name cell does what typing into the editor
        ' opened by Rename would do.
        main.gvActiveView.SetRowCellValue(main.gvActiveView.FocusedRowHandle, "Name", "final.txt")
        Application.DoEvents()
        Focus(main, Cabinet(main))
        SelectRow(main, "final.txt")
        ' The confirmation form gets its Yes answer registered before the delete click that shows
        ' it.
        Vault.ClickWhenShown(Of frmTemp)(Function(f) f.btnYes)
        main.miDeletefile.PerformClick()
        ' Created, Moved to Recycle Bin, Renamed, Viewed.
        Dim logged As New DataTable
        ' The events are ordered by code, so the comparison does not depend on the order the rows
        ' were written in.
        Call New FbDataAdapter("select event from auditevent where fileid='" & id & "' order by event", fbcon).Fill(logged)
        ' The codes come back ascending, so the expected array is in numeric order, not in the
        ' order the actions were taken.
        Assert.Equal({0, 7, 10, 15}, logged.Rows.Cast(Of DataRow)().Select(Function(r) CInt(r(0))))

        ' Stays Nothing if the viewer never opens, and the assertion below then fails.
        Dim shown As String() = Nothing
        WhenShown(Of frmEventViewer)(Sub(f)
                                         ' The trail grid is filled by Show Trail, so it is read
                                         ' only after that click and before OK closes the form.
                                         f.btnShowTrail.PerformClick()
                                         Dim v = f.gvAuditEvents
                                         shown = Enumerable.Range(0, v.RowCount).Select(Function(i) CStr(v.GetRowCellValue(i, "filename")) & ": " & CStr(v.GetRowCellValue(i, "Event"))).ToArray()
                                         f.btnOk.PerformClick()
                                     End Sub)
        main.miAuditTrail.PerformClick()
        ' Every row names final.txt, including the creation and the view that happened while the
        ' file was note.txt, so the viewer lists events under the file's current name. TrimEnd
        ' drops trailing blanks, and sorting removes the viewer's own row order.
        Assert.Equal({"final.txt: Created", "final.txt: Moved to Recycle Bin", "final.txt: Renamed", "final.txt: Viewed"}, shown.Select(Function(s) s.TrimEnd()).OrderBy(Function(s) s))
        Vault.Stop()
    End Sub
#End Region

#Region "Searches"
    ''' <summary>Opens the search dialog, lets set fill it, presses Find and waits for the result tab.</summary>
    Private Shared Function Search(main As frmMain, [set] As Action(Of frmSearch)) As String()
        RunSearch(main, [set])
        Application.DoEvents()
        Return ResultNames(main)
    End Function

    ''' <summary>The names the search-result grid shows.</summary>
    Private Shared Function ResultNames(main As frmMain) As String()
        Dim v = main.gvActiveView
        ' Names are sorted, so callers compare against alphabetically ordered arrays whatever
        ' order the grid shows.
        Return Enumerable.Range(0, v.RowCount).Select(Function(i) CStr(v.GetRowCellValue(i, "Name"))).OrderBy(Function(s) s).ToArray()
    End Function

    <Fact>
    Public Sub NameSearchListsMatchingFilesInTheResultTab()
        AnswerMessageBoxes()
        Dim main = Vault.Start()
        Show_Error = True
        AddFile(main, "invoice-march.txt", "a")
        AddFile(main, "letter.txt", "b")
        Dim found = Search(main, Sub(f)
                                     f.tbxSearchText.Text = "invoice"
                                     f.cbkFileName.Checked = True
                                 End Sub)
        Assert.Equal({"invoice-march.txt"}, found)
        ' Opening the result (double click) logs a view of the audited file.
        Dim id = CStr(Scalar("select fileid from container where filename='invoice-march.txt'"))
        DoubleClickRow(main, 0)
        Assert.Equal(1, CInt(Scalar("select count(*) from auditevent where fileid=@p0 and event=15", id)))
        ' A check-out from this tab after a newer search in a new tab keeps this tab's own results.
        Dim first = main.tabcMain.SelectedTabPage
        ' Selecting the page tagged "<New Tab>" makes the next search open its results in a tab of
        ' its own, leaving the first tab's results in place.
        main.tabcMain.SelectedTabPage = main.tabcMain.TabPages.Cast(Of DevExpress.XtraTab.XtraTabPage)().First(Function(p) CStr(p.Tag) = "<New Tab>")
        Application.DoEvents()
        Assert.Equal({"letter.txt"}, Search(main, Sub(f)
                                                      f.tbxSearchText.Text = "letter"
                                                      f.cbkFileName.Checked = True
                                                  End Sub))
        ' Going back makes the first tab's view the active one, so the check-out and the Delete
        ' key below act on that tab's grid.
        main.tabcMain.SelectedTabPage = first
        Application.DoEvents()
        ' The check-out folder is set in the settings and then created, so the check-out has a
        ' folder to write its copy to.
        editXml("CheckoutPath", Vault.DataFolder & "-out")
        Directory.CreateDirectory(Vault.DataFolder & "-out")
        SelectRow(main, "invoice-march.txt")
        Click(main.miCheckout_Search)
        Assert.Equal("1", CStr(Scalar("select checkoutflg from container where fileid=@p0", id)))
        ' After the check-out the tab still lists its own hit, not the letter.txt found in the
        ' other tab.
        Assert.Equal({"invoice-march.txt"}, ResultNames(main))
        ' The Delete key in this older tab deletes its file too.
        Dim older = main.gvActiveView
        ' RaiseKey is not public, so the Delete key reaches the view's key handler through
        ' reflection.
        older.GetType().GetMethod("RaiseKey", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(older, {New KeyEventArgs(Keys.Delete)})
        Assert.Equal(0, CInt(Scalar("select count(*) from container where fileid=@p0", id)))
        Vault.Stop()
    End Sub

    <Fact>
    Public Sub DateSearchListsFilesCreatedToday()
        AnswerMessageBoxes()
        Dim main = Vault.Start()
        Show_Error = True
        AddFile(main, "today.txt", "a")
        ' All four text criteria are cleared and only the date criterion is set, with no search
        ' text, so the dialog's default date range alone decides the hits.
        Dim found = Search(main, Sub(f)
                                     f.cbkFileName.Checked = False
                                     f.cbkDescription.Checked = False
                                     f.cbkContent.Checked = False
                                     f.cbkVersionNote.Checked = False
                                     f.cbkDate.Checked = True
                                 End Sub)
        Assert.Equal({"today.txt"}, found)
        Vault.Stop()
    End Sub

    ''' <summary>All words in version notes: the words are found anywhere in an older version's note.</summary>
    <Fact>
    Public Sub VersionNoteSearchFindsAllWordsInAnOlderVersionsNote()
        AnswerMessageBoxes()
        Dim main = Vault.Start()
        Show_Error = True
        ' The version note is typed into the import form before OK, so it belongs to the file's
        ' first version.
        Dim id = AddFile(main, "plan.txt", "first", Sub(f) f.txtVersionnote.Text = "draft for the client")
        editXml("CheckoutPath", Vault.DataFolder & "-out")
        Directory.CreateDirectory(Vault.DataFolder & "-out")
        Focus(main, Cabinet(main))
        SelectRow(main, "plan.txt")
        main.miCheckOutFile.PerformClick()
        SelectRow(main, "plan.txt")
        ' Checking in with New version ticked leaves the first version, and its note, as an older
        ' version of the file.
        WhenShown(Of frmCheckin)(Sub(f)
                                     f.chkNewVersion.Checked = True
                                     f.btnOk.PerformClick()
                                 End Sub)
        main.miCheckInFile.PerformClick()
        RunSearch(main, Sub(f)
                            ' The words come in a different order than in "draft for the client",
                            ' so a hit needs each word matched on its own rather than as a phrase.
                            f.tbxSearchText.Text = "client draft"
                            f.cbkVersionNote.Checked = True
                            f.rbtnOpt.SelectedIndex = 1
                            f.rbtnVersion.SelectedIndex = 1
                        End Sub)
        ' RunSearch is used instead of Search because the raw table is read here. Column 9 is
        ' expected to hold the file id followed by "00001".
        Assert.Contains(id & "00001", main.dtSearch.Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(9))))
        Vault.Stop()
    End Sub

    ''' <summary>Picks the combo's item shown as name, as the user does.</summary>
    Private Shared Sub Pick(combo As DevExpress.XtraEditors.ComboBoxEdit, name As String)
        ' Items are matched by their display text; First throws when no item shows that name.
        combo.SelectedItem = combo.Properties.Items.Cast(Of Object)().First(Function(i) i.ToString() = name)
    End Sub

    <Fact>
    Public Sub ProfileSearchFindsFilesByAPropertyValue()
        AnswerMessageBoxes()
        Dim main = Vault.Start()
        Show_Error = True
        ' A Text property "Client" in a profile "Invoices" given to My Cabinet (as OrganiseJobsTests makes them).
        Dim prop As New frmAddProperties
        prop.Show()
        prop.txtProperty.Text = "Client"
        prop.cmbData.Text = "Text"
        prop.btnSave.PerformClick()
        Dim prof As New frmAddProfile
        prof.Show()
        prof.txtProfile.Text = "Invoices"
        ' Clearing the selection first leaves Client as the only selected row, so Add moves just
        ' that property into the profile.
        prof.dgridViewProp.ClearSelection()
        prof.dgridViewProp.SelectRow(Enumerable.Range(0, prof.dgridViewProp.RowCount).First(Function(h) CStr(prof.dgridViewProp.GetRowCellValue(h, "PROPERTYNAME")) = "Client"))
        prof.btnAdd.PerformClick()
        prof.btnSave.PerformClick()
        Dim cab = Cabinet(main)
        ' The cabinet node and its values are handed to clsfolproperties; folderexists(1) opens
        ' the frmFolProfile form found on the next line.
        Call New clsfolproperties(CStr(cab.GetValue(1)), CStr(cab.GetValue(0)), CStr(cab.GetValue(0)), Nothing, cab).folderexists(1)
        Dim fol = Application.OpenForms.OfType(Of frmFolProfile)().Single()
        Dim profId = CInt(Scalar("select profileid from profile where profilename = 'Invoices'"))
        ' The profile row is found by the id read from the profile table, not by its position in
        ' the grid.
        fol.dgridviewprof.FocusedRowHandle = Enumerable.Range(0, fol.dgridviewprof.RowCount).First(Function(h) CInt(fol.dgridviewprof.GetRowCellValue(h, "ProfileID")) = profId)
        ' The required-field box is clicked through its non-public RaiseClick, so its click
        ' handler runs as it would for a mouse click.
        fol.chkreqfield.GetType().GetMethod("RaiseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(fol.chkreqfield, {fol.chkreqfield})
        fol.btnOk.PerformClick()
        Application.DoEvents()

        ' The two files carry different Client values, so a search for one of them has a file to
        ' leave out.
        For Each client In {"Acme", "Globex"}
            AddFile(main, client & ".txt", "x", Sub(f)
                                                    Pick(f.cmbProfile, "Invoices")
                                                    f.GridViewProp.SetRowCellValue(0, f.GridViewProp.Columns(2), client)
                                                End Sub)
        Next
        Dim found = Search(main, Sub(f)
                                     f.btnAdvSearch.PerformClick()
                                     Pick(f.cmbProfile, "Invoices")
                                     ' Row 0 is the profile's only property; column 2 holds the
                                     ' value to match and column 4 the comparison, so Globex.txt
                                     ' must drop out.
                                     f.GridViewProp.SetRowCellValue(0, f.GridViewProp.Columns(2), "Acme")
                                     f.GridViewProp.SetRowCellValue(0, f.GridViewProp.Columns(4), "Is")
                                 End Sub)
        Assert.Equal({"Acme.txt"}, found)
        ' Created from a day short of a year ago up to today: the range crosses a new year.
        found = Search(main, Sub(f)
                                 f.btnAdvSearch.PerformClick()
                                 Pick(f.cmbProfile, "Invoices")
                                 f.GridViewProp.SetRowCellValue(0, f.GridViewProp.Columns(2), "Acme")
                                 f.GridViewProp.SetRowCellValue(0, f.GridViewProp.Columns(4), "Is")
                                 ' With the date criterion added, Acme.txt must still be found, so
                                 ' the date and the property conditions apply together.
                                 f.cbkDate.Checked = True
                                 f.dtpFrom.DateTime = Today.AddYears(-1).AddDays(1)
                                 f.dtpThrough.DateTime = Today
                             End Sub)
        Assert.Equal({"Acme.txt"}, found)
        Vault.Stop()
    End Sub

    <Fact>
    Public Sub SavedSearchIsListedAndRunsAgainFromTheTree()
        AnswerMessageBoxes()
        Dim main = Vault.Start()
        Show_Error = True
        AddFile(main, "invoice-march.txt", "a")
        Search(main, Sub(f)
                         f.tbxSearchText.Text = "invoice"
                         f.cbkFileName.Checked = True
                     End Sub)
        Assert.True(main.Enabled) ' the dialog hid itself: the main window takes input again
        ' The handler is registered before the toolbar click that shows the save dialog; OK stores
        ' the search under the typed name.
        WhenShown(Of frmSaveSearch)(Sub(f)
                                        f.tbxSavesearch.Text = "Invoices"
                                        f.btnOK.PerformClick()
                                    End Sub)
        main.btnSS.PerformClick()
        Assert.Equal("invoice", CStr(Scalar("select stext from savesearch where ssname='Invoices'")))
        ' Saved searches sit one level below the search tree's roots; Single fails if the name is
        ' missing or was saved twice.
        Dim saved = main.trvSearch.Nodes.Cast(Of TreeListNode)().SelectMany(Function(n) n.Nodes.Cast(Of TreeListNode)()).Single(Function(n) CStr(n.GetValue(0)) = "Invoices")

        ' The Explorer context is set for the import and Search is set again afterwards, so the
        ' click on the saved node is handled in the search module.
        main.setModuleContext("Explorer")
        ' The second file is added after saving, so only a search that runs again can find it.
        AddFile(main, "invoice-april.txt", "b")
        main.setModuleContext("Search")
        main.trvSearch.FocusedNode = saved
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(main.trvSearch, {EventArgs.Empty})
        ' The search form sits in a private field of frmMain. Its thrResult thread does the
        ' search, and the loop pumps messages until that thread ends, so the results posted to the
        ' grid get through.
        Dim form = DirectCast(GetType(frmMain).GetField("fobjSearch", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(main), frmSearch)
        While form.thrResult.IsAlive
            Application.DoEvents()
        End While
        Application.DoEvents()
        ' Both files are listed, so the saved criteria were run against the current data.
        Assert.Equal({"invoice-april.txt", "invoice-march.txt"}, ResultNames(main))
        Assert.True(main.Enabled)
        Vault.Stop()
    End Sub

    <Fact>
    Public Sub SaveSearchThatCannotBeStoredEndsInsteadOfRetryingForEver()
        AnswerMessageBoxes()
        Dim main = Vault.Start()
        Show_Error = True
        Search(main, Sub(f) f.cbkDate.Checked = True)
        WhenShown(Of frmSaveSearch)(Sub(f)
                                        f.tbxSavesearch.SelectedText = New String("s"c, 120) ' pasted: longer than SSNAME holds
                                        f.btnOK.PerformClick()
                                        ' If OK did not close the dialog, Close ends it so the
                                        ' handler returns and the test goes on.
                                        If f.Visible Then f.Close()
                                    End Sub)
        main.btnSS.PerformClick()
        Assert.Equal(0, CInt(Scalar("select count(*) from savesearch")))
        Vault.Stop()
    End Sub
#End Region
End Class
