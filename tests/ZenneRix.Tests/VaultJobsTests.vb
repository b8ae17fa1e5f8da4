Imports System.Reflection
Imports System.Windows.Forms
Imports ZenneRix
Imports ZenneRix.MainModule
Imports DevExpress.XtraTreeList.Nodes
Imports FirebirdSql.Data.Firebird

''' <summary>
''' The core vault jobs, each driven as the user does it from the started program: cabinets and
''' folders, rename, copy/cut/paste, import, printing a cabinet's list, check-out/check-in with
''' versions, the recycle bin and the audit trail. Outcomes are read back from the database and
''' the data folder.
''' </summary>
Public Class VaultJobsTests
    Inherits AnsweredJobsTest
    ''' <summary>The vault tree node shown as name, its cabinets and folders expanded as the user does to find it.</summary>
    Friend Shared Function Node(main As frmMain, name As String) As TreeListNode
        ' Takes a snapshot with ToList before expanding, because expanding can add nodes to the
        ' collection being walked. Only nodes whose root node is tagged "DV" are expanded, so
        ' other roots in the tree stay as they are.
        For Each n In AllNodes(main.trvExplorer.Nodes).Where(Function(x) CStr(x.RootNode.Tag) = "DV").ToList()
            n.Expanded = True
        Next
        ' Walks the tree again so nodes that the expansion loaded are found too. First takes the
        ' earliest match in depth-first order when names repeat, and throws when no shown node has
        ' the name.
        Return AllNodes(main.trvExplorer.Nodes).First(Function(n) CStr(n.GetValue(0)) = name)
    End Function

    ''' <summary>
    ''' Returns the folderid of the first folderstructure row with that name. When the name is
    ''' refused, it returns the id of the folder that already has that name, or Nothing if there is
    ''' none.
    ''' </summary>
    Friend Shared Function NewCabinetOrFolder(main As frmMain, parent As TreeListNode, name As String) As String
        Focus(main, parent)
        ' Registered before the click because frmCanbinet_Folder is modal. The 100 ms timer fires
        ' inside its modal loop, so it fills the name and saves while the dialog is still open.
        WhenShown(Of frmCanbinet_Folder)(Sub(f)
                                             f.txtName.Text = name
                                             f.btnSave.PerformClick()
                                             ' The dialog is still visible when the save did not
                                             ' go through, for example after a duplicate name,
                                             ' which AnswerMessageBoxes answers. Cancel closes it
                                             ' so that Click returns.
                                             If f.Visible Then f.btnCancel.PerformClick()
                                         End Sub)
        ' btnNew acts on the node that Focus selected, so a cabinet's parent gets a cabinet and a
        ' cabinet gets a folder.
        Click(main.btnNew)
        Return CStr(Scalar("select folderid from folderstructure where foldername=@p0", name))
    End Function

    ''' <summary>Imports the file into the folder node through File > Import Docs, the file picked in
    ''' frmOpenDesk (its result set, the dialog closed); returns the new container row's id.</summary>
    Friend Shared Function AddFile(main As frmMain, folder As TreeListNode, file As String) As String
        ' The folder is focused first so the import lands in it.
        Focus(main, folder)
        WhenShown(Of frmOpenDesk)(Sub(d)
                                      ' Sets the picker's result directly and closes it. Its
                                      ' caller reads strPath as the chosen files.
                                      d.strPath = {file}
                                      d.Close()
                                      ' Registered only once the picker is handled, so that the
                                      ' confirmation dialog that follows is answered with OK.
                                      WhenShown(Of frmAddFileFolder)(Sub(f) f.btnOk.PerformClick())
                                  End Sub)
        Click(main.miImportDoc)
        ' Looks the row up by the text after the last backslash. TextFile returns backslash paths
        ' so that this split finds the file name.
        Return CStr(Scalar("select fileid from container where filename=@p0", file.Substring(file.LastIndexOf("\") + 1)))
    End Function

    Friend Shared Function TextFile(name As String, text As String) As String
        ' The files are written next to the data folder, in a "-in" sibling, not inside the vault.
        ' The name may hold subfolders, such as "Letters/2024/a.txt", so their directories are
        ' created first.
        Dim f = Path.Combine(Vault.DataFolder & "-in", name)
        Directory.CreateDirectory(Path.GetDirectoryName(f))
        File.WriteAllText(f, text)
        ' Forward slashes become backslashes. For example, "…-in/Letters/b.txt" becomes
        ' "…-in\Letters\b.txt", and AddFile then finds "b.txt".
        Return f.Replace("/", "\")
    End Function

    Private Shared Function Count(sql As String, ParamArray values() As Object) As Integer
        ' count(*) comes back as a number, so CInt turns it into the Integer that the assertions
        ' compare.
        Return CInt(Scalar(sql, values))
    End Function

    <Fact>
    Public Sub NewCabinetAndFolder()
        Dim main = Start()
        ' Focusing My Cabinet's parent makes the new entry a sibling cabinet, which gets a drawer
        ' row as well as a folderstructure row.
        Dim cab = NewCabinetOrFolder(main, Node(main, "My Cabinet").ParentNode, "Letters")
        Assert.Equal(1, Count("select count(*) from drawer where drawername='Letters' and folderid=@p0", cab))
        Dim fold = NewCabinetOrFolder(main, Node(main, "Letters"), "2024")
        ' folderheader holds the parent's folderid, so the new folder points at the cabinet it was
        ' made in.
        Assert.Equal(cab, CStr(Scalar("select folderheader from folderstructure where folderid=@p0", fold)))
        Assert.Contains("2024", Node(main, "Letters").Nodes.Cast(Of TreeListNode).Select(Function(n) CStr(n.GetValue(0))))
        ' A second folder of the same name under the same parent is refused.
        NewCabinetOrFolder(main, Node(main, "Letters"), "2024")
        ' Only the first "2024" is stored; the refusal's message box is answered and the dialog
        ' cancelled.
        Assert.Equal(1, Count("select count(*) from folderstructure where foldername='2024'"))
        ' A name that "2024" only matches as a LIKE pattern ("_" is any character) is no duplicate.
        NewCabinetOrFolder(main, Node(main, "Letters"), "20_4")
        Assert.Equal(1, Count("select count(*) from folderstructure where foldername='20_4'"))
        Vault.Stop()
    End Sub

    <Fact>
    Public Sub ImportAFile()
        Dim main = Start()
        Dim id = AddFile(main, Node(main, "My Cabinet"), TextFile("note.txt", "hello vault"))
        ' The folder id that My Cabinet has in a fresh vault, as the assertion requires.
        Assert.Equal("FD00000002", CStr(Scalar("select folderid from container where fileid=@p0", id)))
        ' The stored copy is named by its fileid plus the original extension, in Docs under the
        ' folder's id.
        Assert.Equal("hello vault", File.ReadAllText(Path.Combine(strMainPath, "FD00000002", id & ".txt")))
        Vault.Stop()
    End Sub

    <Fact>
    Public Sub ImportAFolderKeepsItsSubfolders()
        Dim main = Start()
        ' Builds a tree with a subfolder: "Letters" holds b.txt and a "2024" folder that holds
        ' a.txt.
        TextFile("Letters/2024/a.txt", "first")
        TextFile("Letters/b.txt", "second")
        Focus(main, Node(main, "My Cabinet"))
        WhenShown(Of frmOpenDesk)(Sub(d)
                                      d.strPath = {Path.Combine(Vault.DataFolder & "-in", "Letters")}
                                      d.Close()
                                      WhenShown(Of frmAddFileFolder)(Sub(f)
                                                                         f.btnOk.PerformClick()
                                                                         If f.Visible Then f.Close() ' nothing listed to import
                                                                     End Sub)
                                  End Sub)
        Click(main.miImportDoc)
        Dim letters = CStr(Scalar("select folderid from folderstructure where foldername='Letters'"))
        ' The year folder must hang under the imported Letters folder, not directly under the
        ' cabinet.
        Dim year = CStr(Scalar("select folderid from folderstructure where foldername='2024' and folderheader=@p0", letters))
        Assert.Equal(letters, CStr(Scalar("select folderid from container where filename='b.txt'")))
        Assert.Equal(year, CStr(Scalar("select folderid from container where filename='a.txt'")))
        Vault.Stop()
    End Sub

    <Fact>
    Public Sub PrintACabinetListShowsItsFilesInThePreview()
        Dim main = Start()
        For Each name In {"a.txt", "b.txt", "c.txt"}
            AddFile(main, Node(main, "My Cabinet"), TextFile(name, name))
        Next
        Focus(main, Node(main, "My Cabinet"))
        Click(main.btnReports)
        ' Single requires exactly one preview window, which the Reports button opened.
        Dim preview = Application.OpenForms.OfType(Of DevExpress.XtraPrinting.PrintPreviewFormEx)().Single()
        ' The preview's first child control's text is split into rows at line feeds and into cells
        ' at tabs, so column 1 of each row is the file name.
        Dim lines = preview.PrintControl.Controls(0).Text.Split(ChrW(10)).Select(Function(l) l.Split(ChrW(9))).ToArray()
        preview.Close()
        ' The icon column's caption is empty; the parent folder's row ".." comes first, as the grid shows it.
        Assert.Equal({"", "Name", "Description", "Ver", "Size", "Created", "Modified", "Accessed"}, lines(0))
        Assert.Equal({"..", "a.txt", "b.txt", "c.txt"}, lines.Skip(1).Select(Function(l) l(1)))
        ' Every row has as many cells as the header row, so no cell is missing or extra.
        Assert.All(lines, Sub(l) Assert.Equal(lines(0).Length, l.Length))
        Vault.Stop()
    End Sub

    <Fact>
    Public Sub RenameAFileInTheGrid()
        Dim main = Start()
        Dim id = AddFile(main, Node(main, "My Cabinet"), TextFile("draft.txt", "x"))
        SelectRow(main, "draft.txt")
        Click(main.miRename)
        ' Sets the cell as the in-place editor would commit it. DoEvents lets the program's change
        ' handling write the new name to container.
        main.gvActiveView.SetRowCellValue(main.gvActiveView.FocusedRowHandle, "Name", "final.txt")
        Application.DoEvents()
        Assert.Equal("final.txt", CStr(Scalar("select filename from container where fileid=@p0", id)))
        Vault.Stop()
    End Sub

    ''' <summary>After an import the keys go to the tree, which the program selects as it lists the cabinet again;
    ''' a click on a file's row gives them to the list: Down moves to the next file.</summary>
    <Fact>
    Public Sub AfterAnImportAClickedRowTakesTheKeys()
        Dim main = Start()
        For Each name In {"a.txt", "b.txt"}
            AddFile(main, Node(main, "My Cabinet"), TextFile(name, name))
        Next
        ' After the second import the program has given focus to the tree. The row clicks below
        ' have to move it.
        Assert.True(main.trvExplorer.Focused, "the keys go nowhere")
        Dim v = main.gvActiveView, grid = v.GridControl.Controls.OfType(Of DataGridView)().Single()
        ' Cell rectangle in column 1 of a.txt's row. The click lands in its centre, in the grid
        ' control's own coordinates.
        Dim r = grid.GetCellDisplayRectangle(1, SelectRow(main, "a.txt"), False)
        ClickAt(grid, r.X + r.Width \ 2, r.Y + r.Height \ 2)
        Assert.True(grid.Focused, "the keys go nowhere")
        ' Press sends the key through PreProcessMessage and WndProc, so the grid's own key
        ' handling moves the focused row.
        Press(grid, Keys.Down)
        Assert.Equal("b.txt", CStr(v.GetFocusedRowCellValue("Name")))
        Vault.Stop()
    End Sub

    <Fact>
    Public Sub CopyAndCutFilesIntoAnotherCabinet()
        Dim main = Start()
        Dim cab = Node(main, "My Cabinet")
        Dim target = NewCabinetOrFolder(main, cab.ParentNode, "Archive")
        Dim copied = AddFile(main, cab, TextFile("report.txt", "numbers"))
        Dim moved = AddFile(main, cab, TextFile("memo.txt", "words"))
        ' Each pair is a menu item and the file it acts on: report.txt is copied first, then
        ' memo.txt is cut.
        For Each op In {Tuple.Create(main.miCopy, "report.txt"), Tuple.Create(main.miCut, "memo.txt")}
            Focus(main, cab)
            SelectRow(main, op.Item2)
            Click(op.Item1)
            Focus(main, Node(main, "Archive"))
            ' SelectRow left blnClickOnGrid set. It is cleared so that Paste follows the click on
            ' the Archive node rather than the earlier grid row.
            blnClickOnGrid = False
            Click(main.miPaste)
        Next
        Assert.Equal(2, Count("select count(*) from container where folderid=@p0", target))
        ' Exactly one of the two original fileids still has a row, because the cut file's original
        ' row no longer exists while the copy's source stays.
        Assert.Equal(1, Count("select count(*) from container where fileid in (@p0, @p1)", copied, moved))
        Assert.Equal({"numbers", "words"}, Directory.GetFiles(Path.Combine(strMainPath, target)).Select(Function(f) File.ReadAllText(f)).OrderBy(Function(t) t))
        ' Only the copied file's content remains in My Cabinet's folder on disk.
        Assert.Equal({"numbers"}, Directory.GetFiles(Path.Combine(strMainPath, "FD00000002")).Select(Function(f) File.ReadAllText(f)))
        Vault.Stop()
    End Sub

    <Fact>
    Public Sub CheckOutAndInMakesANewVersion()
        Dim main = Start()
        Dim cab = Node(main, "My Cabinet")
        Dim id = AddFile(main, cab, TextFile("plan.txt", "first"))
        ' The check-out target is written to DVP.xml and created before checking out, so the
        ' checked-out copy has a place to go.
        editXml("CheckoutPath", Vault.DataFolder & "-out")
        Directory.CreateDirectory(Vault.DataFolder & "-out")
        Focus(main, cab)
        SelectRow(main, "plan.txt")
        Click(main.miCheckOutFile)
        Assert.Equal("1", CStr(Scalar("select checkoutflg from container where fileid=@p0", id)))
        ' Searches subfolders too. Single requires exactly one checked-out copy of plan.txt.
        Dim out = Directory.GetFiles(Vault.DataFolder & "-out", "plan.txt", SearchOption.AllDirectories).Single()
        File.WriteAllText(out, "second")
        SelectRow(main, "plan.txt")
        WhenShown(Of frmCheckin)(Sub(f)
                                     f.chkNewVersion.Checked = True
                                     f.btnOk.PerformClick()
                                 End Sub)
        Click(main.miCheckInFile)
        Assert.Equal("0", CStr(Scalar("select checkoutflg from container where fileid=@p0", id)))
        Dim folder = Path.Combine(strMainPath, CStr(Scalar("select folderid from container where fileid=@p0", id)))
        Assert.Equal("second", File.ReadAllText(Path.Combine(folder, id & ".txt")))
        ' Version rows have fileids that begin with the file's id, so "starting with" counts this
        ' file's versions only.
        Assert.Equal(1, Count("select count(*) from fileversion where fileid starting with @p0", id))
        ' The earlier content is kept under the id with "00001" appended, and the current file
        ' takes the new text.
        Assert.Equal("first", File.ReadAllText(Path.Combine(folder, id & "00001.txt")))
        ' Making the old version current, cancelled at the notes prompt, leaves the files as they were.
        SelectRow(main, "plan.txt")
        WhenShown(Of frmVersionviewer)(Sub(v)
                                           ' Focuses the version row whose FILEID is the file's id
                                           ' followed by "00001", which is the old version.
                                           v.gvVersion.FocusedRowHandle = Enumerable.Range(0, v.gvVersion.RowCount).First(Function(h) CStr(v.gvVersion.GetRowCellValue(h, "FILEID")) = id & "00001")
                                           ' The prompt that btnOk raises is answered with Cancel
                                           ' before it can go on.
                                           WhenShown(Of frmSaveSearch)(Sub(n) n.DialogResult = DialogResult.Cancel)
                                           v.btnOk.PerformClick()
                                           v.Close()
                                       End Sub)
        Click(main.miVersionHistory)
        Assert.Equal({"first", "second"}, Directory.GetFiles(folder, id & "*").Select(Function(f) File.ReadAllText(f)).OrderBy(Function(t) t))
        Assert.Equal("second", File.ReadAllText(Path.Combine(folder, id & ".txt")))
        Vault.Stop()
    End Sub

    <Fact>
    Public Sub DeleteRestoreAndEmptyTheRecycleBin()
        Dim main = Start()
        Dim cab = Node(main, "My Cabinet")
        Dim id = AddFile(main, cab, TextFile("old.txt", "bin me"))
        Focus(main, cab)
        SelectRow(main, "old.txt")
        ' frmTemp asks for confirmation of the delete, and Yes is clicked once it shows.
        Vault.ClickWhenShown(Of frmTemp)(Function(f) f.btnYes)
        Click(main.miDeletefile)
        Assert.Equal(0, Count("select count(*) from container where fileid=@p0", id))
        Assert.Equal(1, Count("select count(*) from recyclebin where file_folderid=@p0", id))
        ' Restore it from the bin, delete it again, then empty the bin.
        WhenShown(Of frmRecyclebin)(Sub(f)
                                        ' Row 0 is the only entry in the bin at this point.
                                        f.gViewRecyclebin.SelectRow(0)
                                        f.btnRestore.PerformClick()
                                        f.btnClose.PerformClick()
                                    End Sub)
        Click(main.miRecycle_Bin)
        Assert.Equal(1, Count("select count(*) from container where fileid=@p0", id))
        ' Restoring takes the entry out of recyclebin as well as bringing back its container row.
        Assert.Equal(0, Count("select count(*) from recyclebin"))
        Dim stored = Path.Combine(strMainPath, "FD00000002", id & ".txt")
        Assert.Equal("bin me", File.ReadAllText(stored))
        Focus(main, cab)
        SelectRow(main, "old.txt")
        Vault.ClickWhenShown(Of frmTemp)(Function(f) f.btnYes)
        Click(main.miDeletefile)
        WhenShown(Of frmRecyclebin)(Sub(f)
                                        f.btnEmptyReBin.PerformClick()
                                        f.btnClose.PerformClick()
                                    End Sub)
        Click(main.miRecycle_Bin)
        Assert.Equal(0, Count("select count(*) from recyclebin"))
        Assert.Equal(0, Count("select count(*) from container where fileid=@p0", id))
        ' Emptying the bin removes the stored file from disk, not only the rows.
        Assert.False(File.Exists(stored))
        Vault.Stop()
    End Sub

    ''' <summary>Two files restored together, a.txt's row (deleted last) first: README, without a dot, is found too.</summary>
    <Fact>
    Public Sub RestoreAFileWithoutExtensionAfterOneWithIt()
        Dim main = Start()
        Dim cab = Node(main, "My Cabinet")
        ' Each file is deleted right after its import, so a.txt is the last one deleted.
        For Each name In {"README", "a.txt"}
            AddFile(main, cab, TextFile(name, name))
            SelectRow(main, name)
            Vault.ClickWhenShown(Of frmTemp)(Function(f) f.btnYes)
            Click(main.miDeletefile)
        Next
        ' Sorted up by the Deleted column, the file deleted on the year's last day comes first.
        Scalar("update recyclebin set deleteddate=@p0 where filefoldername='README'", New Date(2025, 12, 31, 10, 0, 0))
        ' a.txt gets the later Deleted value, so sorting up puts README first even though a.txt
        ' was deleted last.
        Scalar("update recyclebin set deleteddate=@p0 where filefoldername='a.txt'", New Date(2026, 1, 1, 9, 0, 0))
        Dim sorted As String() = Nothing
        WhenShown(Of frmRecyclebin)(Sub(f)
                                        Dim v = f.gViewRecyclebin
                                        ' Sorts the bin's view up by DELETEDDATE before reading
                                        ' the row order, as a click on the column header would.
                                        v.Columns("DELETEDDATE").SortOrder = DevExpress.Data.ColumnSortOrder.Ascending
                                        sorted = Enumerable.Range(0, v.RowCount).Select(Function(h) CStr(v.GetRowCellValue(h, "FILEFOLDERNAME"))).ToArray()
                                        f.btnClose.PerformClick()
                                    End Sub)
        Click(main.miRecycle_Bin)
        Assert.Equal({"README", "a.txt"}, sorted)
        WhenShown(Of frmRecyclebin)(Sub(f)
                                        ' Both rows are selected so one Restore brings back both
                                        ' files together.
                                        f.gViewRecyclebin.SelectAll()
                                        f.btnRestore.PerformClick()
                                        f.btnClose.PerformClick()
                                    End Sub)
        Click(main.miRecycle_Bin)
        Assert.Equal(2, Count("select count(*) from container where filename in ('a.txt', 'README')"))
        Assert.Equal(0, Count("select count(*) from recyclebin"))
        ' No message box during the run showed the text that Message returns for "A93".
        Assert.DoesNotContain(Message("A93"), Boxes)
        Vault.Stop()
    End Sub
End Class
