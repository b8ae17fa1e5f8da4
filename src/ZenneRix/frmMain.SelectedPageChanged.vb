' Handles the explorer's popup-menu commands and keeps the window in step with whichever tab is
' selected. The delete, new-tab, add and delete-from-grid handlers each run their operation, then
' refresh the tree and call FillTabPage, so the grid and tree match afterwards. The tab-change
' handler shares state with the rest of the form: it sets gvActiveView, blnClickOnGrid, preNode
' and the module context, and reads blnSearchCont. It then sets the status caption, thumbnail
' button, profile panel and menu state for the page's kind. CheckChild asks the Firebird database
' whether a folder has any files or subfolders.
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports FirebirdSql.Data.Firebird
Imports System.Data.OleDb
Imports System.IO
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraEditors.Controls

Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' The parent is stored before the delete so there is a node to refocus afterwards. The menu
    ''' state, tree refresh and tab refill are then based on that parent. Any exception is shown
    ''' only when Show_Error is set.
    ''' </summary>
    Private Sub miPop_Delete_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miPop_Delete.ItemClick
        Try
            Dim preExpNode As TreeListNode
            preExpNode = trvExplorer.FocusedNode.ParentNode
            ExpTreeList_DeleteFileFolder()
            trvExplorer.SetFocusedNode(preExpNode)
            MenuEnableDisable(trvExplorer.FocusedNode.Tag, "0")
            RefreshTree(preExpNode)
            FillTabPage()
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try

    End Sub

    Private Sub miPopupNewTab_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miPopupNewTab.ItemClick
        Try

            ' When selectTabPage returns False for the focused node's Id, the last tab page is
            ' selected instead. The page is then filled and thumbnails are enabled.
            If selectTabPage(trvExplorer.FocusedNode.Id) = False Then tabcMain.SelectedTabPage = tabcMain.TabPages(tabcMain.TabPages.Count - 1)
            FillTabPage()
            btnThumbnail.Enabled = True
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try

    End Sub
    Private Sub mi_popAddDocs_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles mi_popAddDocs.ItemClick
        Try
            ' The add works on the active grid view. The tree is then searched, the focused node
            ' is refreshed, and the tab is refilled so it shows the new documents.
            ExpGrid_Add_Docs(gvActiveView)
            FindNodeTreeview(False)
            RefreshTree(trvExplorer.FocusedNode)
            FillTabPage()
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub mi_popDelFileFolder_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles mi_popDelFileFolder.ItemClick
        Try
            ' Rows are removed from the view only after ExpGrid_DeleteFileFolder and RefreshTree
            ' have run, so both see the view's current selection.
            ExpGrid_DeleteFileFolder(gvActiveView)
            RefreshTree(trvExplorer.FocusedNode)
            gvActiveView.DeleteSelectedRows()
            FillTabPage()
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Runs whenever a tab is selected. It finds the page's grid and makes it the shared active
    ''' view, then branches on the page Tag to set the status text, toolbar, profile panel and menus
    ''' for that kind of page.
    ''' </summary>
    Private Sub tabcMain_SelectedPageChanged(ByVal sender As Object, ByVal e As DevExpress.XtraTab.TabPageChangedEventArgs) Handles tabcMain.SelectedPageChanged
        Try
            Dim ctl As Control
            Dim RowTag, strpath, strRowPath As String
            Dim selectedRows(), i As Integer
            Dim focusedNode As TreeListNode
            ' With no pages left there is nothing to sync. With one page, that page cannot be
            ' closed.
            If tabcMain.TabPages.Count = 0 Then Exit Sub
            If tabcMain.TabPages.Count = 1 Then miCloseTab.Enabled = False Else miCloseTab.Enabled = True
            ' The grid on the new page becomes gvActiveView and the profile grid is cleared. Focus
            ' goes to the grid when it has selected rows and to the tree otherwise, and
            ' blnClickOnGrid records which one got it. A page without a grid leaves gvActiveView
            ' pointing at the previous page's view.
            For Each ctl In e.Page.Controls
                If TypeOf ctl Is GridControl Then
                    gdProf.DataSource = Nothing
                    GrpProfile.Text = "Profile"
                    objMain.ToolTipController1.SetToolTip(objMain.GrpProfile, "Profile")
                    gvActiveView = CType(CType(ctl, GridControl).MainView, GridView)
                    If gvActiveView.SelectedRowsCount > 0 Then
                        ctl.Focus()
                        ctl.Select()
                        blnClickOnGrid = True
                    Else
                        trvExplorer.Focus()
                        blnClickOnGrid = False
                    End If
                End If
            Next
            ' The Tag is "<Task>", "Search" or "<New Tab>" for those special pages. Any other Tag
            ' is used below as a tree node ID.
            Select Case e.Page.Tag.ToString()

                Case "<Task>"
                    strModule = "Task"
                    FillTabPage()
                    GrpProfile.Visible = False
                    btnProfilePanel.Enabled = False
                    btnPrevImg.Enabled = False
                    objMain.LCMenuEnableDisable(2, "T")
                    objMain.btnObject.Visibility = BarItemVisibility.Never
                    btnThumbnail.Visibility = BarItemVisibility.Never

                    ' The caption counts all rows; for example, 3 rows gives "3 Task(s)".
                    If gvActiveView.RowCount = 0 Then
                        Barbtnstatic.Caption = "0 Task"
                    Else
                        Barbtnstatic.Caption = gvActiveView.RowCount & " Task(s)"
                    End If

                Case "Search"
                    setModuleContext("Search")
                    ' Settings from getXml are compared in lowercase. The preview panel is only
                    ' considered when the profile panel is shown.
                    If getXml("ShowProfile").ToLower() = "false" Then
                        GrpProfile.Visible = False
                        btnProfilePanel.Checked = False
                        btnPrevImg.Checked = False
                    Else
                        GrpProfile.Visible = True
                        If getXml("PreviewImage").ToLower() = "false" Then
                            PanelControl1.Visible = False
                            btnPrevImg.Checked = False
                        Else
                            PanelControl1.Visible = True
                            btnPrevImg.Checked = True
                        End If
                        btnProfilePanel.Checked = True
                    End If
                    If gvActiveView.SelectedRowsCount > 0 Then
                        objMain.SearchMenuEnableDisable()
                    Else
                        objMain.LCMenuEnableDisable(2, "S")
                    End If

                    ' A selection count takes precedence over the total. For example, 2 of 10 rows
                    ' selected gives "2 object(s) selected"; with nothing selected the caption
                    ' reads "10 Object(s)".
                    If gvActiveView.SelectedRowsCount > 0 Then
                        objMain.Barbtnstatic.Caption = gvActiveView.SelectedRowsCount.ToString & " object(s) selected"
                    Else
                        If gvActiveView.RowCount = 0 Then
                            objMain.Barbtnstatic.Caption = "0 Object(s)"
                        Else
                            objMain.Barbtnstatic.Caption = gvActiveView.RowCount & " Object(s)"
                        End If
                    End If
                    ' While a search is running, the progress bar and stop button are shown and a
                    ' new search cannot be started. Otherwise the box is hidden at the end of the
                    ' branch and the label reads "Search completed".
                    If blnSearchCont Then
                        objMain.gbxSearch.Visible = True
                        objMain.pbxSearch.Visible = True
                        objMain.btnstopSearch.Visible = True
                        objMain.lblSaveSearch.Visible = False
                        objMain.tbxSaveSearch.Visible = False
                        objMain.btnSaveSearch.Visible = False
                        objMain.trvSearch.Enabled = False
                        objMain.btnSearch.Enabled = False
                    ElseIf blnSearchCont = False Then
                        objMain.gbxSearch.Visible = True
                        objMain.pbxSearch.Visible = False
                        objMain.btnstopSearch.Visible = False
                        objMain.lblSaveSearch.Visible = True
                        objMain.tbxSaveSearch.Visible = False
                        objMain.btnSaveSearch.Visible = False
                        objMain.trvSearch.Enabled = True
                        objMain.gbxSearch.Visible = False
                        objMain.lblSaveSearch.Text = "Search completed"
                        objMain.btnSearch.Enabled = True

                    End If
                    ' The button always offers the mode that is not current. A visible Picture
                    ' column means thumbnails are showing, so the button offers "Details" with
                    ' image 1. The page's first control is cast to GridControl here.
                    If tabcMain.SelectedTabPage.Controls.Count > 0 Then
                        If CType(CType(tabcMain.SelectedTabPage.Controls(0), GridControl).MainView, GridView).Columns("Picture").Visible Then
                            btnThumbnail.Glyph = imglstThumbnail.Images(1)
                            btnThumbnail.Caption = "Details"
                            btnThumbnail.Hint = "Detail View"
                        Else
                            btnThumbnail.Glyph = imglstThumbnail.Images(0)
                            btnThumbnail.Caption = "Thumbnails"
                            btnThumbnail.Hint = "Thumbnail View"
                        End If
                    Else
                        btnThumbnail.Glyph = imglstThumbnail.Images(0)
                        btnThumbnail.Caption = "Thumbnails"
                        btnThumbnail.Hint = "Thumbnail View"
                    End If
                Case "<New Tab>"
                    ' A fresh tab has no data, so the preview, profile, status and page navigation
                    ' are reset, and thumbnails are disabled until the page is filled.
                    objMain.picPrev.Image = SetNoPreviewImage()
                    objMain.gdProf.DataSource = Nothing
                    objMain.GrpProfile.Text = "Profile"
                    objMain.ToolTipController1.SetToolTip(objMain.GrpProfile, "Profile")
                    objMain.Barbtnstatic.Caption = "New Tab"
                    btnThumbnail.Enabled = False
                    btnThumbnail.Glyph = imglstThumbnail.Images(0)
                    btnThumbnail.Caption = "Thumbnails"
                    btnThumbnail.Hint = "Thumbnail View"
                    objMain.cmdOPenFile.Visible = False
                    objMain.cmdNextPg.Visible = False
                    objMain.cmdPrevPg.Visible = False
                    objMain.pnlPrevNext.Visible = False
                    objMain.PanelControl4.Visible = False
                    objMain.btnObject.Visibility = BarItemVisibility.Never

                Case Else
                    ' In this branch the page Tag holds the ID of the tree node the tab shows.
                    setModuleContext("Explorer")
                    objMain.btnObject.Visibility = BarItemVisibility.Never

                    If gvActiveView.SelectedRowsCount > 0 Then
                        objMain.Barbtnstatic.Caption = gvActiveView.SelectedRowsCount.ToString & " object(s) selected"
                    Else
                        If gvActiveView.RowCount = 0 Then
                            objMain.Barbtnstatic.Caption = "0 Object(s)"
                        Else
                            ' One row is left out of this total, so 5 rows shows "4 Object(s)",
                            ' unlike the Search branch.
                            objMain.Barbtnstatic.Caption = gvActiveView.RowCount - 1 & " Object(s)"
                        End If
                    End If

                    ' The selected handles are captured before FillTabPage may run, so they can be
                    ' applied again in the loop below.
                    selectedRows = gvActiveView.GetSelectedRows()
                    focusedNode = trvExplorer.FindNodeByID(e.Page.Tag)
                    trvExplorer.FocusedNode = focusedNode
                    ' preNode records the tab's node as the current one for the rest of the form.
                    preNode = trvExplorer.FocusedNode

                    ' The page is refilled only when no search is running, and only in detail mode
                    ' or when the grid has no Picture column.
                    If blnSearchCont = False Then
                        If Not gvActiveView.Columns("Picture") Is Nothing Then
                            If gvActiveView.Columns("Picture").Visible = False Then
                                FillTabPage()

                            End If
                        Else
                            FillTabPage()
                        End If
                    End If

                    If Not gvActiveView.Columns("Picture") Is Nothing Then
                        If gvActiveView.Columns("Picture").Visible = True Then
                            btnThumbnail.Glyph = imglstThumbnail.Images(1)
                            btnThumbnail.Caption = "Details"
                            btnThumbnail.Hint = "Detail View"
                        Else
                            btnThumbnail.Glyph = imglstThumbnail.Images(0)
                            btnThumbnail.Caption = "Thumbnails"
                            btnThumbnail.Hint = "Thumbnail View"

                        End If
                    End If

                    ' Each stored handle that still falls within RowCount is selected and focused
                    ' again, so the last one in the array stays focused. Handles beyond the new
                    ' row count are skipped.
                    If Not selectedRows Is Nothing Then
                        For Each i In selectedRows
                            If i < gvActiveView.RowCount Then
                                gvActiveView.SelectRow(i)
                                gvActiveView.FocusedRowHandle() = i
                                ' For rows whose Tag is "c", or on the Search tab, the text after
                                ' the last backslash in Path is taken; for example, "A\B\C" gives
                                ' "C". This, with the Path and Name cells, is passed to
                                ' stoprofile.
                                If gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, "Tag") = "c" Or tabcMain.SelectedTabPage.Text = "Search" Then

                                    strpath = gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, "Path").ToString.Substring(gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, "Path").ToString.LastIndexOf("\") + 1)
                                    stoprofile(strpath, gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns.Item("Path")), gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns.Item("Name")), Nothing)

                                End If
                            End If


                        Next
                        For Each ctl In e.Page.Controls
                            If TypeOf ctl Is GridControl Then
                                If Not selectedRows Is Nothing Then
                                    ctl.Focus()
                                End If
                            End If
                        Next

                    End If

                    ' The profile panel rules depend on the node. Under the "LC" root, and for
                    ' "MI" or "SV" nodes, it is hidden and locked. Under the "DV" root it follows
                    ' the saved settings. For a node whose second column starts with "FD00000001",
                    ' it follows ShowProfile with the preview off. That column value needs at
                    ' least ten characters for the comparison.
                    If focusedNode.RootNode.Tag = "LC" Or focusedNode.Tag = "MI" Or focusedNode.Tag = "SV" Then
                        GrpProfile.Visible = False
                        btnProfilePanel.Enabled = False
                        btnPrevImg.Enabled = False

                    ElseIf focusedNode.RootNode.Tag = "DV" Then
                        If getXml("ShowProfile").ToLower() = "false" Then
                            GrpProfile.Visible = False
                            btnProfilePanel.Checked = False
                            btnPrevImg.Checked = False
                            btnPrevImg.Enabled = False
                        Else
                            GrpProfile.Visible = True
                            If getXml("PreviewImage").ToLower() = "false" Then
                                PanelControl1.Visible = False
                                btnPrevImg.Checked = False
                            Else
                                PanelControl1.Visible = True
                                btnPrevImg.Checked = True
                            End If

                            btnProfilePanel.Checked = True
                        End If
                        btnProfilePanel.Enabled = True

                    ElseIf focusedNode(1).ToString.Substring(0, 10) = "FD00000001" Then
                        If getXml("ShowProfile").ToLower() = "false" Then
                            GrpProfile.Visible = False
                            btnProfilePanel.Checked = False
                        Else
                            GrpProfile.Visible = True
                            btnProfilePanel.Checked = True
                        End If
                        btnProfilePanel.Enabled = True
                        btnPrevImg.Enabled = False
                        PanelControl1.Visible = False
                    End If
                    ' Under the "LC" root, the focused row's Tag picks the level passed to
                    ' LCMenuEnableDisable: "a" or "z" gives 2, "b" gives 1 and "c" gives 0.
                    If trvExplorer.FocusedNode.RootNode.Tag = "LC" Then
                        RowTag = gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns("Tag"))
                        Select Case RowTag
                            Case "a", "z"
                                objMain.LCMenuEnableDisable(2, "")
                            Case "b"
                                objMain.LCMenuEnableDisable(1, "")
                            Case "c"
                                objMain.LCMenuEnableDisable(0, "")
                        End Select

                    ElseIf trvExplorer.FocusedNode.Tag = "MI" OrElse trvExplorer.FocusedNode.Tag = "SV" OrElse trvExplorer.FocusedNode.Tag = "DR00000001" Then
                        MenuEnableDisable("SV", "0")
                    ElseIf gvActiveView.FocusedRowHandle > 0 Then
                        If gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns(0)).ToString() <> ".." Then
                            ' Column 6 holds the row's path. A path starting "DR" is treated as
                            ' "DV". Next, a last segment starting "FL" passes its first ten
                            ' characters and the "Check Out" cell. A path of exactly ten
                            ' characters is passed unchanged, and a last segment starting "FD"
                            ' passes its first ten characters. The "FL" test comes before the
                            ' length test, so a ten-character "FL" path also sends its Check Out
                            ' value.
                            strRowPath = gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns(6))

                            If strRowPath.Substring(0, 2) = "DR" Then
                                MenuEnableDisable("DV", "0")
                            ElseIf strRowPath.Substring(strRowPath.LastIndexOf("\") + 1).Substring(0, 2) = "FL" Then
                                MenuEnableDisable(strRowPath.Substring(strRowPath.LastIndexOf("\") + 1).Substring(0, 10), gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, "Check Out"))
                            ElseIf strRowPath.Length() = 10 Then
                                MenuEnableDisable(strRowPath, "0")
                            ElseIf strRowPath.Substring(strRowPath.LastIndexOf("\") + 1).Substring(0, 2) = "FD" Then
                                MenuEnableDisable(strRowPath.Substring(strRowPath.LastIndexOf("\") + 1).Substring(0, 10), "0")
                            End If
                        Else
                            LCMenuEnableDisable(2, "")
                        End If
                    ElseIf trvExplorer.FocusedNode.Tag.ToString.Substring(0, 2) = "DR" Then
                        MenuEnableDisable("DR", "0")
                    ElseIf trvExplorer.FocusedNode.Tag = "DV" Then
                        MenuEnableDisable("DV", "0")
                    ElseIf trvExplorer.FocusedNode.Tag.ToString.Substring(0, 2) = "FD" Then
                        MenuEnableDisable("FD", "0")
                    End If

            End Select
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try

    End Sub


    ''' <summary>
    ''' A "DR" header ID is first changed to the folderid whose folderheader matches it. The
    ''' function then counts container rows in that folder and folders whose folderheader is that
    ''' ID. It returns True when either count is above zero. On an exception it returns False after
    ''' the optional message.
    ''' </summary>
    Public Function CheckChild(ByVal Drid As String) As Boolean
        'To cehk whether olfer or file is there inside the folder
        Dim mycmd As FbCommand
        Dim intFileCount As Short
        Dim intFolderCount As Short
        Try
            If Drid.Substring(0, 2) = "DR" Then
                mycmd = New FbCommand("select folderid from folderstructure where folderheader=@Drid", fbcon)
                mycmd.Parameters.Add("@Drid", Drid)
                Drid = CStr(mycmd.ExecuteScalar())
                mycmd.Dispose()
            End If
            mycmd = New FbCommand("select count(*) from container where folderid=@Drid", fbcon)
            mycmd.Parameters.Add("@Drid", Drid)
            intFileCount = mycmd.ExecuteScalar()
            mycmd.Dispose()
            mycmd = New FbCommand("select count(*) from folderstructure where folderheader=@Drid", fbcon)
            mycmd.Parameters.Add("@Drid", Drid)
            intFolderCount = mycmd.ExecuteScalar()
            If intFileCount > 0 Or intFolderCount > 0 Then
                CheckChild = True
                Exit Function
            End If
            CheckChild = False
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        Finally
            ' Only the command still held in mycmd is disposed here. The earlier commands were
            ' already disposed after their scalar reads.
            If mycmd IsNot Nothing Then mycmd.Dispose()
        End Try

    End Function

End Class
