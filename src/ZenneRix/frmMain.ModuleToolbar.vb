' Handles the main form's toolbar and tree commands: deleting or adding items from the explorer
' tree or the active grid, opening property, audit and version dialogs for the focused grid row,
' and switching between the Explorer, SafeInfo, Task and Search modules. Most grid handlers read
' column 6 of the focused row and treat the text after its last backslash as the item id.
' Switching modules calls setToolBar, which reads gvActiveView and the first trvTask node before
' strModule is updated. Every handler catches its own exceptions and shows them only when
' Show_Error is True.
Imports System.IO
Imports System.Environment
Imports FirebirdSql.Data.Firebird
Imports Lucene.Net.Index
Imports Lucene.Net.Search
Imports Lucene.Net.Analysis.Standard
Imports Lucene.Net.Documents
Imports Lucene.Net.QueryParsers
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports System.ComponentModel
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns

Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Deletion in treelist capture id &amp; physical path
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ExpTreeList_DeleteFileFolder()
        Dim objtemp As Form
        Dim strval As String
        Try
            ' Level 0 nodes are refused with warning A22 before any further checks.
            If Me.trvExplorer.FocusedNode.Level = 0 Then
                XtraMessageBox.Show(Message("A22"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            ElseIf Me.trvExplorer.FocusedNode.Level = 1 Then
                'if root node deletion then there is no need to allow
                If Me.trvExplorer.FocusedNode.Tag = "DR00000001" Then
                    ' The node tagged DR00000001 is refused here, so the CheckChild test below
                    ' never runs for it.
                    XtraMessageBox.Show(Message("A138"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
                ' Both branches run the same CheckChild test on the first ten characters of the
                ' node's column 1 value. True blocks deletion with A22, and False opens frmTemp in
                ' "D" mode modally. A value shorter than ten characters makes Substring throw, and
                ' the Catch below handles it.
                If Me.trvExplorer.FocusedNode.HasChildren Then
                    If CheckChild(Me.trvExplorer.FocusedNode(1).substring(0, 10)) Then
                        XtraMessageBox.Show(Message("A22"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        objtemp = New frmTemp("D", Nothing, Nothing)
                        objtemp.ShowDialog()
                        objtemp.Dispose()
                        Exit Sub
                    End If
                Else
                    If CheckChild(Me.trvExplorer.FocusedNode(1).substring(0, 10)) Then
                        XtraMessageBox.Show(Message("A22"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        objtemp = New frmTemp("D", Nothing, Nothing)
                        objtemp.ShowDialog()
                        objtemp.Dispose()
                    End If
                End If
            Else
                strval = Me.trvExplorer.FocusedNode(1).ToString.Substring(Me.trvExplorer.FocusedNode(1).ToString.LastIndexOf("\") + 1)
                ' Nodes deeper than level 1 open frmTemp in "F" mode with no CheckChild test. The
                ' recycle bin icon is refreshed only after the dialog closes.
                objtemp = New frmTemp("F", Nothing, Nothing)
                objtemp.ShowDialog()
                objtemp.Dispose()
                objMain.SetRecyclebinIcon(Nothing)
            End If
        Catch ex As Exception
            ' Exceptions are swallowed silently unless Show_Error is True.
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Opens frmAddFileFolder for the focused grid row, choosing the folder path from column 6 of
    ''' that row or from the explorer tree.
    ''' </summary>
    Private Sub ExpGrid_Add_Docs(ByVal gdActiveView As DevExpress.XtraGrid.Views.Grid.GridView)
        Dim objid As Object
        Dim fbcom As FbCommand
        Dim strPath, strLocalPath, strTPath As String

        Try
            ' DBNull converts to an empty string here, so an empty id sends control to the
            ' tree-based branch below.
            objid = gdActiveView.GetRowCellValue(gdActiveView.FocusedRowHandle, gdActiveView.Columns(6)).ToString
            'If the folder is virtual then get the real.
            If objid = "" Then
                ' With no id in the row, the path comes from the tree's focused node (column 1)
                ' and its Tag.
                fobjFile = New frmAddFileFolder(Me.trvExplorer.FocusedNode(1), False)
                fobjFile.strPTag = Me.trvExplorer.FocusedNode.Tag
                fobjFile.ShowDialog()
                fobjFile.Dispose()
                Exit Sub
            End If

            ' An id starting with "DR" is looked up in folderstructure, and Folderid becomes the
            ' path. The tag is the last path segment: "A\B\C" gives "C". When no row matches,
            ' ExecuteScalar returns Nothing, ToString throws, and the Catch handles it.
            If objid.Substring(0, 2) = "DR" Then
                fbcom = New FbCommand("Select Folderid from folderstructure where folderheader=@folderheader", fbcon)
                fbcom.Parameters.Add(New FbParameter("@folderheader", objid))
                objid = fbcom.ExecuteScalar
                fbcom.Dispose()
                strPath = objid.ToString

                fobjFile = New frmAddFileFolder(strPath, False)
                fobjFile.strPTag = strPath.Substring(strPath.LastIndexOf("\") + 1)
                fobjFile.ShowDialog()
                fobjFile.Dispose()
            ElseIf objid.ToString.Substring(objid.ToString.LastIndexOf("\") + 1).Substring(0, 2) = "FL" Then
                ' When the last segment of column 6 starts with "FL", the path comes from the tree
                ' node's column 1 instead of from the row.
                objid = Me.trvExplorer.FocusedNode(1)
                strLocalPath = gdActiveView.GetRowCellValue(gdActiveView.FocusedRowHandle, gdActiveView.Columns(6)).ToString
                fobjFile = New frmAddFileFolder(objid, False)
                fobjFile.strPTag = objid.Substring(objid.LastIndexOf("\") + 1)
                fobjFile.ShowDialog()
                fobjFile.Dispose()
            Else
                ' Any other value in column 6 is used directly as the path, and its last segment
                ' becomes the tag.
                strTPath = gdActiveView.GetRowCellValue(gdActiveView.FocusedRowHandle, gdActiveView.Columns(6)).ToString
                fobjFile = New frmAddFileFolder(strTPath, False)
                fobjFile.strPTag = strTPath.Substring(strTPath.LastIndexOf("\") + 1)
                fobjFile.ShowDialog()
                fobjFile.Dispose()

            End If

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    Private Sub ExpTreeList_Add_Docs()
        Try
            ' The form reloads only after the modal dialog closes: tab page, then tree node. The
            ' dialog is disposed after the reload.
            fobjFile = New frmAddFileFolder(Me.trvExplorer.FocusedNode(1), False)
            fobjFile.strPTag = Me.trvExplorer.FocusedNode.Tag
            fobjFile.ShowDialog()
            FillTabPage()
            Me.bolnode = False
            Me.RefreshTree(Me.trvExplorer.FocusedNode)
            fobjFile.Dispose()
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a clsfolproperties from the row's column 6 id, the tree node's display path and the
    ''' row's column 0 value, then calls folderexists with the tab index.
    ''' </summary>
    Private Sub ExpGrid_Profile(ByVal gdActiveView As DevExpress.XtraGrid.Views.Grid.GridView, ByVal inttab As Int16, Optional ByVal SNode As DevExpress.XtraTreeList.Nodes.TreeListNode = Nothing)
        Dim objFolProp As clsfolproperties
        Dim objPTag As Object
        Dim strDisplayPath As String
        Dim lchkoutby As String
        ' This read and the two below run outside the Try, so their exceptions reach the caller.
        Dim strRowTaskId As String = gdActiveView.GetRowCellValue(gdActiveView.FocusedRowHandle, gdActiveView.Columns(6)).ToString
        strDisplayPath = GetDisplayTextPath(Me.trvExplorer.FocusedNode)
        ' objPTag starts as Nothing, and & treats Nothing as an empty string, so the result is
        ' just column 0 as text.
        objPTag = objPTag & gdActiveView.GetRowCellValue(gdActiveView.FocusedRowHandle, gdActiveView.Columns(0))
        lchkoutby = gdActiveView.GetRowCellValue(gdActiveView.FocusedRowHandle, gdActiveView.Columns("Check out"))
        Try
            objFolProp = New clsfolproperties(strRowTaskId, strDisplayPath, objPTag, Nothing, SNode)
            objFolProp.folderexists(inttab)
            objFolProp = Nothing
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub trvTask_FocusedNodeChanged(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.FocusedNodeChangedEventArgs) Handles trvTask.FocusedNodeChanged
        Try
            ' Reacts only when the point pt hits a cell or the select image, so other focus
            ' changes leave the tab and status bar alone.
            If Me.trvTask.CalcHitInfo(pt).HitInfoType.ToString = "Cell" Or Me.trvTask.CalcHitInfo(pt).HitInfoType.ToString = "SelectImage" Then
                'New - checking the tab page is avaiable or not
                If Not Me.selectTabPage("<" & Me.trvTask.FocusedNode(0).ToString & ">") Then
                    FillTabPage()
                End If

                optimizeMemory()

                ' The status caption shows "0 Task" for an empty grid, otherwise the count, e.g. 3
                ' rows gives "3 Task(s)".
                If Me.gvActiveView.RowCount = 0 Then
                    Me.Barbtnstatic.Caption = "0 Task"
                Else
                    Me.Barbtnstatic.Caption = Me.gvActiveView.RowCount & " Task(s)"
                End If
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub btnShowaudit_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles mi_btnShowaudit.ItemClick
        Dim strObjId As String
        Dim strsubId As String
        Dim intcount As Integer
        ' This read happens before the Try, so an empty grid or a missing column is not caught
        ' here.
        strObjId = Me.gvActiveView.GetRowCellValue(Me.gvActiveView.FocusedRowHandle, Me.gvActiveView.Columns(6)).ToString
        Try
            ' The file id is the text after the last backslash. Without a backslash, LastIndexOf
            ' returns -1 and the whole value is used.
            strsubId = strObjId.ToString.Substring(strObjId.ToString.LastIndexOf("\") + 1)
            If strsubId Is Nothing Then
                Exit Sub
            End If
            ' Counts audit rows for the id. Zero shows information message A66 instead of opening
            ' an empty event viewer.
            Dim objCommand As New FirebirdSql.Data.Firebird.FbCommand("select count(*) from auditevent where fileid = @fileid", fbcon)
            objCommand.Parameters.Add(New FbParameter("@fileid", strsubId))
            intcount = objCommand.ExecuteScalar
            objCommand.Dispose()
            If intcount <= 0 Then
                XtraMessageBox.Show(Message("A66"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                Dim objAuditViewer As New frmEventViewer(strsubId)
                objAuditViewer.ShowDialog()
                objAuditViewer.Dispose()
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub trvTask_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles trvTask.Click
        ' Only a hit on a cell or image switches to the "<Task>" tab, and only if that tab is not
        ' already selected.
        If Me.trvTask.CalcHitInfo(pt).HitInfoType.ToString = "Cell" Or Me.trvTask.CalcHitInfo(pt).HitInfoType.ToString = "SelectImage" Then
            If Me.tabcMain.SelectedTabPage.Tag <> "<Task>" Then

                selectTabPage("<Task>")
            End If
        End If
    End Sub

    Private Sub trvExplorer_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles trvExplorer.KeyDown

    End Sub
    ''' <summary>
    '''New Added: Selecting the tab depends on the open state of tab
    ''' </summary>
    Public Function selectTabPage(ByVal Tag As String) As Boolean
        Try
            ' Scans the tabs in order and selects the first one whose Tag text equals Tag exactly,
            ' returning True. It returns False when none matches. A tab with a Nothing Tag throws,
            ' and the Catch makes the function return the default False.
            For Each tabPage As DevExpress.XtraTab.XtraTabPage In Me.tabcMain.TabPages
                If tabPage.Tag.ToString = Tag Then
                    Me.tabcMain.SelectedTabPage = tabPage
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Function
    Public Sub setModuleContext(ByVal moduleName As String)
        Try

            ' Explorer and SafeInfo both show the Explorer toolbar and tree. The guard on
            ' strModule makes a repeated call for the same module do nothing.
            Select Case moduleName
                Case "Explorer"

                    If Me.strModule <> "Explorer" Then
                        Me.setToolBar("Explorer")
                        Me.trvTask.Visible = False
                        Me.trvSearch.Visible = False
                        Me.gbxSearch.Visible = False
                        Me.trvExplorer.Visible = True
                        Me.strModule = "Explorer"
                    End If
                Case "SafeInfo"

                    If Me.strModule <> "SafeInfo" Then
                        Me.setToolBar("Explorer")
                        Me.trvTask.Visible = False
                        Me.trvSearch.Visible = False
                        Me.gbxSearch.Visible = False
                        Me.trvExplorer.Visible = True
                        Me.strModule = "SafeInfo"
                    End If

                ' Task has no guard and does not call setToolBar, so it re-applies visibility on
                ' every call and leaves the toolbar as it was.
                Case "Task"
                    Me.trvSearch.Visible = False
                    Me.gbxSearch.Visible = False
                    Me.trvExplorer.Visible = False
                    Me.trvTask.Visible = True
                    Me.trvSearch.Visible = False
                    Me.strModule = "Task"

                Case "Search"
                    ' setToolBar runs while strModule still holds the previous module.
                    ' DisplaySearch runs last, after the search tree is visible.
                    If Me.strModule <> "Search" Then
                        Me.setToolBar("Search")
                        Me.trvTask.Visible = False
                        Me.trvExplorer.Visible = False
                        Me.trvSearch.Visible = True
                        Me.trvSearch.Visible = True
                        Me.trvTask.Visible = False
                        Me.strModule = "Search"
                        Me.DisplaySearch()
                    End If

            End Select

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub trvTask_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trvTask.MouseUp

    End Sub

    Private Sub nbiTask_LinkClicked(ByVal sender As Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs)
        Try
            ' setModuleContext("Task") runs both before and after FillTabPage, then the menus are
            ' updated for the task context.
            Me.setModuleContext("Task")
            'added for task hide and views
            FillTabPage()
            Me.setModuleContext("Task")
            LCMenuEnableDisable(2, "T")

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Public Sub setToolBar(ByVal moduleName As String)
        Dim listChk As New System.Collections.ArrayList
        Dim objcontrol As Control
        Dim objitemlink As DevExpress.XtraBars.BarItemLink
        Dim objTag As Object
        Dim blnCurrentTasks As Boolean
        Dim blnNoTabPages As Boolean
        Dim objitem As DevExpress.XtraBars.BarItemLink
        Try
            ' Skips the button scan when there are no tabs, since SelectedTabPage would be
            ' Nothing.
            If Me.tabcMain.TabPages.Count = 0 Then blnNoTabPages = True
            If blnNoTabPages <> True Then
                For Each objcontrol In Me.tabcMain.SelectedTabPage.Controls
                    If TypeOf objcontrol Is DevExpress.XtraEditors.SimpleButton Then
                        If objcontrol.Text = "Current Tasks" Then
                            blnCurrentTasks = True
                        End If
                    End If
                Next
            End If
            ' First pass: every item becomes visible. Items tagged Task or TaskSearch also get
            ' their enabled state from whether the first trvTask node is selected and whether the
            ' grid has rows.
            For Each objitemlink In Me.tlbMain.ItemLinks
                objTag = objitemlink.Item.Tag
                If objTag = "Task" OrElse objTag = "TaskSearch" Then
                    objitemlink.Item.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                    If Not Me.gvActiveView Is Nothing Then
                        ' If trvTask has no nodes, Item(0) throws and the Catch skips the rest,
                        ' including the hiding pass.
                        If Me.trvTask.Nodes.Item(0).Selected Then
                            ' With the first node selected and an empty grid, Task-tagged items
                            ' are disabled except btnNewTask. With rows, all are enabled, and
                            ' btnFileTask shows image 9 and "File".
                            If Me.gvActiveView.RowCount = 0 And objitemlink.Item.Tag = "Task" Then
                                If objitemlink.Item.Name <> "btnNewTask" Then
                                    objitemlink.Item.Enabled = False
                                Else
                                    objitemlink.Item.Enabled = True
                                End If
                            Else
                                objitemlink.Item.Enabled = True
                            End If
                            If objitemlink.Item.Name = "btnFileTask" Then
                                objitemlink.Item.Glyph = Me.imlTaskActions.Images.Item(9)
                                objitemlink.Item.Caption = "File"
                                objitemlink.Item.Hint = "File Task"
                            End If
                        Else
                            ' For any other node, only btnDeleteTask, btnFileTask and btnExplorer
                            ' may stay enabled. With an empty grid, only btnExplorer does.
                            ' btnFileTask switches to image 8 and "Unfile".
                            If objitemlink.Item.Name <> "btnDeleteTask" And objitemlink.Item.Name <> "btnFileTask" And objitemlink.Item.Name <> "btnExplorer" Then
                                objitemlink.Item.Enabled = False
                            Else
                                If Me.gvActiveView.RowCount = 0 And objitemlink.Item.Name <> "btnExplorer" Then
                                    objitemlink.Item.Enabled = False
                                Else
                                    objitemlink.Item.Enabled = True
                                End If
                                If objitemlink.Item.Name = "btnFileTask" Then
                                    objitemlink.Item.Glyph = Me.imlTaskActions.Images.Item(8)
                                    objitemlink.Item.Caption = "Unfile"
                                    objitemlink.Item.Hint = "Unfile Task"
                                End If
                            End If
                        End If
                    End If
                Else
                    objitemlink.Item.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                End If
            Next
            ' Second pass hides items whose Tag does not contain moduleName, ignoring case. For
            ' "Search", tags "TaskSearch" and "Search" stay and "Explorer" is hidden. Items with a
            ' Nothing Tag are never hidden.
            For Each objitem In Me.tlbMain.ItemLinks
                If InStr(objitem.Item.Tag, moduleName, CompareMethod.Text) <= 0 And objitem.Item.Tag <> Nothing Then
                    objitem.Item.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                End If
            Next
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)

        End Try
    End Sub

    Private Sub miPreference_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Try

        Catch ex As Exception

            If Show_Error = True Then MessageBox.Show(ex.ToString)

        End Try
    End Sub
    'base way of showing version history
    Private Sub btnShowVersion_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles mi_btnShowVersion.ItemClick, miVersionHistory.ItemClick
        Dim objVersionview As frmVersionviewer
        Dim strObjId As String
        Dim strsubId As String
        Try
            ' The version id is the last backslash segment of column 6. Path, Description and
            ' Created Date come from named columns of the same row.
            strObjId = Me.gvActiveView.GetRowCellValue(Me.gvActiveView.FocusedRowHandle, Me.gvActiveView.Columns(6)).ToString
            strsubId = strObjId.ToString.Substring(strObjId.ToString.LastIndexOf("\") + 1)
            If strsubId Is Nothing Then
                Exit Sub
            End If
            objVersionview = New frmVersionviewer(strsubId, Me.gvActiveView.GetRowCellValue(Me.gvActiveView.FocusedRowHandle, Me.gvActiveView.Columns("Path")).ToString)
            objVersionview.strDesc = Me.gvActiveView.GetRowCellValue(Me.gvActiveView.FocusedRowHandle, Me.gvActiveView.Columns("Description")).ToString
            ' CDate parses the cell text using the current culture, and a text it cannot parse
            ' throws into the Catch.
            objVersionview.dtCdate = CDate(Me.gvActiveView.GetRowCellValue(Me.gvActiveView.FocusedRowHandle, Me.gvActiveView.Columns("Created Date")).ToString)
            objVersionview.ShowDialog()
            objVersionview.Dispose()
            ' The grid is reloaded after the viewer closes so it reflects any change made there.
            FillTabPage()
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub btnNewTask_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miNewTask.ItemClick, btnNewTask.ItemClick

        Dim objtaskman As clsTaskManipulation
        Dim objTable As DataTable
        Dim objControl As Control
        Dim objmenu As DevExpress.XtraBars.BarItemLink
        Try
            ' With an empty grid, strTaskId keeps whatever value it already held.
            If Me.gvActiveView.RowCount <> 0 Then strTaskId = Me.gvActiveView.GetRowCellValue(Me.gvActiveView.FocusedRowHandle, "TASKID")
            For Each objControl In Me.tabcMain.SelectedTabPage.Controls
                If TypeOf objControl Is DevExpress.XtraGrid.GridControl Then
                    objTable = CType(objControl, DevExpress.XtraGrid.GridControl).DataSource
                End If
            Next

            objtaskman = New clsTaskManipulation(strTaskId)
            objtaskman.AddTask()

            ' Exactly one row after AddTask means the grid may have been empty before. Task-tagged
            ' items are re-enabled, undoing what setToolBar disables for an empty grid.
            If gvActiveView.RowCount = 1 Then
                For Each objmenu In Me.tlbMain.ItemLinks
                    If objmenu.Item.Tag = "Task" Then
                        objmenu.Item.Enabled = True
                    End If

                Next
            End If
            ' Focuses the grid row of the task in strTaskId.
            Me.setFocus()

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)

        Finally
            ' Runs on success and failure alike, releasing the reference to the task object.
            objtaskman = Nothing
        End Try
    End Sub

End Class
