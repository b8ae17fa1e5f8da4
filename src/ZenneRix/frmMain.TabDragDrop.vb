' Handles a drop onto a tab page of tabcMain: the page's Tag is a tree node ID, and that node in
' trvExplorer is the drop target. The code then branches on the drag source: files from another
' application (FileDrop data), a node dragged inside trvExplorer, or rows selected in gvActiveView
' when blnFlagGridDrag is set. Each branch first refuses drops onto the item's own folder or into
' itself, using message A68 plus the item name plus A69, A70 or A71. It then copies or moves
' according to the first two characters of the source and target root node tags: "DV"/"SV" targets
' go through frmAddFileFolder or Paste4all, and "LC" targets use File.Copy and copyDirectory. The
' form-level state it shares with other handlers is blnFlagDragDrop, blnFlagDragCopy,
' blnFlagGridDrag, parentNode and dsDragDrop, and every branch ends by refreshing the affected
' nodes and calling FillTabPage.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Imports System.IO
Imports System.Data.SqlClient
Imports FirebirdSql.Data.Firebird
Imports DevelopDotNet.Compression
Imports Lucene.Net.Index
Imports Lucene.Net.Search
Imports Lucene.Net.QueryParsers
Imports Lucene.Net.Documents
Imports DevExpress.XtraTreeList.Columns
Imports Microsoft.VisualBasic.Compatibility
Imports Lucene.Net.Analysis.Standard

