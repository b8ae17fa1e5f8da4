Imports System.ComponentModel
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraEditors

Partial Public Class frmOpenDesk
    Inherits DevExpress.XtraEditors.XtraForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmOpenDesk))
        Me.lvdrfl = New System.Windows.Forms.ListView
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl
        Me.BarManager1 = New DevExpress.XtraBars.BarManager
        Me.BarOpen = New DevExpress.XtraBars.Bar
        Me.barcmbItem = New DevExpress.XtraBars.BarEditItem
        Me.cmbSelectOpen = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
        Me.barUp = New DevExpress.XtraBars.BarButtonItem
        Me.barNew = New DevExpress.XtraBars.BarButtonItem
        Me.barView = New DevExpress.XtraBars.BarButtonItem
        Me.PopupMenu1 = New DevExpress.XtraBars.PopupMenu
        Me.popList = New DevExpress.XtraBars.BarButtonItem
        Me.popDetails = New DevExpress.XtraBars.BarButtonItem
        Me.popLicons = New DevExpress.XtraBars.BarButtonItem
        Me.popSicons = New DevExpress.XtraBars.BarButtonItem
        Me.barbtnHome = New DevExpress.XtraBars.BarButtonItem
        Me.barbtnEmpty = New DevExpress.XtraBars.BarButtonItem
        Me.RepositoryItemPopupContainerEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit
        Me.Bar1 = New DevExpress.XtraBars.Bar
        Me.BarEditItem1 = New DevExpress.XtraBars.BarEditItem
        Me.RepositoryItemComboBox1 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
        Me.BarMdiChildrenListItem1 = New DevExpress.XtraBars.BarMdiChildrenListItem
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
        Me.BarMdiChildrenListItem3 = New DevExpress.XtraBars.BarMdiChildrenListItem
        Me.BarMdiChildrenListItem4 = New DevExpress.XtraBars.BarMdiChildrenListItem
        Me.RepositoryItemPopupContainerEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit
        Me.trvFold = New DevExpress.XtraTreeList.TreeList
        Me.trvDrawCol = New DevExpress.XtraTreeList.Columns.TreeListColumn
        Me.trvIdCol = New DevExpress.XtraTreeList.Columns.TreeListColumn
        Me.trvName = New DevExpress.XtraTreeList.Columns.TreeListColumn
        Me.trvDrid = New DevExpress.XtraTreeList.Columns.TreeListColumn
        Me.lbxctrl = New DevExpress.XtraEditors.ImageListBoxControl
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnDet = New DevExpress.XtraEditors.SimpleButton
        Me.ImagesSmall = New System.Windows.Forms.ImageList(Me.components)
        Me.btnList = New DevExpress.XtraEditors.SimpleButton
        Me.btnHome = New DevExpress.XtraEditors.SimpleButton
        Me.btnNew = New DevExpress.XtraEditors.SimpleButton
        Me.btnUp = New DevExpress.XtraEditors.SimpleButton
        Me.imgCmbdrfl = New DevExpress.XtraEditors.ImageComboBoxEdit
        Me.ImagesLarge = New System.Windows.Forms.ImageList(Me.components)
        Me.cmbFilter = New DevExpress.XtraEditors.ComboBoxEdit
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton
        Me.txtPath = New DevExpress.XtraEditors.TextEdit
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnOk = New DevExpress.XtraEditors.SimpleButton
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbSelectOpen, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemPopupContainerEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemPopupContainerEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trvFold, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lbxctrl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgCmbdrfl.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbFilter.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPath.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lvdrfl
        '
        Me.lvdrfl.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.lvdrfl.Location = New System.Drawing.Point(8, 33)
        Me.lvdrfl.Name = "lvdrfl"
        Me.lvdrfl.Size = New System.Drawing.Size(536, 232)
        Me.lvdrfl.TabIndex = 2
        '
        'barDockControlTop
        '
        Me.barDockControlTop.Font = New System.Drawing.Font("Tahoma", 8.25!)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.Font = New System.Drawing.Font("Tahoma", 8.25!)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.Font = New System.Drawing.Font("Tahoma", 8.25!)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.Font = New System.Drawing.Font("Tahoma", 8.25!)
        '
        'BarManager1
        '
        Me.BarManager1.AllowCustomization = False
        Me.BarManager1.AllowMoveBarOnToolbar = False
        Me.BarManager1.AllowQuickCustomization = False
        Me.BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.BarOpen})
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.popList, Me.popDetails, Me.popLicons, Me.popSicons, Me.barView, Me.barUp, Me.barNew, Me.barcmbItem, Me.barbtnEmpty, Me.barbtnHome})
        Me.BarManager1.MaxItemId = 48
        Me.BarManager1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemPopupContainerEdit2, Me.cmbSelectOpen})
        '
        'BarOpen
        '
        Me.BarOpen.BarName = "filemenu"
        Me.BarOpen.DockCol = 0
        Me.BarOpen.DockRow = 0
        Me.BarOpen.FloatLocation = New System.Drawing.Point(318, 275)
        Me.BarOpen.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Width, Me.barcmbItem, "", False, True, True, 238), New DevExpress.XtraBars.LinkPersistInfo(Me.barUp), New DevExpress.XtraBars.LinkPersistInfo(Me.barNew), New DevExpress.XtraBars.LinkPersistInfo(Me.barView), New DevExpress.XtraBars.LinkPersistInfo(Me.barbtnHome)})
        Me.BarOpen.Text = "filemenu"
        Me.BarOpen.Visible = False
        '
        'barcmbItem
        '
        Me.barcmbItem.Caption = "BarSelectopen"
        Me.barcmbItem.Edit = Me.cmbSelectOpen
        Me.barcmbItem.Id = 42
        Me.barcmbItem.Name = "barcmbItem"
        '
        'cmbSelectOpen
        '
        Me.cmbSelectOpen.AutoHeight = False
        Me.cmbSelectOpen.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbSelectOpen.Name = "cmbSelectOpen"
        '
        'barUp
        '
        Me.barUp.Caption = "Up"
        Me.barUp.Id = 29
        Me.barUp.ImageIndex = 1
        Me.barUp.Name = "barUp"
        '
        'barNew
        '
        Me.barNew.Id = 41
        Me.barNew.ImageIndex = 0
        Me.barNew.Name = "barNew"
        '
        'barView
        '
        Me.barView.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.DropDown
        Me.barView.Caption = "popup"
        Me.barView.DropDownControl = Me.PopupMenu1
        Me.barView.Id = 28
        Me.barView.ImageIndex = 2
        Me.barView.Name = "barView"
        '
        'PopupMenu1
        '
        Me.PopupMenu1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.popList), New DevExpress.XtraBars.LinkPersistInfo(Me.popDetails), New DevExpress.XtraBars.LinkPersistInfo(Me.popLicons), New DevExpress.XtraBars.LinkPersistInfo(Me.popSicons)})
        Me.PopupMenu1.Manager = Me.BarManager1
        Me.PopupMenu1.Name = "PopupMenu1"
        '
        'popList
        '
        Me.popList.Caption = "List"
        Me.popList.Id = 22
        Me.popList.Name = "popList"
        '
        'popDetails
        '
        Me.popDetails.Caption = "Details"
        Me.popDetails.Id = 23
        Me.popDetails.Name = "popDetails"
        '
        'popLicons
        '
        Me.popLicons.Caption = "Large Icons"
        Me.popLicons.Id = 24
        Me.popLicons.Name = "popLicons"
        '
        'popSicons
        '
        Me.popSicons.Caption = "Small Icons"
        Me.popSicons.Id = 25
        Me.popSicons.Name = "popSicons"
        '
        'barbtnHome
        '
        Me.barbtnHome.Caption = "Home"
        Me.barbtnHome.Id = 47
        Me.barbtnHome.Name = "barbtnHome"
        '
        'barbtnEmpty
        '
        Me.barbtnEmpty.Caption = "          av "
        Me.barbtnEmpty.Enabled = False
        Me.barbtnEmpty.Id = 46
        Me.barbtnEmpty.Name = "barbtnEmpty"
        '
        'RepositoryItemPopupContainerEdit2
        '
        Me.RepositoryItemPopupContainerEdit2.AutoHeight = False
        Me.RepositoryItemPopupContainerEdit2.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemPopupContainerEdit2.Name = "RepositoryItemPopupContainerEdit2"
        '
        'Bar1
        '
        Me.Bar1.BarName = "Custom 1"
        Me.Bar1.DockCol = 0
        Me.Bar1.DockRow = 0
        Me.Bar1.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar1.Offset = 92
        Me.Bar1.Text = "Custom 1"
        '
        'BarEditItem1
        '
        Me.BarEditItem1.Caption = "cmbedit"
        Me.BarEditItem1.Edit = Nothing
        Me.BarEditItem1.Id = 0
        Me.BarEditItem1.Name = "BarEditItem1"
        '
        'RepositoryItemComboBox1
        '
        Me.RepositoryItemComboBox1.AutoHeight = False
        Me.RepositoryItemComboBox1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox1.Name = "RepositoryItemComboBox1"
        '
        'BarMdiChildrenListItem1
        '
        Me.BarMdiChildrenListItem1.Caption = "menu"
        Me.BarMdiChildrenListItem1.Id = 1
        Me.BarMdiChildrenListItem1.Name = "BarMdiChildrenListItem1"
        '
        'RepositoryItemTextEdit1
        '
        Me.RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
        '
        'BarMdiChildrenListItem3
        '
        Me.BarMdiChildrenListItem3.Caption = "akt"
        Me.BarMdiChildrenListItem3.Id = 6
        Me.BarMdiChildrenListItem3.Name = "BarMdiChildrenListItem3"
        '
        'BarMdiChildrenListItem4
        '
        Me.BarMdiChildrenListItem4.Caption = "list"
        Me.BarMdiChildrenListItem4.Id = 8
        Me.BarMdiChildrenListItem4.Name = "BarMdiChildrenListItem4"
        '
        'RepositoryItemPopupContainerEdit1
        '
        Me.RepositoryItemPopupContainerEdit1.AutoHeight = False
        Me.RepositoryItemPopupContainerEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemPopupContainerEdit1.Name = "RepositoryItemPopupContainerEdit1"
        '
        'trvFold
        '
        Me.trvFold.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.trvDrawCol, Me.trvIdCol, Me.trvName, Me.trvDrid})
        Me.trvFold.Location = New System.Drawing.Point(64, 28)
        Me.trvFold.Name = "trvFold"
        Me.trvFold.OptionsSelection.InvertSelection = True
        Me.trvFold.OptionsView.ShowButtons = False
        Me.trvFold.OptionsView.ShowColumns = False
        Me.trvFold.OptionsView.ShowHorzLines = False
        Me.trvFold.OptionsView.ShowIndicator = False
        Me.trvFold.OptionsView.ShowVertLines = False
        Me.trvFold.Size = New System.Drawing.Size(216, 216)
        Me.trvFold.TabIndex = 1
        Me.trvFold.TreeLineStyle = DevExpress.XtraTreeList.LineStyle.None
        Me.trvFold.VertScrollVisibility = DevExpress.XtraTreeList.ScrollVisibility.Always
        '
        'trvDrawCol
        '
        Me.trvDrawCol.Name = "trvDrawCol"
        Me.trvDrawCol.OptionsColumn.AllowEdit = False
        Me.trvDrawCol.VisibleIndex = 0
        '
        'trvIdCol
        '
        Me.trvIdCol.Name = "trvIdCol"
        Me.trvIdCol.OptionsColumn.AllowEdit = False
        '
        'trvName
        '
        Me.trvName.Name = "trvName"
        '
        'trvDrid
        '
        Me.trvDrid.Name = "trvDrid"
        '
        'lbxctrl
        '
        Me.lbxctrl.ItemHeight = 18
        Me.lbxctrl.Location = New System.Drawing.Point(216, 320)
        Me.lbxctrl.Name = "lbxctrl"
        Me.lbxctrl.Size = New System.Drawing.Size(222, 21)
        Me.lbxctrl.TabIndex = 0
        Me.lbxctrl.Visible = False
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(7, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(54, 16)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Look In:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnDet
        '
        Me.btnDet.ImageIndex = 7
        Me.btnDet.ImageList = Me.ImagesSmall
        Me.btnDet.Location = New System.Drawing.Point(394, 5)
        Me.btnDet.Name = "btnDet"
        Me.btnDet.Size = New System.Drawing.Size(24, 24)
        Me.btnDet.TabIndex = 25
        Me.btnDet.ToolTip = "Detail View"
        '
        'ImagesSmall
        '
        Me.ImagesSmall.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImagesSmall.ImageStream = CType(resources.GetObject("ImagesSmall.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImagesSmall.TransparentColor = System.Drawing.Color.Transparent
        '
        'btnList
        '
        Me.btnList.ImageIndex = 6
        Me.btnList.ImageList = Me.ImagesSmall
        Me.btnList.Location = New System.Drawing.Point(367, 5)
        Me.btnList.Name = "btnList"
        Me.btnList.Size = New System.Drawing.Size(24, 24)
        Me.btnList.TabIndex = 24
        Me.btnList.ToolTip = "List View"
        '
        'btnHome
        '
        Me.btnHome.ImageIndex = 4
        Me.btnHome.ImageList = Me.ImagesSmall
        Me.btnHome.Location = New System.Drawing.Point(340, 5)
        Me.btnHome.Name = "btnHome"
        Me.btnHome.Size = New System.Drawing.Size(24, 24)
        Me.btnHome.TabIndex = 23
        Me.btnHome.ToolTip = "Home"
        '
        'btnNew
        '
        Me.btnNew.ImageIndex = 5
        Me.btnNew.ImageList = Me.ImagesSmall
        Me.btnNew.Location = New System.Drawing.Point(314, 5)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(24, 24)
        Me.btnNew.TabIndex = 22
        Me.btnNew.ToolTip = "New Cabinet/Folder"
        '
        'btnUp
        '
        Me.btnUp.ImageIndex = 3
        Me.btnUp.ImageList = Me.ImagesSmall
        Me.btnUp.Location = New System.Drawing.Point(288, 5)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(24, 24)
        Me.btnUp.TabIndex = 21
        Me.btnUp.ToolTip = "Up One Level"
        '
        'imgCmbdrfl
        '
        Me.imgCmbdrfl.EditValue = "ImageComboBoxEdit1"
        Me.imgCmbdrfl.Location = New System.Drawing.Point(64, 7)
        Me.imgCmbdrfl.Name = "imgCmbdrfl"
        Me.imgCmbdrfl.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.imgCmbdrfl.Properties.Items.AddRange(New Object() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", "Sample", 1)})
        Me.imgCmbdrfl.Size = New System.Drawing.Size(216, 20)
        Me.imgCmbdrfl.TabIndex = 20
        '
        'ImagesLarge
        '
        Me.ImagesLarge.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImagesLarge.ImageStream = CType(resources.GetObject("ImagesLarge.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImagesLarge.TransparentColor = System.Drawing.Color.Transparent
        '
        'cmbFilter
        '
        Me.cmbFilter.EditValue = ""
        Me.cmbFilter.Location = New System.Drawing.Point(88, 307)
        Me.cmbFilter.Name = "cmbFilter"
        Me.cmbFilter.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbFilter.Properties.Items.AddRange(New Object() {"All files (*.*)"})
        Me.cmbFilter.Size = New System.Drawing.Size(368, 20)
        Me.cmbFilter.TabIndex = 31
        Me.cmbFilter.Visible = False
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 307)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 16)
        Me.Label3.TabIndex = 30
        Me.Label3.Text = "Files of &Type:"
        Me.Label3.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(467, 273)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 29
        Me.btnCancel.Text = "&Cancel"
        '
        'txtPath
        '
        Me.txtPath.EditValue = ""
        Me.txtPath.Location = New System.Drawing.Point(70, 275)
        Me.txtPath.Name = "txtPath"
        Me.txtPath.Size = New System.Drawing.Size(311, 20)
        Me.txtPath.TabIndex = 27
        Me.txtPath.Visible = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 275)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 16)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = "File &Name:"
        Me.Label1.Visible = False
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(388, 273)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 25)
        Me.btnOk.TabIndex = 28
        Me.btnOk.Text = "&OK"
        '
        'frmOpenDesk
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(554, 303)
        Me.Controls.Add(Me.cmbFilter)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.txtPath)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnDet)
        Me.Controls.Add(Me.btnList)
        Me.Controls.Add(Me.btnHome)
        Me.Controls.Add(Me.btnNew)
        Me.Controls.Add(Me.btnUp)
        Me.Controls.Add(Me.imgCmbdrfl)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lbxctrl)
        Me.Controls.Add(Me.trvFold)
        Me.Controls.Add(Me.lvdrfl)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOpenDesk"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ZenneRix"
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbSelectOpen, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemPopupContainerEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemPopupContainerEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trvFold, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lbxctrl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgCmbdrfl.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbFilter.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPath.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
