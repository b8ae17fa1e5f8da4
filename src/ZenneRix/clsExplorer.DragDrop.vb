Option Strict Off
Option Explicit On 
Imports FirebirdSql.Data.Firebird
Imports System.IO
Imports Microsoft.Win32
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraEditors.Repository
Imports DevelopDotNet.Compression.Zip
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes

Partial Public Class clsExplorer

    'Events
#Region "Events"

#Region "Drag Drop Event"
    ''' <summary>
    ''' Handles a drop on the explorer grid. It finds the target: the row under the cursor, or the
    ''' displayed folder or focused tree node when the drop lands below the rows. It refuses drops
    ''' into the source folder or one of its descendants, then copies or moves the dragged items. A
    ''' first phase reads the drag data (a tree node, selected grid rows when blnFlagGridDrag is
    ''' set, or shell paths) into ptn, ptnSource, ptnSourceParent, arr4mLtCopy and blnFlagFolder,
    ''' and a second phase reads them to pick the paste path. Sources and targets are classed by the
    ''' first two letters of their root node's tag: "DV"/"SV" go through objMain's paste routines or
    ''' the add-file dialog, "LC" through direct File and Directory copies. blnFlagDragDrop and
    ''' blnFlagGridDrag on objMain are cleared before each normal or early return, but not when the
    ''' outer Catch handles an exception.
    ''' </summary>
    Private Sub gdExplorer_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles gdExplorer.DragDrop
        ' Starts False and is set only for "DV", "SV" or "LC" sources, so any other root tag, and
        ' every shell drop, leaves it False for the second phase.
        Dim blnFlagFolder As Boolean
        ' ptnSource is assigned only when a single tree node is dragged, and the move branches
        ' later read its path and remove it from the tree. ptnSourceParent is the node refreshed
        ' after a vault paste.
        Dim ptnSource, ptn, ptnSourceParent As TreeListNode
        ' Holds local source paths: one entry for a dragged "LC" node, or one per selected row for
        ' an "LC" grid drag.
        Dim arr4mLtCopy() As String
        Try
            Dim hi As GridHitInfo
            ' The drop point arrives in screen coordinates and is converted to grid client
            ' coordinates before the hit test. RowHandle is negative when no data row is under the
            ' cursor.
            hi = Me.gvExplorer.CalcHitInfo(Me.gdExplorer.PointToClient(New Point(e.X, e.Y)))

            ' Each early exit below clears this again together with blnFlagGridDrag before
            ' leaving.
            MainModule.objMain.blnFlagDragDrop = True
            ' Any effect other than Copy is handled as a move.
            If e.Effect = DragDropEffects.Copy Then
                MainModule.objMain.blnFlagDragCopy = True
            Else
                MainModule.objMain.blnFlagDragCopy = False
            End If
            ' This check runs only when a tree node is carried in the drag data. Grid-row drags
            ' and shell drops skip it and are checked later or not at all.
            If e.Data.GetDataPresent(GetType(TreeListNode)) = True Then 'for preventing the paste in same folder and sub folder and also in file
                ' Item(1) of a tree node holds its path, which is why it is compared with the
                ' grid's Path column below.
                ptn = CType(e.Data.GetData(GetType(TreeListNode)), TreeListNode)

                ' A "b" row supplies its own target path through its Path cell. A "c" row, like
                ' empty space, falls back to the displayed folder.
                If hi.RowHandle >= 0 AndAlso Me.gvExplorer.GetRowCellValue(hi.RowHandle, "Tag") = "b" Then
                    ' Rejects dropping a folder onto the row for itself or for its own parent,
                    ' e.g. node "C:\A\B" onto row "C:\A".
                    If StrComp(ptn.Item(1).ToString, Me.gvExplorer.GetRowCellValue(hi.RowHandle, gvExplorer.Columns.Item("Path")).ToString, CompareMethod.Text) = 0 OrElse StrComp(ptn.ParentNode.Item(1).ToString, Me.gvExplorer.GetRowCellValue(hi.RowHandle, gvExplorer.Columns.Item("Path")).ToString, CompareMethod.Text) = 0 Then             'prevent the paste in same folder
                        ' Rejection messages wrap the dragged item's name with keyed strings: A69
                        ' marks a drop into the same folder, A71 a drop into its own subfolder,
                        ' and A70 (further down) an existing file in the same folder.
                        DevExpress.XtraEditors.XtraMessageBox.Show(Message("A68") & ptn.GetDisplayText(0) & Message("A69"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        MainModule.objMain.blnFlagDragDrop = False
                        MainModule.objMain.blnFlagGridDrag = False

                        Return
                    End If
                    ' Rejects dropping into a descendant: target "C:\A\B\C" contains source
                    ' "C:\A\B\" (compared with a trailing separator, so "C:\A\B2" is allowed).
                    If FolderPosition(Me.gvExplorer.GetRowCellValue(hi.RowHandle, gvExplorer.Columns.Item("Path")).ToString, ptn.Item(1)) > 0 Then
                        DevExpress.XtraEditors.XtraMessageBox.Show(Message("A68") & ptn.GetDisplayText(0) & Message("A71"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        MainModule.objMain.blnFlagDragDrop = False
                        MainModule.objMain.blnFlagGridDrag = False
                        Return
                    End If
                ElseIf hi.RowHandle < 0 OrElse Me.gvExplorer.GetRowCellValue(hi.RowHandle, "Tag") = "c" Then
                    ' With no row hit or a "c" row, the target is the folder on display, whose
                    ' node id is kept in tpExplorer.Tag.
                    If ptn.ParentNode.Id = CInt(Me.tpExplorer.Tag) Then  'for preventing not paste in same folder and sub folder and also in file
                        DevExpress.XtraEditors.XtraMessageBox.Show(Message("A68") & ptn.GetDisplayText(0) & Message("A69"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        MainModule.objMain.blnFlagDragDrop = False
                        MainModule.objMain.blnFlagGridDrag = False
                        Return
                    End If

                    ' The FolderPosition is used as a Boolean here, and any nonzero position
                    ' counts as a match under Option Strict Off.
                    If FolderPosition(Me.trvExplorer.FindNodeByID(Me.tpExplorer.Tag).Item(1), ptn.Item(1)) Then
                        DevExpress.XtraEditors.XtraMessageBox.Show(Message("A68") & ptn.GetDisplayText(0) & Message("A71"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        MainModule.objMain.blnFlagDragDrop = False
                        MainModule.objMain.blnFlagGridDrag = False
                        Return
                    End If
                End If
            End If

            ' The source-gathering phase runs for every drop that is not a shell file list, so
            ' both tree-node drags and grid-row drags pass through here.
            If Not e.Data.GetDataPresent(DataFormats.FileDrop) Then
                Dim strTargetRoot, strSourceRoot As String
                Dim i, n As Short
                Dim range() As Integer
                ' Without a dragged node the drag came from grid rows, so the source node is the
                ' folder on display.
                If e.Data.GetDataPresent(GetType(DevExpress.XtraTreeList.Nodes.TreeListNode)) Then
                    ptn = CType(e.Data.GetData(GetType(DevExpress.XtraTreeList.Nodes.TreeListNode)), DevExpress.XtraTreeList.Nodes.TreeListNode)
                Else
                    ' tpExplorer.Tag holds the id of the folder node whose contents the grid
                    ' shows, and FindNodeByID turns it back into that node.
                    ptn = Me.trvExplorer.FindNodeByID(Me.tpExplorer.Tag)
                End If
                ' The source's root tag decides how the copy is done, and only its first two
                ' characters, uppercased, are compared.
                strSourceRoot = UCase(Mid(ptn.RootNode.Tag, 1, 2))

                ' For a vault source, a single dragged node is recorded and passed to
                ' GetFolderFile, while a grid drag calls copy4mLT instead. dsDragDrop is cleared
                ' first in both cases.
                If strSourceRoot = "DV" OrElse strSourceRoot = "SV" Then
                    ' When blnFlagGridDrag is True the drag is treated as coming from grid rows,
                    ' and no node identity is kept in ptnSource.
                    If MainModule.objMain.blnFlagGridDrag = False Then
                        ptnSourceParent = ptn.ParentNode
                        ptnSource = ptn
                        ' Cleared first so it holds nothing from an earlier drag.
                        MainModule.dsDragDrop.Clear()
                        ' GetFolderFile is called only when the target is also a vault root. A
                        ' vault node dropped under an "LC" root gathers nothing here, and the
                        ' export further down builds its source row straight from ptn.
                        strTargetRoot = UCase(Mid(Me.trvExplorer.FindNodeByID(Me.tpExplorer.Tag).RootNode.Tag, 1, 2))
                        If strTargetRoot = "DV" OrElse strTargetRoot = "SV" Then
                            If MainModule.objMain.blnFlagDragCopy Then
                                ' The same call is made for both copy and move.
                                MainModule.objMain.GetFolderFile(ptn.Tag, ptn.GetDisplayText(0), ptn.Item(1))
                            Else
                                If MainModule.objMain.blnFlagDragCopy = False Then
                                    MainModule.objMain.GetFolderFile(ptn.Tag, ptn.GetDisplayText(0), ptn.Item(1))
                                End If
                            End If
                        End If
                    Else

                        If Not e.Data.GetDataPresent(DataFormats.FileDrop) Then
                            ' For a grid drag the displayed folder stands in as the source parent.
                            ptnSourceParent = ptn
                            MainModule.dsDragDrop.Clear()

                            ' No argument is passed, so the selected rows are not handed over from
                            ' this handler.
                            MainModule.objMain.copy4mLT()
                        End If
                    End If
                    ' blnFlagFolder is True only when the source's root tag is "DV" or "SV". It
                    ' does not tell whether the item is a folder. "LC" sources and shell file
                    ' drops leave it False, and every paste branch below picks vault calls or
                    ' file-system copies on this flag alone.
                    blnFlagFolder = True
                ElseIf strSourceRoot = "LC" Then
                    ' A local source yields paths rather than vault data: a single node gives its
                    ' own path, and a grid drag gives the Path of every selected row.
                    If MainModule.objMain.blnFlagGridDrag = False Then
                        ptnSourceParent = ptn.ParentNode
                        ptnSource = ptn
                        ' ReDim without Preserve discards any earlier content, so the array holds
                        ' exactly this node's path.
                        ReDim arr4mLtCopy(0)
                        arr4mLtCopy(0) = ptn.Item(1)
                    Else
                        If Not e.Data.GetDataPresent(DataFormats.FileDrop) Then
                            ptnSourceParent = ptn
                            ' GetSelectedRows returns row handles, and each one is turned into a
                            ' path through the Path column of the same view.
                            range = MainModule.objMain.gvActiveView.GetSelectedRows()
                            ' With no rows selected this gives an empty array, and nothing is
                            ' copied later.
                            ReDim arr4mLtCopy(range.Length - 1)
                            For i = 0 To range.Length - 1
                                ' The rows are read from objMain.gvActiveView rather than
                                ' gvExplorer, so the selection comes from whichever view objMain
                                ' holds as active.
                                arr4mLtCopy(i) = MainModule.objMain.gvActiveView.GetRowCellValue(range(i), MainModule.objMain.gvActiveView.Columns.Item("Path"))
                            Next
                        End If
                    End If
                    ' Set explicitly so that "LC" sources take the file-system or add-file-dialog
                    ' branches in the second phase.
                    blnFlagFolder = False
                End If
            End If

            ' The second phase works on a drop onto a data row. The Else branch further down
            ' handles drops below the last row.
            If hi.RowHandle >= 0 Then
                ' The code below reads FocusedRowHandle and expects it to be the row under the
                ' cursor, so that row is focused first.
                Me.gvExplorer.FocusedRowHandle = hi.RowHandle
                If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                    Dim filePaths() As String
                    Dim i, strTargetRoot As String
                    Dim j, n As Short
                    ' FileDrop data is an array of full paths, and it can mix files and folders.
                    filePaths = CType(e.Data.GetData(DataFormats.FileDrop), String())
                    ' The target root comes from the displayed folder's node, not from the row
                    ' that was hit.
                    strTargetRoot = UCase(Mid(Me.trvExplorer.FindNodeByID(Me.tpExplorer.Tag).RootNode.Tag, 1, 2))

                    If strTargetRoot = "DV" OrElse strTargetRoot = "SV" Then
                        ' Files dropped from the shell into the vault are always copied, whatever
                        ' effect the drag ended with.
                        MainModule.objMain.blnFlagDragCopy = True
                        ' A "b" row opens the dialog on the row's Path, and a "c" row on the
                        ' focused tree node's path. Here the Path column's Caption is passed as
                        ' the field name, so the caption must match the field.
                        If (Me.gvExplorer.GetRowCellValue(hi.RowHandle, "Tag") = "b") Then
                            MainModule.fobjFile = New frmAddFileFolder(CStr(Me.gvExplorer.GetRowCellValue(Me.gvExplorer.FocusedRowHandle, Me.gvExplorer.Columns.Item("Path").Caption)), True)
                        ElseIf (Me.gvExplorer.GetRowCellValue(hi.RowHandle, "Tag") = "c") Then
                            MainModule.fobjFile = New frmAddFileFolder(CStr(objMain.trvExplorer.FocusedNode.Item(1)), True)
                        End If
                        ' The dropped paths are loaded into the dialog before it is shown.
                        MainModule.fobjFile.fillList(filePaths)
                        ' The dialog is modal, so the tree and list are refreshed only after it
                        ' closes.
                        MainModule.fobjFile.ShowDialog()
                        ' The focused node is refreshed, then the grid is refilled from it through
                        ' FillTabPage.
                        MainModule.objMain.RefreshTree(Me.trvExplorer.FocusedNode)
                        MainModule.objMain.FillTabPage()
                        MainModule.objMain.blnFlagDragDrop = False
                        MainModule.objMain.blnFlagGridDrag = False
                        Exit Sub
                    ElseIf strTargetRoot = "LC" Then
                        j = 0
                        ' Every dropped path is checked before anything is copied, so one rejected
                        ' path aborts the whole drop and nothing is written.
                        For n = 0 To filePaths.Length - 1
                            ' Each path is checked against the target differently for "b" and "c"
                            ' rows. Any other tag is not checked here.
                            If (Me.gvExplorer.GetRowCellValue(hi.RowHandle, "Tag") = "b") Then
                                ' FolderPosition compares the paths as folders. Dropping "C:\Docs"
                                ' onto a row whose path is "C:\Docs\Sub" matches at position 1 and
                                ' is rejected as a drop into its own subfolder; a row "C:\Docs2"
                                ' does not match.
                                If FolderPosition(CStr(Me.gvExplorer.GetRowCellValue(Me.gvExplorer.FocusedRowHandle, Me.gvExplorer.Columns.Item("Path"))), filePaths(n)) <> 0 Then
                                    DevExpress.XtraEditors.XtraMessageBox.Show(Message("A68") & Path.GetFileName(filePaths(n)) & Message("A71"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    MainModule.objMain.blnFlagDragDrop = False
                                    MainModule.objMain.blnFlagGridDrag = False
                                    Exit Sub
                                ElseIf StrComp(CStr(Me.gvExplorer.GetRowCellValue(Me.gvExplorer.FocusedRowHandle, Me.gvExplorer.Columns.Item("Path"))), filePaths(n).Substring(0, filePaths(n).LastIndexOf("\")), CompareMethod.Text) = 0 Then
                                    If File.Exists(filePaths(n)) Then
                                        DevExpress.XtraEditors.XtraMessageBox.Show(Message("A68") & Path.GetFileName(filePaths(n)) & Message("A70"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Else
                                        DevExpress.XtraEditors.XtraMessageBox.Show(Message("A68") & Path.GetFileName(filePaths(n)) & Message("A69"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End If
                                    MainModule.objMain.blnFlagDragDrop = False
                                    MainModule.objMain.blnFlagGridDrag = False

                                    Exit Sub
                                End If
                            ElseIf (Me.gvExplorer.GetRowCellValue(hi.RowHandle, "Tag") = "c") Then
                                ' For a "c" row the same two checks run against the focused tree
                                ' node's path, using Path.GetDirectoryName in place of the
                                ' substring.
                                If StrComp(Path.GetDirectoryName(filePaths(n)), CStr(Me.trvExplorer.FocusedNode.Item(1)), CompareMethod.Text) = 0 Then
                                    If File.Exists(filePaths(n)) Then
                                        DevExpress.XtraEditors.XtraMessageBox.Show(Message("A68") & Path.GetFileName(filePaths(n)) & Message("A70"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Else
                                        DevExpress.XtraEditors.XtraMessageBox.Show(Message("A68") & Path.GetFileName(filePaths(n)) & Message("A69"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End If
                                    MainModule.objMain.blnFlagDragDrop = False
                                    MainModule.objMain.blnFlagGridDrag = False
                                    Exit Sub
                                ElseIf FolderPosition(CStr(Me.trvExplorer.FocusedNode.Item(1)), filePaths(n)) Then
                                    DevExpress.XtraEditors.XtraMessageBox.Show(Message("A68") & Path.GetFileName(filePaths(n)) & Message("A71"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    MainModule.objMain.blnFlagDragDrop = False
                                    MainModule.objMain.blnFlagGridDrag = False
                                    Exit Sub
                                End If
                            End If
                        Next
                        ' Reached only when every path passed the checks above. Each path is
                        ' copied as a file or a whole folder, depending on what exists on disk.
                        For j = 0 To filePaths.Length - 1
                            If File.Exists(filePaths(j)) Then
                                If (Me.gvExplorer.GetRowCellValue(hi.RowHandle, "Tag") = "b") Then
                                    ' Copies overwrite a file of the same name without asking. The
                                    ' destination is the target path plus the file name, so
                                    ' "C:\In\a.txt" dropped on "D:\Out" becomes "D:\Out\a.txt".
                                    ' Paths that are neither a file nor a folder are skipped.
                                    File.Copy(filePaths(j), CStr(Me.gvExplorer.GetRowCellValue(Me.gvExplorer.FocusedRowHandle, Me.gvExplorer.Columns.Item("Path")) & Path.DirectorySeparatorChar & Path.GetFileName(filePaths(j))), True)
                                ElseIf (Me.gvExplorer.GetRowCellValue(hi.RowHandle, "Tag") = "c") Then
                                    ' For a "c" row the destination folder is the focused tree
                                    ' node's path.
                                    File.Copy(filePaths(j), CStr(Me.trvExplorer.FocusedNode.Item(1) & Path.DirectorySeparatorChar & Path.GetFileName(filePaths(j))), True)
                                End If
                            ElseIf Directory.Exists(filePaths(j)) Then
                                If (Me.gvExplorer.GetRowCellValue(hi.RowHandle, "Tag") = "b") Then
                                    ' A dropped folder keeps its name under the target, so
                                    ' "C:\Src\Pics" dropped on row "D:\Out" is copied to
                                    ' "D:\Out\Pics".
                                    MainModule.objMain.copyDirectory(filePaths(j), CStr(Me.gvExplorer.GetRowCellValue(Me.gvExplorer.FocusedRowHandle, Me.gvExplorer.Columns.Item("Path")) & Path.DirectorySeparatorChar & Path.GetFileName(filePaths(j))))
                                ElseIf (Me.gvExplorer.GetRowCellValue(hi.RowHandle, "Tag") = "c") Then
                                    MainModule.objMain.copyDirectory(filePaths(j), CStr(Me.trvExplorer.FocusedNode.Item(1) & Path.DirectorySeparatorChar & Path.GetFileName(filePaths(j))))
                                End If
                            End If
                        Next
                    End If
                Else


                    ' An internal drag onto a row: a single tree-node drag is handled here, and a
                    ' grid-row drag in the Else branch.
                    If MainModule.objMain.blnFlagGridDrag = False Then
                        Dim strTargetRoot As String
                        Me.gvExplorer.FocusedRowHandle = hi.RowHandle
                        ' As with shell drops, the target root is taken from the displayed
                        ' folder's node.
                        strTargetRoot = UCase(Mid(Me.trvExplorer.FindNodeByID(Me.tpExplorer.Tag).RootNode.Tag, 1, 2))

                        If strTargetRoot = "DV" OrElse strTargetRoot = "SV" Then
                            ' Later reads of FocusedNode must see the displayed folder, so it is
                            ' focused before pasting.
                            Me.trvExplorer.FocusedNode = Me.trvExplorer.FindNodeByID(Me.tpExplorer.Tag)
                            If blnFlagFolder Then
                                ' The Tag is read from FocusedRowHandle, which was set to the hit
                                ' row above. A row with any other tag pastes nothing but is still
                                ' refreshed.
                                If (Me.gvExplorer.GetRowCellValue(Me.gvExplorer.FocusedRowHandle, "Tag") = "b") Then
                                    ' Argument 1 is used for a "b" row and 0 for a "c" row; a drop
                                    ' on empty space below also uses 0.
                                    MainModule.objMain.Paste4all(1)
                                ElseIf (Me.gvExplorer.GetRowCellValue(Me.gvExplorer.FocusedRowHandle, "Tag") = "c") Then
                                    MainModule.objMain.Paste4all(0)
                                End If
                                ' The source's parent is refreshed here and the target is
                                ' refreshed after this block.
                                MainModule.objMain.RefreshTree(ptnSourceParent)
                            Else
                                ' A local source dropped on a vault target goes through the
                                ' add-file dialog, listing the paths gathered in arr4mLtCopy.
                                If blnFlagFolder = False Then
                                    If (Me.gvExplorer.GetRowCellValue(Me.gvExplorer.FocusedRowHandle, "Tag") = "b") Then
                                        MainModule.fobjFile = New frmAddFileFolder(CStr(Me.gvExplorer.GetRowCellValue(hi.RowHandle, Me.gvExplorer.Columns.Item("Path"))), True)
                                    ElseIf (Me.gvExplorer.GetRowCellValue(Me.gvExplorer.FocusedRowHandle, "Tag") = "c") Then
                                        MainModule.fobjFile = New frmAddFileFolder(CStr(MainModule.objMain.trvExplorer.FocusedNode.Item(1)), True)
                                    End If
                                    MainModule.fobjFile.fillList(arr4mLtCopy)
                                    MainModule.fobjFile.ShowDialog()
                                    ' The reference is cleared once the modal dialog has closed.
                                    MainModule.fobjFile = Nothing
                                End If
                            End If

                            ' The target, now the focused displayed folder, is refreshed and the
                            ' grid refilled.
                            MainModule.objMain.RefreshTree(Me.trvExplorer.FocusedNode)
                            MainModule.objMain.FillTabPage()
                        ElseIf strTargetRoot = "LC" Then
                            ' A vault node dropped into a local folder is exported through
                            ' clsCheckinCheckout, which is given a one-row source built from the
                            ' node's path and name.
                            If blnFlagFolder Then
                                Dim dtSource As DataTable
                                Dim drSource As DataRow
                                Dim frmprog As frmProgress
                                Dim objchk As clsCheckinCheckout
                                ' The table only supplies the Path and Name columns; drSource is never
                                ' added to it.
                                dtSource = New DataTable
                                Try
                                    dtSource.Columns.Add("Path")
                                    dtSource.Columns.Add("Name")
                                    drSource = dtSource.NewRow
                                    drSource.Item("Path") = ptn.Item(1)
                                    drSource.Item("Name") = ptn.Item(0)
                                    ' The progress form is created before the count so its bar
                                    ' maximum can be set before it is shown.
                                    frmprog = New frmProgress(True)
                                    frmprog.lblMsg.Text = "Exporting..."
                                    ' fileCount is zeroed before GetFileCount and then used as the
                                    ' progress bar maximum.
                                    MainModule.fileCount = 0
                                    ' Only the last segment of the node's path is passed, through
                                    ' Path.GetFileName.
                                    MainModule.GetFileCount(Path.GetFileName(ptn.Item(1)))
                                    frmprog.pbcFile.Properties.Maximum = fileCount
                                    frmprog.Show()
                                    objchk = New clsCheckinCheckout
                                    ' The "c" branch below reads FocusedNode for its destination,
                                    ' so the displayed folder is focused first.
                                    Me.trvExplorer.FocusedNode = Me.trvExplorer.FindNodeByID(Me.tpExplorer.Tag)

                                    ' A "z" row is accepted here too, and its own Path cell is the
                                    ' destination.
                                    If (Me.gvExplorer.GetRowCellValue(Me.gvExplorer.FocusedRowHandle, "Tag") = "b") Then
                                        objchk.PasteFolderFile(drSource, CStr(Me.gvExplorer.GetRowCellValue(hi.RowHandle, Me.gvExplorer.Columns.Item("Path"))), False, frmprog, False, False)
                                    ElseIf (Me.gvExplorer.GetRowCellValue(Me.gvExplorer.FocusedRowHandle, "Tag") = "c") Then
                                        objchk.PasteFolderFile(drSource, CStr(Me.trvExplorer.FocusedNode.Item(1)), False, frmprog, False, False)
                                    ElseIf (Me.gvExplorer.GetRowCellValue(Me.gvExplorer.FocusedRowHandle, "Tag") = "z") Then
                                        objchk.PasteFolderFile(drSource, CStr(Me.gvExplorer.GetRowCellValue(Me.gvExplorer.FocusedRowHandle, "Path")), False, frmprog, False, False)
                                    End If
                                    ' The progress form is disposed only on success. The Catch
                                    ' below disposes it on failure.
                                    frmprog.Dispose()
                                    objchk = Nothing
                                    ' Local targets are refreshed with RefreshLocalComputer rather
                                    ' than RefreshTree.
                                    MainModule.objMain.RefreshLocalComputer(Me.trvExplorer.FocusedNode)
                                    MainModule.objMain.FillTabPage()
                                    dtSource.Dispose()
                                Catch ex As Exception
                                    ' frmprog is still Nothing if the failure came before it was
                                    ' created, hence the check. Execution then continues to the
                                    ' flag reset at the end of the handler.
                                    If frmprog IsNot Nothing Then frmprog.Dispose()
                                    If Show_Error Then MessageBox.Show(ex.ToString)
                                    Exit Try
                                End Try

                            Else
                                ' A local node dropped on a local row is copied with copyDirectory
                                ' and, for a move, deleted afterwards.
                                If blnFlagFolder = False Then
                                    Me.trvExplorer.FocusedNode = Me.trvExplorer.FindNodeByID(Me.tpExplorer.Tag)
                                    If (Me.gvExplorer.GetRowCellValue(Me.gvExplorer.FocusedRowHandle, "Tag") = "b") Then
                                        MainModule.objMain.copyDirectory(arr4mLtCopy(0), CStr(Me.gvExplorer.GetRowCellValue(hi.RowHandle, Me.gvExplorer.Columns.Item("Path")) & Path.DirectorySeparatorChar & Path.GetFileName(arr4mLtCopy(0))))
                                    ElseIf (Me.gvExplorer.GetRowCellValue(Me.gvExplorer.FocusedRowHandle, "Tag") = "c") Then
                                        MainModule.objMain.copyDirectory(arr4mLtCopy(0), CStr(Me.trvExplorer.FocusedNode.Item(1) & Path.DirectorySeparatorChar & Path.GetFileName(arr4mLtCopy(0))))
                                    ElseIf (Me.gvExplorer.GetRowCellValue(Me.gvExplorer.FocusedRowHandle, "Tag") = "z") Then
                                        ' A "z" row uses the hit row's Path as the destination,
                                        ' like a "b" row.
                                        MainModule.objMain.copyDirectory(arr4mLtCopy(0), CStr(Me.gvExplorer.GetRowCellValue(hi.RowHandle, Me.gvExplorer.Columns.Item("Path")) & Path.DirectorySeparatorChar & Path.GetFileName(arr4mLtCopy(0))))
                                    End If

                                    ' If the source folder is on the same drive then i am deleting.
                                    If (arr4mLtCopy(0).StartsWith(Me.gvExplorer.GetRowCellValue(hi.RowHandle, Me.gvExplorer.Columns.Item("Path")).ToString.Substring(0, 2))) AndAlso (MainModule.objMain.blnFlagDragCopy = False) Then
                                        ' The source folder is deleted recursively, and its node
                                        ' is removed from the tree so the tree does not show a
                                        ' folder that no longer exists.
                                        Directory.Delete(CStr(ptnSource.Item(1)), True)
                                        Me.trvExplorer.DeleteNode(ptnSource)
                                    End If

                                    MainModule.objMain.RefreshLocalComputer(Me.trvExplorer.FocusedNode)
                                    MainModule.objMain.FillTabPage()
                                End If



                            End If
                        End If
                    Else
                        ' A grid-row drag dropped onto a row. The sources were gathered in the
                        ' first phase from the selected rows.
                        Dim i As Short
                        Dim strSourcePath As String
                        Me.gvExplorer.FocusedRowHandle = hi.RowHandle
                        If blnFlagFolder Then
                            ' Rows dragged from a vault folder are always pasted with argument 1;
                            ' the target row's tag is not consulted.
                            MainModule.objMain.Paste4all(1)
                            MainModule.objMain.RefreshTree(Me.trvExplorer.FocusedNode)
                        ElseIf blnFlagFolder = False Then
                            ' The default destination is the hit row's Path, and it is overridden
                            ' for a "c" row just below.
                            Dim strDest As String = CStr(Me.gvExplorer.GetRowCellValue(hi.RowHandle, Me.gvExplorer.Columns.Item("Path")))
                            If Me.gvExplorer.GetRowCellValue(hi.RowHandle, "Tag") = "c" Then strDest = CStr(Me.trvExplorer.FindNodeByID(Me.tpExplorer.Tag).Item(1))

                            ' Each selected source is copied as a file or a folder according to
                            ' what exists on disk. Paths that are neither are skipped.
                            For i = 0 To arr4mLtCopy.Length - 1
                                strSourcePath = arr4mLtCopy(i)
                                If File.Exists(strSourcePath) Then
                                    ' Grid-row copies go into the drop row's Path, or into the
                                    ' displayed folder for a "c" row.
                                    File.Copy(strSourcePath, strDest & Path.DirectorySeparatorChar & Path.GetFileName(strSourcePath), True)
                                ElseIf Directory.Exists(strSourcePath) Then
                                    MainModule.objMain.copyDirectory(strSourcePath, strDest & Path.DirectorySeparatorChar & Path.GetFileName(strSourcePath))
                                End If
                            Next
                            ' If it is a move then i am deleting the sources.
                            If MainModule.objMain.blnFlagDragCopy = False Then
                                ' Deletion starts only after every copy has finished, so a copy
                                ' that throws stops the handler before any source is removed.
                                For i = 0 To arr4mLtCopy.Length - 1
                                    strSourcePath = arr4mLtCopy(i)
                                    If File.Exists(strSourcePath) Then
                                        File.Delete(strSourcePath)
                                    ElseIf Directory.Exists(strSourcePath) Then
                                        Directory.Delete(strSourcePath, True)
                                    End If
                                Next
                            End If
                            ' The focused tree node is refreshed, and FillTabPage then refills the
                            ' grid for both vault and local sources.
                            MainModule.objMain.RefreshLocalComputer(Me.trvExplorer.FocusedNode)
                        End If
                        MainModule.objMain.FillTabPage()

                    End If
                End If
            Else
                ' For a drop below the rows, the target is the focused tree node, not the node
                ' whose id is in tpExplorer.Tag.
                If e.Data.GetDataPresent(DataFormats.FileDrop) Then 'for drag and drop in toocontrol with treelist
                    Dim filePaths() As String
                    Dim i, strTargetRoot As String
                    Dim j As Short
                    Dim n As Short
                    ' As with row drops, the list can hold both files and folders.
                    filePaths = CType(e.Data.GetData(DataFormats.FileDrop), String())

                    ' Unlike the row branch, the target root is taken from the focused tree node
                    ' rather than from the node whose id is in tpExplorer.Tag.
                    strTargetRoot = UCase(Mid(Me.trvExplorer.FocusedNode.RootNode.Tag, 1, 2))

                    If strTargetRoot = "DV" OrElse strTargetRoot = "SV" Then
                        MainModule.objMain.blnFlagDragCopy = True
                        ' The dialog opens on the focused node's path, and the dropped paths are
                        ' loaded into it.
                        MainModule.fobjFile = New frmAddFileFolder(CStr(Me.trvExplorer.FocusedNode.Item(1)), True)
                        MainModule.fobjFile.fillList(filePaths)
                        MainModule.fobjFile.ShowDialog()
                        MainModule.objMain.RefreshTree(Me.trvExplorer.FocusedNode)
                        MainModule.objMain.FillTabPage()
                        MainModule.objMain.blnFlagDragDrop = False
                        MainModule.objMain.blnFlagGridDrag = False
                        Exit Sub
                    End If
                    If strTargetRoot = "LC" Then
                        n = 0
                        ' The same all-or-nothing check as for row drops, made against the focused
                        ' node's path.
                        For j = 0 To filePaths.Length - 1
                            ' For example, "C:\In\a.txt" gives "C:\In". If the focused node's path
                            ' is also "C:\In", the drop is refused.
                            If StrComp(filePaths(j).Substring(0, filePaths(j).LastIndexOf("\")), CStr(Me.trvExplorer.FocusedNode.Item(1)), CompareMethod.Text) = 0 Then
                                If File.Exists(filePaths(j)) Then
                                    DevExpress.XtraEditors.XtraMessageBox.Show(Message("A68") & Path.GetFileName(filePaths(j)) & Message("A70"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Else
                                    DevExpress.XtraEditors.XtraMessageBox.Show(Message("A68") & Path.GetFileName(filePaths(j)) & Message("A69"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                                MainModule.objMain.blnFlagDragDrop = False
                                MainModule.objMain.blnFlagGridDrag = False
                                Exit Sub
                            ElseIf FolderPosition(CStr(Me.trvExplorer.FocusedNode.Item(1)), filePaths(j)) Then
                                DevExpress.XtraEditors.XtraMessageBox.Show(Message("A68") & Path.GetFileName(filePaths(j)) & Message("A71"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                MainModule.objMain.blnFlagDragDrop = False
                                MainModule.objMain.blnFlagGridDrag = False
                                Exit Sub
                            End If
                        Next
                        ' Shell drops into a local folder are always copies and the dropped
                        ' sources are never deleted.
                        For n = 0 To filePaths.Length - 1
                            If File.Exists(filePaths(n)) Then
                                File.Copy(filePaths(n), CStr(Me.trvExplorer.FocusedNode.Item(1) & Path.DirectorySeparatorChar & Path.GetFileName(filePaths(n))), True)
                            ElseIf Directory.Exists(filePaths(n)) Then
                                MainModule.objMain.copyDirectory(filePaths(n), CStr(Me.trvExplorer.FocusedNode.Item(1) & Path.DirectorySeparatorChar & Path.GetFileName(filePaths(n))))
                            End If
                        Next
                    End If
                ElseIf MainModule.objMain.blnFlagGridDrag = False Then
                    Dim strTargetRoot As String
                    ' The target here is the displayed folder, not the focused tree node.
                    strTargetRoot = UCase(Mid(Me.trvExplorer.FindNodeByID(Me.tpExplorer.Tag).RootNode.Tag, 1, 2))
                    If strTargetRoot = "DV" OrElse strTargetRoot = "SV" Then
                        ' The displayed folder is focused so that Paste4all and the refresh below
                        ' work on it.
                        Me.trvExplorer.FocusedNode = Me.trvExplorer.FindNodeByID(Me.tpExplorer.Tag)
                        If blnFlagFolder Then
                            MainModule.objMain.Paste4all(0)
                            MainModule.objMain.RefreshTree(ptnSourceParent)
                        Else
                            If blnFlagFolder = False Then
                                ' A local source goes into the vault through the add-file dialog
                                ' opened on the displayed folder.
                                MainModule.fobjFile = New frmAddFileFolder(CStr(Me.trvExplorer.FocusedNode.Item(1)), True)
                                MainModule.fobjFile.fillList(arr4mLtCopy)
                                MainModule.fobjFile.ShowDialog()
                                MainModule.fobjFile = Nothing
                            End If
                        End If

                        MainModule.objMain.RefreshTree(Me.trvExplorer.FocusedNode)
                        MainModule.objMain.FillTabPage()
                    ElseIf strTargetRoot = "LC" Then
                        ' The vault-to-local export, as for row drops, but always into the
                        ' displayed folder's path.
                        If blnFlagFolder Then
                            Dim dtSource As DataTable
                            Dim drSource As DataRow
                            Dim frmprog As frmProgress
                            Dim objchk As clsCheckinCheckout
                            dtSource = New DataTable
                            Try
                                dtSource.Columns.Add("Path")
                                dtSource.Columns.Add("Name")
                                drSource = dtSource.NewRow
                                drSource.Item("Path") = ptn.Item(1)
                                drSource.Item("Name") = ptn.Item(0)
                                frmprog = New frmProgress(True)
                                frmprog.lblMsg.Text = "Exporting..."
                                MainModule.fileCount = 0
                                ' As in the row branch, only the last segment of the source path
                                ' is passed.
                                MainModule.GetFileCount(Path.GetFileName(ptn.Item(1)))
                                frmprog.pbcFile.Properties.Maximum = fileCount
                                frmprog.Show()
                                objchk = New clsCheckinCheckout

                                objchk.PasteFolderFile(drSource, CStr(Me.trvExplorer.FindNodeByID(Me.tpExplorer.Tag).Item(1)), False, frmprog, False, False)

                                objchk = Nothing
                                frmprog.Dispose()

                                ' The displayed folder is focused so that it, and not the source,
                                ' is the node refreshed.
                                Me.trvExplorer.FocusedNode = Me.trvExplorer.FindNodeByID(Me.tpExplorer.Tag)
                                MainModule.objMain.RefreshLocalComputer(Me.trvExplorer.FocusedNode)
                                MainModule.objMain.FillTabPage()
                                dtSource.Dispose()
                            Catch ex As Exception
                                If frmprog IsNot Nothing Then frmprog.Dispose()
                                If Show_Error Then MessageBox.Show(ex.ToString)
                                Exit Try
                            End Try
                        Else

                            If blnFlagFolder = False Then
                                ' The single gathered path keeps its name under the displayed
                                ' folder. For example, "C:\A\Docs" dropped into "C:\B" becomes
                                ' "C:\B\Docs".
                                MainModule.objMain.copyDirectory(arr4mLtCopy(0), CStr(Me.trvExplorer.FindNodeByID(Me.tpExplorer.Tag).Item(1) & Path.DirectorySeparatorChar & Path.GetFileName(arr4mLtCopy(0))))
                                ' The drive check below reads FocusedNode, so it must point at the
                                ' displayed folder first.
                                Me.trvExplorer.FocusedNode = Me.trvExplorer.FindNodeByID(Me.tpExplorer.Tag)

                                ' If the source folder is on the same drive then i am deleting.
                                If (arr4mLtCopy(0).StartsWith(Me.trvExplorer.FocusedNode.Item(1).ToString.Substring(0, 2))) AndAlso (MainModule.objMain.blnFlagDragCopy = False) Then
                                    ' For a move on the same drive, the copied folder is deleted
                                    ' recursively and its tree node removed.
                                    Directory.Delete(CStr(ptnSource.Item(1)), True)
                                    Me.trvExplorer.DeleteNode(ptnSource)
                                End If
                                MainModule.objMain.RefreshLocalComputer(Me.trvExplorer.FocusedNode)
                                MainModule.objMain.FillTabPage()
                            End If

                        End If

                    End If
                End If

            End If

            ' Normal completion. The early exits above clear these flags themselves because they
            ' never reach this point.
            MainModule.objMain.blnFlagDragDrop = False
            MainModule.objMain.blnFlagGridDrag = False
        Catch ex As Exception
            ' The error is shown only when Show_Error is set. Execution then leaves the handler
            ' with the drag flags as they were when the failure happened.
            If Show_Error Then MessageBox.Show(ex.ToString)
            Exit Try
        End Try

    End Sub
#End Region

#End Region

End Class
