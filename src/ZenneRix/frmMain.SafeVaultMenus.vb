' Handles the main form's safe-vault menus, grid menus, tray menu and toolbar commands. Most
' handlers read trvExplorer.FocusedNode.Level, and the grid handlers also read the focused row of
' gvActiveView, to choose which Firebird table to change, which id to use or which clsMyInfo view
' to load. After a delete they close the tabs of the removed ids with CloseTab and rebuild the
' view with RefreshSafevault or FillTabPage. Every handler catches exceptions and shows the text
' only when Show_Error is set. Most of them call optimizeMemory at the end.
Imports FirebirdSql.Data.Firebird.FbException
Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraTab
Imports DevExpress.XtraBars
Imports DevExpress.Utils
Imports DevExpress.XtraNavBar
Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTree
Imports System.Management
Imports DevExpress.XtraGrid.Views
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.Data
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Card
Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Deletes the category or item focused in the tree after the user confirms. A level 2 node is
    ''' removed from category by catid and a level 3 node from categoryitemvalue by catitemid, and
    ''' in both cases the id is read from the node's column 1.
    ''' </summary>
    Private Sub misvDelete_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles misvDelete.ItemClick
        Try
            Dim strMsg, strQry As String
            Dim objId As Object = Nothing
            Select Case trvExplorer.FocusedNode.Level
                Case 1
                Case 2
                    strQry = "delete from category where catid = @id"
                    objId = trvExplorer.FocusedNode.Item(1)
                    strMsg = " Category?"
                Case 3
                    strQry = "delete from categoryitemvalue where catitemid = @id"
                    objId = trvExplorer.FocusedNode.Item(1)
                    strMsg = " Item?"
            End Select
            ' The confirmation text is message A37 followed by " Category?" or " Item?", which the
            ' Select Case above chose from the node level.
            If XtraMessageBox.Show(Message("A37") & strMsg, strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                Dim Trquery As New FbCommand(strQry, fbcon)
                Trquery.Parameters.Add("@id", objId)
                Trquery.ExecuteNonQuery()
                Trquery.Dispose()
                ' A VB array declared with upper bound Count has Count + 1 slots: one for each
                ' child id and one more for the node itself. For example, a category with three
                ' items fills indices 0 to 3. The ids are gathered here, before the code below
                ' moves focus or refreshes the tree.
                Dim arrStr(Me.trvExplorer.FocusedNode.Nodes.Count) As String
                Dim j As Short = 0
                Dim objNode As TreeListNode
                For Each objNode In trvExplorer.FocusedNode.Nodes
                    arrStr(j) = objNode.Item(1)
                    j = j + 1
                Next
                arrStr(j) = trvExplorer.FocusedNode.Item(1)
                ' After deleting a category, its parent is refreshed. After deleting an item,
                ' focus first moves to the parent category and then that node is refreshed, so the
                ' deleted node no longer has focus.
                If trvExplorer.FocusedNode.Level = 2 Then
                    objMain.RefreshSafevault(trvExplorer.FocusedNode.ParentNode)
                Else
                    trvExplorer.FocusedNode = trvExplorer.FocusedNode.ParentNode
                    objMain.RefreshSafevault(trvExplorer.FocusedNode)
                End If
                ' Closes any open tab for the deleted node and for each of its children, using the
                ' ids collected above.
                For j = 0 To arrStr.Length - 1
                    objMain.CloseTab(arrStr(j))
                Next
            End If
            optimizeMemory()
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    Private Sub misvRefresh_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles misvRefresh.ItemClick
        RefreshSafevault(trvExplorer.FocusedNode)
    End Sub
    ''' <summary>
    ''' Clears the grid-click and grid-drag flags, so a mouse press that starts in the tree is not
    ''' treated as a grid action by other handlers that read these flags.
    ''' </summary>
    Private Sub trvExplorer_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trvExplorer.MouseDown
        Try
            blnClickOnGrid = False
            blnFlagGridDrag = False
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Edits the row focused in the grid. The tree level decides whether that row is a category
    ''' (level 1) or an item (level 2).
    ''' </summary>
    Private Sub misvgdEdit_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles misvgdEdit.ItemClick
        Try
            Select Case trvExplorer.FocusedNode.Level
                Case 0
                Case 1
                    ' The row whose Description is ".." is skipped, so it can never be opened for
                    ' editing.
                    If gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns("Description")) = ".." Then
                        Exit Sub
                    End If
                    Dim CategoryName As String = gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns("Name"))
                    ' Opens the category dialog in "E" mode for the row's Name value, then
                    ' refreshes the tree node so any change shows in the grid.
                    Dim objform As Form = New frmAddCategory("E", gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns("Name")))
                    objform.ShowDialog()
                    objform.Dispose()
                    objMain.RefreshSafevault(trvExplorer.FocusedNode)
                Case 2
                    Dim strItemId As String = CStr(gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns("Name")))
                    Dim strItemTitle = CStr(gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns("Description")))
                    ' Loads the item's details into a clsMyInfo bound to the current tab and
                    ' renames the tab to the item title. It then switches the buttons to Update
                    ' and New Item, clears blnLock and unlocks the fields, so the details open
                    ' ready to edit.
                    Dim objClsmyinfoEdit As New clsMyInfo(tabcMain.SelectedTabPage, trvExplorer, 1, objMain.svPopupGrid, objMain.popupPrint)
                    objClsmyinfoEdit.FillMyInformationDetails(strItemId, strItemTitle)
                    tabcMain.SelectedTabPage.Text = strItemTitle
                    SetTabPageHeaderWidth()
                    tabcMain.Text = trvExplorer.FocusedNode.GetDisplayText(0)
                    objClsmyinfoEdit.btnEdit.ToolTip = "Update"
                    objClsmyinfoEdit.btnEdit.Text = "&Update"
                    objClsmyinfoEdit.blnLock = False
                    objClsmyinfoEdit.btnEdit.ImageIndex = 4
                    objClsmyinfoEdit.btnAdd.Text = "&New Item"
                    objClsmyinfoEdit.btnAdd.ToolTip = "New Item"
                    objClsmyinfoEdit.UnlockText()
            End Select
            optimizeMemory()
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the focused grid row. The wait cursor set here is restored only after every branch has
    ''' finished. What the row leads to depends on the tree level and on whether the row is the
    ''' first row.
    ''' </summary>
    Private Sub misvgdOpen_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles misvgdOpen.ItemClick
        Try
            Dim PresentNode As Nodes.TreeListNode
            Dim curPrevious As Cursor
            PresentNode = trvExplorer.FocusedNode
            curPrevious = Cursor.Current
            Cursor.Current = Cursors.WaitCursor
            If PresentNode.Level = 0 Then

                ' At the top level, the row's Name value picks the view. "MI" fills the grid in
                ' "M" mode, with a New Category button. "SD" shows folder FD00000001 through
                ' FillTabPage.
                If gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns("Name")) = "MI" Then

                    Dim objClsmyinfo As New clsMyInfo(tabcMain.SelectedTabPage, trvExplorer, 1, objMain.svPopupGrid, objMain.popupPrint)
                    objClsmyinfo.FolderGV(trvExplorer.FocusedNode, "MI")

                    objClsmyinfo.FillGrid("M")
                    objClsmyinfo.btnAdd.Text = "&New Category"
                    objClsmyinfo.btnAdd.ToolTip = "New Category"
                    ' Each ampersand is doubled so the caption shows a literal "&" instead of
                    ' treating it as a mnemonic marker. The same escape is used for every tab
                    ' caption below.
                    tabcMain.Text = Replace(PresentNode.GetDisplayText(0), "&", "&&")
                    tabcMain.SelectedTabPage.Tag = trvExplorer.FocusedNode.Id
                    SetTabPageHeaderWidth()
                    objMain.preNode = trvExplorer.FocusedNode
                ElseIf gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns("Name")) = "SD" Then
                    Dim objClsmyinfo As New clsMyInfo(tabcMain.SelectedTabPage, trvExplorer, 1, objMain.svPopupGrid, objMain.popupPrint)
                    objClsmyinfo.FolderGV(trvExplorer.FocusedNode, "FD00000001")
                    objMain.FillTabPage()
                End If
            Else
                ' Row handle 0 is treated as a link to the parent level. Focus moves to the parent
                ' node, and the parent's own level decides the fill: "S" when that parent sits at
                ' level 0 and "M" with a New Category button when it sits at level 1.
                If gvActiveView.FocusedRowHandle = 0 Then
                    If trvExplorer.FocusedNode.ParentNode.Level = 0 Then
                        trvExplorer.SetFocusedNode(PresentNode.ParentNode)
                        Dim objClsmyinfo As New clsMyInfo(tabcMain.SelectedTabPage, trvExplorer, 1, objMain.svPopupGrid, objMain.popupPrint)
                        objClsmyinfo.FillGrid("S")
                    ElseIf trvExplorer.FocusedNode.ParentNode.Level = 1 Then
                        trvExplorer.SetFocusedNode(PresentNode.ParentNode)
                        Dim objClsmyinfo As New clsMyInfo(tabcMain.SelectedTabPage, trvExplorer, 1, objMain.svPopupGrid, objMain.popupPrint)
                        objClsmyinfo.FillGrid("M")
                        objClsmyinfo.btnAdd.Text = "&New Category"
                        objClsmyinfo.btnAdd.ToolTip = "New Category"
                    End If
                    objMain.preNode = trvExplorer.FocusedNode
                    tabcMain.SelectedTabPage.Tag = trvExplorer.FocusedNode.Id
                Else
                    ' Any other row is opened as a child. Its Description becomes the new tab
                    ' caption.
                    Dim ItemValue As String
                    ItemValue = gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns("Description"))
                    If trvExplorer.FocusedNode.Level = 0 Then
                        trvExplorer.SetFocusedNode(PresentNode.ParentNode)
                        Dim objClsmyinfo As New clsMyInfo(tabcMain.SelectedTabPage, trvExplorer, 1, objMain.svPopupGrid, objMain.popupPrint)
                        objClsmyinfo.FillGrid("S")
                    ElseIf trvExplorer.FocusedNode.Level = 1 Then
                        Dim ItemName As String
                        ItemName = gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns("Name"))

                        Dim objClsmyinfo As New clsMyInfo(tabcMain.SelectedTabPage, trvExplorer, 1, objMain.svPopupGrid, objMain.popupPrint)
                        objClsmyinfo.FolderGV(trvExplorer.FocusedNode, ItemName)
                        objClsmyinfo.FillMyInformation(trvExplorer.FocusedNode)
                        objClsmyinfo.btnAdd.Text = "&New Item"
                        objClsmyinfo.btnAdd.ToolTip = "New Item"

                        tabcMain.SelectedTabPage.Text = Replace(ItemValue, "&", "&&")
                        SetTabPageHeaderWidth()

                    ElseIf trvExplorer.FocusedNode.Level = 2 Then

                        ' At level 2 the row's Name is the item id. The item's details are loaded
                        ' read-only here, while misvgdEdit loads the same details unlocked.
                        Dim strItemId As String
                        strItemId = gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns("Name"))
                        Dim objClsmyinfoEdit As New clsMyInfo(tabcMain.SelectedTabPage, trvExplorer, 1, objMain.svPopupGrid, objMain.popupPrint)
                        objClsmyinfoEdit.FolderGV(trvExplorer.FocusedNode, gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns("Name")))
                        objClsmyinfoEdit.FillMyInformationDetails(strItemId, ItemValue)
                        objClsmyinfoEdit.btnAdd.Text = "&New Item"
                        objClsmyinfoEdit.btnAdd.ToolTip = "New Item"
                        tabcMain.SelectedTabPage.Text = Replace(ItemValue, "&", "&&")
                        SetTabPageHeaderWidth()
                    End If
                    ' Stores the focused node in preNode and its Id in the tab's Tag. This runs
                    ' after any focus change above, so both refer to the node now shown.
                    objMain.preNode = trvExplorer.FocusedNode
                    tabcMain.SelectedTabPage.Tag = trvExplorer.FocusedNode.Id
                End If
            End If
            Cursor.Current = curPrevious
            optimizeMemory()
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    Private Sub misvgdRefresh_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles misvgdRefresh.ItemClick
        FillTabPage()
    End Sub
    ''' <summary>
    ''' Deletes the category or item focused in the grid, not in the tree. At tree level 1 the grid
    ''' lists categories, and at level 2 it lists items. In both cases the row's Name column holds
    ''' the id.
    ''' </summary>
    Private Sub misvgdDelete_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles misvgdDelete.ItemClick
        Try
            Dim strMsg, strQry As String
            Dim objId As Object = Nothing
            Select Case trvExplorer.FocusedNode.Level
                Case 1
                    strQry = "delete from category where catid = @id"
                    objId = gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns("Name"))
                    strMsg = " Category?"
                Case 2
                    strQry = "delete from categoryitemvalue where catitemid = @id"
                    objId = gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns("Name"))

                    strMsg = " Item?"
            End Select

            If XtraMessageBox.Show(Message("A37") & strMsg, strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                ' For a category, the catitemid of each of its items is read before the delete
                ' runs, and each matching tab is closed. This lets tabs of the category's items
                ' close along with the category.
                If trvExplorer.FocusedNode.Level = 1 Then
                    Dim Tquery As New FbCommand("select catitemid from categoryitemvalue where catid = @id", fbcon)
                    Tquery.Parameters.Add("@id", gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns("Name")))
                    Dim ds As FbDataReader = Tquery.ExecuteReader
                    While ds.Read
                        objMain.CloseTab(ds(0))
                    End While
                    ds.Close()
                    Tquery.Dispose()
                End If
                Dim Trquery As New FbCommand(strQry, fbcon)
                Trquery.Parameters.Add("@id", objId)
                Trquery.ExecuteNonQuery()
                Trquery.Dispose()
                ' Closes the tab of the deleted row itself. The id is read again from the grid,
                ' which has not been refreshed yet.
                If trvExplorer.FocusedNode.Level = 1 Then
                    objMain.CloseTab(gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns("Name")))
                ElseIf trvExplorer.FocusedNode.Level = 2 Then
                    objMain.CloseTab(gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns("Name")))
                End If

                ' The tree node stays focused at levels 1 and 2, because the deleted row was a
                ' child shown in its grid. Any other level moves focus to the parent before
                ' refreshing.
                If trvExplorer.FocusedNode.Level = 2 Or trvExplorer.FocusedNode.Level = 1 Then
                    objMain.RefreshSafevault(trvExplorer.FocusedNode)
                Else
                    trvExplorer.FocusedNode = trvExplorer.FocusedNode.ParentNode
                    objMain.RefreshSafevault(trvExplorer.FocusedNode)
                End If
            End If
            optimizeMemory()
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Prints one item. At level 2 the item id comes from the grid row, and row handle 0 (the
    ''' parent link used in misvgdOpen) or a negative handle prints nothing. At level 3 the id comes
    ''' from the tree node's column 1.
    ''' </summary>
    Private Sub misvprint1_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles misvprint1.ItemClick
        Try
            Select Case trvExplorer.FocusedNode.Level
                Case 1
                Case 2
                    If gvActiveView.FocusedRowHandle <= 0 Then
                        Exit Sub
                    End If
                    Print_SafeInfo(0, "", gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns("Name")))
                Case 3
                    Print_SafeInfo(0, "", trvExplorer.FocusedNode.Item(1))
            End Select
            optimizeMemory()
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Prints every item of a category with mode 1. The category id is the focused node's column 1
    ''' at level 2, or its parent's column 1 at level 3.
    ''' </summary>
    Private Sub misvprintall1_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles misvprintall1.ItemClick
        Try
            Select Case trvExplorer.FocusedNode.Level
                Case 1
                Case 2
                    Print_SafeInfo(1, trvExplorer.FocusedNode.Item(1), "")
                Case 3
                    Print_SafeInfo(1, trvExplorer.FocusedNode.ParentNode.Item(1), "")
            End Select
            optimizeMemory()
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' A right-click on the tray icon opens the tray popup at the cursor. The Options and Open
    ''' entries are enabled only while the main form is hidden.
    ''' </summary>
    Private Sub dvpNotifyIcon_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dvpNotifyIcon.MouseDown
        Try
            If e.Button = Windows.Forms.MouseButtons.Right Then
                If Me.Visible Then
                    miOption.Enabled = False
                    miOpenSystemTray.Enabled = False
                Else
                    miOption.Enabled = True
                    miOpenSystemTray.Enabled = True
                End If
                PopupSystemTray.ShowPopup(MousePosition)
            End If
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' If registration is pending, the registration form is hidden, RegHandle is set to "Nothing"
    ''' in the application's LocalMachine registry key, the form is disposed, registration runs
    ''' again and the flag is cleared. The connection is then opened before the preferences dialog
    ''' is shown.
    ''' </summary>
    Private Sub miOption_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miOption.ItemClick
        Try
            If blnRegistration Then
                If Not frmReg Is Nothing Then
                    frmReg.Visible = False
                    Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser", True).SetValue("RegHandle", "Nothing")
                    frmReg.Dispose()
                End If
                ProductRegistration()
                blnRegistration = False
            End If
            OpenConnection()
            ' The preferences dialog opens only when fobjPref is Nothing. It is reset to Nothing
            ' after closing, so a later click can open it again.
            If fobjPref Is Nothing Then
                fobjPref = New frmPref
                fobjPref.ShowDialog()
                fobjPref.Dispose()
                fobjPref = Nothing
            End If
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Serves both About menu items. The objFrmAbout check and reset work the same way as for the
    ''' preferences dialog.
    ''' </summary>
    Private Sub miAbout_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miAbout.ItemClick, miMelranexAbout.ItemClick
        Try
            If objFrmAbout Is Nothing Then
                objFrmAbout = New frmAbout
                objFrmAbout.ShowDialog()
                objFrmAbout.Dispose()
                objFrmAbout = Nothing
            End If
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the search dialog for the focused tree node. The node's display path is built first.
    ''' </summary>
    Private Sub miSearch_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miSearch.ItemClick
        Try
            Dim strpath As String
            Dim strfolderid As String
            strpath = GetDisplayTextPath(trvExplorer.FocusedNode)
            ' A path that starts with "DR" is resolved through getFolderId. Any other path uses
            ' the text after its last backslash, so "A\B\C" gives "C".
            If strpath.Substring(0, 2) = "DR" Then
                strfolderid = getFolderId(strpath)
            Else
                strfolderid = strpath.Substring(strpath.LastIndexOf("\") + 1)
            End If
            ' A node whose column 1 is "DV" gets a search over a fixed root label with id "0". Any
            ' other node is searched by its path and its column 1 id.
            If Not trvExplorer.FocusedNode.Item(1) = "DV" Then

                fobjSearch = New frmSearch(strpath, False, trvExplorer.FocusedNode.Item(1), 0)
                fobjSearch.strModuleName = strModule


            Else
                fobjSearch = New frmSearch("Melranex", False, "0", 0)
                fobjSearch.strModuleName = strModule

            End If
            ' The module context is set to "Search" before the modal dialog opens.
            setModuleContext("Search")
            fobjSearch.ShowDialog()
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Shows a full or empty recycle-bin glyph based on whether the recyclebin table has any rows.
    ''' A caller that passes a transaction gets the count run inside it, so rows changed in that
    ''' transaction are included.
    ''' </summary>
    Public Sub SetRecyclebinIcon(Optional ByVal myTran As FbTransaction = Nothing)
        Try
            Dim Appname As String = System.Reflection.Assembly.GetExecutingAssembly.GetName.Name.ToString
            Dim strmImage As IO.Stream
            Dim ObjCmd As FbCommand
            If Not myTran Is Nothing Then
                ObjCmd = New FbCommand("select count(*) from recyclebin", fbcon, myTran)
            Else
                ObjCmd = New FbCommand("select count(*) from recyclebin", fbcon)
            End If
            Dim itemcount As Int16 = ObjCmd.ExecuteScalar
            ObjCmd.Dispose()
            If itemcount > 0 Then
                ' The images are read as resources embedded in this assembly, with their names
                ' scoped by the form type's namespace.
                strmImage = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(Me.GetType, "FullRecyclebin.png")
            Else
                strmImage = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(Me.GetType, "EmptyRecyclebin.png")
            End If
            btnRecyclebin.Glyph = System.Drawing.Image.FromStream(strmImage)
            ' Resets the preview picture to the no-preview image each time the glyph is set.
            objMain.picPrev.Image = SetNoPreviewImage()
            optimizeMemory()
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    Private Sub miHelp_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miHelp.ItemClick, miMelranexHelp.ItemClick
        Try
            ' The help file must sit in the application's startup folder. Process.Start opens it
            ' with the program associated with .chm files, and if it is missing the user sees
            ' messages A197 and A198.
            Dim StrHelpfilename = Application.StartupPath & "\DVP.chm"
            If System.IO.File.Exists(StrHelpfilename) Then
                System.Diagnostics.Process.Start(StrHelpfilename)
            Else
                XtraMessageBox.Show(Message("A197") & vbCrLf & Message("A198"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Pressing the recycle-bin toolbar button disables the Recycle Bin menu item.
    ''' </summary>
    Private Sub btnRecyclebin_ItemPress(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnRecyclebin.ItemPress
        miRecycle_Bin.Enabled = False
    End Sub
    ''' <summary>
    ''' Shows the saved-search dialog modally and disposes it when it closes.
    ''' </summary>
    Private Sub btnSS_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnSS.ItemClick
        Try
            Dim objSaveSearch As New frmSaveSearch
            objSaveSearch.ShowDialog()
            objSaveSearch.Dispose()
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
End Class
