' Builds an explorer-style page inside a tab page and keeps it in step with a tree list. The
' constructor places a header strip with New, Edit, Delete and Print buttons above one
' GridControl. FillGrid, FillMyInformation and FillMyInformationDetails rebuild that same grid for
' three depths: the two top-level entries or the category list, the items of one category, and the
' property/value fields of one item. Double-click or Enter moves the tree's focused node and
' chooses the fill method by node level. The button handlers turn the detail grid into a form and
' write it to the Firebird tables category, categoryitemvalue and categorydetail. Shared state
' includes blnLock, blnDrawSolidLine, the header height, and the Edit button's ToolTip, which acts
' as an Edit/Save/Update mode flag.
Imports System.Drawing
Imports System.Windows.Forms
Imports DevExpress.XtraEditors
Imports DevExpress.XtraNavBar
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.Utils
Imports DevExpress.Utils.Drawing
Imports DevExpress.Data
Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraTab
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraEditors.Repository


Public Class clsMyInfo
    Private mode As String
    ''' <summary>
    ''' Shared editors that gvExplorer_CustomRowCellEdit hands to Text and Memo fields. Their
    ''' ReadOnly flag is reset from blnLock each time a cell asks, so one instance serves every row.
    ''' </summary>
    Friend WithEvents txtTemp As New RepositoryItemTextEdit
    Friend WithEvents memoTemp As New RepositoryItemMemoEdit
    ''' <summary>
    ''' True only while the detail (property/value) grid is shown, which makes gdExplorer_Paint
    ''' outline the focused cell. FillMyInformationDetails sets it; the list fills and NewMyInfo
    ''' clear it.
    ''' </summary>
    Private blnDrawSolidLine As Boolean = False
    ''' <summary>
    ''' Replaced by the tree passed to the constructor. Its FocusedNode and that node's Level decide
    ''' which fill method runs and which branch the button handlers take.
    ''' </summary>
    Dim trvExplorer As New TreeList
    Private tpExplorer As XtraTabPage
    Private WithEvents gvExplorer As GridView
    ''' <summary>
    ''' pnl is the header strip docked at the top. pnl1 holds the buttons and the title over a
    ''' gradient, and pnl2 fills the rest. pnl.Height also acts as a mode flag: setGrid makes it 35
    ''' for list layouts and 70 for the form layout, and gvExplorer_FocusedRowChanged tests it
    ''' against 50.
    ''' </summary>
    Dim WithEvents pnl As New DevExpress.XtraEditors.PanelControl
    Dim WithEvents pnl1 As New DevExpress.XtraEditors.PanelControl
    Dim WithEvents pnl2 As New DevExpress.XtraEditors.PanelControl
    Private WithEvents gdExplorer As New GridControl
    Private WithEvents PopupSv As PopupMenu
    Private WithEvents PopupPrint As PopupMenu
    Private strText As String
    ''' <summary>
    ''' Last mouse position over the grid, stored by MouseDown, MouseMove and MouseUp.
    ''' gdExplorer_DoubleClick hit-tests it to check that a mouse double-click landed on a row.
    ''' </summary>
    Private HitPoint As New Point
    Private objFillExplorer As clsExplorerGridFill
    Private hitInfo As GridHitInfo = Nothing
    Friend WithEvents btnAdd As New SimpleButton
    Friend WithEvents btnEdit As New SimpleButton
    Friend WithEvents btnDelete As New SimpleButton
    Friend WithEvents btnReport As New SimpleButton
    ''' <summary>
    ''' True while detail values are shown read-only. gvExplorer_CustomRowCellEdit uses it for
    ''' editor ReadOnly, gvExplorer_CustomDrawCell draws edit boxes only when it is False, and
    ''' gvExplorer_FocusedRowChanged uses it to enable buttons in the form layout.
    ''' </summary>
    Public blnLock As Boolean = True
    Dim lblTitle As New System.Windows.Forms.Label
    ''' <summary>
    ''' Handle of the row that drag-selection last toggled. gdExplorer_MouseDown resets it to
    ''' Int16.MinValue, a value no data row handle takes, because data rows start at 0.
    ''' </summary>
    Dim intLastRow As Int16

    ''' <summary>
    ''' Only hides the profile group and disables its button. No grid, view or panels are built and
    ''' gvExplorer stays Nothing, so only the five-argument constructor prepares an instance for the
    ''' fill and button methods.
    ''' </summary>
    Public Sub New()
        objMain.GrpProfile.Visible = False
        objMain.btnProfilePanel.Enabled = False
    End Sub

    ''' <summary>
    ''' Wires this page to the given tab page, tree and popup menus, then builds the whole layout.
    ''' It needs trvMain.FocusedNode to be set; any failure goes to the catch block, which shows a
    ''' message only when Show_Error is on.
    ''' </summary>
    Public Sub New(ByVal tpMain As DevExpress.XtraTab.XtraTabPage, ByVal trvMain As DevExpress.XtraTreeList.TreeList, ByVal Datamode As Int16, ByVal popupmenu As PopupMenu, ByVal printMenu As PopupMenu)
        Application.DoEvents()
        Try
            trvExplorer = trvMain
            tpExplorer = tpMain
            ' The tab's Tag holds the id of the tree node the page shows. The navigation code
            ' rewrites it after every move so the tab page and tree node stay linked.
            tpExplorer.Tag = trvMain.FocusedNode.Id
            PopupPrint = printMenu
            PopupSv = popupmenu

            ' Empties the tab page first, so that after the Adds below it holds only this grid and
            ' its header.
            ClearTabPage()
            gvExplorer = New DevExpress.XtraGrid.Views.Grid.GridView()
            gdExplorer.AllowDrop = True
            ' The freshly created view becomes both MainView and the only entry in ViewCollection.
            ' Every later gvExplorer call therefore works on the view that is displayed.
            gdExplorer.MainView = gvExplorer
            objMain.GrpProfile.Visible = False
            objMain.btnProfilePanel.Enabled = False

            ' List defaults: no row indicator, no filtering, no column or footer menus, no group
            ' panel, no column moving and no grid lines. Editable starts False; LockText and
            ' UnlockText turn it on later for the form layout.
            gvExplorer.OptionsView.ShowIndicator = False
            gvExplorer.OptionsCustomization.AllowFilter = False
            gvExplorer.OptionsBehavior.Editable = False
            gdExplorer.Size = New Size(240, 176)
            gdExplorer.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {gvExplorer})
            gdExplorer.Dock = DockStyle.Fill
            gvExplorer.OptionsMenu.EnableColumnMenu = False
            gvExplorer.OptionsMenu.EnableFooterMenu = False
            gvExplorer.OptionsView.ShowGroupPanel = False
            gvExplorer.OptionsCustomization.AllowColumnMoving = False
            gvExplorer.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
            gvExplorer.OptionsView.ShowHorzLines = False
            gvExplorer.OptionsView.ShowVertLines = False

            ' The title label fills pnl1 behind the buttons. Its text is right-aligned, and the
            ' fill methods pad it with trailing spaces to keep it clear of the right edge.
            lblTitle.BackColor = Color.Transparent
            lblTitle.Dock = DockStyle.Fill
            lblTitle.TextAlign = ContentAlignment.MiddleRight
            lblTitle.Font = New Font("Tahoma", 10, FontStyle.Bold)


            pnl.Height = 70
            pnl.Dock = DockStyle.Top
            pnl.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder


            pnl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Default
            pnl1.Appearance.Options.UseBackColor = True
            pnl1.Appearance.BackColor = Color.Orange
            pnl1.Appearance.BackColor2 = Color.Moccasin
            pnl1.Appearance.GradientMode = Drawing2D.LinearGradientMode.BackwardDiagonal
            pnl1.LookAndFeel.UseDefaultLookAndFeel = False
            pnl1.Dock = DockStyle.Top


            pnl1.Height = 35

            pnl2.Dock = DockStyle.Fill
            pnl2.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
            pnl2.Appearance.Options.UseBackColor = True
            pnl2.Appearance.BackColor = Color.White
            pnl2.LookAndFeel.UseDefaultLookAndFeel = False

            ' Buttons are laid out left to right at y = 5, each 25 high, with a 3-pixel gap. New
            ' is 35 wider than the rest: New at x 5 (width 100), Edit at 5+65+3+35 = 108, Delete
            ' at 108+68 = 176, Print at 176+68 = 244.
            Dim h As Single = 25 '' Control Height
            Dim w As Single = 65  '' Control Width
            Dim x As Single = 5 ''Left Position of Control
            Dim y As Single = 5 ''Top Position Of Control

            btnAdd.Location = New Point(x, y)
            btnAdd.Size = New Size(w + 35, h)
            btnAdd.TabIndex = 1
            ' The ampersand gives each caption an Alt-key mnemonic. btnadd_Click and btnedit_Click
            ' rewrite Text, ToolTip and ImageIndex later as the mode changes.
            btnAdd.Text = "&New"
            btnAdd.ImageList = objMain.imgSafeVault
            btnAdd.ImageIndex = 0
            btnAdd.Tag = "N"
            btnAdd.ToolTip = "New"
            x = x + w + 3 + 35


            btnEdit.Location = New Point(x, y)
            btnEdit.Size = New Size(w, h)
            btnEdit.TabIndex = 2
            btnEdit.Text = "&Edit"
            btnEdit.ImageList = objMain.imgSafeVault
            btnEdit.ImageIndex = 1
            btnEdit.Tag = "E"
            btnEdit.ToolTip = "Edit"
            x = x + w + 3


            btnDelete.Location = New Point(x, y)
            btnDelete.Size = New Size(w, h)
            btnDelete.TabIndex = 3
            btnDelete.Text = "&Delete"
            btnDelete.ImageList = objMain.imgSafeVault
            btnDelete.ImageIndex = 2
            btnDelete.Tag = "D"
            btnDelete.ToolTip = "Delete"
            x = x + w + 3

            btnReport.Location = New Point(x, y)
            btnReport.Size = New Size(w, h)
            btnReport.TabIndex = 4
            btnReport.Text = "&Print"
            btnReport.ImageList = objMain.imgSafeVault
            btnReport.ImageIndex = 3
            btnReport.Tag = "R"
            btnReport.ToolTip = "Print Report"

            ' The buttons go into pnl1 before lblTitle. lblTitle, added last, sits at the back of
            ' the z-order, so the buttons draw over the label.
            pnl1.Controls.Add(btnAdd)
            pnl1.Controls.Add(btnEdit)
            pnl1.Controls.Add(btnDelete)
            pnl1.Controls.Add(btnReport)

            ' The grid is added before the header panel. BringToFront then moves the Fill-docked
            ' grid to the front of the docking order, so it takes only the space left below the
            ' Top-docked pnl instead of lying underneath it.
            tpExplorer.Controls.Add(gdExplorer)
            tpExplorer.Controls.Add(pnl)
            pnl.Controls.Add(pnl1)
            pnl.Controls.Add(pnl2)
            pnl1.Controls.Add(lblTitle)
            gdExplorer.BringToFront()
            gdExplorer.Focus()
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub ClearTabPage()
        ' The loop always removes index 0, because each removal shifts the rest down. The bound is
        ' read once at the start, so it runs exactly the original Count times.
        For i As Int16 = 0 To tpExplorer.Controls.Count - 1
            tpExplorer.Controls.Remove(tpExplorer.Controls(0))
        Next
    End Sub


    ''' <summary>
    ''' Rebuilds the grid as a list using the five-column table from GridTable(0): Icon, Name,
    ''' Description, Detail, Tag. The column called Name holds each row's key and Description holds
    ''' the shown text. strFlag "M" lists the categories under a ".." row; any other value lists the
    ''' two fixed top-level rows.
    ''' </summary>
    Public Sub FillGrid(ByVal strFlag As Char)
        Dim row As DataRow
        Dim dtblFolder As New DataTable
        Dim ds As New DataSet
        Try
            blnDrawSolidLine = False
            CloseConnection()
            OpenConnection()

            ' Detaches the old table before the new one is built and bound, so the view rebinds to
            ' the new columns.
            gdExplorer.DataSource = Nothing
            ds.Tables.Clear()
            dtblFolder = GridTable(0)
            setGrid(1)
            If strFlag = "M" Then
                lblTitle.Text = "Categories         "
                pnl.Visible = True
                btnAdd.Visible = True
                btnEdit.Visible = True
                btnDelete.Visible = True
                btnReport.Visible = True
                ' The ".." row has icon value 7, key "UP" and Tag "a". The custom sort keeps Tag
                ' "a" first, and the handlers recognise this row by its Description "..", then
                ' skip or reroute.
                row = dtblFolder.NewRow
                row(0) = 7
                row(1) = "UP"
                row(2) = ".."
                row(3) = ""
                row(4) = "a"
                dtblFolder.Rows.Add(row)
                Try
                    ' Categories come back ordered case-insensitively by name. Each becomes a row
                    ' with icon 23, key catid, Tag "b". If the query fails, the message is shown
                    ' and the grid keeps just the ".." row.
                    Dim cmdec As New FbCommand("select * from category order by upper(catname)", fbcon)
                    Dim drec As FbDataReader = cmdec.ExecuteReader()
                    While drec.Read
                        row = dtblFolder.NewRow
                        row(0) = 23
                        row(1) = drec("catid")
                        row(2) = drec("catname")
                        row(3) = ""
                        row(4) = "b"
                        dtblFolder.Rows.Add(row)
                    End While
                    drec.Close()
                    cmdec.Dispose()
                Catch ex As Exception
                    If Show_Error Then MessageBox.Show(ex.ToString)
                End Try
                ' Print stays hidden in the category list, even though it was made visible a few
                ' lines above.
                btnReport.Visible = False
            Else
                pnl.Visible = False
                btnAdd.Visible = False
                btnEdit.Visible = False
                btnDelete.Visible = False
                btnReport.Visible = False
                row = dtblFolder.NewRow
                ' Two fixed rows keyed "MI" and "SD" with icons 21 and 22. Their Tags "a" and "b"
                ' put Safe Info above Safe Docs under the custom sort, and gdExplorer_DoubleClick
                ' and Delete test these keys.
                row(0) = 21
                row(1) = "MI"
                row(2) = "Safe Info"
                row(3) = "Contains customizable information like Credit Cards, Banks, Online accounts, Stock etc."
                row(4) = "a"
                dtblFolder.Rows.Add(row)
                row = dtblFolder.NewRow
                row(0) = 22
                row(1) = "SD"
                row(2) = "Safe Docs"
                row(3) = "Contains files and folders in a customizable cabinet structure"
                row(4) = "b"
                dtblFolder.Rows.Add(row)
            End If

            ds.Tables.Clear()
            ds.Tables.Add(dtblFolder)

            gdExplorer.DataSource = ds.Tables(0)
            ' Column 0 shows each row's numeric icon value through objMain.iconCombo, which must
            ' be in the grid's repository before it is assigned as ColumnEdit.
            gdExplorer.RepositoryItems.Add(objMain.iconCombo)

            gvExplorer.Columns(0).ColumnEdit = objMain.iconCombo

            gvExplorer.Columns(0).Caption = ""
            gvExplorer.Columns(0).OptionsColumn.AllowSize = False
            gvExplorer.OptionsView.ColumnAutoWidth = False
            gvExplorer.FocusedColumn = gvExplorer.Columns(0)

            gvExplorer.LeftCoord = 0
            gvExplorer.Columns(0).Caption = ""
            gvExplorer.Columns(2).Caption = "Name"
            ' Custom sort mode sends every sort on the Description column through
            ' gvExplorer_CustomColumnSort, which orders rows by Tag before comparing text.
            gvExplorer.Columns(2).SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
            gvExplorer.Columns(3).Caption = "Description"
            If strFlag = "M" Then
                gvExplorer.Columns(2).Caption = "Categories"
                ' In the category list the Detail column is hidden. Description takes the grid
                ' width minus 22, with 3 pixels for the icon column and the rest as margin.
                gvExplorer.Columns(3).VisibleIndex = -1

                gvExplorer.Columns(0).Width = 3
                gvExplorer.Columns(2).Width = gdExplorer.Width - 22
                gvExplorer.FocusedColumn = gvExplorer.Columns(0)

                btnEdit.Enabled = False
                btnDelete.Enabled = False
                btnReport.Enabled = False

                ' The count subtracts 1 for the ".." row. For example, ".." plus four categories
                ' gives RowCount 5 and the caption "4 Object(s)".
                If gvExplorer.SelectedRowsCount > 0 Then
                    objMain.Barbtnstatic.Caption = gvExplorer.SelectedRowsCount.ToString & " object(s) selected"
                ElseIf gvExplorer.RowCount = 0 Then
                    objMain.Barbtnstatic.Caption = "0 Object(s)"
                Else
                    objMain.Barbtnstatic.Caption = CStr(gvExplorer.RowCount - 1) & " Object(s)"
                End If
            Else
                ' The top-level list shows Detail as the third column: icon 3, name 150, and
                ' Detail takes the grid width minus 172. The fixed "2 Object(s)" matches the two
                ' rows added above.
                gvExplorer.Columns(3).VisibleIndex = 2

                gvExplorer.Columns(0).Width = 3
                gvExplorer.Columns(2).Width = 150
                gvExplorer.Columns(3).Width = gdExplorer.Width - 172

                objMain.Barbtnstatic.Caption = "2 Object(s)"
            End If
            ' Both list modes show the icon, then Description. The key (Name) and the sort Tag
            ' stay hidden but remain readable through GetRowCellValue.
            gvExplorer.Columns(0).VisibleIndex = 0
            gvExplorer.Columns(1).VisibleIndex = -1
            gvExplorer.Columns(2).VisibleIndex = 1
            gvExplorer.Columns(4).VisibleIndex = -1

            ' Focuses the first row. In category mode the custom sort makes that the ".." row, so
            ' the buttons start disabled.
            gvExplorer.FocusedRowHandle = 0
            If blncolor = True Then
                setcolor(gvExplorer)
            End If
            objMain.gvActiveView = CType(gdExplorer.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
            optimizeMemory()
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Lists the items of the category whose id is e.Item(1). Each item is labelled by its value
    ''' for the categorydetail field with SRNO 1, read through PassFile with False, and keyed by
    ''' catitemid with icon 24 and Tag "b". A ".." row with Tag "a" leads the list.
    ''' </summary>
    Public Sub FillMyInformation(ByVal e As DevExpress.XtraTreeList.Nodes.TreeListNode)
        Dim row As DataRow
        Dim dtblFolder As New DataTable
        Dim ds As New DataSet
        Dim cmdec As FbCommand = Nothing
        Dim drec As FbDataReader = Nothing
        Try
            ' The title and the column caption come from the tree's focused node rather than from
            ' e. The caller passes FocusedNode, so both name the same category.
            lblTitle.Text = (trvExplorer.FocusedNode.Item(0)) & "         "
            blnDrawSolidLine = False
            CloseConnection()
            OpenConnection()
            pnl.Visible = True
            btnAdd.Visible = True
            btnEdit.Visible = True
            btnDelete.Visible = True
            btnReport.Visible = True

            gdExplorer.DataSource = Nothing
            gvExplorer.LeftCoord = 0
            setGrid(1)


            ds.Tables.Clear()
            ' Clears the view's columns so the five list columns are recreated from the new table.
            ' A seven-column detail layout may still be in place.
            gvExplorer.Columns.Clear()
            dtblFolder = GridTable(0)
            row = dtblFolder.NewRow
            row(0) = 7
            row(1) = "UP"
            row(2) = ".."
            row(3) = ""
            row(4) = "a"
            dtblFolder.Rows.Add(row)

            Try
                cmdec = New FbCommand("select c.catitemid ,c.itemvalue from categoryitemvalue c,categorydetail cd where c.itemid=cd.itemid and c.catid=@catid and cd.SRNO=1", fbcon)
                cmdec.Parameters.Add("@catid", e.Item(1))
                drec = cmdec.ExecuteReader()
                While drec.Read
                    row = dtblFolder.NewRow
                    row(0) = 24
                    row(1) = drec("catitemid")
                    row(2) = PassFile(CStr(drec("itemvalue")), False, "")
                    row(3) = ""
                    row(4) = "b"
                    dtblFolder.Rows.Add(row)
                End While
                drec.Close()
                cmdec.Dispose()
            Catch ex As Exception
                If Show_Error Then MessageBox.Show(ex.ToString)
            End Try

            ds.Tables.Clear()
            ds.Tables.Add(dtblFolder)
            gdExplorer.DataSource = ds.Tables(0)

            ' Sorts the bound table's default view by the display text. The grid shows that view,
            ' so the list appears in name order under the ".." row.
            dtblFolder.DefaultView.Sort = dtblFolder.Columns(2).ColumnName
            gdExplorer.RepositoryItems.Add(objMain.iconCombo)

            gvExplorer.Columns(0).ColumnEdit = objMain.iconCombo
            gvExplorer.Columns(0).Caption = ""
            gvExplorer.Columns(2).Caption = CStr(trvExplorer.FocusedNode.Item(0))
            gvExplorer.Columns(2).SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom

            gvExplorer.Columns(0).OptionsColumn.AllowSize = False
            gvExplorer.OptionsView.ColumnAutoWidth = False
            gvExplorer.FocusedColumn = gvExplorer.Columns(0)

            gvExplorer.Columns(0).VisibleIndex = 0
            gvExplorer.Columns(1).VisibleIndex = -1
            gvExplorer.Columns(2).VisibleIndex = 1
            gvExplorer.Columns(4).VisibleIndex = -1
            gvExplorer.Columns(3).VisibleIndex = -1

            ' Leaves 3 pixels for the icon and gives the item names the grid width minus 22, the
            ' same layout as the category list.
            gvExplorer.Columns(0).Width = 3
            gvExplorer.Columns(2).Width = gdExplorer.Width - 22

            drec.Close()
            cmdec.Dispose()
            If blncolor = True Then
                setcolor(gvExplorer)
            End If
            objMain.gvActiveView = CType(gdExplorer.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
            btnEdit.Enabled = False
            btnDelete.Enabled = False
            btnReport.Enabled = False

            ' Same count as FillGrid: RowCount minus the ".." row, unless rows are selected.
            If gvExplorer.SelectedRowsCount > 0 Then
                objMain.Barbtnstatic.Caption = gvExplorer.SelectedRowsCount.ToString & " object(s) selected"
            ElseIf gvExplorer.RowCount = 0 Then
                objMain.Barbtnstatic.Caption = "0 Object(s)"
            Else
                objMain.Barbtnstatic.Caption = CStr(gvExplorer.RowCount - 1) & " Object(s)"
            End If
            optimizeMemory()
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Shows one item (catitemid id) as a property/value form built from GridTable(1). Each row has
    ''' the field label with ":   " appended, the value read through PassFile with False, and hidden
    ''' catid, itemid, datatype, hiddenflag and isdefault, in srno order. A non-empty Title replaces
    ''' the focused node's text in the header. It ends by moving the tree onto the item and locking
    ''' the form.
    ''' </summary>
    Public Sub FillMyInformationDetails(ByVal id As String, Optional ByVal Title As String = "")
        Dim row As DataRow
        Dim dtblFolder As New DataTable
        Dim ds As New DataSet
        Dim curCurrent As Cursor = Cursor.Current
        Try
            ' Turns on the focused-cell outline in gdExplorer_Paint and turns off odd/even row
            ' colouring, so every value cell looks the same.
            blnDrawSolidLine = True
            gvExplorer.OptionsView.EnableAppearanceEvenRow = False
            gvExplorer.OptionsView.EnableAppearanceOddRow = False
            ' Switches to the form layout before loading: no headers, rows that grow with content,
            ' 10-pixel white separators and a 70-pixel header.
            setGrid(0)
            If Title = "" Then
                lblTitle.Text = (trvExplorer.FocusedNode.Item(0)) & "         "
            Else
                lblTitle.Text = Title & "         "
            End If
            CloseConnection()
            OpenConnection()
            gdExplorer.DataSource = Nothing
            gvExplorer.Columns.Clear()
            ds.Tables.Clear()
            dtblFolder = GridTable(1)
            Dim cmdec As New FbCommand("select c.catitemid,c.catid,c.itemid,c.itemvalue,cd.itemname,cd.datatype,cd.hiddenflag,cd.isdefault from categoryitemvalue c,categorydetail cd where c.itemid=cd.itemid and c.catitemid=@catitemid order by cd.srno", fbcon)
            cmdec.Parameters.Add("@catitemid", id)
            Dim DR As FbDataReader = cmdec.ExecuteReader()
            While DR.Read
                row = dtblFolder.NewRow
                row(0) = DR("itemname") & ":   "
                row(1) = PassFile(CStr(DR("itemvalue")), False, "")
                row(2) = DR("catid")
                row(3) = DR("itemid")
                row(4) = DR("datatype")
                row(5) = DR("hiddenflag")
                row(6) = DR("isdefault")
                dtblFolder.Rows.Add(row)
            End While

            ds.Tables.Clear()
            ds.Tables.Add(dtblFolder)
            gdExplorer.DataSource = ds.Tables(0)
            gdExplorer.RefreshDataSource()

            ' The 25/75 widths are set first, then ColumnAutoWidth scales them to fit. On a
            ' 400-pixel grid the label column gets 100 and the value column 300.
            gvExplorer.Columns(0).Width = gdExplorer.Width * 0.25
            gvExplorer.Columns(1).Width = gdExplorer.Width * 0.75

            gvExplorer.OptionsView.ColumnAutoWidth = True
            gvExplorer.Columns(0).Caption = "Property"
            gvExplorer.Columns(1).Caption = "Value"

            ' Columns 2 to 6 stay hidden but are still read. btnedit_Click takes catid and itemid
            ' from columns 2 and 3, and the custom draw and editor handlers read Type and
            ' Hiddenflag.
            gvExplorer.Columns(2).VisibleIndex = -1
            gvExplorer.Columns(3).VisibleIndex = -1
            gvExplorer.Columns(4).VisibleIndex = -1
            gvExplorer.Columns(5).VisibleIndex = -1
            gvExplorer.Columns(6).VisibleIndex = -1

            gvExplorer.Columns(0).AppearanceCell.TextOptions.VAlignment = VertAlignment.Top
            gvExplorer.Columns(0).AppearanceCell.TextOptions.HAlignment = HorzAlignment.Far
            gvExplorer.Columns(0).AppearanceCell.Font = New Font("Times New Roman", 11, FontStyle.Bold Or FontStyle.Italic)
            gvExplorer.Columns(0).AppearanceCell.BackColor = Color.White
            gvExplorer.Columns(0).AppearanceCell.ForeColor = Color.Black
            ' The label column cannot take focus, so the keyboard and the Paint outline stay on
            ' the value column.
            gvExplorer.Columns(0).OptionsColumn.AllowFocus = False
            gvExplorer.Columns(1).AppearanceCell.Font = New Font("Times New Roman", 11)
            gvExplorer.OptionsView.EnableAppearanceEvenRow = False
            gvExplorer.OptionsView.EnableAppearanceOddRow = False

            Cursor.Current = curCurrent
            DR.Close()
            cmdec.Dispose()
            gvExplorer.FocusedColumn = gvExplorer.Columns(1)

            ' Moves the tree onto the child node whose key equals id, so the tree, the tab caption
            ' and later saves (which key on FocusedNode) refer to this item.
            FolderGV(trvExplorer.FocusedNode, id)
            objMain.gvActiveView = CType(gdExplorer.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
            ' LockText marks the form read-only through blnLock. The Edit button then switches it
            ' to editable.
            LockText()
            optimizeMemory()
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Builds a blank form for a new item of category shtCatID, with one row per categorydetail field
    ''' in srno order, and leaves it unlocked. The row layout matches FillMyInformationDetails, so
    ''' btnedit_Click saves either one the same way.
    ''' </summary>
    Public Sub NewMyInfo(ByVal shtCatID As Int16)
        Dim row As DataRow
        Dim dtblFolder As New DataTable
        Dim ds As New DataSet
        Dim curCurrent As Cursor = Cursor.Current
        Try
            blnDrawSolidLine = False
            CloseConnection()
            OpenConnection()
            gdExplorer.DataSource = Nothing
            gvExplorer.Columns.Clear()

            ds.Tables.Clear()
            setGrid(0)
            dtblFolder = GridTable(1)
            ' Reads the field definitions of the category in srno order and adds one blank-valued
            ' row per field. The table layout matches FillMyInformationDetails, so the save loop
            ' reads the same columns.
            Dim cmdec As New FbCommand("select * from categorydetail where catid=" & shtCatID & " order by srno", fbcon)
            Dim DR As FbDataReader = cmdec.ExecuteReader()
            While DR.Read
                row = dtblFolder.NewRow
                row(0) = DR("itemname") & ":   "
                row(1) = ""
                row(2) = DR("catid")
                row(3) = DR("itemid")
                row(4) = DR("datatype")
                row(5) = DR("hiddenflag")
                row(6) = DR("isdefault")
                dtblFolder.Rows.Add(row)
            End While

            Application.DoEvents()

            ds.Tables.Clear()
            ds.Tables.Add(dtblFolder)
            gdExplorer.DataSource = ds.Tables(0)
            gvExplorer.OptionsView.RowAutoHeight = True
            gvExplorer.Columns(0).Width = gdExplorer.Width * 0.25
            gvExplorer.Columns(1).Width = gdExplorer.Width * 0.75
            gvExplorer.OptionsView.ColumnAutoWidth = True
            gvExplorer.Columns(2).VisibleIndex = -1
            gvExplorer.Columns(3).VisibleIndex = -1
            gvExplorer.Columns(4).VisibleIndex = -1
            gvExplorer.Columns(5).VisibleIndex = -1
            gvExplorer.Columns(6).VisibleIndex = -1

            gvExplorer.Columns(0).AppearanceCell.TextOptions.VAlignment = VertAlignment.Top
            gvExplorer.Columns(0).AppearanceCell.TextOptions.HAlignment = HorzAlignment.Far
            gvExplorer.Columns(0).AppearanceCell.Font = New Font("Times New Roman", 11, FontStyle.Bold Or FontStyle.Italic)
            gvExplorer.Columns(0).AppearanceCell.BackColor = Color.White
            gvExplorer.Columns(0).AppearanceCell.ForeColor = Color.Black
            gvExplorer.Columns(0).OptionsColumn.AllowFocus = False
            gvExplorer.Columns(1).AppearanceCell.Font = New Font("Times New Roman", 11)
            gvExplorer.OptionsView.EnableAppearanceEvenRow = False
            gvExplorer.OptionsView.EnableAppearanceOddRow = False
            Cursor.Current = curCurrent
            DR.Close()
            cmdec.Dispose()

            objMain.gvActiveView = CType(gdExplorer.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
            ' Opens the blank form for typing at once. btnadd_Click has already switched the Edit
            ' button to Save mode.
            UnlockText()
            optimizeMemory()

        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Blanks the Value column (column 1) of every visible row.
    ''' </summary>
    Private Sub ClearText()
        For i As Int16 = 0 To gvExplorer.RowCount - 1
            gvExplorer.SetRowCellValue(i, gvExplorer.Columns(1), "")
        Next
    End Sub

    ''' <summary>
    ''' Makes only the value column editable, focuses it, and clears blnLock. That makes the editors
    ''' from gvExplorer_CustomRowCellEdit writable and lets gvExplorer_CustomDrawCell box each
    ''' value. New, Delete and Print stay disabled until btnedit_Click finishes a save.
    ''' </summary>
    Public Sub UnlockText()
        Try
            gvExplorer.OptionsBehavior.Editable = True
            gvExplorer.Columns(0).OptionsColumn.AllowEdit = False
            gvExplorer.Columns(1).OptionsColumn.AllowEdit = True
            gdExplorer.Focus()
            gvExplorer.FocusedColumn = gvExplorer.Columns(1)
            Application.DoEvents()
            blnLock = False
            gvExplorer.FocusRectStyle = DrawFocusRectStyle.RowFocus
            gvExplorer.OptionsSelection.InvertSelection = True
            btnDelete.Enabled = False
            btnReport.Enabled = False
            btnAdd.Enabled = False
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Sets blnLock back to True without changing the view's Editable flag. Read-only behaviour for
    ''' Text and Memo fields comes from the ReadOnly editors that gvExplorer_CustomRowCellEdit
    ''' assigns while blnLock is True. The buttons are not touched here.
    ''' </summary>
    Private Sub LockText()
        gvExplorer.OptionsBehavior.Editable = True
        gvExplorer.Columns(0).OptionsColumn.AllowEdit = False
        gvExplorer.Columns(1).OptionsColumn.AllowEdit = True
        blnLock = True
        gvExplorer.FocusRectStyle = DrawFocusRectStyle.RowFocus
    End Sub

    ''' <summary>
    ''' mode 1 builds the seven-column detail table; mode 0 builds the five-column list table; any
    ''' other value gives a table with no columns. The fill methods write cells by index and the
    ''' handlers hide and read columns by index, so changing the column order here changes meanings
    ''' throughout the class.
    ''' </summary>
    Private Function GridTable(ByVal mode As Short) As DataTable
        Try
            Dim dtblFolder As New DataTable
            If mode = 1 Then
                Dim dtmFolder(6) As DataColumn
                dtmFolder(0) = New DataColumn("Name", System.Type.GetType("System.String"))
                dtmFolder(1) = New DataColumn("Desc", System.Type.GetType("System.String"))
                dtmFolder(2) = New DataColumn("CatD", System.Type.GetType("System.Int32"))
                dtmFolder(3) = New DataColumn("ItemID", System.Type.GetType("System.Int32"))
                dtmFolder(4) = New DataColumn("Type", System.Type.GetType("System.String"))
                dtmFolder(5) = New DataColumn("Hiddenflag", System.Type.GetType("System.String"))
                dtmFolder(6) = New DataColumn("Default", System.Type.GetType("System.String"))
                dtmFolder(1).Caption = "Description"
                dtblFolder.Columns.AddRange(dtmFolder)
            ElseIf mode = 0 Then
                Dim dtmFolder(4) As DataColumn
                dtmFolder(0) = New DataColumn("Icon", System.Type.GetType("System.Object"))
                dtmFolder(1) = New DataColumn("Name", System.Type.GetType("System.String"))
                dtmFolder(2) = New DataColumn("Description", System.Type.GetType("System.String"))
                dtmFolder(3) = New DataColumn("Detail", System.Type.GetType("System.String"))
                dtmFolder(4) = New DataColumn("Tag", System.Type.GetType("System.String"))
                dtblFolder.Columns.AddRange(dtmFolder)
            End If
            Return dtblFolder
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' With the tree at level 1 and the ".." row focused, opens frmAddCategory in "N" mode and then
    ''' refreshes the tree. Otherwise it prepares a blank item form. When the tree node is "MI",
    ''' FolderGV first moves the tree into the focused category. The Edit button then becomes Save,
    ''' the state btnedit_Click tests.
    ''' </summary>
    Private Sub btnadd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        If trvExplorer.FocusedNode.Level = 1 AndAlso gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Description")) = ".." Then
            Dim obj As New frmAddCategory("N", 0)
            obj.ShowDialog()
            objMain.RefreshSafevault(trvExplorer.FocusedNode)
        Else
            If trvExplorer.FocusedNode.Item(1).ToString = "MI" Then
                FolderGV(trvExplorer.FocusedNode, CStr(gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Name"))))
            End If
            setGrid(0)
            btnEdit.ToolTip = "Save"
            btnEdit.Text = "&Save"
            btnEdit.ImageIndex = 4
            btnEdit.Enabled = True
            btnDelete.Enabled = False
            btnReport.Visible = True
            btnReport.Enabled = False
            btnAdd.Enabled = False
            ' A focused node whose key starts with "CI" stands for an item, so its parent holds
            ' the category id. Any other node is taken to be the category itself.
            If Left(trvExplorer.FocusedNode.Item(1).ToString, 2) = "CI" Then
                NewMyInfo(trvExplorer.FocusedNode.ParentNode.Item(1))
            Else
                NewMyInfo(trvExplorer.FocusedNode.Item(1))
            End If
        End If

    End Sub

    ''' <summary>
    ''' The Edit button's ToolTip drives this handler. In "Edit" it starts editing: a category row
    ''' in the category list opens frmAddCategory in "E" mode; an item row in an item list loads its
    ''' details; the detail form is unlocked directly. "Save" inserts a new item and "Update"
    ''' rewrites an existing one. Either way it returns to Edit and locks.
    ''' </summary>
    Private Sub btnedit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        Dim cmdec As New FbCommand
        Dim CatItemID As String
        Dim strIB As String
        Dim FBC As Form
        Dim i, j As Int16
        Try
            If btnEdit.ToolTip = "Edit" Then
                If trvExplorer.FocusedNode.Item(1).ToString = "MI" Then
                    If gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Description")) = ".." Then
                        Exit Sub
                    End If
                    FBC = New frmAddCategory("E", gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Name")))
                    FBC.ShowDialog()
                    objMain.RefreshSafevault(trvExplorer.FocusedNode)
                ElseIf trvExplorer.FocusedNode.ParentNode.Item(1).ToString = "MI" Then
                    If gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Description")) = ".." Then
                        Exit Sub
                    End If
                    FillMyInformationDetails(gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Name")), "")
                    btnEdit.ToolTip = "Update"
                    btnEdit.Text = "&Update"
                    blnLock = False
                    btnEdit.ImageIndex = 4
                    btnDelete.Enabled = False
                    btnReport.Enabled = False
                    btnAdd.Enabled = False
                    UnlockText()
                Else
                    btnEdit.ToolTip = "Update"
                    btnEdit.Text = "&Update"
                    blnLock = False
                    btnEdit.ImageIndex = 4
                    btnDelete.Enabled = False
                    btnReport.Enabled = False
                    btnAdd.Enabled = False
                    UnlockText()
                End If
            Else
                ' Chooses the category id from the tree: the node's own key when its parent is
                ' "MI", otherwise the parent's key. IsError then checks the form before anything
                ' is written.
                If objMain.trvExplorer.FocusedNode.ParentNode.Item(1).ToString = "MI" Then
                    strIB = objMain.trvExplorer.FocusedNode.Item(1)
                Else
                    strIB = objMain.trvExplorer.FocusedNode.ParentNode.Item(1)
                End If

                ' A blank first field stops the save. Focus goes back to the value column and the
                ' form stays in Save or Update mode, so the user can fix it and click again.
                If IsError(strIB) Then
                    gdExplorer.Focus()
                    gvExplorer.FocusedColumn = gvExplorer.Columns(1)
                    Exit Sub
                End If

                If btnEdit.ToolTip = "Save" Then
                    ' One new catitemid from MainModule.GetMyInfoMaxNo is shared by the insert for
                    ' every row. catid and itemid come from hidden columns 2 and 3, and the
                    ' trimmed value is written through PassFile with True, the counterpart of the
                    ' False reads in the fill methods.
                    CatItemID = MainModule.GetMyInfoMaxNo("catitemid", "categoryitemvalue", "CI", 7)
                    For i = 0 To gvExplorer.RowCount - 1
                        cmdec.Dispose()
                        cmdec = New FbCommand("insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values  (@catitemid, @catid, @itemid, @itemvalue) ", fbcon)
                        cmdec.Parameters.Add("@catitemid", CatItemID)
                        cmdec.Parameters.Add("@catid", gvExplorer.GetRowCellValue(i, gvExplorer.Columns(2)))
                        cmdec.Parameters.Add("@itemid", gvExplorer.GetRowCellValue(i, gvExplorer.Columns(3)))
                        cmdec.Parameters.Add("@itemvalue", PassFile(gvExplorer.GetRowCellValue(i, gvExplorer.Columns(1)).ToString.Trim, True, ""))
                        cmdec.ExecuteNonQuery()
                    Next
                ElseIf btnEdit.ToolTip = "Update" Then
                    ' Updates each field of the item keyed by the focused tree node's key.
                    ' FillMyInformationDetails focused that node through FolderGV, so the key is
                    ' the item's catitemid, matched with each row's itemid.
                    For j = 0 To gvExplorer.RowCount - 1
                        cmdec.Dispose()
                        cmdec = New FbCommand("update categoryitemvalue set itemvalue=@itemvalue where catitemid = @catitemid and itemid=@itemid", fbcon)
                        cmdec.Parameters.Add("@itemvalue", PassFile(gvExplorer.GetRowCellValue(j, gvExplorer.Columns(1)).ToString.Trim, True, ""))
                        cmdec.Parameters.Add("@catitemid", trvExplorer.FocusedNode.Item(1))
                        cmdec.Parameters.Add("@itemid", gvExplorer.GetRowCellValue(j, gvExplorer.Columns(3)))
                        cmdec.ExecuteNonQuery()
                    Next
                End If
                cmdec.Dispose()
                ' Refreshes the tree from the focused node when it is at level 2, otherwise from
                ' its parent.
                If objMain.trvExplorer.FocusedNode.Level = 2 Then
                    objMain.RefreshSafevault(objMain.trvExplorer.FocusedNode)
                Else
                    objMain.RefreshSafevault(objMain.trvExplorer.FocusedNode.ParentNode)
                End If
                ' Restores Edit mode: its caption, the image at index 1, the other buttons, and
                ' the locked form.
                btnEdit.ToolTip = "Edit"
                btnEdit.Text = "&Edit"
                btnDelete.Enabled = True
                btnReport.Enabled = True
                btnAdd.Enabled = True

                btnEdit.ImageIndex = 1
                LockText()
            End If
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click

        Delete()

        optimizeMemory()
    End Sub

    ''' <summary>
    ''' Deletes what the focused row or tree node stands for, after a Yes/No confirmation. In the
    ''' category list it first closes the tab of every item in the category, then deletes the
    ''' category row. In an item list it deletes the focused item's value rows. On an item's own
    ''' node it deletes that item and moves the tree focus up to the category. It then refreshes the
    ''' tree and closes the tab keyed by the deleted id.
    ''' </summary>
    Private Sub Delete()

        ' Rows keyed "SD" or "MI" are never deleted.
        If gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Name")) = "SD" Then Exit Sub
        If gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Name")) = "MI" Then Exit Sub
        If gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Name")) = ".." Then Exit Sub

        Dim cmdec As FbCommand
        Dim deleteRec As String
        Dim strDelID As String

        Try
            If trvExplorer.FocusedNode.Item(1).ToString = "MI" Then

                If gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Description")) = ".." Then
                    Exit Sub
                End If

                If XtraMessageBox.Show(Message("A37") & " Category?", strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    deleteRec = "delete from category where catid = @id"
                    ' Collects the catitemid of every item in the category and passes each to
                    ' objMain.CloseTab before the category row is removed.
                    Dim cmdecTab As New FbCommand("select catitemid from categoryitemvalue where catid=@catid", fbcon)
                    cmdecTab.Parameters.Add("@catid", gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Name")))
                    Dim drecTab As FbDataReader = cmdecTab.ExecuteReader()
                    While drecTab.Read
                        objMain.CloseTab(drecTab(0))
                    End While
                    drecTab.Close()
                    cmdecTab.Dispose()
                    strDelID = CStr(gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Name")))
                Else
                    Exit Sub
                End If
            ElseIf trvExplorer.FocusedNode.ParentNode.Item(1).ToString = "MI" Then
                If gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Description")) = ".." Then
                    Exit Sub
                End If
                If XtraMessageBox.Show(Message("A37") & " Item?", strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    deleteRec = "delete from categoryitemvalue where catitemid = @id"
                    strDelID = CStr(gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Name")))
                Else
                    Exit Sub
                End If
            ElseIf (trvExplorer.FocusedNode.Item(1).ToString).Substring(0, 2) = "CI" Then
                If XtraMessageBox.Show(Message("A37") & " Item?", strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    deleteRec = "delete from categoryitemvalue where catitemid = @id"
                    strDelID = CStr(trvExplorer.FocusedNode.Item(1))
                    trvExplorer.FocusedNode = trvExplorer.FocusedNode.ParentNode
                Else
                    Exit Sub
                End If
            End If
            ' The id is passed as the @id parameter. The same two lines serve both the category
            ' delete and the item delete.
            cmdec = New FbCommand(deleteRec, fbcon)
            cmdec.Parameters.Add("@id", strDelID)
            cmdec.ExecuteNonQuery()
            cmdec.Dispose()
            objMain.RefreshSafevault(trvExplorer.FocusedNode)
            objMain.CloseTab(strDelID)
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Only row 0, the first field in srno order, is checked. If its trimmed value is empty,
    ''' message A103 is shown and True is returned; otherwise the result is False.
    ''' </summary>
    Private Function IsError(ByVal strTag As String) As Boolean
        Dim i As Int16
        IsError = False
        i = 0
        If (gvExplorer.GetRowCellValue(i, gvExplorer.Columns(1))).ToString.Trim = "" Then
            XtraMessageBox.Show(Message("A103"), strDPETitle & " - Information", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            IsError = True
        End If
    End Function

    ''' <summary>
    ''' Delete runs the same deletion as the Delete button, without the optimizeMemory call. Enter
    ''' forwards the KeyEventArgs to gdExplorer_DoubleClick, which recognises that type and skips
    ''' its mouse hit test.
    ''' </summary>
    Private Sub gvExplorer_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gvExplorer.KeyDown
        If e.KeyCode = Keys.Delete Then
            Delete()
        ElseIf e.KeyCode = Keys.Return Then
            gdExplorer_DoubleClick(gvExplorer, e)
        End If
    End Sub

    ''' <summary>
    ''' A click on a cell or on the row indicator focuses and selects that row; a click on a column
    ''' header ends here. A right-click on a row or on empty space shows PopupSv, except on the ".."
    ''' row. At tree level 0 only the SD and MI rows get it, with Open only; at levels 1 and 2 Open,
    ''' Edit and Delete are all enabled.
    ''' </summary>
    Private Sub gvExplorer_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gvExplorer.MouseUp
        Dim info As GridHitInfo = New DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo
        info = gvExplorer.CalcHitInfo(New Point(e.X, e.Y))
        ' HitTest is compared through its enum name, so "RowCell", "RowIndicator", "Empty" and
        ' "Column" must match the GridHitTest member names exactly.
        If info.HitTest.ToString = "RowCell" Or info.HitTest.ToString = "RowIndicator" Then
            gvExplorer.FocusedRowHandle = info.RowHandle
            gvExplorer.SelectRow(info.RowHandle)
        ElseIf info.HitTest.ToString = "Column" Then
            Exit Sub
        End If
        If e.Button = MouseButtons.Right Then
            If info.HitTest.ToString = "RowCell" Or info.HitTest.ToString = "RowIndicator" Or info.HitTest.ToString = "Empty" Then
                objMain.gvActiveView = CType(gdExplorer.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
                If gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Description")) = ".." Then Exit Sub
                If trvExplorer.FocusedNode.Level = 0 Then
                    If gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Name")) = "SD" Then
                        objMain.misvgdDelete.Enabled = False
                        objMain.misvgdEdit.Enabled = False
                        objMain.misvgdOpen.Enabled = True
                        PopupSv.ShowPopup(Control.MousePosition)
                    ElseIf gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Name")) = "MI" Then
                        objMain.misvgdDelete.Enabled = False
                        objMain.misvgdEdit.Enabled = False
                        objMain.misvgdOpen.Enabled = True
                        PopupSv.ShowPopup(Control.MousePosition)
                    End If
                ElseIf trvExplorer.FocusedNode.Level = 1 Then
                    objMain.misvgdDelete.Enabled = True
                    objMain.misvgdEdit.Enabled = True
                    objMain.misvgdOpen.Enabled = True
                    PopupSv.ShowPopup(Control.MousePosition)
                ElseIf trvExplorer.FocusedNode.Level = 2 Then
                    objMain.misvgdDelete.Enabled = True
                    objMain.misvgdEdit.Enabled = True
                    objMain.misvgdOpen.Enabled = True
                    PopupSv.ShowPopup(Control.MousePosition)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Expands node and focuses the first child whose column-1 display text equals strPath. The tab
    ''' caption then becomes that child's column-0 text, with "&amp;" doubled so it shows literally
    ''' instead of as a mnemonic. If no child matches, both the focus and the caption stay as they
    ''' were.
    ''' </summary>
    Public Sub FolderGV(ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode, ByVal strPath As String)
        Try
            node.Expanded = True
            For Each tnv As DevExpress.XtraTreeList.Nodes.TreeListNode In node.Nodes
                If StrComp(tnv.GetDisplayText(1).ToString, strPath) = 0 Then
                    trvExplorer.SetFocusedNode(tnv)
                    tpExplorer.Text = Replace((trvExplorer.FocusedNode.GetDisplayText(0)), "&", "&&")
                    Exit For
                End If
            Next

        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the shared blnClickOnGrid flag.
    ''' </summary>
    Private Sub gdExplorer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles gdExplorer.Click
        blnClickOnGrid = True
    End Sub

    ''' <summary>
    ''' Opens whatever the focused row stands for and updates the tree, tab caption, tab Tag and the
    ''' main form's tab bookkeeping to match. The tree level picks the target: level 0 opens the MI
    ''' or SD entry; row 0 (the ".." row) moves back to the parent; an item-list row at level 2
    ''' opens the item's details; a category row at level 1 opens its item list.
    ''' </summary>
    Private Sub gdExplorer_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles gdExplorer.DoubleClick
        Try

            ' A keyboard call (Enter, from gvExplorer_KeyDown) is accepted as is. OrElse
            ' short-circuits, so the DXMouseEventArgs cast runs only for mouse events, which must
            ' be a left double-click whose last recorded point lies in a row.
            If e.ToString = "System.Windows.Forms.KeyEventArgs" OrElse (gvExplorer.CalcHitInfo(HitPoint).InRow AndAlso DirectCast(e, DevExpress.Utils.DXMouseEventArgs).Button = MouseButtons.Left) Then

                ' A seven-column grid is the detail table. With the tree at level 2 the
                ' double-click does nothing.
                If gvExplorer.Columns.Count = 7 And trvExplorer.FocusedNode.Level = 2 Then Exit Sub

                gvExplorer.LeftCoord = 0
                Dim curVal As TreeListNode = trvExplorer.FocusedNode
                Dim curCurrent As Cursor = Cursor.Current
                Cursor.Current = Cursors.WaitCursor
                If curVal.Level = 0 Then
                    ' Opening MI focuses the MI node and lists categories with New relabelled "New
                    ' Category". Opening SD focuses the child keyed FD00000001 and hands the page
                    ' to objMain.FillTabPage instead of filling this grid.
                    If gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Name")) = "MI" Then
                        tpExplorer.Text = Replace((gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Description"))), "&", "&&")
                        SetTabPageHeaderWidth()
                        FolderGV(trvExplorer.FocusedNode, "MI")
                        FillGrid("M")
                        btnAdd.Text = "&New Category"
                        btnAdd.ToolTip = "New Category"
                        tpExplorer.Tag = trvExplorer.FocusedNode.Id
                        objMain.FillTabPageCollection()
                        objMain.preNode = trvExplorer.FocusedNode
                    ElseIf gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Name")) = "SD" Then
                        FolderGV(trvExplorer.FocusedNode, "FD00000001")
                        objMain.FillTabPage()
                    End If
                ElseIf gvExplorer.FocusedRowHandle = 0 Then
                    If trvExplorer.FocusedNode.ParentNode.Level = 0 Then
                        trvExplorer.SetFocusedNode(curVal.ParentNode)
                        FillGrid("S")
                    ElseIf trvExplorer.FocusedNode.ParentNode.Level = 1 Then
                        trvExplorer.SetFocusedNode(curVal.ParentNode)
                        FillGrid("M")
                        btnAdd.Text = "&New Category"
                        btnAdd.ToolTip = "New Category"
                    End If
                    tpExplorer.Text = Replace((trvExplorer.FocusedNode.Item(0)), "&", "&&")
                    tpExplorer.Tag = trvExplorer.FocusedNode.Id
                    objMain.FillTabPageCollection()
                    objMain.preNode = trvExplorer.FocusedNode
                    SetTabPageHeaderWidth()
                Else
                    If trvExplorer.FocusedNode.Level = 0 Then
                        trvExplorer.SetFocusedNode(curVal.ParentNode)
                        FillGrid("S")
                    ElseIf trvExplorer.FocusedNode.Level = 1 Then
                        ' A category row: the tree moves into the category and its items are
                        ' listed. A row in an item list: the tree moves onto the item and its
                        ' fields are shown. The key comes from the hidden Name column and the
                        ' caption from Description.
                        tpExplorer.Text = Replace((gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Description"))), "&", "&&")
                        SetTabPageHeaderWidth()
                        FolderGV(trvExplorer.FocusedNode, CStr(gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Name"))))
                        FillMyInformation(trvExplorer.FocusedNode)
                        btnAdd.Text = "&New Item"
                        btnAdd.ToolTip = "New Item"
                    ElseIf trvExplorer.FocusedNode.Level = 2 Then
                        tpExplorer.Text = Replace((gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Description"))), "&", "&&")
                        SetTabPageHeaderWidth()
                        FolderGV(trvExplorer.FocusedNode, CStr(gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Name"))))
                        FillMyInformationDetails(trvExplorer.FocusedNode.Item(1), "")
                        btnAdd.Text = "&New Item"
                        btnAdd.ToolTip = "New Item"
                    End If
                    tpExplorer.Tag = trvExplorer.FocusedNode.Id
                    objMain.FillTabPageCollection()
                    objMain.preNode = trvExplorer.FocusedNode
                End If
                Cursor.Current = curCurrent
                gvExplorer.LeftCoord = 0
            End If
            optimizeMemory()
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' A new press starts a fresh drag, so intLastRow is reset and the first row entered is toggled
    ''' even if it was toggled in the last drag.
    ''' </summary>
    Private Sub gdExplorer_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gdExplorer.MouseDown
        intLastRow = Int16.MinValue
        HitPoint.X = e.X
        HitPoint.Y = e.Y
    End Sub

    ''' <summary>
    ''' Dragging with the left button toggles the selection of each row the pointer enters. intLastRow keeps
    ''' the last toggled handle, so moving within one row toggles it only once.
    ''' </summary>
    Private Sub gdExplorer_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gdExplorer.MouseMove
        Try
            If e.Button <> MouseButtons.Left Then Exit Sub
            Dim dragInfo As GridHitInfo = New DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo
            dragInfo = gvExplorer.CalcHitInfo(New Point(e.X, e.Y))
            If dragInfo.HitTest.ToString = "RowCell" Then
                If intLastRow = dragInfo.RowHandle Then Exit Sub
                If Not gvExplorer.IsRowSelected(dragInfo.RowHandle) Then
                    gvExplorer.SelectRow(dragInfo.RowHandle)
                    intLastRow = dragInfo.RowHandle
                Else
                    gvExplorer.UnselectRow(dragInfo.RowHandle)
                    intLastRow = dragInfo.RowHandle
                End If
            End If


            HitPoint.X = e.X
            HitPoint.Y = e.Y

        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' If objMain.selectTabPage finds a tab for the focused node, a clsExplorerGridFill is built on
    ''' each GridControl in that selected tab; otherwise it is built on this page's own grid.
    ''' </summary>
    Private Sub setObject()
        If objMain.selectTabPage(trvExplorer.FocusedNode.Id) = True Then
            For Each ctrl As Control In objMain.tabcMain.SelectedTabPage.Controls
                If TypeOf (ctrl) Is GridControl Then
                    Me.objFillExplorer = New clsExplorerGridFill(objMain.tabcMain.SelectedTabPage, trvExplorer, ctrl)
                End If
            Next
        Else
            Me.objFillExplorer = New clsExplorerGridFill(tpExplorer, trvExplorer, gdExplorer)
        End If
    End Sub

    Private Sub gdExplorer_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gdExplorer.MouseUp
        HitPoint.X = e.X
        HitPoint.Y = e.Y
    End Sub

    ''' <summary>
    ''' Datamode 1 sets the list layout: headers, sorting, focused-row highlight and a 35-pixel
    ''' header. Any other value sets the form layout: no headers, auto row height, 10-pixel
    ''' separators and a 70-pixel header. gvExplorer_FocusedRowChanged depends on those two heights.
    ''' </summary>
    Public Sub setGrid(ByVal Datamode As Int16)
        If Datamode = 1 Then
            gvExplorer.OptionsSelection.EnableAppearanceFocusedCell = False
            gvExplorer.OptionsSelection.EnableAppearanceFocusedRow = True
            gvExplorer.OptionsCustomization.AllowSort = True
            gvExplorer.OptionsView.RowAutoHeight = False
            gvExplorer.FocusRectStyle = DrawFocusRectStyle.None
            gvExplorer.Appearance.RowSeparator.BackColor = Color.White
            gvExplorer.Appearance.Empty.BackColor = Color.White
            gvExplorer.OptionsView.ShowColumnHeaders = True
            pnl.Height = 35
        Else
            gvExplorer.OptionsSelection.EnableAppearanceFocusedRow = False
            gvExplorer.OptionsSelection.EnableAppearanceFocusedCell = False
            gvExplorer.OptionsCustomization.AllowSort = False
            gvExplorer.FocusRectStyle = DrawFocusRectStyle.None
            gvExplorer.RowSeparatorHeight = 10
            gvExplorer.OptionsView.RowAutoHeight = True
            gvExplorer.Appearance.RowSeparator.BackColor = Color.White
            gvExplorer.Appearance.Empty.BackColor = Color.White
            gvExplorer.OptionsView.ShowColumnHeaders = False
            pnl.Height = 70
        End If

    End Sub
    ''' <summary>
    ''' Returns the on-screen bounds of one cell from the view's internal view info, or
    ''' Rectangle.Empty when that cell has no cell info, such as a row scrolled out of sight.
    ''' </summary>
    Private Function GetCellRect(ByVal view As DevExpress.XtraGrid.Views.Grid.GridView, ByVal rowHandle As Integer, ByVal column As GridColumn) As Rectangle
        Try
            Dim cell As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridCellInfo
            Dim info As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridViewInfo = GetViewInfo(view)
            cell = info.GetGridCellInfo(rowHandle, column.AbsoluteIndex)
            If Not cell Is Nothing Then Return cell.Bounds
            Return Rectangle.Empty
        Catch ex As Exception
            If Show_Error Then MsgBox(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Reads the non-public ViewInfo property declared on the view's own runtime type
    ''' (DeclaredOnly). IIf evaluates both branches, so the getter runs twice. A lookup failure is
    ''' caught and the function returns Nothing.
    ''' </summary>
    Private Function GetViewInfo(ByVal view As DevExpress.XtraGrid.Views.Grid.GridView) As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridViewInfo
        Try
            Dim prop As Reflection.PropertyInfo = view.GetType().GetProperty("ViewInfo", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.DeclaredOnly)
            Return IIf(TypeOf prop.GetValue(view, Nothing) Is DevExpress.XtraGrid.Views.Grid.ViewInfo.GridViewInfo, prop.GetValue(view, Nothing), Nothing)
        Catch ex As Exception
            If Show_Error Then MsgBox(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Draws one cell's editor the way the grid would. Reflection fetches the view info, the grid's
    ''' EditorHelper and its private graphics cache, and DrawCellEdit paints at the cell's value
    ''' rectangle with the event's appearance.
    ''' </summary>
    Private Sub DoDefaultDrawCell(ByVal view As DevExpress.XtraGrid.Views.Grid.GridView, ByVal e As DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs)
        Try
            Dim prop As Reflection.PropertyInfo = view.GetType().GetProperty("ViewInfo", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.DeclaredOnly)
            Dim info As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridViewInfo = IIf(TypeOf prop.GetValue(view, Nothing) Is DevExpress.XtraGrid.Views.Grid.ViewInfo.GridViewInfo, prop.GetValue(view, Nothing), Nothing)
            Dim cell As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridCellInfo = info.GetGridCellInfo(e.RowHandle, e.Column.AbsoluteIndex)
            Dim grid As DevExpress.XtraGrid.GridControl = view.GridControl
            Dim prop2 As Reflection.PropertyInfo = grid.GetType().GetProperty("EditorHelper", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.DeclaredOnly)
            Dim containerHelper As DevExpress.XtraGrid.GridEditorContainerHelper = IIf(TypeOf prop2.GetValue(grid, Nothing) Is DevExpress.XtraGrid.GridEditorContainerHelper, prop2.GetValue(grid, Nothing), Nothing)
            Dim fld As Reflection.FieldInfo = grid.GetType().GetField("cache", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Dim cache As DevExpress.Utils.Drawing.GraphicsCache = IIf(TypeOf fld.GetValue(grid) Is DevExpress.Utils.Drawing.GraphicsCache, fld.GetValue(grid), Nothing)
            Dim args As New DevExpress.XtraGrid.Views.Grid.Drawing.GridViewDrawArgs(cache, info, e.Bounds)
            containerHelper.DrawCellEdit(args, cell.Editor, cell.ViewInfo, e.Appearance, cell.CellValueRect.Location)
        Catch ex As Exception
            If Show_Error Then MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Draws a 2-pixel black frame that straddles each edge of the cell by one pixel. For bounds
    ''' (10,20,100,30) the strips are top (9,19,102,2), right (109,19,2,32), bottom (9,49,102,2) and
    ''' left (9,19,2,32).
    ''' </summary>
    Private Sub DrawCellBorder(ByVal e As RowCellCustomDrawEventArgs)
        Try
            Dim borderBrush As Brush = Brushes.Black
            e.Graphics.FillRectangle(borderBrush, New Rectangle(e.Bounds.X - 1, e.Bounds.Y - 1, e.Bounds.Width + 2, 2))
            e.Graphics.FillRectangle(borderBrush, New Rectangle(e.Bounds.Right - 1, e.Bounds.Y - 1, 2, e.Bounds.Height + 2))
            e.Graphics.FillRectangle(borderBrush, New Rectangle(e.Bounds.X - 1, e.Bounds.Bottom - 1, e.Bounds.Width + 2, 2))
            e.Graphics.FillRectangle(borderBrush, New Rectangle(e.Bounds.X - 1, e.Bounds.Y - 1, 2, e.Bounds.Height + 2))
        Catch ex As Exception
            If Show_Error Then MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Detail-form drawing. Labels (Name) are drawn normally. Values (Desc) get a dim grey box
    ''' while the form is unlocked. When Hiddenflag is "Y" the shown text becomes one asterisk per
    ''' character, so "abc1" shows as "****". Only DisplayText changes; the cell value that saves
    ''' read is untouched.
    ''' </summary>
    Private Sub gvExplorer_CustomDrawCell(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs) Handles gvExplorer.CustomDrawCell
        Try
            Dim len, j As Int16
            If e.Column.FieldName = "Name" Then
                Exit Sub
            ElseIf e.Column.FieldName = "Desc" Then
                If blnLock = False Then
                    e.Graphics.DrawRectangle(Pens.DimGray, e.Bounds)
                End If
                If IsDBNull(gvExplorer.GetRowCellValue(e.RowHandle, gvExplorer.Columns("Hiddenflag"))) Then
                    Exit Sub
                ElseIf gvExplorer.GetRowCellValue(e.RowHandle, gvExplorer.Columns("Hiddenflag")) = "Y" Then
                    len = e.DisplayText.Length
                    e.DisplayText = ""
                    For j = 1 To len
                        e.DisplayText = e.DisplayText & "*"
                    Next
                End If
            End If
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try

    End Sub


    ''' <summary>
    ''' Picks the value editor per row from its Type column: "Text" gets txtTemp with up to 255
    ''' characters, and "Memo" gets memoTemp with up to 5000 characters shown over 3 lines. "Date",
    ''' a null type or any other type keeps the column's default editor. ReadOnly follows blnLock.
    ''' </summary>
    Private Sub gvExplorer_CustomRowCellEdit(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventArgs) Handles gvExplorer.CustomRowCellEdit
        Try
            If e.Column.FieldName = "Desc" Then
                Dim grid As DevExpress.XtraGrid.Views.Grid.GridView = sender
                If IsDBNull(grid.GetRowCellValue(e.RowHandle, grid.Columns("Type"))) Then
                    Exit Sub
                ElseIf grid.GetRowCellValue(e.RowHandle, grid.Columns("Type")) = "Date" Then
                    Exit Sub
                ElseIf grid.GetRowCellValue(e.RowHandle, grid.Columns("Type")) = "Text" Then
                    txtTemp.MaxLength = 255
                    If blnLock = True Then txtTemp.ReadOnly = True Else txtTemp.ReadOnly = False
                    e.RepositoryItem = txtTemp
                ElseIf grid.GetRowCellValue(e.RowHandle, grid.Columns("Type")) = "Memo" Then
                    memoTemp.MaxLength = 5000
                    If blnLock = True Then memoTemp.ReadOnly = True Else memoTemp.ReadOnly = False
                    memoTemp.LinesCount = 3
                    e.RepositoryItem = memoTemp
                End If
            End If
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Orders by the sort Tag. "a" comes before any other tag, then "1" before the rest. Equal
    ''' tags, or two tags that are neither, give 0. For example, ("b","a") gives 1 and ("b","b")
    ''' gives 0, which leaves the decision to the caller.
    ''' </summary>
    Private Function FolderComparer(ByVal item1 As String, ByVal item2 As String) As Int32
        Try
            If Not item1 = item2 Then
                If item1 = "a" Then
                    Return -1
                ElseIf item2 = "a" Then
                    Return 1
                ElseIf item1 = "1" Then
                    Return -1
                ElseIf item2 = "1" Then
                    Return 1
                End If
            End If
            Return 0
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Tags decide first, and only equal tags fall back to Comparer.Default on the two cell values.
    ''' For ".." (Tag "a") against "Bank" (Tag "b") the result is -1 ascending and is flipped to +1
    ''' descending. The grid inverts custom results for a descending sort, so ".." stays on top in
    ''' both directions.
    ''' </summary>
    Private Sub gvExplorer_CustomColumnSort(ByVal sender As Object, ByVal e As CustomColumnSortEventArgs) Handles gvExplorer.CustomColumnSort
        Try
            e.Handled = True
            Dim intResult As Int16
            Dim sTag1 As String = gvExplorer.GetRowCellValue(e.RowHandle1, gvExplorer.Columns("Tag"))
            Dim sTag2 As String = gvExplorer.GetRowCellValue(e.RowHandle2, gvExplorer.Columns("Tag"))

            intResult = FolderComparer(sTag1, sTag2)
            If intResult = 0 Then
                intResult = Comparer.Default.Compare(e.Value1, e.Value2)
            ElseIf intResult <> 0 AndAlso e.SortOrder = ColumnSortOrder.Descending Then
                intResult = IIf(intResult > 0, -1, 1)
            ElseIf intResult <> 0 AndAlso e.SortOrder = ColumnSortOrder.Ascending Then
                intResult = IIf(intResult > 0, 1, -1)
            End If
            e.Result = intResult
            e.Handled = True
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The print popup opens on mouse-down, at the cursor, without waiting for a click.
    ''' </summary>
    Private Sub btnReport_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnReport.MouseDown
        PopupPrint.ShowPopup(New Point(Control.MousePosition.X, Control.MousePosition.Y))
    End Sub


    ''' <summary>
    ''' In the form layout (header 70) New, Delete and Print follow blnLock, staying disabled while
    ''' editing. In the list layout (header 35) the ".." row disables Edit, Delete and Print; a tree
    ''' node at level 3 leaves the buttons as they are; any other row enables everything. At level 1
    ''' the New caption switches between "New Category" on ".." and "New Item" elsewhere.
    ''' </summary>
    Private Sub gvExplorer_FocusedRowChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles gvExplorer.FocusedRowChanged
        If pnl.Height >= 50 Then
            If blnLock = False Then
                btnDelete.Enabled = False
                btnReport.Enabled = False
                btnAdd.Enabled = False
            Else
                btnDelete.Enabled = True
                btnReport.Enabled = True
                btnAdd.Enabled = True
            End If
        Else
            If gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Description")) = ".." Then
                btnEdit.Enabled = False
                btnDelete.Enabled = False
                btnReport.Enabled = False
                If trvExplorer.FocusedNode.Level = 1 Then
                    btnAdd.Text = "&New Category"
                    btnAdd.ToolTip = "New Category"
                End If
            ElseIf trvExplorer.FocusedNode.Level = 3 Then
                Exit Sub
            Else
                If trvExplorer.FocusedNode.Level = 1 Then
                    btnAdd.Text = "&New Item"
                    btnAdd.ToolTip = "New Item"
                End If
                btnEdit.Enabled = True
                btnDelete.Enabled = True
                btnReport.Enabled = True
                btnAdd.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs only in the detail form. It fetches the focused cell's bounds through GetGridViewInfo
    ''' and shrinks them by 1, because DrawRectangle draws one pixel past width and height. A 200x24
    ''' cell thus gets a frame that ends inside its own bounds.
    ''' </summary>
    Private Sub gdExplorer_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles gdExplorer.Paint
        ' Draw a solid line around the focused cell
        If blnDrawSolidLine = True Then
            Dim view As GridView
            view = CType(gdExplorer.MainView, GridView)
            If view.FocusedColumn Is Nothing Then Exit Sub

            Dim View_Info As GridViewInfo
            Dim targetCellInfo As GridCellInfo
            Dim targetCellBounds As Rectangle

            ' GetGridViewInfo runs twice here because IIf evaluates both branches. A cell that is
            ' not on screen gives Nothing, and then no frame is drawn.
            View_Info = CType(IIf(TypeOf (GetGridViewInfo(view)) Is GridViewInfo, (GetGridViewInfo(view)), Nothing), GridViewInfo)
            targetCellInfo = (View_Info.GetGridCellInfo(view.FocusedRowHandle, view.FocusedColumn.AbsoluteIndex))
            If Not targetCellInfo Is Nothing Then
                targetCellBounds = targetCellInfo.Bounds
                targetCellBounds.Width -= 1
                targetCellBounds.Height -= 1
                e.Graphics.DrawRectangle(Pens.Black, targetCellBounds)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads GridView's private fViewInfo field by reflection. There is no Try here, so a failure
    ''' reaches the caller, gdExplorer_Paint.
    ''' </summary>
    Public Function GetGridViewInfo(ByVal view As GridView) As GridViewInfo
        Dim fi As Reflection.FieldInfo = GetType(GridView).GetField("fViewInfo", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return CType(fi.GetValue(view), GridViewInfo)
    End Function


End Class
