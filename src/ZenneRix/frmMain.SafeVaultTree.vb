' Handlers on the main form for the explorer tree and the active grid. They fill and refresh
' category and item nodes from the Firebird tables category, categoryitemvalue and categorydetail
' through the shared fbcon connection, and they keep the tree's first column wide enough for its
' text. They also set the menu state from the focused node or grid row, and they open the search,
' new and edit screens. State is shared across calls through form fields: maxwidth and fixmaxwidth
' for the column width, colNode, written in BeforeCollapse and read in AfterCollapse, ResizeFlag
' for the window size, and gvActiveView for the focused row.
Imports System.IO
Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraPrinting
Imports System.Drawing.Printing
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraTab
Imports Lucene.Net
Imports DevExpress.Data
Imports DevExpress.XtraGrid.Views.BandedGrid

Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Builds the search scope from the focused row's Path. A path starting with "DR" is turned
    ''' into an id by getFolderId, and any other path keeps only the text after its last backslash.
    ''' For example, "X\Y\FL00000012" gives "FL00000012". A path shorter than two characters makes
    ''' Substring throw, and the Catch then shows the error only when Show_Error is set.
    ''' </summary>
    Private Sub imPopupGV_Search_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles imPopupGV_Search.ItemClick
        Try

            Dim strPath As String = ""
            Dim strName As String

            strPath = gvActiveView.GetFocusedRowCellValue(gvActiveView.Columns("Path"))


            If strPath.Substring(0, 2) = "DR" Then

                strName = getFolderId(strPath)
                strPath = strName

            Else

                strName = strPath.Substring(strPath.LastIndexOf("\") + 1)

            End If

            ' GetPath's result is cut to the text after its last ">". When there is no ">",
            ' LastIndexOf returns -1 and the whole string is kept.
            strName = GetPath(strName, gvActiveView.GetFocusedRowCellValue(gvActiveView.Columns("Name")), 1, Nothing)
            strName = strName.Substring(strName.LastIndexOf(">") + 1)
            fobjSearch = New frmSearch("Melranex" & "\" & strName, False, strPath, 0)
            fobjSearch.strModuleName = Me.strModule
            ' The module context is switched before the modal ShowDialog, so it is already set
            ' while the search form is open.
            setModuleContext("Search")
            fobjSearch.ShowDialog()


        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Keeps the form at 650x500 and centred on the primary screen whenever it is maximised.
    ''' ResizeFlag makes the first resize after leaving the maximised state centre it once more. On
    ''' a 1920x1080 screen, Left = (1920-650)/2 = 635 and Top = (1080-500)/2 = 290.
    ''' </summary>
    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            If (Me Is Nothing = False) Then
                If (Me.WindowState = FormWindowState.Maximized) Then

                    ResizeFlag = True

                    Me.Height = 500
                    Me.Width = 650

                    Me.Left = (Screen.PrimaryScreen.Bounds.Width - Me.Width) / 2

                    Me.Top = (Screen.PrimaryScreen.Bounds.Height - Me.Height) / 2

                Else
                    If (ResizeFlag = True) Then

                        Me.Height = 500
                        Me.Width = 650

                        Me.Left = (Screen.PrimaryScreen.Bounds.Width - Me.Width) / 2

                        Me.Top = (Screen.PrimaryScreen.Bounds.Height - Me.Height) / 2

                        ResizeFlag = False
                    End If
                End If
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs only while objMain is visible. The tab page is refilled only when the focus moved
    ''' during the collapse, and the column is then allowed to shrink (mode 1).
    ''' </summary>
    Private Sub trvExplorer_AfterCollapse(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.NodeEventArgs) Handles trvExplorer.AfterCollapse
        Try
            If objMain.Visible = True Then
                ' Is and = have equal precedence and are evaluated left to right, so this reads as
                ' (colNode Is FocusedNode) = False.
                If colNode Is trvExplorer.FocusedNode = False Then
                    FillTabPage()
                End If
                ExplorerTree_SetScrollbar(1, e)
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Saves the focused node before the collapse, because collapsing an ancestor of the focused
    ''' node can move the focus. AfterCollapse compares against this value.
    ''' </summary>
    Private Sub trvExplorer_BeforeCollapse(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.BeforeCollapseEventArgs) Handles trvExplorer.BeforeCollapse
        Try
            colNode = trvExplorer.FocusedNode
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Sizes the first column from the longest child text of e.Node using chars*7 + 18 +
    ''' (level+1)*18. For 20 characters at level 1 that is 140+18+36 = 194. Mode 0 only grows
    ''' maxwidth and any other mode only shrinks it, and both apply only once maxwidth has reached
    ''' the tree width minus 5.
    ''' </summary>
    Public Sub ExplorerTree_SetScrollbar(ByVal trvExpandMode As Integer, ByVal e As DevExpress.XtraTreeList.NodeEventArgs)
        Dim maxlength As Int16
        Try
            If maxwidth >= trvExplorer.Width - 5 Then

                ' When the node has no children, maxlength stays 0 and the formula gives 18 +
                ' (level+1)*18.
                For Each node As TreeListNode In e.Node.Nodes
                    If maxlength < node.GetDisplayText(0).Length Then
                        maxlength = node.GetDisplayText(0).Length
                    End If
                Next
                If trvExpandMode = 0 Then
                    If maxwidth < (maxlength * 7 + 18 + (e.Node.Level + 1) * 18) Then
                        maxwidth = (maxlength * 7 + 18 + (e.Node.Level + 1) * 18)
                    End If
                Else
                    If maxwidth > (maxlength * 7 + 18 + (e.Node.Level + 1) * 18) Then
                        maxwidth = (maxlength * 7 + 18 + (e.Node.Level + 1) * 18)
                    ElseIf maxwidth = (maxlength * 7 + 18 + (e.Node.Level + 1) * 18) Then

                    End If
                End If
            Else
                ' While the column is narrower than the visible area, it is reset to fill that
                ' area instead.
                maxwidth = trvExplorer.Width - 5
            End If

            trvExplorer.Columns(0).Width = maxwidth
            ' Clamps the result so the column never ends narrower than the tree width minus 5,
            ' then applies maxwidth again.
            If trvExplorer.Columns(0).Width < trvExplorer.Width - 5 Then
                maxwidth = (trvExplorer.Width - 5)
            End If

            trvExplorer.Columns(0).Width = maxwidth

        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Sets maxwidth to the larger of the visible width minus 5 and fixmaxwidth, so a narrow tree
    ''' keeps the fixed minimum and scrolls.
    ''' </summary>
    Private Sub trvExplorer_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles trvExplorer.Resize
        If trvExplorer.Width - 5 >= fixmaxwidth Then
            maxwidth = trvExplorer.Width - 5
        Else
            maxwidth = fixmaxwidth
        End If
        trvExplorer.Columns(0).Width = maxwidth
    End Sub

    ''' <summary>
    ''' Appends one child under e for each category row. Each child gets image 23, Tag "MI" and the
    ''' catid in column 1. HasChildren comes from a separate count query per row, so the expander
    ''' appears without the items being loaded.
    ''' </summary>
    Public Sub FillCateroty(ByVal e As DevExpress.XtraTreeList.Nodes.TreeListNode)
        Dim fbcom As FbCommand = Nothing
        Dim fbRd As FbDataReader = Nothing
        Try
            Dim menuNode As TreeListNode
            fbcom = New FbCommand("select * from category", fbcon)
            fbRd = fbcom.ExecuteReader
            Do While fbRd.Read
                menuNode = trvExplorer.AppendNode(New Object() {fbRd.Item("catname")}, e.Id, , 23, 23)
                menuNode.Tag = "MI"
                ' CShort throws for a catid above 32767. The Catch then ends the loop, and Finally
                ' still closes the reader and command.
                menuNode.HasChildren = Haschild(CShort(fbRd.Item("catid")))
                menuNode.SetValue(1, fbRd.Item("catid"))
            Loop
            fbRd.Close()
            fbcom.Dispose()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
            ' Finally closes the reader and disposes the command on both the normal and the
            ' failing path.
            If fbRd IsNot Nothing AndAlso Not fbRd.IsClosed Then fbRd.Close()
            If fbcom IsNot Nothing Then fbcom.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Lists the items of the category node e, using e.Item(1) as catid and joining only detail
    ''' rows with SRNO=1. Each item becomes a leaf with image 24, whose text is PassFile applied to
    ''' itemvalue and whose column 1 holds catitemid.
    ''' </summary>
    Public Sub FillMyinfoTree(ByVal e As DevExpress.XtraTreeList.Nodes.TreeListNode)
        Try
            Dim menuNode As TreeListNode
            Dim fbcom As New FbCommand("select c.catitemid,c.catid,c.itemid,c.itemvalue,cd.itemname,cd.isdefault from categoryitemvalue c,categorydetail cd where c.itemid=cd.itemid and c.catid=@catid and cd.SRNO=1", fbcon)
            fbcom.Parameters.Add("@catid", e.Item(1))
            Dim fbRd As FbDataReader
            fbRd = fbcom.ExecuteReader
            Do While fbRd.Read
                menuNode = trvExplorer.AppendNode(New Object() {PassFile(fbRd.Item("itemvalue"), False, "")}, e.Id, , 24, 24)
                menuNode.Tag = "MI"
                menuNode.HasChildren = False
                menuNode.SetValue(1, fbRd.Item("catitemid"))
            Loop
            fbRd.Close()
            fbcom.Dispose()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when categoryitemvalue has at least one row for the catid. After an error it
    ''' shows the message when Show_Error is set and returns the Boolean default, False.
    ''' </summary>
    Private Function Haschild(ByVal id As Int16) As Boolean
        Try
            Dim fbcom As FbCommand
            Dim intCount As Int16
            fbcom = New FbCommand("select count(*) from categoryitemvalue where catid=@catid", fbcon)
            fbcom.Parameters.Add("@catid", id)
            intCount = CShort(fbcom.ExecuteScalar)
            fbcom.Dispose()
            If intCount > 0 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Function


    ''' <summary>
    ''' Brings the children of a node in line with the database without rebuilding them. Children
    ''' whose text no longer matches a stored value are deleted, survivors are remembered, and only
    ''' missing rows are appended. Level 1 "MI" nodes reconcile categories, other level-1 nodes go
    ''' to RefreshTree, level 2 reconciles items and level 3 returns before FillTabPage.
    ''' </summary>
    Public Sub RefreshSafevault(ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode)
        Try
            Dim i As Short
            Dim menuNode As TreeListNode
            Dim fbcom As FbCommand
            Dim fbRd As FbDataReader
            Dim dupListNames As ArrayList

            Try
                dupListNames = New ArrayList
                If node.Level = 1 Then
                    If node.Tag = "MI" Then
                        fbcom = New FbCommand("select * from category", fbcon)
                        fbRd = fbcom.ExecuteReader
                        ' Walks backwards so that deleting at index i leaves the indices still to
                        ' be visited unchanged.
                        For i = node.Nodes.Count - 1 To 0 Step -1
                            ' The displayed text is matched against catname, the same value
                            ' FillCateroty shows.
                            If MyInfoExists(node.Nodes.Item(i).Item(0), "catname", "category") Then
                                dupListNames.Add(node.Nodes.Item(i).Item(0))
                            Else
                                trvExplorer.DeleteNode(node.Nodes(i))
                            End If
                        Next
                        Do While fbRd.Read
                            ' Survivor names act as a duplicate filter, so a category already in
                            ' the tree is not appended again.
                            If Not (dupListNames.Contains(fbRd.Item("catname"))) Then
                                menuNode = trvExplorer.AppendNode(New Object() {fbRd.Item("catname")}, node.Id, , 23, 23)
                                menuNode.Tag = "MI"
                                menuNode.HasChildren = Haschild(CShort(fbRd.Item("catid")))
                                menuNode.SetValue(1, fbRd.Item("catid"))
                            End If
                        Loop
                        fbRd.Close()
                        fbcom.Dispose()
                    Else
                        RefreshTree(node)
                    End If
                ElseIf (node.Level = 3) Then
                    Exit Sub

                ElseIf node.Level = 2 Then
                    fbcom = New FbCommand("select c.catitemid,c.catid,c.itemid,c.itemvalue,cd.itemname,cd.isdefault from categoryitemvalue c,categorydetail cd where c.itemid=cd.itemid and c.catid=@catid and cd.SRNO=1", fbcon)
                    fbcom.Parameters.Add("@catid", node.Item(1))
                    fbRd = fbcom.ExecuteReader
                    For i = node.Nodes.Count - 1 To 0 Step -1
                        ' The node's display text is checked against the stored itemvalue column.
                        If MyInfoExists(node.Nodes.Item(i).Item(0), "itemvalue", "categoryitemvalue") Then
                            dupListNames.Add(node.Nodes.Item(i).Item(0))
                        Else
                            trvExplorer.DeleteNode(node.Nodes(i))
                        End If
                    Next
                    Do While fbRd.Read
                        ' The duplicate test uses the PassFile text, because that is the text the
                        ' item nodes display.
                        If Not (dupListNames.Contains(PassFile(fbRd.Item("itemvalue"), False, ""))) Then
                            menuNode = trvExplorer.AppendNode(New Object() {PassFile(fbRd.Item("itemvalue"), False, "")}, node.Id, , 24, 24)
                            menuNode.Tag = "MI"
                            menuNode.HasChildren = False
                            menuNode.SetValue(1, fbRd.Item("catitemid"))
                        End If
                    Loop
                    fbRd.Close()
                    fbcom.Dispose()
                End If
                FillTabPage()
            Catch ex As Exception
                ' On failure the reader and command are released here before the error is shown.
                If fbRd IsNot Nothing AndAlso Not fbRd.IsClosed Then fbRd.Close()
                If fbcom IsNot Nothing Then fbcom.Dispose()
                If Show_Error Then
                    MessageBox.Show(ex.ToString)
                End If
            End Try

        Finally

        End Try
    End Sub


    ''' <summary>
    ''' Returns True when a row whose colName equals strVal is found and its first value is not
    ''' empty, and False otherwise or after an error.
    ''' </summary>
    Public Function MyInfoExists(ByVal strVal As String, ByVal colName As String, ByVal tbname As String) As Boolean
        Try

            Dim strVar As String
            Dim Scmd As FbCommand
            Dim sReader As FbDataReader

            ' Only the value is passed as a parameter, while the column and table names are
            ' concatenated into the SQL. Callers must therefore pass fixed identifiers, as the
            ' callers in this class do.
            Scmd = New FbCommand("select " & colName & " from " & tbname & " where " & colName & " =@val", fbcon)
            Scmd.Parameters.Add("@val", strVal)
            sReader = Scmd.ExecuteReader
            If sReader.Read Then
                strVar = sReader.Item(0)
            End If
            sReader.Close()
            Scmd.Dispose()

            Return CBool(IIf(Not strVar = "", True, False))
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function


    ''' <summary>
    ''' Tabs whose tag is "&lt;New Tab&gt;" are not printed. On "&lt;Task&gt;" tabs the FILEID
    ''' column is hidden for printing and then put back at visible index 3.
    ''' </summary>
    Private Sub miGridPrint_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miGridPrint.ItemClick
        If tabcMain.SelectedTabPage.Tag.ToString = "<New Tab>" Then
            Exit Sub
        End If
        If tabcMain.SelectedTabPage.Tag.ToString = "<Task>" Then
            gvActiveView.Columns("FILEID").VisibleIndex = -1
            Grid_Print(gvActiveView, gvActiveView.GridControl, False)
            gvActiveView.Columns("FILEID").VisibleIndex = 3
        Else
            Grid_Print(gvActiveView, gvActiveView.GridControl, False)
        End If
    End Sub

    ''' <summary>
    ''' Switches to the task module, refills the page and sets the menu to state 2 with "T". The
    ''' status bar then shows the row count, for example "5 Task(s)", or "0 Task".
    ''' </summary>
    Private Sub btnTask_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnTask.ItemClick, mitask.ItemClick
        Try
            setModuleContext("Task")
            FillTabPage()
            LCMenuEnableDisable(2, "T")
            If gvActiveView.RowCount = 0 Then
                Barbtnstatic.Caption = "0 Task"
            Else
                Barbtnstatic.Caption = gvActiveView.RowCount & " Task(s)"
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Sets the menu state after switching to the explorer. Under an "LC" root the focused row's
    ''' Tag picks state 2, 1 or 0, and "MI", "SV" or "DR00000001" nodes pick "SV". In all other
    ''' cases the state comes from the focused grid row's path or, when no row past the first is
    ''' focused, from the node tag.
    ''' </summary>
    Private Sub btnExplorer_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnExplorer.ItemClick
        Try

            Dim strTag As String
            Dim strPath As String
            setModuleContext("Explorer")
            FillTabPage()
            If trvExplorer.FocusedNode.RootNode.Tag = "LC" Then
                strTag = gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns("Tag"))
                Select Case strTag
                    Case "a", "z"
                        objMain.LCMenuEnableDisable(2, "")
                    Case "b"
                        objMain.LCMenuEnableDisable(1, "")
                    Case "c"
                        objMain.LCMenuEnableDisable(0, "")
                End Select
            ElseIf trvExplorer.FocusedNode.Tag = "MI" OrElse trvExplorer.FocusedNode.Tag = "SV" OrElse trvExplorer.FocusedNode.Tag = "DR00000001" Then
                MenuEnableDisable("SV", "0")
            Else
                ' Handle 0, the first row, and negative handles fall through to the tree-node
                ' branch below.
                If gvActiveView.FocusedRowHandle > 0 Then
                    If gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns(0)).ToString <> ".." Then
                        ' Column 6 is read as the path, with the same "DR" prefix and last-segment
                        ' rules as the search handler.
                        strPath = gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns(6))
                        If strPath.Substring(0, 2) = "DR" Then
                            MenuEnableDisable("DV", "0")
                        ElseIf strPath.Substring(strPath.LastIndexOf("\") + 1).Substring(0, 2) = "FL" Then
                            MenuEnableDisable(strPath.Substring(strPath.LastIndexOf("\") + 1).Substring(0, 10), gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, "Check Out"))
                        ElseIf strPath.Length = 10 Then
                            MenuEnableDisable(strPath, "0")
                        ElseIf strPath.Substring(strPath.LastIndexOf("\") + 1).Substring(0, 2) = "FD" Then
                            MenuEnableDisable(strPath.Substring(strPath.LastIndexOf("\") + 1).Substring(0, 10), "0")
                        End If
                    Else
                        LCMenuEnableDisable(2, "")
                    End If
                Else
                    If trvExplorer.FocusedNode.Tag = "DR00000001" Then
                        MenuEnableDisable("SV", "0")
                    ElseIf trvExplorer.FocusedNode.Tag = "MI" Then
                        MenuEnableDisable("SV", "0")
                    ElseIf trvExplorer.FocusedNode.Tag.ToString.Substring(0, 2) = "DR" Then
                        MenuEnableDisable("DR", "0")
                    ElseIf trvExplorer.FocusedNode.Tag = "DV" Then
                        MenuEnableDisable("DV", "0")
                    ElseIf trvExplorer.FocusedNode.Tag.ToString.Substring(0, 2) = "FD" Then
                        MenuEnableDisable("FD", "0")
                    End If

                End If
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Blanks every card field caption and marks the event handled, so no caption is drawn.
    ''' </summary>
    Private Sub cvActiveView_CustomDrawCardFieldCaption(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs) Handles cvActiveView.CustomDrawCardFieldCaption
        e.CellValue = ""
        e.Handled = True
    End Sub

    ''' <summary>
    ''' At level 1, after SafeLogin succeeds, opens the category dialog in "N" mode with id 0 and
    ''' then reconciles the focused node. At level 2 it builds a clsMyInfo editor in mode 0 on the
    ''' current tab, turns its edit button into Save, disables the other buttons and starts a new
    ''' item. Level 3 does nothing.
    ''' </summary>
    Private Sub misvNew_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles misvNew.ItemClick
        Try
            Dim objAddCategory As frmAddCategory
            Dim objsVault As clsMyInfo
            Select Case trvExplorer.FocusedNode.Level
                Case 1
                    If SafeLogin() = True Then
                        objAddCategory = New frmAddCategory("N", 0)
                        objAddCategory.ShowDialog()
                        objMain.RefreshSafevault(trvExplorer.FocusedNode)
                    End If


                Case 2
                    objsVault = New clsMyInfo(tabcMain.SelectedTabPage, trvExplorer, 0, svPopupGrid, popupPrint)
                    ' Doubling "&" makes an ampersand in the node text display literally instead
                    ' of being taken as a mnemonic marker.
                    tabcMain.SelectedTabPage.Text = Replace(trvExplorer.FocusedNode.GetDisplayText(0), "&", "&&")
                    Application.DoEvents()

                    ' preNode is recorded before setGrid runs.
                    objMain.preNode = trvExplorer.FocusedNode
                    objsVault.setGrid(0)

                    objsVault.btnEdit.ToolTip = "Save"
                    objsVault.btnEdit.Text = "&Save"
                    objsVault.btnEdit.ImageIndex = 4
                    objsVault.btnEdit.Enabled = True

                    objsVault.btnDelete.Enabled = False
                    objsVault.btnReport.Enabled = False
                    objsVault.btnAdd.Enabled = False
                    objsVault.btnAdd.Text = "&New Item"
                    objsVault.btnAdd.ToolTip = "New Item"
                    ' When column 1 starts with "CI", the parent node's id is used instead of the
                    ' focused node's own id.
                    If Strings.Left(trvExplorer.FocusedNode.Item(1).ToString, 2) = "CI" Then
                        objsVault.NewMyInfo(trvExplorer.FocusedNode.ParentNode.Item(1))
                    Else
                        objsVault.NewMyInfo(trvExplorer.FocusedNode.Item(1))
                    End If

                Case 3

            End Select
            Application.DoEvents()
            optimizeMemory()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' At level 2, after SafeLogin, opens the category dialog in "E" mode for this catid. It then
    ''' reconciles the parent, so a renamed category loses its old node and gains a new one. At
    ''' level 3 it opens the item editor in mode 1, loads the item by catitemid, unlocks the fields
    ''' and leaves only Update enabled.
    ''' </summary>
    Private Sub misvEdit_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles misvEdit.ItemClick

        Try
            Dim objAddCategory As frmAddCategory
            Dim objsVault As clsMyInfo
            Select Case trvExplorer.FocusedNode.Level
                Case 1
                Case 2
                    If SafeLogin() = True Then
                        objAddCategory = New frmAddCategory("E", trvExplorer.FocusedNode.Item(1))
                        objAddCategory.ShowDialog()
                        objAddCategory.Dispose()
                        objMain.RefreshSafevault(trvExplorer.FocusedNode.ParentNode)
                    End If
                Case 3
                    objsVault = New clsMyInfo(tabcMain.SelectedTabPage, trvExplorer, 1, objMain.svPopupGrid, objMain.popupPrint)
                    objsVault.FillMyInformationDetails(trvExplorer.FocusedNode.Item(1), "")
                    tabcMain.SelectedTabPage.Text = Replace(trvExplorer.FocusedNode.GetDisplayText(0), "&", "&&")

                    objsVault.btnEdit.ToolTip = "Update"
                    objsVault.btnEdit.Text = "&Update"
                    objsVault.btnEdit.ImageIndex = 4
                    objsVault.blnLock = False
                    objsVault.UnlockText()
                    objsVault.btnReport.Enabled = False
                    objsVault.btnDelete.Enabled = False
                    objsVault.btnAdd.Text = "&New Item"
                    objsVault.btnAdd.ToolTip = "New Item"
                    objsVault.btnAdd.Enabled = False

            End Select
            optimizeMemory()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub

End Class
