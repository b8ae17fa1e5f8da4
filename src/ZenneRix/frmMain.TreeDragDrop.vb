' Handles drops onto the explorer tree, choosing a path by where the drag came from and by the
' first two letters of the target root node's Tag: "LC", "DV" or "SV". Shell file drops, dragged
' tree nodes and dragged grid rows each have their own branch. Branches that validate their
' sources check all of them before copying any, so one rejected item cancels the whole drop. Drops
' into "DV"/"SV" roots go through frmAddFileFolder or through dsDragDrop and Paste4all, and drops
' into "LC" folders use File.Copy and copyDirectory. A move deletes a local source only when it
' shares its first two path characters with the target, and the form-level flags blnFlagDragDrop
' and blnFlagGridDrag are cleared on every way out.
Imports System.IO
Imports DevExpress.Utils
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraEditors
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList.Columns
Imports System.IO.Path
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid
Imports DevExpress.XtraEditors.Repository
Imports System.Management
Imports Lucene.Net.Analysis
Imports Lucene
Imports Lucene.Net.Documents
Imports Lucene.Net.Index
Imports Lucene.Net.Search
Imports Lucene.Net.QueryParsers
Imports Lucene.Net.Analysis.Standard
Imports Lucene.Net.Analysis.Tokenattributes
Imports Lucene.Net.Store
Imports DevelopDotNet.Compression
Imports DevExpress.XtraReports.UI
Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm


