' Handles the main form's task toolbar and menu commands, the refresh of the explorer tree, and
' cut, copy and paste, and is compiled only when TRIALMODE is 0. The task handlers read TASKID,
' STATUS, PRIORITY or RECURRENCE from the focused row of gvActiveView and pass them to a
' clsTaskManipulation built for that task. RefreshTree checks which node may be refreshed, then
' RefreshTree1 rebuilds that node's children through addChildNode and walks them, using the shared
' bolnode flag to load the top node only once. Cut and copy record cutCopyFlag and refreshNode,
' which paste later reads to refresh the tree and, after a cut of local files, delete the
' originals.
#If TRIALMODE = 0 Then
Imports DevExpress.XtraTab
Imports DevExpress.XtraEditors.Controls
Imports System.Management
Imports System.IO
Imports Microsoft.VisualBasic.Compatibility
Imports DevExpress.XtraNavBar
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.ComponentModel
Imports ZenneRix.UDF
Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

#Region "CodeToOpenTask"
    ''' <summary>
    ''' Opens the focused task for editing, passing its current STATUS so EditTask knows the task's
    ''' state; the id is also kept in the form-level strTaskId.
    ''' </summary>
    Private Sub btnEditTask_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miEditTask.ItemClick, btnEditTask.ItemClick
        Dim OpenTask As clsTaskManipulation
        Try
            Dim dtTask As DataTable
            For Each ctrl As Control In tabcMain.SelectedTabPage.Controls
                If TypeOf ctrl Is DevExpress.XtraGrid.GridControl Then
                    dtTask = CType(ctrl, DevExpress.XtraGrid.GridControl).DataSource
                End If
            Next

            strTaskId = gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, "TASKID")
            OpenTask = New clsTaskManipulation(gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, "TASKID"))
            With OpenTask
                .EditTask(gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, "STATUS"))
            End With
            setFocus()
        Catch ex As Exception
            ' Exceptions are shown only when Show_Error is set; otherwise they are swallowed and
            ' the command simply does nothing more.
            If Show_Error Then MessageBox.Show(ex.ToString)
        Finally
            OpenTask = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Uses the plain yes/no prompt when the task has no RECURRENCE, when the second node of
    ''' trvTask is selected, or when its STATUS is "D"; any other task is recurring and gets
    ''' frmDeleteRecurrenceTask instead.
    ''' </summary>
    Private Sub btnDeleteTask_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miDeleteTask.ItemClick, btnDeleteTask.ItemClick
        Dim DeletePrompt As New frmMessageYesNo(True)
        Dim objDelTask As clsTaskManipulation
        Try
            objDelTask = New clsTaskManipulation(gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, "TASKID"))
            If gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, "RECURRENCE") Is DBNull.Value Or trvTask.Nodes(1).Selected = True Or gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, "STATUS") = "D" Then
                With DeletePrompt
                    .Width = 350
                    .Height = 116
                    .TopMost = True
                    If .ShowDialog(Me) = DialogResult.Yes Then
                        ' Runs only on an explicit Yes, so closing the prompt any other way leaves
                        ' the task in place.
                        objDelTask.DeleteTask(False)
                    End If
                End With
            Else
                Dim frmDelRecurring As New frmDeleteRecurrenceTask
                frmDelRecurring.ShowDialog()
                frmDelRecurring.Dispose()
            End If
            ' Once the grid is empty, every toolbar item tagged "Task" except btnNewTask is
            ' disabled, since there is no focused row left for them to act on.
            If gvActiveView.RowCount = 0 Then
                For Each bt As BarItemLink In tlbMain.ItemLinks
                    If bt.Item.Tag = "Task" And bt.Item.Name <> "btnNewTask" Then
                        bt.Item.Enabled = False
                    End If
                Next
            End If
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        Finally
            objDelTask = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the focused task's priority: a row whose PRIORITY is "H" is set to "N", and
    ''' otherwise it is set to "H".
    ''' </summary>
    Private Sub btnPriority_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miPriority.ItemClick, btnPriority.ItemClick
        Dim SetPriority As clsTaskManipulation
        Try
            Dim dtTask As DataTable
            For Each ctrl As Control In tabcMain.SelectedTabPage.Controls
                If TypeOf ctrl Is DevExpress.XtraGrid.GridControl Then
                    dtTask = CType(ctrl, DevExpress.XtraGrid.GridControl).DataSource
                End If
            Next

            strTaskId = gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, "TASKID")
            SetPriority = New clsTaskManipulation(gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, "TASKID"))
            If gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, "PRIORITY") = "H" Then
                SetPriority.SetPriority("N"c)
            Else
                SetPriority.SetPriority("H"c)
            End If

            setFocus()
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        Finally
            SetPriority = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Toggles completion: a task whose STATUS is "C" is set to "D", and any other status is set to
    ''' "C".
    ''' </summary>
    Private Sub btnMarkDone_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miMarkDone.ItemClick, btnMarkDone.ItemClick
        Dim MarkDone As clsTaskManipulation
        Try
            Dim dtTask As DataTable
            For Each ctrl As Control In tabcMain.SelectedTabPage.Controls
                If TypeOf ctrl Is DevExpress.XtraGrid.GridControl Then
                    dtTask = CType(ctrl, DevExpress.XtraGrid.GridControl).DataSource
                End If
            Next


            strTaskId = gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, "TASKID")
            MarkDone = New clsTaskManipulation(gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, "TASKID"))
            If gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, "STATUS") = "C" Then
                MarkDone.setstatus("D"c)
            Else
                MarkDone.setstatus("C"c)
            End If
            setFocus()
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        Finally
            MarkDone = Nothing
        End Try

    End Sub
#End Region

#Region "CodeToFileTask"
    ''' <summary>
    ''' Sets the focused task's status to "F" when the first node of trvTask is selected, and to "C"
    ''' when any other node is selected.
    ''' </summary>
    Private Sub btnFileTask_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miFileTask.ItemClick, btnFileTask.ItemClick
        Dim FileTask As clsTaskManipulation
        Try
            Dim dtTask As DataTable
            For Each ctrl As Control In tabcMain.SelectedTabPage.Controls
                If TypeOf ctrl Is DevExpress.XtraGrid.GridControl Then
                    dtTask = CType(ctrl, DevExpress.XtraGrid.GridControl).DataSource
                End If

            Next

            FileTask = New clsTaskManipulation(gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, "TASKID"))
            If trvTask.Nodes(0).Selected Then
                FileTask.setstatus("F"c)
            Else
                FileTask.setstatus("C"c)
            End If

            ' Same empty-grid check as after a delete, because filing removes the row from the
            ' current list.
            If gvActiveView.RowCount = 0 Then
                For Each bt As BarItemLink In tlbMain.ItemLinks
                    If bt.Item.Tag = "Task" And bt.Item.Name <> "btnNewTask" Then
                        bt.Item.Enabled = False
                    End If
                Next
            End If
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        Finally
            FileTask = Nothing
        End Try
    End Sub
#End Region


#Region "TREEVIEW STUFF"

    ''' <summary>
    ''' Entry point for refreshing an explorer node; clearing bolnode makes RefreshTree1 reload the
    ''' given node's own children before walking them.
    ''' </summary>
    Public Sub RefreshTree(ByVal trvnode As DevExpress.XtraTreeList.Nodes.TreeListNode)
        Try
            bolnode = False
            ' The "SV" node itself, and nodes outside the vault such as the local computer's, are
            ' never refreshed from here.
            If trvnode.Tag = "SV" OrElse Not (trvnode.RootNode.Tag = "DV" OrElse trvnode.RootNode.Tag = "SV") Then
                Exit Sub
            End If
            RefreshTree1(trvnode)
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads one node and then visits each direct child. A child that was never loaded only gets
    ''' its expand button set, a loaded but collapsed child is emptied so it reloads when next
    ''' expanded, and an expanded child is reloaded and walked recursively.
    ''' </summary>
    Public Sub RefreshTree1(ByVal trvnode As TreeListNode)
        Try
            ' bolnode lets only the top call load its node here; recursive calls come through the
            ' expanded-child branch, which has already called addChildNode.
            If Not bolnode Then
                bolnode = True
                addChildNode(trvnode)
            End If

            For Each node As TreeListNode In trvnode.Nodes()
                If node.FirstNode Is Nothing Then
                    ' Drawer nodes, whose tags start with "DR", are checked with HasCabinet; every
                    ' other tag prefix is checked with HasFolderDocs.
                    If node.Tag.ToString.Substring(0, 2) = "DR" Then
                        node.HasChildren = objTrvFill.HasCabinet(node.Tag)
                    Else
                        node.HasChildren = objTrvFill.HasFolderDocs(node.Tag)
                    End If

                ElseIf Not node.Expanded And Not node.FirstNode Is Nothing Then

                    ' Dropping the loaded children of a collapsed node keeps the tree small and
                    ' forces fresh data on the next expand.
                    node.Nodes.Clear()
                    node.HasChildren = objTrvFill.HasFolderDocs(node.Tag)
                ElseIf Not node.FirstNode Is Nothing And node.Expanded Then
                    addChildNode(node)
                    RefreshTree1(node)
                End If
            Next

        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)

        End Try
    End Sub

    ''' <summary>
    ''' Brings a node's children in line with the database. It picks the child query from the node's
    ''' tag, deletes children the database no longer has, and appends rows that are not yet shown.
    ''' </summary>
    Private Sub addChildNode(ByVal node As TreeListNode)

        Dim drChildren As FbDataReader
        Dim folderid As String
        Dim rs As FbDataReader
        Dim blnDV As Boolean
        Try
            ' Folder tags ("FD") query by the tag itself and drawer tags ("DR") by the value in
            ' column 1; the SV and DV roots query by fixed names, and DV also sets blnDV.
            If node.Tag.ToString.Substring(0, 2) = "FD" Then
                drChildren = objTrvFill.ChildFolderDocs(node.Tag)
            ElseIf node.Tag.ToString.Substring(0, 2) = "DR" Then
                drChildren = objTrvFill.ChildFolderDocs(node.Item(1))
            ElseIf node.Tag = "SV" Then
                drChildren = objTrvFill.ChildFolderDocs("Safevault")
            ElseIf node.Tag = "DV" Then
                drChildren = objTrvFill.ChildFolderDocs("Melranex")
                blnDV = True
            End If

            Dim ar As New ArrayList
            ' Walks the children from last to first so that deleting one does not shift the
            ' indexes still to be visited; the tags of the survivors are collected in ar.
            For k As Short = node.Nodes.Count - 1 To 0 Step -1

                If objTrvFill.nodeExists(node.Nodes(k).Tag) = True Then
                    ar.Add(node.Nodes(k).Tag)
                Else
                    trvExplorer.DeleteNode(node.Nodes(k))
                End If

            Next

            While drChildren.Read()
                If blnDV = True Then
                    folderid = drChildren.Item(3)
                Else
                    folderid = drChildren.Item(0)
                End If


                ' A row is appended only if its id in column 0 is not already a child, so repeated
                ' refreshes do not duplicate nodes.
                If ar.Contains(drChildren.Item(0)) = False Then
                    Dim childnodes As TreeListNode
                    ' A drawer row is shown only if the SELECTDRFL procedure, called with INTID 2
                    ' and the drawer id, returns a row; that row's first column becomes the node's
                    ' column 1.
                    If drChildren.Item(0).ToString.Substring(0, 2) = "DR" Then
                        Dim Command1 As New FbCommand
                        With Command1
                            .CommandText = "SELECTDRFL"
                            .CommandType = CommandType.StoredProcedure
                            .Connection = fbcon
                            .Parameters.Add("@INTID", 2)
                            .Parameters.Add("@FLID", drChildren.Item(0))
                        End With
                        rs = Command1.ExecuteReader
                        If rs.Read() Then
                            Dim com As New FbCommand("Select iconid from drawer where drawerid=@DRAWERID", fbcon)
                            com.Parameters.Add("@DRAWERID", drChildren.Item(0))
                            ' The drawer's iconid is used as both the normal and the selected
                            ' image index.
                            Dim intIconId As Short = com.ExecuteScalar
                            childnodes = trvExplorer.AppendNode(New Object() {drChildren.Item(1)}, node.Id, -1, intIconId, intIconId)
                            childnodes.Tag = drChildren.Item(0)
                            childnodes.HasChildren = objTrvFill.HasCabinet(drChildren.Item(0))
                            childnodes.Item(1) = rs.Item(0)

                        End If
                        Command1.Dispose()


                    Else
                        ' Non-drawer children get image 14 under an SV root and image 0 elsewhere.
                        If node.RootNode.Tag = "SV" Then
                            childnodes = trvExplorer.AppendNode(New Object() {drChildren.Item(1)}, node.Id, -1, 14, 14)
                        Else
                            childnodes = trvExplorer.AppendNode(New Object() {drChildren.Item(1)}, node.Id, -1, 0, 0)
                        End If
                        childnodes.Tag = drChildren.Item(0)
                        childnodes.HasChildren = objTrvFill.HasFolderDocs(drChildren.Item(0))
                        ' Column 1 holds a path built from the parent's path, e.g. a parent
                        ' "A\FD1" and child id "FD7" give "A\FD1\FD7".
                        childnodes.Item(1) = node.Item(1) & "\" & drChildren.Item(0)

                    End If

                End If

            End While
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        Finally

            ' The children reader is closed even when appending a node throws.
            drChildren.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the focused node from the context menu, then puts the focus back on preNode, since
    ''' refreshing can rebuild the nodes under the focus.
    ''' </summary>
    Private Sub miPopupRefresh_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miPopupRefresh.ItemClick
        Try
            bolnode = False
            RefreshTree(trvExplorer.FocusedNode)
            trvExplorer.SetFocusedNode(preNode)
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