Imports DevExpress.XtraBars
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Columns.GridColumn
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.Data
Imports DevExpress.XtraTab

Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Column 1 of a trvExplorer node is read as its folder or file path throughout this method,
    ''' and target paths are built as column 1 plus the directory separator plus the item name.
    ''' </summary>
    Private Sub tabcMain_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tabcMain.DragDrop

        Try
            ' Marks a drop as in progress; each Exit Sub below clears this flag and
            ' blnFlagGridDrag first, because leaving early skips the reset at the end of the Try.
            blnFlagDragDrop = True
            ' In DragEventArgs.KeyState, 8 is the Ctrl flag, and the test is equality, so only
            ' Ctrl held on its own means copy; Ctrl+Shift gives 12 and is treated as a move.
            If e.KeyState = 8 Then
                blnFlagDragCopy = True
            Else
                blnFlagDragCopy = False
            End If

            ' e.X and e.Y are screen coordinates, so they are converted to tab control client
            ' coordinates before hit testing; when no page is under the point, Page is Nothing and
            ' only the flag reset runs.
            Dim ThInfo As DevExpress.XtraTab.ViewInfo.XtraTabHitInfo = tabcMain.CalcHitInfo(tabcMain.PointToClient(New Point(e.X, e.Y)))

            If IsNothing(ThInfo.Page) = False Then
                Dim nodeget As DevExpress.XtraTreeList.Nodes.TreeListNode
                ' Maps the page back to the tree node it shows; all later branches treat this node
                ' as the destination.
                nodeget = trvExplorer.FindNodeByID(CType(ThInfo.Page.Tag, Integer))

                Dim destPath As String
                Select Case Mid(CType(nodeget.RootNode.Tag, String), 1, 2)
                    Case "DV", "SV"
                        If nodeget.Tag.substring(0, 2) = "DR" Then
                            destPath = CType(nodeget(1), String)
                        ElseIf nodeget.Tag.substring(0, 2) = "FD" Then
                            destPath = CType(nodeget.Tag, String)
                        End If
                End Select
                Dim droppedFiles() As String, strfilename As String
                ' Data dragged in from outside carries FileDrop, an array of full file and folder
                ' paths; any other data is either a tree node or a grid drag.
                If e.Data.GetDataPresent(DataFormats.FileDrop) Then     'For Drag/Drop from External Application
                    Select Case UCase(Mid(CType(nodeget.RootNode.Tag, String), 1, 2))
                        ' Files dropped from outside are always added as copies, whatever keys are
                        ' held.
                        Case "DV", "SV"
                            'Add files in Melranex from other Application
                            blnFlagDragCopy = True

                            ' The target is focused first because frmAddFileFolder takes its
                            ' destination from FocusedNode column 1 and the refresh afterwards
                            ' uses FocusedNode too.
                            trvExplorer.FocusedNode = nodeget
                            droppedFiles = CType(e.Data.GetData(DataFormats.FileDrop), String())

                            ' The dialog is modal, so RefreshTree and FillTabPage run only after
                            ' the user has closed it.
                            fobjFile = New frmAddFileFolder(CType(trvExplorer.FocusedNode(1), String), True)
                            fobjFile.fillList(droppedFiles)
                            fobjFile.ShowDialog()

                            RefreshTree(trvExplorer.FocusedNode)
                            FillTabPage()
                        ' Local targets are handled in two passes: every dropped path is checked
                        ' first, so one rejected entry stops the drop before anything has been
                        ' copied.
                        Case "LC"
                            'Copy files/folders to the local computer
                            Dim fls() As String
                            trvExplorer.FocusedNode = nodeget
                            fls = CType(e.Data.GetData(DataFormats.FileDrop), String())

                            For ix As Int16 = 0 To fls.Length - 1
                                If File.Exists(fls(ix)) = True Then
                                    strfilename = Path.GetFileName(fls(ix))
                                    If StrComp(nodeget(1), Path.GetDirectoryName(fls(ix)), CompareMethod.Text) = 0 Then
                                        XtraMessageBox.Show(Message("A68") & strfilename & Message("A70"), strDPETitle, MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                                        blnFlagDragDrop = False
                                        blnFlagGridDrag = False
                                        Exit Sub
                                    End If

                                ElseIf System.IO.Directory.Exists(fls(ix)) = True Then
                                    strfilename = Path.GetFileName(fls(ix))
                                    ' Same check for folders: a folder whose parent is the target
                                    ' is refused before the containment test below.
                                    If StrComp(nodeget(1), Path.GetDirectoryName(fls(ix)), CompareMethod.Text) = 0 Then
                                        XtraMessageBox.Show(Message("A68") & strfilename & Message("A70"), strDPETitle, MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                                        blnFlagDragDrop = False
                                        blnFlagGridDrag = False
                                        Exit Sub
                                    End If
                                    ' FolderPosition is nonzero when the target path lies in the
                                    ' dropped folder. For example, dropping C:\Data onto
                                    ' C:\Data\Sub finds a match at position 1, so the drop is
                                    ' refused with A71.
                                    If FolderPosition(nodeget(1), fls(ix)) <> 0 Then
                                        XtraMessageBox.Show(Message("A68") & strfilename & Message("A71"), strDPETitle, MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                                        blnFlagDragDrop = False
                                        blnFlagGridDrag = False
                                        Exit Sub
                                    End If
                                End If

                            Next
                            ' Second pass, reached only when every path passed the checks;
                            ' File.Copy overwrites same-named files, and folders are copied with
                            ' their own name under the target, e.g. C:\In\Docs onto D:\Out becomes
                            ' D:\Out\Docs.
                            For ix As Int16 = 0 To fls.Length - 1
                                If File.Exists(fls(ix)) = True Then
                                    File.Copy(fls(ix), CStr(nodeget(1) & Path.DirectorySeparatorChar & Path.GetFileName(fls(ix))), True)
                                ElseIf System.IO.Directory.Exists(fls(ix)) = True Then
                                    copyDirectory(fls(ix), CStr(nodeget(1) & Path.DirectorySeparatorChar & Path.GetFileName(fls(ix))))
                                End If
                            Next
                            ' Local computer nodes are reloaded with RefreshLocalComputer instead
                            ' of RefreshTree.
                            RefreshLocalComputer(trvExplorer.FocusedNode)
                            FillTabPage()
                    End Select
                ElseIf blnFlagGridDrag = False Then
                    'For Drag/Drop from Melranex itself
                    Dim nodechild As DevExpress.XtraTreeList.Nodes.TreeListNode
                    ' Without FileDrop data and without a grid drag, the data object holds the
                    ' TreeListNode dragged within trvExplorer.
                    nodechild = CType(e.Data.GetData(GetType(DevExpress.XtraTreeList.Nodes.TreeListNode)), DevExpress.XtraTreeList.Nodes.TreeListNode)

                    ' Dropping a node on its own parent would copy it onto itself, so it is
                    ' refused with A69.
                    If nodechild.ParentNode Is nodeget Then
                        XtraMessageBox.Show(Message("A68") & nodechild.GetDisplayText(0) & Message("A69"), strDPETitle, MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                        blnFlagDragDrop = False
                        blnFlagGridDrag = False
                        Exit Sub
                    End If
                    Dim strtemp As String = CType(nodeget(1), String)
                    ' The same containment test used for external folders, here with the dragged
                    ' node's path, stops a folder from being dropped into its own subtree.
                    If FolderPosition(strtemp, nodechild(1)) <> 0 Then
                        XtraMessageBox.Show(Message("A68") & nodechild.GetDisplayText(0) & Message("A71"), strDPETitle, MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                        blnFlagDragDrop = False
                        blnFlagGridDrag = False
                        Exit Sub
                    End If
                    Dim nodeToDelete As DevExpress.XtraTreeList.Nodes.TreeListNode
                    ' The source root prefix is tested in the outer Select and the target root
                    ' prefix in the inner ones, which gives separate handling for LC to DV/SV, LC
                    ' to LC, DV/SV to DV/SV and DV/SV to LC.
                    Select Case UCase(Mid(CType(nodechild.RootNode.Tag, String), 1, 2))
                        Case "LC"
                            ' The source's old parent is kept in the form-level parentNode so it
                            ' can be refreshed after a move.
                            parentNode = nodechild.ParentNode
                            nodeToDelete = nodechild
                            Select Case UCase(Mid(CType(nodeget.RootNode.Tag, String), 1, 2))
                                Case "DV", "SV"
                                    If UCase(Mid(CType(nodeget.RootNode.Tag, String), 1, 2)) = "SV" Then
                                        ' SV targets need a successful SafeLogin; if it fails,
                                        ' nothing is changed and the flags are cleared.
                                        If SafeLogin() = False Then             'Do login in case of SV
                                            blnFlagDragDrop = False
                                            blnFlagGridDrag = False
                                            Exit Sub
                                        End If
                                    End If
                                    ' A one-element array lets a single local folder go through
                                    ' the same frmAddFileFolder path used for external drops.
                                    Dim files(0) As String
                                    files(0) = CType(nodechild(1), String)
                                    trvExplorer.FocusedNode = nodeget

                                    fobjFile = New frmAddFileFolder(CType(trvExplorer.FocusedNode(1), String), True)
                                    fobjFile.fillList(files)
                                    fobjFile.ShowDialog()
                                    ' fobjFile is form-level, so it is cleared once the dialog has
                                    ' closed.
                                    fobjFile = Nothing
                                    RefreshTree(trvExplorer.FocusedNode)
                                    FillTabPage()
                                Case "LC"
                                    ' A progress bar with maximum 10 is moved 5 before and 5 after
                                    ' the copy; Update repaints it because copyDirectory blocks
                                    ' the UI thread, and the Finally disposes the form even if the
                                    ' copy throws.
                                    Dim fdrcopy As New frmProgress(True)
                                    Try
                                        fdrcopy.pbcFile.Properties.Maximum = 10
                                        fdrcopy.Show()
                                        fdrcopy.pbcFile.Increment(5)
                                        fdrcopy.pbcFile.Update()
                                        copyDirectory(CType(nodechild(1), String), CType(nodeget(1) & Path.DirectorySeparatorChar & Path.GetFileName(nodechild(1).ToString), String))
                                        fdrcopy.pbcFile.Increment(5)
                                        fdrcopy.pbcFile.Update()
                                    Finally
                                        fdrcopy.Dispose()
                                    End Try
                                    ' The target is refocused after the copy so that the drive
                                    ' test and the final refresh both read the destination node.
                                    trvExplorer.FocusedNode = nodeget

                                    'Checking Move or Copy on same drive
                                    If trvExplorer.FocusedNode(1).ToString.StartsWith(nodeToDelete(1).ToString.Substring(0, 2)) Then
                                        ' A move happens only when Ctrl was not held and the
                                        ' target path starts with the source's first two
                                        ' characters; C:\A onto C:\B deletes C:\A, while C:\A onto
                                        ' D:\B keeps the source even without Ctrl.
                                        If blnFlagDragCopy = False Then         'mean drag/drop i.e. MOVE.
                                            ' The source folder is deleted recursively, its node
                                            ' is removed, and its old parent is reloaded so the
                                            ' tree matches the disk.
                                            Directory.Delete(CType(nodeToDelete(1), String), True)
                                            trvExplorer.DeleteNode(nodeToDelete)
                                            RefreshLocalComputer(parentNode)
                                        End If
                                    End If
                                    RefreshLocalComputer(trvExplorer.FocusedNode)
                                    FillTabPage()
                            End Select
                        ' Source from a DV/SV tree: parentNode again records the old parent for
                        ' refreshing afterwards.
                        Case "DV", "SV"
                            parentNode = nodechild.ParentNode
                            Select Case UCase(Mid(CType(nodeget.RootNode.Tag, String), 1, 2))
                                Case "DV", "SV"
                                    If UCase(Mid(CType(nodeget.RootNode.Tag, String), 1, 2)) = "SV" Then
                                        If SafeLogin() = False Then             'Do login in case of SV
                                            blnFlagDragDrop = False
                                            blnFlagGridDrag = False
                                            Exit Sub
                                        End If
                                    End If
                                    ' The shared buffers dsDragDrop, intCountFld and strEmpFld are
                                    ' reset before GetFolderFile, so this drag starts from empty
                                    ' state.
                                    dsDragDrop.Clear()
                                    intCountFld = 0
                                    ReDim strEmpFld(0)
                                    strEmpFld(0) = ""

                                    ' GetFolderFile is called with the node's Tag, its display
                                    ' text and its column 1 path, and then the target is focused
                                    ' before Paste4all(0) runs.
                                    GetFolderFile(CType(nodechild.Tag, String), nodechild.GetDisplayText(0), CType(nodechild(1), String))
                                    trvExplorer.FocusedNode = nodeget
                                    Paste4all(0)

                                    ' Both the source's old parent and the target are refreshed
                                    ' because either side may have changed.
                                    RefreshTree(parentNode)
                                    RefreshTree(trvExplorer.FocusedNode)
                                    FillTabPage()
                                ' Export from a DV/SV tree to a local folder: the node's path and
                                ' name go into a one-row DataTable with Path and Name columns,
                                ' which is handed to PasteFolderFile together with the target
                                ' path.
                                Case "LC"
                                    dsDragDrop.Clear()

                                    Dim dtab As DataTable = New DataTable
                                    Dim drow As DataRow
                                    Dim fdrcopy As frmProgress = Nothing
                                    Try
                                        dtab.Columns.Add("Path")
                                        dtab.Columns.Add("Name")

                                        fdrcopy = New frmProgress(True)
                                        fdrcopy.lblMsg.Text = "Exporting..."
                                        ' fileCount is zeroed before GetFileCount, and the value
                                        ' it leaves becomes the progress maximum, so the bar is
                                        ' set up before the form is shown.
                                        fileCount = 0
                                        GetFileCount(Path.GetFileName(CType(nodechild(1), String)))
                                        fdrcopy.pbcFile.Properties.Maximum = fileCount
                                        fdrcopy.Show()

                                        drow = dtab.NewRow()
                                        drow("Path") = nodechild(1)
                                        drow("Name") = nodechild(0)
                                        Dim objCheckinCheckout As New clsCheckinCheckout

                                        blnChrLimit = False
                                        ' The progress form is passed in so PasteFolderFile can
                                        ' report on it; the three False arguments are passed as
                                        ' they stand.
                                        objCheckinCheckout.PasteFolderFile(drow, CType(nodeget(1), String), False, fdrcopy, False, False)
                                        objCheckinCheckout = Nothing

                                        fdrcopy.Dispose()

                                        trvExplorer.FocusedNode = nodeget
                                        RefreshTree(parentNode)

                                        RefreshLocalComputer(trvExplorer.FocusedNode)
                                        FillTabPage()

                                        dtab.Dispose()
                                    Catch ex As Exception
                                        ' Export errors are always shown; full details appear only
                                        ' when Show_Error is set. Execution continues to the flag
                                        ' reset at the end either way.
                                        If Show_Error Then MessageBox.Show(ex.ToString) Else XtraMessageBox.Show(ex.Message, strDPETitle, MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                                    Finally
                                        ' The Finally disposes the progress form and table whether
                                        ' or not the export threw.
                                        If fdrcopy IsNot Nothing Then fdrcopy.Dispose()
                                        dtab.Dispose()
                                    End Try
                            End Select
                    End Select
                ElseIf blnFlagGridDrag = True Then

                    ' For a grid drag, the items come from the rows selected in gvActiveView, the
                    ' grid of the tab currently shown.
                    Dim i As Int16 = 0, arrSelectedRows() As Integer
                    arrSelectedRows = (gvActiveView.GetSelectedRows())

                    'Check the selected paths against the target
                    For i = 0 To arrSelectedRows.Length - 1
                        ' Rows whose Path is DBNull are skipped in this first check.
                        If gvActiveView.GetRowCellValue(arrSelectedRows(i), gvActiveView.Columns("Path")) IsNot DBNull.Value Then
                            Dim strpath As String = CType(gvActiveView.GetRowCellValue(arrSelectedRows(i), gvActiveView.Columns("Path")), String)
                            ' A selected item whose Path equals the target path would land on
                            ' itself, so it is refused with A69.
                            If StrComp(CType(nodeget(1), String), strpath, CompareMethod.Text) = 0 Then
                                XtraMessageBox.Show(Message("A68") & gvActiveView.GetRowCellValue(arrSelectedRows(i), gvActiveView.Columns("Name")) & Message("A69"), strDPETitle, MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                                blnFlagDragDrop = False
                                blnFlagGridDrag = False
                                Exit Sub
                            End If
                            ' The message names the item by the grid Name column for DV targets
                            ' and by the last segment of its path for other targets.
                            If FolderPosition(nodeget(1), strpath) <> 0 Then
                                If UCase(Mid(CType(nodeget.RootNode.Tag, String), 1, 2)) = "DV" Then
                                    XtraMessageBox.Show(Message("A68") & gvActiveView.GetRowCellValue(arrSelectedRows(i), gvActiveView.Columns("Name")) & Message("A71"), strDPETitle, MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                                Else
                                    XtraMessageBox.Show(Message("A68") & Path.GetFileName(strpath) & Message("A71"), strDPETitle, MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                                End If
                                blnFlagDragDrop = False
                                blnFlagGridDrag = False
                                Exit Sub
                            End If
                        End If
                    Next
                    Dim nodeTabPage As DevExpress.XtraTreeList.Nodes.TreeListNode
                    ' The source tab is the selected page; its node is compared with the target so
                    ' a drop back onto the same tab can be refused.
                    nodeTabPage = trvExplorer.FindNodeByID(CType(tabcMain.SelectedTabPage.Tag, Integer))

                    Select Case UCase(Mid(CType(nodeTabPage.RootNode.Tag, String), 1, 2))
                        Case "DV", "SV"
                            If nodeTabPage Is nodeget Then
                                arrSelectedRows = (gvActiveView.GetSelectedRows())
                                Dim strType As String
                                ' Only the first selected row is inspected: the first two
                                ' characters of its path's last segment choose A70 for "FL" or A69
                                ' for "FD". Any other value shows no message, but the drop is
                                ' still cancelled.
                                strType = UCase(Mid(Path.GetFileName(CType(gvActiveView.GetRowCellValue(arrSelectedRows(0), gvActiveView.Columns("Path")), String)), 1, 2))
                                If strType = "FL" Then
                                    XtraMessageBox.Show(Message("A68") & gvActiveView.GetRowCellValue(arrSelectedRows(0), gvActiveView.Columns("Name")) & Message("A70"), strDPETitle, MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                                ElseIf strType = "FD" Then
                                    XtraMessageBox.Show(Message("A68") & gvActiveView.GetRowCellValue(arrSelectedRows(0), gvActiveView.Columns("Name")) & Message("A69"), strDPETitle, MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                                End If
                                blnFlagDragDrop = False
                                blnFlagGridDrag = False
                                Exit Sub
                            Else
                                ' The source tab's node is stored in parentNode so it can be
                                ' refreshed after the paste.
                                parentNode = nodeTabPage
                                Select Case UCase(Mid(CType(nodeget.RootNode.Tag, String), 1, 2))
                                    Case "DV", "SV"
                                        If UCase(Mid(CType(nodeget.RootNode.Tag, String), 1, 2)) = "SV" Then
                                            If SafeLogin() = False Then             'Do login in case of SV
                                                blnFlagDragDrop = False
                                                blnFlagGridDrag = False
                                                Exit Sub
                                            End If
                                        End If
                                        arrSelectedRows = (gvActiveView.GetSelectedRows())
                                        For i = 0 To arrSelectedRows.Length - 1
                                            ' Unlike the first loop, this one converts Path with
                                            ' ToString, so a DBNull Path compares as an empty
                                            ' string and does not match.
                                            If StrComp(nodeget(1).ToString(), gvActiveView.GetRowCellValue(arrSelectedRows(i), gvActiveView.Columns("Path")).ToString(), CompareMethod.Text) = 0 Then
                                                XtraMessageBox.Show(Message("A68") & nodeget.GetDisplayText(0) & Message("A69"), strDPETitle, MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                                                blnFlagDragDrop = False
                                                blnFlagGridDrag = False
                                                Exit Sub
                                            End If
                                        Next
                                        trvExplorer.FocusedNode = nodeget
                                        ' dsDragDrop is emptied before copy4mLT, so Paste4all(0)
                                        ' works only on this drag's selection.
                                        dsDragDrop.Clear()
                                        'Copy For MLT
                                        copy4mLT()
                                        Paste4all(0)
                                        RefreshTree(parentNode)
                                        RefreshTree(trvExplorer.FocusedNode)
                                        FillTabPage()
                                    Case "LC"
                                        ' For a local target, copy4mGrid is given the destination
                                        ' folder path directly.
                                        copy4mGrid(CStr(nodeget(1)))
                                        trvExplorer.FocusedNode = nodeget

                                        RefreshTree(parentNode)
                                        RefreshLocalComputer(trvExplorer.FocusedNode)
                                        FillTabPage()
                                End Select
                            End If
                        Case "LC"
                            If nodeTabPage Is nodeget Then
                                arrSelectedRows = (gvActiveView.GetSelectedRows())
                                ' Only the first selected row decides the message: a file gets A70
                                ' and a folder gets A69. A path that is neither gets no message,
                                ' but the drop is still cancelled.
                                Dim SelectedPath As String = CType(gvActiveView.GetRowCellValue(arrSelectedRows(0), gvActiveView.Columns("Path")), String)
                                If File.Exists(SelectedPath) = True Then
                                    XtraMessageBox.Show(Message("A68") & Path.GetFileName(SelectedPath) & Message("A70"), strDPETitle, MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                                ElseIf System.IO.Directory.Exists(SelectedPath) = True Then
                                    XtraMessageBox.Show(Message("A68") & Path.GetFileName(SelectedPath) & Message("A69"), strDPETitle, MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                                End If
                                blnFlagDragDrop = False
                                blnFlagGridDrag = False
                                Exit Sub
                            Else
                                parentNode = nodeTabPage
                                Select Case UCase(Mid(CType(nodeget.RootNode.Tag, String), 1, 2))
                                    Case "DV", "SV"
                                        If UCase(Mid(CType(nodeget.RootNode.Tag, String), 1, 2)) = "SV" Then
                                            If SafeLogin() = False Then             'Do login in case of SV
                                                blnFlagDragDrop = False
                                                blnFlagGridDrag = False
                                                Exit Sub
                                            End If
                                        End If
                                        arrSelectedRows = (gvActiveView.GetSelectedRows())

                                        ' The array has one slot per selected row; with no
                                        ' selection the upper bound is -1, which gives an empty
                                        ' array.
                                        Dim files(arrSelectedRows.Length - 1) As String
                                        For i = 0 To arrSelectedRows.Length - 1
                                            files(i) = CType(gvActiveView.GetRowCellValue(arrSelectedRows(i), gvActiveView.Columns("Path")), String)
                                        Next
                                        trvExplorer.FocusedNode = nodeget

                                        fobjFile = New frmAddFileFolder(CType(trvExplorer.FocusedNode(1), String), True)
                                        fobjFile.fillList(files)
                                        fobjFile.ShowDialog()
                                        fobjFile = Nothing
                                        RefreshTree(trvExplorer.FocusedNode)
                                        FillTabPage()
                                    Case "LC"
                                        arrSelectedRows = (gvActiveView.GetSelectedRows())
                                        Dim strpath As String
                                        For i = 0 To arrSelectedRows.Length - 1
                                            If StrComp(nodeget(1).ToString(), gvActiveView.GetRowCellValue(arrSelectedRows(i), gvActiveView.Columns("Path")).ToString(), CompareMethod.Text) = 0 Then
                                                XtraMessageBox.Show(Message("A68") & nodeget.GetDisplayText(0) & Message("A69"), strDPETitle, MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                                                blnFlagDragDrop = False
                                                blnFlagGridDrag = False
                                                Exit Sub
                                            End If
                                        Next
                                        ' The copy pass runs only after no selected path matched
                                        ' the target; files are overwritten by name and folders
                                        ' are copied under their own name.
                                        For i = 0 To arrSelectedRows.Length - 1
                                            strpath = CType(gvActiveView.GetRowCellValue(arrSelectedRows(i), gvActiveView.Columns("Path")), String)

                                            If File.Exists(strpath) = True Then
                                                File.Copy(strpath, CStr(nodeget(1) & Path.DirectorySeparatorChar & Path.GetFileName(strpath)), True)
                                            ElseIf System.IO.Directory.Exists(strpath) = True Then
                                                copyDirectory(strpath, CStr(nodeget(1) & Path.DirectorySeparatorChar & Path.GetFileName(strpath)))
                                            End If
                                        Next

                                        trvExplorer.FocusedNode = nodeget
                                        ' A move deletes the sources only after every copy has
                                        ' finished, so a copy that throws leaves all sources in
                                        ' place.
                                        If blnFlagDragCopy = False Then
                                            For i = 0 To arrSelectedRows.Length - 1
                                                strpath = CType(gvActiveView.GetRowCellValue(arrSelectedRows(i), gvActiveView.Columns("Path")), String)
                                                ' For example, a source D:\x dropped on C:\y fails
                                                ' the "D:" prefix test and is kept, so the result is
                                                ' a copy.
                                                If trvExplorer.FocusedNode(1).ToString.StartsWith(strpath.Substring(0, 2)) Then              'Move only when dropping on the same drive
                                                    If File.Exists(strpath) = True Then
                                                        ' Files are deleted with File.Delete and folders
                                                        ' recursively with Directory.Delete.
                                                        File.Delete(strpath)
                                                    ElseIf System.IO.Directory.Exists(strpath) = True Then
                                                        Directory.Delete(strpath, True)
                                                    End If
                                                End If
                                            Next
                                            ' The source tab's folder is reloaded once, after all
                                            ' deletions.
                                            RefreshLocalComputer(parentNode)
                                        End If

                                        RefreshLocalComputer(trvExplorer.FocusedNode)
                                        FillTabPage()
                                End Select
                            End If
                    End Select
                End If
            End If
            ' Normal end: both drag flags are cleared so the next drag starts fresh.
            blnFlagDragDrop = False
            blnFlagGridDrag = False

        Catch ex As Exception
            ' The flags are reset and the error is shown; full details appear only when
            ' Show_Error is set.
            blnFlagDragDrop = False
            blnFlagGridDrag = False
            If Show_Error Then MessageBox.Show(ex.ToString) Else XtraMessageBox.Show(ex.Message, strDPETitle, MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

End Class
