' Event handlers and helpers of the main form for the saved-search tree, the explorer tree and the
' active grid. A right-click on the search tree shows a trimmed popup and sets blnSearchTreeGrid,
' which the delete handler needs before it removes a saved search. A left-click clears
' blnButtonClick so that a later double-click can rerun the search. Grid selections go to
' copy4mGrid, which exports the rows through clsCheckinCheckout with a progress dialog, or to
' Delete4mGrid, which calls DeletePermanent for each row in a Firebird transaction. Other helpers
' copy folders recursively, sync explorer nodes with the disk and focus a child by caption, and
' each handler shows errors only when Show_Error is set.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars
Imports DevExpress.Utils.Drawing
Imports DevExpress.Utils
Imports DevExpress.XtraGrid
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraBars.Docking
Imports System.Windows.Forms
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports
Imports DevExpress.Data
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraGrid.Views
Imports FirebirdSql.Data
Imports FirebirdSql.Data.Firebird


Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' On a right-click over an ordinary saved-search node, this shows PopupSearch with the open,
    ''' property, burn, send-to, check-in, check-out and undo-checkout items hidden, so only the
    ''' remaining items appear. On a left-click it focuses whatever node lies under the cursor.
    ''' </summary>
    Private Sub trvSearch_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trvSearch.MouseDown
        Dim SearchTreeNodeInfo As TreeListHitInfo
        Dim MousePos As System.Drawing.Point
        Try
            If e.Button = Windows.Forms.MouseButtons.Right Then
                ' Setting blnButtonClick to True makes trvSearch_DoubleClick skip running the
                ' search until a left-click clears it again.
                blnButtonClick = True
                If trvSearch.FocusedNode IsNot Nothing Then
                    ' The seven captions compared here are fixed group entries of the tree.
                    ' Right-clicking one of them shows no popup and leaves blnSearchTreeGrid
                    ' unchanged.
                    If trvSearch.FocusedNode.GetDisplayText(0) <> "Saved Search" And trvSearch.FocusedNode.GetDisplayText(0) <> "Checked Out" And trvSearch.FocusedNode.GetDisplayText(0) <> "Modified within 15 days" _
                        And trvSearch.FocusedNode.GetDisplayText(0) <> "Created Today" And trvSearch.FocusedNode.GetDisplayText(0) <> "Created Yesterday" And trvSearch.FocusedNode.GetDisplayText(0) <> "Created within week" _
                            And trvSearch.FocusedNode.GetDisplayText(0) <> "Modified within week" Then
                        MousePos.X = e.X
                        MousePos.Y = e.Y
                        miOpen_Search.Visibility = BarItemVisibility.Never
                        miProperty_Search.Visibility = BarItemVisibility.Never
                        miBurn_Search.Visibility = BarItemVisibility.Never
                        miSubSendto_Search.Visibility = BarItemVisibility.Never
                        miCheckin_Search.Visibility = BarItemVisibility.Never
                        miCheckout_Search.Visibility = BarItemVisibility.Never
                        miUndoCheckout_Search.Visibility = BarItemVisibility.Never
                        ' Control.MousePosition is in screen coordinates, which is what ShowPopup
                        ' takes.
                        PopupSearch.ShowPopup(Control.MousePosition)
                        ' miDelete_Search_ItemClick reads this flag, and it is set only after the
                        ' popup opens for a deletable node.
                        blnSearchTreeGrid = True
                    End If
                End If
            ElseIf e.Button = Windows.Forms.MouseButtons.Left Then
                ' CalcHitInfo takes client coordinates, and e.X and e.Y are already client
                ' coordinates.
                SearchTreeNodeInfo = trvSearch.CalcHitInfo(New Point(e.X, e.Y))
                blnButtonClick = False
                If SearchTreeNodeInfo.Node IsNot Nothing Then
                    trvSearch.SetFocusedNode(SearchTreeNodeInfo.Node)
                Else
                    ' A click on empty space clears the focused node's Tag, so the Tag check in
                    ' trvSearch_DoubleClick exits without searching.
                    trvSearch.FocusedNode.Tag = Nothing
                End If
            End If
        Catch ex As Exception
            If ZenneRix.MainModule.Show_Error Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the saved search named by the focused node's caption, then removes the node from the
    ''' tree. It acts only when blnSearchTreeGrid was set by the right-click handler, and it resets
    ''' the flag on success, so each delete needs its own right-click.
    ''' </summary>
    Private Sub miDelete_Search_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miDelete_Search.ItemClick
        Dim fbcom As FbCommand
        Try
            If blnSearchTreeGrid Then
                ' The match is on the name alone, so every savesearch row with exactly that
                ' caption is deleted.
                fbcom = New FbCommand("Delete from savesearch where ssname = @SSNAME", fbcon)
                fbcom.Parameters.Add("@SSNAME", trvSearch.FocusedNode.GetDisplayText(0))
                fbcom.ExecuteNonQuery()
                ' The command is disposed here and set to Nothing, so the Finally block does not
                ' dispose it twice. If an exception occurs earlier, Finally disposes it instead.
                fbcom.Dispose()
                fbcom = Nothing
                trvSearch.DeleteNode(trvSearch.FocusedNode)
                trvSearch.Refresh()
                objMain.SetRecyclebinIcon(Nothing)
                ' This line is reached only if the delete and the node removal succeed; after an
                ' exception the flag stays True.
                blnSearchTreeGrid = False
            End If

        Catch ex As Exception
            If ZenneRix.MainModule.Show_Error Then
                MessageBox.Show(ex.ToString())
            End If
        Finally
            If fbcom IsNot Nothing Then fbcom.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Moving focus away from a node during a rename ends edit mode, so the newly focused node
    ''' cannot be edited in place.
    ''' </summary>
    Private Sub trvExplorer_FocusedNodeChanged(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.FocusedNodeChangedEventArgs) Handles trvExplorer.FocusedNodeChanged
        Try
            If blnRenaming Then
                blnRenaming = False
                trvExplorer.OptionsBehavior.Editable = False
            End If
        Catch ex As Exception
            If ZenneRix.MainModule.Show_Error Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Turns inline editing off whenever the explorer tree loses focus, whether or not blnRenaming
    ''' is set.
    ''' </summary>
    Private Sub trvExplorer_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles trvExplorer.LostFocus
        Try
            If trvExplorer.OptionsBehavior.Editable Then
                trvExplorer.OptionsBehavior.Editable = False
            End If
        Catch ex As Exception
            If ZenneRix.MainModule.Show_Error Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs the saved search identified by the focused node's Tag. It is skipped after a
    ''' right-click (blnButtonClick), while blnThread is set, or when the Tag is empty.
    ''' </summary>
    Private Sub trvSearch_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles trvSearch.DoubleClick
        Try
            If trvSearch.FocusedNode Is Nothing Then Exit Sub
            If trvSearch.FocusedNode.Tag = Nothing Then Exit Sub
            If trvSearch.FocusedNode.Tag.ToString <> "" Then
                If blnButtonClick = False And blnThread = False Then
                    btnstopSearch.Enabled = False
                    setModuleContext("Search")
                    ' GetSaveSearchDet has to run before btnResult_Click_1, so that fobjSearch
                    ' holds the saved criteria when it produces results.
                    GetSaveSearchDet(trvSearch.FocusedNode.Tag)
                    fobjSearch.btnResult_Click_1(sender, e)

                    trvSearch.SetFocusedNode(trvSearch.FocusedNode)

                End If
            End If
        Catch ex As Exception
            If ZenneRix.MainModule.Show_Error Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    Private Sub docPnlDet_ClosingPanel(ByVal sender As Object, ByVal e As DevExpress.XtraBars.Docking.DockPanelCancelEventArgs) Handles docPnlDet.ClosingPanel
        Try
            ' Widens pnlMain by the gap between its right edge and the form width, so it fills the
            ' space the detail panel leaves. For example, a form width of 1000 with pnlMain at
            ' left 200 and width 500 gives a gap of 300 and a new width of 800.
            pnlMain.Width = pnlMain.Width + (objMain.Width - (pnlMain.Left + pnlMain.Width))
        Catch ex As Exception
            If ZenneRix.MainModule.Show_Error Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Exports the selected grid rows to destPath in two passes. The first pass copies Path, Name
    ''' and Size from each row with a non-null Path into a local DataTable and works out the
    ''' progress total. The second pass hands each row to PasteFolderFile.
    ''' </summary>
    Public Sub copy4mGrid(ByVal destPath As String)
        Dim dtFile As DataTable = New DataTable()
        Dim drFile As DataRow
        Dim objCheckinCheckout As clsCheckinCheckout
        Dim selFileCount As Integer
        Dim ArSlctRows() As Integer
        Dim Pathname As String
        Dim frmProgressDlg As frmProgress
        Try
            dtFile.Columns.Add("Path")
            dtFile.Columns.Add("Name")
            dtFile.Columns.Add("Size")
            ArSlctRows = gvActiveView.GetSelectedRows()

            frmProgressDlg = New frmProgress(True)

            ' fileCount is a form-level counter. It is reset here so that GetFileCount can add the
            ' files found under each selected folder.
            fileCount = 0

            For i As Short = 0 To ArSlctRows.Length - 1
                If gvActiveView.GetRowCellValue(ArSlctRows(i), "Path") IsNot DBNull.Value Then
                    ' Only the last path segment is tested for its prefix. A path ending in a
                    ' segment that starts with FD counts as a folder, and one that starts with FL
                    ' counts as a file.
                    Pathname = IO.Path.GetFileName(CStr(gvActiveView.GetRowCellValue(ArSlctRows(i), "Path")))
                    ' An FD name is passed to GetFileCount, and each FL name adds one to selFileCount;
                    ' other prefixes are exported but not counted.
                    If Pathname.StartsWith("FD") Then
                        GetFileCount(Pathname)
                    ElseIf Pathname.StartsWith("FL") Then
                        selFileCount += 1
                    End If
                    drFile = dtFile.NewRow()

                    '    Build the row and add to the datatable
                    drFile("Path") = gvActiveView.GetRowCellValue(ArSlctRows(i), "Path")
                    drFile("Name") = gvActiveView.GetRowCellValue(ArSlctRows(i), "Name")
                    drFile("Size") = gvActiveView.GetRowCellValue(ArSlctRows(i), "Size")

                    '   Add the row to the new datatable
                    dtFile.Rows.Add(drFile)
                End If

            Next
            ' The maximum is the directly selected files plus the files counted under selected
            ' folders. For example, two FL rows plus one folder holding five files gives 7.
            frmProgressDlg.pbcFile.Properties.Maximum = selFileCount + fileCount
            frmProgressDlg.lblMsg.Text = "Exporting..."
            frmProgressDlg.Show()

            objCheckinCheckout = New clsCheckinCheckout()
            ' blnChrLimit is reset before the loop, and once it becomes True the remaining rows
            ' are not exported.
            blnChrLimit = False
            For i As Short = 0 To dtFile.Rows.Count - 1
                If blnChrLimit Then Exit For
                objCheckinCheckout.PasteFolderFile(dtFile.Rows(i), destPath, False, frmProgressDlg, False, False)
            Next

            frmProgressDlg.Close()
            dtFile.Dispose()
            objCheckinCheckout = Nothing
        Catch ex As Exception
            If ZenneRix.MainModule.Show_Error Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Permanently deletes each selected grid row that has a Path. It passes the last path segment
    ''' as the id and the full path as the second argument.
    ''' </summary>
    Private Sub Delete4mGrid()
        Dim ArSlctRows() As Integer
        Try
            ArSlctRows = gvActiveView.GetSelectedRows()
            For i As Short = 0 To ArSlctRows.Length - 1
                If gvActiveView.GetRowCellValue(ArSlctRows(i), "Path") IsNot DBNull.Value Then
                    DeletePermanent(IO.Path.GetFileName(CStr(gvActiveView.GetRowCellValue(ArSlctRows(i), "Path"))), CStr(gvActiveView.GetRowCellValue(ArSlctRows(i), "Path")))
                End If
            Next
        Catch ex As Exception
            If ZenneRix.MainModule.Show_Error Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs the stored procedure DELETE_PERMANENT in its own transaction on the shared fbcon. INTID
    ''' is 1 for an id starting with FD and 2 for one starting with FL, compared case-insensitively.
    ''' Any other prefix adds no parameters, but the procedure is still executed.
    ''' </summary>
    Public Shared Sub DeletePermanent(ByVal FDID As String, ByVal PathFD As String)
        Dim cocmdDel As FbCommand
        Dim fbtran As FbTransaction
        Try

            fbtran = fbcon.BeginTransaction
            cocmdDel = New FbCommand
            With cocmdDel
                .CommandType = CommandType.StoredProcedure
                .Connection = fbcon
                .Transaction = fbtran
                .CommandText = "DELETE_PERMANENT"
                .Parameters.Clear()

                ' Mid returns the first two characters, or fewer if the string is shorter. For
                ' example, "F" matches neither case.
                Select Case UCase(Mid(FDID, 1, 2))
                    Case "FD" 'FOLDER
                        .Parameters.Add("@INTID", 1)
                        .Parameters.Add("@FDID", FDID)
                    Case "FL" 'FILE
                        .Parameters.Add("@INTID", 2)
                        .Parameters.Add("@FDID", FDID)
                End Select

                .ExecuteNonQuery()
            End With
            ' The commit happens only after ExecuteNonQuery succeeds; the Catch block rolls the
            ' transaction back instead.
            fbtran.Commit()
        Catch ex As Exception
            If fbtran IsNot Nothing Then fbtran.Rollback()
            If ZenneRix.MainModule.Show_Error Then
                MessageBox.Show(ex.ToString())
            End If
        Finally
            If cocmdDel IsNot Nothing Then cocmdDel.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Recursively copies the contents of Src into Dst, creating Dst if needed. Each subdirectory
    ''' recurses with the entry name appended to the destination. Files that are new at the
    ''' destination are copied directly, while existing ones are overwritten only if the user
    ''' answers Yes.
    ''' </summary>
    Public Sub copyDirectory(ByVal Src As String, ByVal Dst As String)
        Dim Dirs(), File As String
        Try

            ' The trailing separator lets child paths be built by plain concatenation. For
            ' example, C:\Out becomes C:\Out\ and then C:\Out\a.txt.
            If Not Dst.EndsWith(CStr(System.IO.Path.DirectorySeparatorChar)) Then Dst = Dst & System.IO.Path.DirectorySeparatorChar
            If Not System.IO.Directory.Exists(Dst) Then Call System.IO.Directory.CreateDirectory(Dst)
            Dirs = System.IO.Directory.GetFileSystemEntries(Src)
            For Each File In Dirs
                If System.IO.Directory.Exists(File) Then
                    Call copyDirectory(File, Dst & System.IO.Path.GetFileName(File))
                Else
                    If IO.File.Exists(Dst & System.IO.Path.GetFileName(File)) Then
                        ' Existing files get Normal attributes so that File.Copy with overwrite is
                        ' not blocked by attributes such as read-only. This happens even if the
                        ' user then declines the overwrite.
                        IO.File.SetAttributes((Dst & System.IO.Path.GetFileName(File)), IO.FileAttributes.Normal)

                        ' The prompt text comes from Message("A9") and Message("A177"). Answering
                        ' No skips only this file and continues with the next entry.
                        If XtraMessageBox.Show("'" & IO.Path.GetFileName(File) & "' " & Message("A9") & ". " & Message("A177"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                            System.IO.File.Copy(File, (Dst & System.IO.Path.GetFileName(File)), True)
                        Else
                            Continue For
                        End If

                    Else
                        System.IO.File.Copy(File, (Dst & System.IO.Path.GetFileName(File)), True)
                    End If
                End If
            Next

        Catch ex As Exception
            If ZenneRix.MainModule.Show_Error Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Syncs the explorer subtree under node with the disk, then recurses into each child. Each
    ''' node keeps its folder path in column 1, and new nodes inherit the parent's Tag.
    ''' </summary>
    Public Sub RefreshLocalComputer(ByVal node As TreeListNode)
        Try

            ' LC-tagged nodes and the two namespace nodes checked below have no directory to list,
            ' so they are left untouched along with their subtrees.
            If node.Tag = "LC" Then
                Exit Sub
            ElseIf node.Item(1) = "::{20D04FE0-3AEA-1069-A2D8-08002B30309D}" Then
                Exit Sub 'if node is My Computer
            ElseIf node.Item(1) = "::{208D2C60-3AEA-1069-A2D7-08002B30309D}" AndAlso node.Tag = "MN" Then
                Exit Sub  'if node is My Network Places
            End If

            ' Only nodes that already have children are reconciled. Unpopulated nodes just get
            ' HasChildren set when subfolders exist, so their expand button shows.
            If Not node.FirstNode Is Nothing Then
                Dim subDirs As String() = IO.Directory.GetDirectories(node.Item(1))
                Dim SlctDirs As New ArrayList(subDirs.Length)

                For Each s As String In subDirs
                    SlctDirs.Add(s)
                Next

                Dim dirs As New ArrayList(node.Nodes.Count)
                ' The loop runs backward because deleting a node shifts the indexes of later
                ' nodes. Nodes whose path is no longer on disk are removed, and the rest are
                ' recorded in dirs.
                For i As Short = node.Nodes.Count - 1 To 0 Step -1
                    If SlctDirs.Contains(node.Nodes(i).Item(1)) = False Then
                        Me.trvExplorer.DeleteNode(node.Nodes(i))
                    Else
                        dirs.Add(node.Nodes(i).Item(1))
                    End If
                Next

                Dim strFolderName As String
                For Each dir As String In SlctDirs
                    ' Adds a node for each disk folder that is not in the tree yet, skipping
                    ' System Volume Information regardless of case.
                    If dirs.Contains(dir) = False Then
                        If StrComp(dir.Substring(dir.LastIndexOf("\") + 1), "System Volume Information", CompareMethod.Text) <> 0 Then
                            strFolderName = dir.Substring(dir.LastIndexOfAny("\") + 1)
                            Dim subNode As TreeListNode = Me.trvExplorer.AppendNode(New Object() {strFolderName}, node.Id, -1, 1, 1)
                            subNode.Item(1) = dir
                            subNode.Tag = node.Tag
                            ' The grandchildren are listed only to decide whether to show the
                            ' expand arrow; no nodes are added for them.
                            If System.IO.Directory.GetDirectories(dir).Length > 0 Then
                                subNode.HasChildren = True
                            End If
                        End If
                    End If
                Next
            Else
                If node.HasChildren = False Then
                    If System.IO.Directory.GetDirectories(node.Item(1).ToString()).Length > 0 Then
                        node.HasChildren = True
                    End If
                End If
            End If

            ' The recursion also visits nodes appended above. Since those have no children yet,
            ' they take the HasChildren branch.
            For Each subNode1 As TreeListNode In node.Nodes
                Call RefreshLocalComputer(subNode1)
            Next
        Catch ex As Exception
            If ZenneRix.MainModule.Show_Error Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    Private Sub trvTask_CustomDrawNodeCell(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.CustomDrawNodeCellEventArgs) Handles trvTask.CustomDrawNodeCell
    End Sub

    ''' <summary>
    ''' Paints hot or pressed nav bar links. It fills the full bounds with brown, then fills a
    ''' rectangle inset by one pixel with WhiteSmoke, which leaves a one-pixel brown border.
    ''' </summary>
    Private Sub NavBarControl1_CustomDrawLink(ByVal sender As Object, ByVal e As DevExpress.XtraNavBar.ViewInfo.CustomDrawNavBarElementEventArgs)
        Try
            If e.ObjectInfo.State = ObjectState.Hot Or e.ObjectInfo.State = ObjectState.Pressed Then
                Dim b As Rectangle = e.RealBounds
                b.Inflate(-1, -1)

                Dim shotrect As Rectangle
                Dim sf As StringFormat = New StringFormat()

                sf.LineAlignment = StringAlignment.Center
                sf.Alignment = StringAlignment.Center
                shotrect = b
                shotrect.Width = 32
                shotrect.Offset(2, 2)
                Dim strRect As RectangleF = New RectangleF(b.Left + 23, b.Top, b.Width - 23, b.Height)
                sf.LineAlignment = StringAlignment.Center
                sf.Alignment = StringAlignment.Center
                Dim Linear As System.Drawing.Drawing2D.LinearGradientBrush
                If e.ObjectInfo.State = ObjectState.Hot Then
                    Linear = New System.Drawing.Drawing2D.LinearGradientBrush(b, Color.WhiteSmoke, Color.WhiteSmoke, System.Drawing.Drawing2D.LinearGradientMode.Horizontal)
                    ' In the hot state the rectangles are shifted up by one pixel, but only b is
                    ' used for the fills below.
                    shotrect.Offset(0, -1)
                    strRect.Offset(0, -1)
                Else
                    Linear = New System.Drawing.Drawing2D.LinearGradientBrush(b, Color.WhiteSmoke, Color.WhiteSmoke, System.Drawing.Drawing2D.LinearGradientMode.Horizontal)
                End If

                e.Graphics.FillRectangle(Brushes.Brown, e.RealBounds)
                e.Graphics.FillRectangle(Linear, b)
                Linear.Dispose()
                sf.Dispose()

            End If
        Catch ex As Exception
            If ZenneRix.MainModule.Show_Error Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Creates a new frmSearch on each click and stores it in fobjSearch, which
    ''' trvSearch_DoubleClick also uses, then shows it modally under the Search context.
    ''' </summary>
    Private Sub btnSearch_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnSearch.ItemClick, imSearch.ItemClick
        Try
            fobjSearch = New frmSearch("Melranex", False, "0", 0)
            fobjSearch.strModuleName = strModule
            setModuleContext("Search")
            fobjSearch.ShowDialog()

        Catch ex As Exception
            If ZenneRix.MainModule.Show_Error Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' When the item is unchecked, objTrvFill.InitParetnode is called.
    ''' </summary>
    Private Sub miLocComp_CheckedChanged(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miLocComp.CheckedChanged
        Try

            If miLocComp.Checked = False Then
                objTrvFill.InitParetnode()
            End If
        Catch ex As Exception
            If ZenneRix.MainModule.Show_Error Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Sets the caption of miNewCabFolder to New Cabinet when the focused explorer node's Tag is DV
    ''' and to New Folder otherwise. In both cases it then runs that item's click handler.
    ''' </summary>
    Private Sub btnNew_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnNew.ItemClick
        Try
            If trvExplorer.FocusedNode.Tag = "DV" Then
                miNewCabFolder.Caption = "New &Cabinet"
                miNewCabFolder_ItemClick(sender, e)
            Else
                miNewCabFolder.Caption = "New &Folder"
                miNewCabFolder_ItemClick(sender, e)
            End If
        Catch ex As Exception
            If ZenneRix.MainModule.Show_Error Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Expands node and focuses the first direct child whose caption equals strPath exactly,
    ''' compared case-sensitively. If no child matches, focus stays where it was.
    ''' </summary>
    Public Sub FolderSelect(ByVal node As TreeListNode, ByVal strPath As String)
        Dim nodec As TreeListNode
        Try
            node.Expanded = True
            For Each nodec In node.Nodes
                If StrComp(nodec.GetDisplayText(0).ToString(), strPath, CompareMethod.Binary) = 0 Then
                    trvExplorer.SetFocusedNode(nodec)
                    Exit For
                End If
            Next
        Catch ex As Exception
            If ZenneRix.MainModule.Show_Error Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub


End Class