#Region "Drag and Drop Node"
    ''' <summary>
    ''' Perform drag-n-drop of files and folders from Local Computer or MelraNex.
    ''' </summary>
    Private Sub trvExplorer_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles trvExplorer.DragDrop
        Try 'error handling
            ' The drop point arrives in screen coordinates, so it is converted to tree client
            ' coordinates before hit-testing. hit.Node is the node the items land on, and its
            ' column 1 holds the path used as the destination everywhere below.
            Dim hit As TreeListHitInfo = trvExplorer.CalcHitInfo(trvExplorer.PointToClient(New Point(e.X, e.Y))) 'target
            blnFlagDragDrop = True 'flag for drag-n-drop
            ' KeyState must equal 8 exactly, the Ctrl bit, so Ctrl alone marks a copy; with Shift
            ' or Alt also held the value differs and the drop counts as a move.
            If e.KeyState = 8 Then 'key state for Control key. On dragdrop with Control key pressed, all the files and folders will be copied
                blnFlagDragCopy = True 'flag for drag copy
            Else
                blnFlagDragCopy = False
            End If
            Dim strFile() As String
            Dim intCountFile As Short 'incremental integer for files
            Dim strDirectory As String
            ' Three kinds of drag reach this handler: a FileDrop from outside the form, a dragged
            ' tree node when blnFlagGridDrag is False, or the selected rows of gvActiveView when
            ' it is True.
            If e.Data.GetDataPresent(DataFormats.FileDrop) = True Then 'we can drag only files and folders. So we need to check the format of dragged item
                ' Only the first two characters of the root Tag decide the case; a prefix matching
                ' no case does nothing, and the flags are still cleared at the end.
                Select Case UCase(Mid(hit.Node.RootNode.Tag, 1, 2)) 'get the root of the selected node
                    Case "DV", "SV"
                        'if the destination file or folder belongs to MelraNex, we need to check if the user has checked out
                        If UCase(Mid(hit.Node.RootNode.Tag, 1, 2)) = "SV" Then 'if the destination file or folder belongs to Server MelraNex (SV), we need to check if the user has logged- in on to the server
                            If SafeLogin() = False Then
                                ' Both flags are cleared before every early Exit Sub, because that
                                ' skips the normal reset at the end of the Try.
                                blnFlagDragDrop = False 'if user logon fails, cancel the drag-drop
                                blnFlagGridDrag = False
                                Exit Sub
                            End If
                        End If
                        blnFlagDragCopy = True 'from local computer, we can simply copy files to MelraNex
                        trvExplorer.FocusedNode = hit.Node 'set focus on target so that tab page is set correctly
                        strFile = CType(e.Data.GetData(DataFormats.FileDrop), String()) 'in strFile we have all the file(s) that we selected for dragging
                        ' The dropped paths go to the modal frmAddFileFolder built for the target
                        ' path; because ShowDialog blocks, the tree and tab page are refreshed
                        ' only after it closes.
                        fobjFile = New frmAddFileFolder(trvExplorer.FocusedNode(1), True) 'fobjFile is globally declared in MainModule. Instantiate the file object for the same
                        fobjFile.fillList(strFile)
                        fobjFile.ShowDialog()
                        fobjFile.Dispose()
                        RefreshTree(trvExplorer.FocusedNode)
                        FillTabPage()

                    Case "LC"
                        trvExplorer.FocusedNode = hit.Node
                        strFile = CType(e.Data.GetData(DataFormats.FileDrop), String())
                        ' First pass validates every dropped path, so one bad item aborts the drop
                        ' before anything is written. An item whose parent directory equals the
                        ' target path, compared case-insensitively (C:\Docs\a.txt onto C:\Docs),
                        ' is already there and is refused.
                        For intCountFile = 0 To strFile.Length - 1
                            If File.Exists(strFile(intCountFile)) = True Then ' fle
                                strDirectory = Path.GetFileName(strFile(intCountFile))
                                If StrComp(hit.Node(1), Path.GetDirectoryName(strFile(intCountFile)), CompareMethod.Text) = 0 Then
                                    XtraMessageBox.Show(Message("A68") & strDirectory & Message("A70"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    blnFlagDragDrop = False
                                    blnFlagGridDrag = False
                                    Exit Sub
                                End If
                            ElseIf IO.Directory.Exists(strFile(intCountFile)) = True Then 'fld
                                strDirectory = Path.GetFileName(strFile(intCountFile))
                                If StrComp(hit.Node(1), Path.GetDirectoryName(strFile(intCountFile)), CompareMethod.Text) = 0 Then
                                    XtraMessageBox.Show(Message("A68") & strDirectory & Message("A70"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    blnFlagDragDrop = False
                                    blnFlagGridDrag = False
                                    Exit Sub
                                ElseIf FolderPosition(hit.Node(1).ToString, strFile(intCountFile)) = 1 Then
                                    XtraMessageBox.Show(Message("A68") & strDirectory & Message("A71"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    blnFlagDragDrop = False
                                    blnFlagGridDrag = False
                                    Exit Sub
                                End If
                            End If
                        Next
                        ' Second pass copies: files overwrite a same-named file in the target, and
                        ' folders go through copyDirectory. A shell drop into a local folder never
                        ' deletes its sources, whatever the Ctrl state.
                        For intCountFile = 0 To strFile.Length - 1
                            If File.Exists(strFile(intCountFile)) = True Then
                                File.Copy(strFile(intCountFile), hit.Node(1) & System.IO.Path.DirectorySeparatorChar & Path.GetFileName(strFile(intCountFile)), True)
                            ElseIf IO.Directory.Exists(strFile(intCountFile)) = True Then
                                copyDirectory(strFile(intCountFile), hit.Node(1) & System.IO.Path.DirectorySeparatorChar & Path.GetFileName(strFile(intCountFile)))
                            End If
                        Next

                        ' Local roots are reloaded with RefreshLocalComputer and "DV"/"SV" roots
                        ' with RefreshTree throughout this handler.
                        RefreshLocalComputer(trvExplorer.FocusedNode)
                        FillTabPage()
                End Select

            ElseIf blnFlagGridDrag = False Then
                Dim node As TreeListNode
                ' For a tree-node drag the payload is the dragged TreeListNode itself, so its path
                ' is read from column 1 like the target's.
                node = CType(e.Data.GetData(GetType(TreeListNode)), TreeListNode)
                ' A node dropped on its own parent would stay where it already is, so the drop is
                ' refused with A69.
                If node.ParentNode Is hit.Node Then
                    XtraMessageBox.Show(Me, Message("A68") & node.GetDisplayText(0) & Message("A69"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information) '"Hey he can't drop the node into a parent"
                    blnFlagDragDrop = False
                    blnFlagGridDrag = False
                    Exit Sub
                End If
                ' Any non-zero FolderPosition between target path and source path refuses the drop
                ' with A71 before either root is examined.
                If FolderPosition(hit.Node(1), node(1)) <> 0 Then

                    XtraMessageBox.Show(Me, Message("A68") & node.GetDisplayText(0) & Message("A71"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    blnFlagDragDrop = False
                    blnFlagGridDrag = False
                    Exit Sub
                End If
                Select Case UCase(Mid(node.RootNode.Tag, 1, 2))
                    Case "LC"
                        Dim fobjProgress As frmProgress
                        ' parentNode is form-level state, captured before anything moves so the
                        ' source's old parent can be reloaded afterwards.
                        parentNode = node.ParentNode
                        Dim NodeToBDeleted As TreeListNode
                        NodeToBDeleted = node
                        Select Case UCase(Mid(hit.Node.RootNode.Tag, 1, 2))
                            Case "DV", "SV"
                                If UCase(Mid(hit.Node.RootNode.Tag, 1, 2)) = "SV" Then 'check the logon status for Server MelraNex
                                    If SafeLogin() = False Then
                                        blnFlagDragDrop = False
                                        blnFlagGridDrag = False
                                        Exit Sub
                                    End If
                                End If
                                ' The single dragged path is wrapped in a one-element array to
                                ' match what fillList takes from a shell drop. The local source is
                                ' never deleted on this path, even without Ctrl.
                                Dim strFiles(0) As String
                                strFiles(0) = node(1)
                                trvExplorer.FocusedNode = hit.Node
                                fobjFile = New frmAddFileFolder(trvExplorer.FocusedNode(1), True)
                                fobjFile.fillList(strFiles)
                                fobjFile.ShowDialog()
                                fobjFile.Dispose()
                                fobjFile = Nothing
                                RefreshTree(trvExplorer.FocusedNode)
                                FillTabPage()
                            Case "LC"
                                ' The bar has no real count here: Maximum is 10, and it jumps 5
                                ' before and 5 after the one copyDirectory call, showing half and
                                ' then full. The Finally disposes the form even if the copy
                                ' throws, and the exception then reaches the outer Catch.
                                fobjProgress = New frmProgress(True)
                                Try
                                fobjProgress.pbcFile.Properties.Maximum = 10
                                fobjProgress.Show()
                                fobjProgress.pbcFile.Increment(5)
                                fobjProgress.pbcFile.Update()
                                copyDirectory(node(1), hit.Node(1) & System.IO.Path.DirectorySeparatorChar & Path.GetFileName(node(1).ToString)) 'this is also absolute path
                                fobjProgress.pbcFile.Increment(5)
                                fobjProgress.pbcFile.Update()
                                Finally
                                    fobjProgress.Dispose()
                                End Try
                                trvExplorer.FocusedNode = hit.Node
                                ' A move deletes the source only when the target path starts with
                                ' the source path's first two characters. For example, C:\a\b
                                ' dropped onto C:\x is deleted, but onto D:\x it is kept. This
                                ' StartsWith is case-sensitive.
                                If trvExplorer.FocusedNode(1).ToString.StartsWith(NodeToBDeleted(1).ToString.Substring(0, 2)) Then
                                    If blnFlagDragCopy = False Then
                                        ' The folder is removed from disk before its node is
                                        ' removed, and the old parent is then reloaded from disk.
                                        DeleteFolder(NodeToBDeleted(1))
                                        trvExplorer.DeleteNode(NodeToBDeleted)
                                        RefreshLocalComputer(parentNode)
                                    End If
                                End If
                                RefreshLocalComputer(trvExplorer.FocusedNode)
                                FillTabPage()
                        End Select

                    Case "DV", "SV"
                        parentNode = node.ParentNode
                        Select Case UCase(Mid(hit.Node.RootNode.Tag, 1, 2))
                            Case "DV", "SV"
                                If UCase(Mid(hit.Node.RootNode.Tag, 1, 2)) = "SV" Then
                                    If SafeLogin() = False Then
                                        blnFlagDragDrop = False
                                        blnFlagGridDrag = False
                                        Exit Sub
                                    End If
                                End If
                                ' For "DV"/"SV" to "DV"/"SV", the shared drag state is reset
                                ' first: dsDragDrop is emptied, intCountFld is zeroed and
                                ' strEmpFld is cut to one empty entry. GetFolderFile then reads
                                ' the source node's Tag, name and path against that fresh state.
                                dsDragDrop.Clear() 'dataset for drag and drop
                                intCountFld = 0 'set the count of folders to zero
                                ReDim strEmpFld(0)
                                strEmpFld(0) = ""
                                GetFolderFile(node.Tag, node.GetDisplayText(0), node(1))
                                ' The focus moves to the target only after the source has been
                                ' read, and just before Paste4all(0), which takes no destination
                                ' argument. Both the old parent and the target are refreshed
                                ' afterwards.
                                trvExplorer.FocusedNode = hit.Node
                                Paste4all(0)
                                RefreshTree(parentNode)
                                RefreshTree(trvExplorer.FocusedNode)
                                FillTabPage()
                            Case "LC"
                                dsDragDrop.Clear()
                                ' Export to a local folder: the two-column table only supplies the
                                ' schema for one DataRow holding the source path and name. That
                                ' row is never added to the table and goes straight to
                                ' PasteFolderFile.
                                Dim dtblExport As New DataTable
                                Dim fobjProgress As frmProgress = Nothing
                                Try
                                    dtblExport.Columns.Add("Path")
                                    dtblExport.Columns.Add("Name")
                                    fobjProgress = New frmProgress(True)
                                    fobjProgress.lblMsg.Text = "Exporting..."
                                    ' fileCount is form-level and is zeroed before GetFileCount,
                                    ' so the progress Maximum reflects only this source.
                                    ' GetFileCount is given the last segment of the source path,
                                    ' not the full path.
                                    fileCount = 0
                                    GetFileCount(Path.GetFileName(node(1)))
                                    fobjProgress.pbcFile.Properties.Maximum = fileCount
                                    fobjProgress.Show()
                                    Dim drExport As DataRow
                                    drExport = dtblExport.NewRow
                                    drExport("Path") = node(1)
                                    drExport("Name") = node(0)
                                    Dim objCheckinCheckout As New clsCheckinCheckout
                                    ' blnChrLimit is reset before the paste so a value left by an
                                    ' earlier run does not carry into this one.
                                    blnChrLimit = False
                                    ' The source row is pasted into the target's local path, and
                                    ' the "DV"/"SV" source is not removed here, whatever the Ctrl
                                    ' state.
                                    objCheckinCheckout.PasteFolderFile(drExport, hit.Node(1), False, fobjProgress, False, False)
                                    objCheckinCheckout = Nothing
                                    fobjProgress.Dispose()
                                    trvExplorer.FocusedNode = hit.Node
                                    RefreshTree(parentNode)
                                    RefreshLocalComputer(trvExplorer.FocusedNode)
                                    FillTabPage()
                                    dtblExport.Dispose()
                                Catch ex As Exception
                                    ' Errors in the export are handled here: the progress form is
                                    ' released, and the full exception text is shown only when
                                    ' Show_Error is set. Execution then falls through to the flag
                                    ' reset at the end.
                                    If fobjProgress IsNot Nothing Then fobjProgress.Dispose()
                                    If Show_Error Then
                                        MessageBox.Show(ex.ToString)
                                    End If
                                End Try
                        End Select
                End Select
            Else
                Dim intCountSrc As Short
                Dim ArrayofRowHandles() As Int32
                ' For a grid drag, every selected row is checked first, and rows whose Path is
                ' DBNull are skipped. A path equal to the target gets A69, and a non-zero
                ' FolderPosition gets A71, named by the Name column for a "DV" target and by the
                ' path's last segment otherwise.
                ArrayofRowHandles = gvActiveView.GetSelectedRows
                For intCountSrc = 0 To ArrayofRowHandles.Length - 1
                    If Not gvActiveView.GetRowCellValue(ArrayofRowHandles(intCountSrc), gvActiveView.Columns("Path")) Is DBNull.Value Then
                        strDirectory = CStr(gvActiveView.GetRowCellValue(ArrayofRowHandles(intCountSrc), gvActiveView.Columns("Path")))
                        If StrComp(hit.Node(1), strDirectory, CompareMethod.Text) = 0 Then
                            XtraMessageBox.Show(Message("A68") & gvActiveView.GetRowCellValue(ArrayofRowHandles(intCountSrc), gvActiveView.Columns("Name")) & Message("A69"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            blnFlagDragDrop = False
                            blnFlagGridDrag = False
                            Exit Sub
                        ElseIf FolderPosition(hit.Node(1), strDirectory) <> 0 Then
                            If UCase(Mid(hit.Node.RootNode.Tag, 1, 2)) = "DV" Then
                                XtraMessageBox.Show(Message("A68") & gvActiveView.GetRowCellValue(ArrayofRowHandles(intCountSrc), gvActiveView.Columns("Name")) & Message("A71"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Else
                                XtraMessageBox.Show(Message("A68") & Path.GetFileName(strDirectory) & Message("A71"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                            blnFlagDragDrop = False
                            blnFlagGridDrag = False
                            Exit Sub
                        End If
                    End If
                Next


                Dim tvwNode As TreeListNode
                ' The source folder is found through the selected tab page, whose Tag holds the ID
                ' of the tree node it shows. That node's root prefix decides how the rows are
                ' handled.
                tvwNode = trvExplorer.FindNodeByID(tabcMain.SelectedTabPage.Tag)
                Select Case UCase(Mid(tvwNode.RootNode.Tag, 1, 2))
                    Case "DV", "SV"
                        ' Rows dropped onto the folder they are listed from are refused. The
                        ' message depends on the first two letters of the first selected row's
                        ' last path segment: "FL" gives A70, "FD" gives A69, and anything else
                        ' shows nothing but still cancels.
                        If tvwNode Is hit.Node Then

                            Dim strFileFolder As String
                            ArrayofRowHandles = gvActiveView.GetSelectedRows
                            strFileFolder = UCase(Mid(Path.GetFileName(CStr(gvActiveView.GetRowCellValue(ArrayofRowHandles(0), gvActiveView.Columns("Path")))), 1, 2))
                            If strFileFolder = "FL" Then
                                XtraMessageBox.Show(Message("A68") & gvActiveView.GetRowCellValue(ArrayofRowHandles(0), gvActiveView.Columns("Name")) & Message("A70"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ElseIf strFileFolder = "FD" Then
                                XtraMessageBox.Show(Message("A68") & gvActiveView.GetRowCellValue(ArrayofRowHandles(0), gvActiveView.Columns("Name")) & Message("A69"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If

                            blnFlagDragDrop = False
                            blnFlagGridDrag = False
                            Exit Sub
                        End If

                        ' The source folder becomes parentNode so it can be reloaded after the
                        ' rows are pasted elsewhere.
                        parentNode = tvwNode

                        Select Case UCase(Mid(hit.Node.RootNode.Tag, 1, 2))
                            Case "DV", "SV"
                                If UCase(Mid(hit.Node.RootNode.Tag, 1, 2)) = "SV" Then
                                    If SafeLogin() = False Then
                                        blnFlagDragDrop = False
                                        blnFlagGridDrag = False
                                        Exit Sub
                                    End If
                                End If
                                ' After login, each selected path is compared with the target path
                                ' as a string. A DBNull Path becomes an empty string through
                                ' ToString and so never matches.
                                ArrayofRowHandles = gvActiveView.GetSelectedRows
                                For intCountSrc = 0 To ArrayofRowHandles.Length - 1
                                    If StrComp((hit.Node(1)).ToString, (gvActiveView.GetRowCellValue(ArrayofRowHandles(intCountSrc), gvActiveView.Columns("Path"))).ToString, CompareMethod.Text) = 0 Then
                                        XtraMessageBox.Show(Message("A68") & hit.Node.GetDisplayText(0) & Message("A69"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        blnFlagDragDrop = False
                                        blnFlagGridDrag = False
                                        Exit Sub
                                    End If
                                Next
                                trvExplorer.FocusedNode = hit.Node
                                ' copy4mLT starts from an emptied dsDragDrop, and Paste4all(0)
                                ' then runs with the target focused; both the source tab's folder
                                ' and the target are reloaded.
                                dsDragDrop.Clear() 'dataset for drag and drop
                                copy4mLT()
                                Paste4all(0)
                                RefreshTree(parentNode)
                                RefreshTree(trvExplorer.FocusedNode)
                                FillTabPage()
                            Case "LC"
                                ' copy4mGrid gets the target's local path directly, and the focus
                                ' moves only after it returns. RefreshTree reloads the "DV"/"SV"
                                ' source, while RefreshLocalComputer reloads the local target.
                                copy4mGrid(hit.Node(1))
                                trvExplorer.FocusedNode = hit.Node
                                RefreshTree(parentNode)

                                RefreshLocalComputer(trvExplorer.FocusedNode)
                                FillTabPage()
                        End Select
                    Case "LC"
                        ' Same self-drop refusal for a local source: the first selected row gives
                        ' A70 if it is an existing file, A69 if it is an existing folder, and no
                        ' message if neither exists.
                        If tvwNode Is hit.Node Then
                            ArrayofRowHandles = gvActiveView.GetSelectedRows
                            strDirectory = CStr(gvActiveView.GetRowCellValue(ArrayofRowHandles(0), gvActiveView.Columns("Path")))
                            If File.Exists(strDirectory) = True Then
                                XtraMessageBox.Show(Message("A68") & Path.GetFileName(strDirectory) & Message("A70"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ElseIf IO.Directory.Exists(strDirectory) = True Then
                                XtraMessageBox.Show(Message("A68") & Path.GetFileName(strDirectory) & Message("A69"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                            blnFlagDragDrop = False
                            blnFlagGridDrag = False
                            Exit Sub
                        End If
                        parentNode = tvwNode
                        Select Case UCase(Mid(hit.Node.RootNode.Tag, 1, 2))
                            Case "DV", "SV"
                                If UCase(Mid(hit.Node.RootNode.Tag, 1, 2)) = "SV" Then
                                    If SafeLogin() = False Then
                                        blnFlagDragDrop = False
                                        blnFlagGridDrag = False
                                        Exit Sub
                                    End If
                                End If

                                ArrayofRowHandles = gvActiveView.GetSelectedRows
                                ' Only the first selected row is tested for a DBNull Path; if it
                                ' has one, the array gets one slot fewer and is filled from the
                                ' rows after it. For example, with three rows and the first empty,
                                ' strFile holds indices 0..1 taken from rows 1 and 2. ReDim
                                ' Preserve on the still-unassigned strFile simply creates the
                                ' array.
                                If gvActiveView.GetRowCellValue(ArrayofRowHandles(0), gvActiveView.Columns("Path")) Is DBNull.Value Then
                                    ReDim Preserve strFile(ArrayofRowHandles.Length - 2)
                                    For intCountSrc = 0 To strFile.Length - 1
                                        If Not gvActiveView.GetRowCellValue(ArrayofRowHandles(intCountSrc + 1), gvActiveView.Columns("Path")) Is DBNull.Value Then
                                            strFile(intCountSrc) = CStr(gvActiveView.GetRowCellValue(ArrayofRowHandles(intCountSrc + 1), gvActiveView.Columns("Path")))
                                        End If
                                    Next
                                Else
                                    ReDim Preserve strFile(ArrayofRowHandles.Length - 1)
                                    For intCountSrc = 0 To strFile.Length - 1
                                        strFile(intCountSrc) = CStr(gvActiveView.GetRowCellValue(ArrayofRowHandles(intCountSrc), gvActiveView.Columns("Path")))
                                    Next
                                End If

                                ' As with a shell drop, the paths go to the modal frmAddFileFolder
                                ' for the target, and the local sources stay in place regardless
                                ' of Ctrl.
                                trvExplorer.FocusedNode = hit.Node
                                fobjFile = New frmAddFileFolder(trvExplorer.FocusedNode(1), True)
                                fobjFile.fillList(strFile)
                                fobjFile.ShowDialog()
                                fobjFile.Dispose()
                                fobjFile = Nothing
                                RefreshTree(trvExplorer.FocusedNode)
                                FillTabPage()

                            Case "LC"
                                ArrayofRowHandles = gvActiveView.GetSelectedRows
                                For intCountSrc = 0 To ArrayofRowHandles.Length - 1
                                    ' Every selected path is compared with the target path before
                                    ' any copy, and a match cancels the whole drop with A69.
                                    If StrComp((hit.Node(1)).ToString, (gvActiveView.GetRowCellValue(ArrayofRowHandles(intCountSrc), gvActiveView.Columns("Path"))).ToString, CompareMethod.Text) = 0 Then
                                        XtraMessageBox.Show(Message("A68") & hit.Node.GetDisplayText(0) & Message("A69"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        blnFlagDragDrop = False
                                        blnFlagGridDrag = False
                                        Exit Sub
                                    End If
                                Next
                                ' Unlike a desktop drop, a local-to-local grid drop asks before
                                ' replacing an existing file or folder. Answering No skips the
                                ' copy of that item, and a move then keeps its source.
                                Dim blnSkipped(ArrayofRowHandles.Length - 1) As Boolean
                                ' Copy pass: each destination is the target path plus the source's
                                ' last segment. An existing file is overwritten, and an existing
                                ' folder copied into, only after the user answers Yes; a No is
                                ' recorded in blnSkipped at the same index as the row handle.
                                For intCountSrc = 0 To ArrayofRowHandles.Length - 1
                                    strDirectory = gvActiveView.GetRowCellValue(ArrayofRowHandles(intCountSrc), gvActiveView.Columns("Path"))
                                    If File.Exists(strDirectory) = True Then 'fle
                                        If File.Exists(hit.Node(1) & System.IO.Path.DirectorySeparatorChar & Path.GetFileName(strDirectory)) = True Then
                                            Dim strMsg() As String
                                            ' The prompt is joined from six pieces: the name in
                                            ' single quotes, message A9, a period and space, then
                                            ' message A177.
                                            ReDim strMsg(5)
                                            strMsg(0) = "'"
                                            strMsg(1) = Path.GetFileName(strDirectory)
                                            strMsg(2) = "' "
                                            strMsg(3) = Message("A9")
                                            strMsg(4) = ". "
                                            strMsg(5) = Message("A177")

                                            If XtraMessageBox.Show(String.Concat(strMsg), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                                                File.Copy(strDirectory, hit.Node(1) & System.IO.Path.DirectorySeparatorChar & Path.GetFileName(strDirectory), True)
                                            Else
                                                blnSkipped(intCountSrc) = True
                                            End If
                                        Else

                                            File.Copy(strDirectory, hit.Node(1) & System.IO.Path.DirectorySeparatorChar & Path.GetFileName(strDirectory), True)
                                        End If
                                    ElseIf IO.Directory.Exists(strDirectory) = True Then 'fld
                                        If IO.Directory.Exists(hit.Node(1) & System.IO.Path.DirectorySeparatorChar & Path.GetFileName(strDirectory)) = True Then
                                            Dim strMsg() As String
                                            ReDim strMsg(5)
                                            strMsg(0) = "'"
                                            strMsg(1) = Path.GetFileName(strDirectory)
                                            strMsg(2) = "' "
                                            strMsg(3) = Message("A9")
                                            strMsg(4) = ". "
                                            strMsg(5) = Message("A177")

                                            If XtraMessageBox.Show(String.Concat(strMsg), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                                                copyDirectory(strDirectory, hit.Node(1) & System.IO.Path.DirectorySeparatorChar & Path.GetFileName(strDirectory))
                                            Else
                                                blnSkipped(intCountSrc) = True
                                            End If
                                        Else
                                            copyDirectory(strDirectory, hit.Node(1) & System.IO.Path.DirectorySeparatorChar & Path.GetFileName(strDirectory))
                                        End If
                                    End If
                                Next
                                trvExplorer.FocusedNode = hit.Node
                                ' On a move, a row is deleted only if it was not skipped and its
                                ' path shares its first two characters with the target path;
                                ' folders are deleted recursively. Skipped rows and cross-drive
                                ' moves, such as C:\a.txt onto D:\x, keep their source.
                                If blnFlagDragCopy = False Then
                                    For intCountSrc = 0 To ArrayofRowHandles.Length - 1
                                        strDirectory = gvActiveView.GetRowCellValue(ArrayofRowHandles(intCountSrc), gvActiveView.Columns("Path"))
                                        If Not blnSkipped(intCountSrc) AndAlso trvExplorer.FocusedNode(1).ToString.StartsWith(strDirectory.Substring(0, 2)) Then 'make sure that the files are dragged from the source drive
                                            If File.Exists(strDirectory) = True Then 'fle
                                                File.Delete(strDirectory)
                                            ElseIf IO.Directory.Exists(strDirectory) = True Then 'fld 
                                                IO.Directory.Delete(strDirectory, True)
                                            End If
                                        End If
                                    Next
                                    ' The source folder is reloaded only after a move may have
                                    ' deleted from it, while the target is reloaded in either
                                    ' case.
                                    RefreshLocalComputer(parentNode)
                                End If
                                RefreshLocalComputer(trvExplorer.FocusedNode)
                                FillTabPage()
                        End Select
                End Select
            End If
            ' Normal completion clears both flags, as every early exit above does.
            blnFlagDragDrop = False
            blnFlagGridDrag = False
        Catch ex As Exception
            ' Any exception not handled inside a branch ends the drop here with both flags
            ' cleared. If a copy or delete fails partway, the items already processed stay written
            ' or deleted. The full exception text is shown only when Show_Error is set.
            blnFlagDragDrop = False
            blnFlagGridDrag = False
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub


#End Region

End Class