#End Region

#Region "GENERAL COPY CUT PASTE"

    ''' <summary>
    ''' Starts a cut. An empty DataObject is placed first so that data from an earlier cut or copy
    ''' is gone even if this one fails, and the two-letter root tag chooses between a file list and
    ''' copy4mLT.
    ''' </summary>
    Private Sub mi_btnCut_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles mi_btnCut.ItemClick
        Dim dataObj As New DataObject
        Try
            Clipboard.SetDataObject(dataObj)
            cutCopyFlag = "Cut"

            Dim Rootval As String = Mid(trvExplorer.FocusedNode.RootNode.Tag, 1, 2)
            If Rootval = "LC" Then
                ' For the local computer, the Path of every selected grid row goes on the
                ' clipboard; if GetSelectedRows returns Nothing, the focused tree node's own path
                ' (column 1) is used instead.
                Dim rowHandles() As Integer = gvActiveView.GetSelectedRows
                If Not rowHandles Is Nothing Then
                    ReDim copyStr(rowHandles.Length - 1)
                    For i As Integer = 0 To copyStr.Length - 1
                        copyStr(i) = gvActiveView.GetRowCellValue(rowHandles(i), gvActiveView.Columns("Path")).ToString
                    Next
                Else
                    ReDim copyStr(0)
                    copyStr(0) = trvExplorer.FocusedNode.Item(1)
                End If
                ' Passing True keeps the file list on the clipboard after the application exits.
                Clipboard.SetDataObject(New DataObject(DataFormats.FileDrop, copyStr), True)
            ElseIf Rootval = "DV" OrElse Rootval = "SV" Then
                blnFlagDragDrop = False
                copy4mLT()
            End If
            ' Remembering the source node lets paste refresh it or delete from it once the items
            ' have been moved.
            refreshNode = trvExplorer.FocusedNode

        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as cut, but for the local computer a first selected row with no Path is left out,
    ''' and for DV or SV roots the source node and its path are stored for the paste.
    ''' </summary>
    Private Sub mi_btnCopy_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles mi_btnCopy.ItemClick
        Dim dataObj As New DataObject
        Try
            Clipboard.SetDataObject(dataObj)

            cutCopyFlag = "Copy"
            Dim rootval As String = Mid(trvExplorer.FocusedNode.RootNode.Tag, 1, 2) 'Find out the RootNode Tag

            If rootval = "LC" Then

                Dim rowHandles() As Integer = gvActiveView.GetSelectedRows
                If Not rowHandles Is Nothing Then
                    ReDim copyStr(rowHandles.Length - 1)
                    ' When the first selected row has a DBNull Path, the array is one shorter and
                    ' each index is offset by one. For example, handles {0, 4, 7} with no path on
                    ' row 0 give two entries, taken from rows 4 and 7.
                    If gvActiveView.GetRowCellValue(rowHandles(0), gvActiveView.Columns("Path")) Is DBNull.Value Then
                        ReDim copyStr(rowHandles.Length - 2)
                        For j As Integer = 0 To copyStr.Length - 1
                            copyStr(j) = gvActiveView.GetRowCellValue(rowHandles(j + 1), gvActiveView.Columns("Path")).ToString
                        Next
                    Else
                        For i As Integer = 0 To copyStr.Length - 1
                            copyStr(i) = gvActiveView.GetRowCellValue(rowHandles(i), gvActiveView.Columns("Path")).ToString
                        Next
                    End If
                Else
                    ReDim copyStr(0)
                    copyStr(0) = trvExplorer.FocusedNode.Item(1)
                End If
                Clipboard.SetDataObject(New DataObject(DataFormats.FileDrop, copyStr), True)

            ElseIf rootval = "DV" OrElse rootval = "SV" Then
                blnFlagDragDrop = False
                copy4mLT()
                refreshNode = trvExplorer.FocusedNode
                ' strCopyPath records the path in column 1 of the source node for the later paste.
                strCopyPath = trvExplorer.FocusedNode.Item(1)
            End If

        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Pastes whatever the last cut or copy prepared, then brings the tree, the tab page and the
    ''' local file view up to date.
    ''' </summary>
    Private Sub mi_btnPaste_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles mi_btnPaste.ItemClick
        Try
            Me.Cursor = Cursors.WaitCursor

            blnFlagDragDrop = False
            Paste4all(1)

            If Not refreshNode Is Nothing Then
                'If node == null then trvoperations.RNODE for getting rootnodetag is throwing error.So checking not for null 

                If ((refreshNode.RootNode.Tag = "DV" OrElse refreshNode.RootNode.Tag = "SV") And (cutCopyFlag = "Cut")) Then

                    Call RefreshTree(refreshNode)
                End If
            End If

            ' The focused target node is refreshed and the tab page refilled, so the pasted items
            ' show up.
            FindNodeTreeview(False)
            RefreshTree(trvExplorer.FocusedNode)
            FillTabPage()

            Dim dataObj As New DataObject
            dataObj = ClipboardData()
            ' A cut of local files becomes a move: the originals are deleted only when the
            ' clipboard still holds a FileDrop and blnPastDone is set, and the flag is cleared
            ' first so the same cut cannot delete twice.
            If dataObj.GetDataPresent(DataFormats.FileDrop) Then
                If cutCopyFlag = "Cut" Then
                    If blnPastDone = True Then
                        blnPastDone = False
                        DeleteLC(dataObj)
                        RefreshLocalComputer(refreshNode)

                    End If
                End If
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

#End Region


End Class
#End If
