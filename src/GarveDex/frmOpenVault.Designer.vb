Partial Class frmOpenVault
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ImagesSmall As System.Windows.Forms.ImageList
    Friend WithEvents ImagesLarge As System.Windows.Forms.ImageList
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents Bar1 As DevExpress.XtraBars.Bar
    Friend WithEvents BarEditItem1 As DevExpress.XtraBars.BarEditItem
    Friend WithEvents RepositoryItemComboBox1 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents BarMdiChildrenListItem1 As DevExpress.XtraBars.BarMdiChildrenListItem
    Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents BarMdiChildrenListItem3 As DevExpress.XtraBars.BarMdiChildrenListItem
    Friend WithEvents BarMdiChildrenListItem4 As DevExpress.XtraBars.BarMdiChildrenListItem
    Friend WithEvents RepositoryItemPopupContainerEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit
    Friend WithEvents PopupMenu1 As DevExpress.XtraBars.PopupMenu
    Friend WithEvents barView As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents popList As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents popDetails As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents popLicons As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents btnOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents popSicons As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents barUp As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents treelist As DevExpress.XtraTreeList.TreeList
    Friend WithEvents RepositoryItemPopupContainerEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit
    Friend WithEvents trvFold As DevExpress.XtraTreeList.TreeList
    Friend WithEvents trvDrawCol As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents trvIdCol As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents trvName As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents BarOpen As DevExpress.XtraBars.Bar
    Friend WithEvents lvdrfl As System.Windows.Forms.ListView
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents lbxctrl As DevExpress.XtraEditors.ImageListBoxControl
    Friend WithEvents txtPath As DevExpress.XtraEditors.TextEdit
    Friend WithEvents barNew As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents trvDrid As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents barcmbItem As DevExpress.XtraBars.BarEditItem
    Friend WithEvents cmbSelectOpen As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents barListitem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barbtnEmpty As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem1 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents TextEdit1 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents BarStaticItem1 As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents barbtnHome As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents btnHome As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnNew As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnUp As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents imgCmbdrfl As DevExpress.XtraEditors.ImageComboBoxEdit
    Friend WithEvents cmbFilter As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents btnList As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnDet As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents imgFolder As System.Windows.Forms.ImageList

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmOpenVault))
        Me.lvdrfl = New System.Windows.Forms.ListView
        Me.ImagesSmall = New System.Windows.Forms.ImageList(Me.components)
        Me.ImagesLarge = New System.Windows.Forms.ImageList(Me.components)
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
        Me.BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem
        Me.BarStaticItem1 = New DevExpress.XtraBars.BarStaticItem
        Me.RepositoryItemPopupContainerEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit
        Me.Bar1 = New DevExpress.XtraBars.Bar
        Me.BarEditItem1 = New DevExpress.XtraBars.BarEditItem
        Me.RepositoryItemComboBox1 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
        Me.BarMdiChildrenListItem1 = New DevExpress.XtraBars.BarMdiChildrenListItem
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
        Me.BarMdiChildrenListItem3 = New DevExpress.XtraBars.BarMdiChildrenListItem
        Me.BarMdiChildrenListItem4 = New DevExpress.XtraBars.BarMdiChildrenListItem
        Me.barListitem = New DevExpress.XtraBars.BarButtonItem
        Me.RepositoryItemPopupContainerEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit
        Me.btnOk = New DevExpress.XtraEditors.SimpleButton
        Me.trvFold = New DevExpress.XtraTreeList.TreeList
        Me.trvDrawCol = New DevExpress.XtraTreeList.Columns.TreeListColumn
        Me.trvIdCol = New DevExpress.XtraTreeList.Columns.TreeListColumn
        Me.trvName = New DevExpress.XtraTreeList.Columns.TreeListColumn
        Me.trvDrid = New DevExpress.XtraTreeList.Columns.TreeListColumn
        Me.lbxctrl = New DevExpress.XtraEditors.ImageListBoxControl
        Me.txtPath = New DevExpress.XtraEditors.TextEdit
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton
        Me.TextEdit1 = New DevExpress.XtraEditors.TextEdit
        Me.Label1 = New System.Windows.Forms.Label
        Me.imgCmbdrfl = New DevExpress.XtraEditors.ImageComboBoxEdit
        Me.btnHome = New DevExpress.XtraEditors.SimpleButton
        Me.btnNew = New DevExpress.XtraEditors.SimpleButton
        Me.btnUp = New DevExpress.XtraEditors.SimpleButton
        Me.btnList = New DevExpress.XtraEditors.SimpleButton
        Me.btnDet = New DevExpress.XtraEditors.SimpleButton
        Me.cmbFilter = New DevExpress.XtraEditors.ComboBoxEdit
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblFileName = New System.Windows.Forms.Label
        Me.imgFolder = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbSelectOpen, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemPopupContainerEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemPopupContainerEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trvFold, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lbxctrl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPath.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgCmbdrfl.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbFilter.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvdrfl
        '
        Me.lvdrfl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvdrfl.ImeMode = System.Windows.Forms.ImeMode.On
        Me.lvdrfl.Location = New System.Drawing.Point(8, 31)
        Me.lvdrfl.MultiSelect = False
        Me.lvdrfl.Name = "lvdrfl"
        Me.lvdrfl.Size = New System.Drawing.Size(536, 215)
        Me.lvdrfl.TabIndex = 1
        '
        'ImagesSmall
        '
        Me.ImagesSmall.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImagesSmall.ImageStream = CType(resources.GetObject("ImagesSmall.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImagesSmall.TransparentColor = System.Drawing.Color.Transparent
        '
        'ImagesLarge
        '
        Me.ImagesLarge.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImagesLarge.ImageStream = CType(resources.GetObject("ImagesLarge.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImagesLarge.TransparentColor = System.Drawing.Color.Transparent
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
        Me.BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.BarOpen})
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Images = Me.ImagesSmall
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.popList, Me.popDetails, Me.popLicons, Me.popSicons, Me.barView, Me.barUp, Me.barNew, Me.barcmbItem, Me.barbtnEmpty, Me.BarButtonItem1, Me.BarStaticItem1, Me.barbtnHome})
        Me.BarManager1.MaxItemId = 51
        Me.BarManager1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemPopupContainerEdit2, Me.cmbSelectOpen})
        '
        'BarOpen
        '
        Me.BarOpen.BarName = "filemenu"
        Me.BarOpen.DockCol = 0
        Me.BarOpen.DockRow = 0
        Me.BarOpen.DockStyle = DevExpress.XtraBars.BarDockStyle.Bottom
        Me.BarOpen.FloatLocation = New System.Drawing.Point(205, 472)
        Me.BarOpen.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Width, Me.barcmbItem, "", False, True, True, 239), New DevExpress.XtraBars.LinkPersistInfo(Me.barUp), New DevExpress.XtraBars.LinkPersistInfo(Me.barNew), New DevExpress.XtraBars.LinkPersistInfo(Me.barView), New DevExpress.XtraBars.LinkPersistInfo(Me.barbtnHome)})
        Me.BarOpen.Offset = 167
        Me.BarOpen.Text = "filemenu"
        Me.BarOpen.Visible = False
        '
        'barcmbItem
        '
        Me.barcmbItem.Caption = "BarEditItem2"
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
        Me.barbtnHome.Id = 50
        Me.barbtnHome.Name = "barbtnHome"
        '
        'barbtnEmpty
        '
        Me.barbtnEmpty.Id = 46
        Me.barbtnEmpty.Name = "barbtnEmpty"
        '
        'BarButtonItem1
        '
        Me.BarButtonItem1.Caption = "           vd"
        Me.BarButtonItem1.Id = 47
        Me.BarButtonItem1.Name = "BarButtonItem1"
        '
        'BarStaticItem1
        '
        Me.BarStaticItem1.Caption = "Look In:"
        Me.BarStaticItem1.Id = 49
        Me.BarStaticItem1.Name = "BarStaticItem1"
        Me.BarStaticItem1.TextAlignment = System.Drawing.StringAlignment.Near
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
        'barListitem
        '
        Me.barListitem.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.DropDown
        Me.barListitem.Caption = "list"
        Me.barListitem.Id = 10
        Me.barListitem.Name = "barListitem"
        '
        'RepositoryItemPopupContainerEdit1
        '
        Me.RepositoryItemPopupContainerEdit1.AutoHeight = False
        Me.RepositoryItemPopupContainerEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemPopupContainerEdit1.Name = "RepositoryItemPopupContainerEdit1"
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(388, 253)
        Me.btnOk.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Skin
        Me.btnOk.LookAndFeel.UseDefaultLookAndFeel = False
        Me.btnOk.LookAndFeel.UseWindowsXPTheme = False
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 24)
        Me.btnOk.TabIndex = 4
        Me.btnOk.Text = "Open"
        '
        'trvFold
        '
        Me.trvFold.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.trvDrawCol, Me.trvIdCol, Me.trvName, Me.trvDrid})
        Me.trvFold.Location = New System.Drawing.Point(64, 26)
        Me.trvFold.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Skin
        Me.trvFold.LookAndFeel.UseDefaultLookAndFeel = False
        Me.trvFold.LookAndFeel.UseWindowsXPTheme = False
        Me.trvFold.Name = "trvFold"
        Me.trvFold.OptionsSelection.InvertSelection = True
        Me.trvFold.OptionsView.ShowButtons = False
        Me.trvFold.OptionsView.ShowColumns = False
        Me.trvFold.OptionsView.ShowHorzLines = False
        Me.trvFold.OptionsView.ShowIndicator = False
        Me.trvFold.OptionsView.ShowVertLines = False
        Me.trvFold.Size = New System.Drawing.Size(216, 150)
        Me.trvFold.TabIndex = 10
        Me.trvFold.TreeLineStyle = DevExpress.XtraTreeList.LineStyle.Percent50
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
        Me.lbxctrl.Location = New System.Drawing.Point(176, 349)
        Me.lbxctrl.Name = "lbxctrl"
        Me.lbxctrl.Size = New System.Drawing.Size(223, 20)
        Me.lbxctrl.TabIndex = 0
        Me.lbxctrl.Visible = False
        '
        'txtPath
        '
        Me.txtPath.EditValue = ""
        Me.txtPath.Location = New System.Drawing.Point(56, 255)
        Me.txtPath.Name = "txtPath"
        Me.txtPath.Properties.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Skin
        Me.txtPath.Properties.LookAndFeel.UseDefaultLookAndFeel = False
        Me.txtPath.Properties.LookAndFeel.UseWindowsXPTheme = False
        Me.txtPath.Size = New System.Drawing.Size(320, 20)
        Me.txtPath.TabIndex = 3
        Me.txtPath.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(467, 253)
        Me.btnCancel.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Skin
        Me.btnCancel.LookAndFeel.UseDefaultLookAndFeel = False
        Me.btnCancel.LookAndFeel.UseWindowsXPTheme = False
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 24)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "&Cancel"
        '
        'TextEdit1
        '
        Me.TextEdit1.EditValue = ""
        Me.TextEdit1.Location = New System.Drawing.Point(120, 297)
        Me.TextEdit1.Name = "TextEdit1"
        Me.TextEdit1.Size = New System.Drawing.Size(363, 22)
        Me.TextEdit1.TabIndex = 11
        Me.TextEdit1.Visible = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(6, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 15)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Look In:"
        '
        'imgCmbdrfl
        '
        Me.imgCmbdrfl.EditValue = "ImageComboBoxEdit1"
        Me.imgCmbdrfl.Location = New System.Drawing.Point(64, 6)
        Me.imgCmbdrfl.Name = "imgCmbdrfl"
        Me.imgCmbdrfl.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.imgCmbdrfl.Properties.Items.AddRange(New Object() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", "Jalravo", 1)})
        Me.imgCmbdrfl.Properties.LargeImages = Me.ImagesLarge
        Me.imgCmbdrfl.Properties.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Skin
        Me.imgCmbdrfl.Properties.LookAndFeel.UseDefaultLookAndFeel = False
        Me.imgCmbdrfl.Properties.LookAndFeel.UseWindowsXPTheme = False
        Me.imgCmbdrfl.Size = New System.Drawing.Size(216, 20)
        Me.imgCmbdrfl.TabIndex = 14
        '
        'btnHome
        '
        Me.btnHome.ImageIndex = 4
        Me.btnHome.ImageList = Me.ImagesSmall
        Me.btnHome.Location = New System.Drawing.Point(317, 5)
        Me.btnHome.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Skin
        Me.btnHome.LookAndFeel.UseDefaultLookAndFeel = False
        Me.btnHome.LookAndFeel.UseWindowsXPTheme = False
        Me.btnHome.Name = "btnHome"
        Me.btnHome.Size = New System.Drawing.Size(24, 22)
        Me.btnHome.TabIndex = 17
        Me.btnHome.ToolTip = "Home"
        '
        'btnNew
        '
        Me.btnNew.ImageIndex = 5
        Me.btnNew.ImageList = Me.ImagesSmall
        Me.btnNew.Location = New System.Drawing.Point(316, 5)
        Me.btnNew.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Skin
        Me.btnNew.LookAndFeel.UseDefaultLookAndFeel = False
        Me.btnNew.LookAndFeel.UseWindowsXPTheme = False
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(24, 22)
        Me.btnNew.TabIndex = 16
        '
        'btnUp
        '
        Me.btnUp.ImageIndex = 3
        Me.btnUp.ImageList = Me.ImagesSmall
        Me.btnUp.Location = New System.Drawing.Point(288, 5)
        Me.btnUp.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Skin
        Me.btnUp.LookAndFeel.UseDefaultLookAndFeel = False
        Me.btnUp.LookAndFeel.UseWindowsXPTheme = False
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(24, 22)
        Me.btnUp.TabIndex = 15
        Me.btnUp.ToolTip = "Up One Level"
        '
        'btnList
        '
        Me.btnList.ImageIndex = 6
        Me.btnList.ImageList = Me.ImagesSmall
        Me.btnList.Location = New System.Drawing.Point(344, 5)
        Me.btnList.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Skin
        Me.btnList.LookAndFeel.UseDefaultLookAndFeel = False
        Me.btnList.LookAndFeel.UseWindowsXPTheme = False
        Me.btnList.Name = "btnList"
        Me.btnList.Size = New System.Drawing.Size(24, 22)
        Me.btnList.TabIndex = 18
        Me.btnList.ToolTip = "List View"
        '
        'btnDet
        '
        Me.btnDet.ImageIndex = 7
        Me.btnDet.ImageList = Me.ImagesSmall
        Me.btnDet.Location = New System.Drawing.Point(373, 5)
        Me.btnDet.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Skin
        Me.btnDet.LookAndFeel.UseDefaultLookAndFeel = False
        Me.btnDet.LookAndFeel.UseWindowsXPTheme = False
        Me.btnDet.Name = "btnDet"
        Me.btnDet.Size = New System.Drawing.Size(24, 22)
        Me.btnDet.TabIndex = 19
        Me.btnDet.ToolTip = "Detail View"
        '
        'cmbFilter
        '
        Me.cmbFilter.EditValue = ""
        Me.cmbFilter.Location = New System.Drawing.Point(88, 282)
        Me.cmbFilter.Name = "cmbFilter"
        Me.cmbFilter.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbFilter.Properties.Items.AddRange(New Object() {"All files (*.*)"})
        Me.cmbFilter.Size = New System.Drawing.Size(368, 22)
        Me.cmbFilter.TabIndex = 20
        Me.cmbFilter.Visible = False
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.Label2)
        Me.PanelControl1.Controls.Add(Me.lblFileName)
        Me.PanelControl1.Controls.Add(Me.Label1)
        Me.PanelControl1.Location = New System.Drawing.Point(0, 1)
        Me.PanelControl1.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Skin
        Me.PanelControl1.LookAndFeel.UseDefaultLookAndFeel = False
        Me.PanelControl1.LookAndFeel.UseWindowsXPTheme = False
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(554, 280)
        Me.PanelControl1.TabIndex = 21
        Me.PanelControl1.Text = "PanelControl1"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(5, 256)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 15)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Location:"
        Me.Label2.Visible = False
        '
        'lblFileName
        '
        Me.lblFileName.Location = New System.Drawing.Point(236, 133)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(80, 15)
        Me.lblFileName.TabIndex = 8
        Me.lblFileName.Text = "File Name:"
        '
        'imgFolder
        '
        Me.imgFolder.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imgFolder.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgFolder.ImageStream = CType(resources.GetObject("imgFolder.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgFolder.TransparentColor = System.Drawing.Color.Transparent
        '
        'frmOpenVault
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(554, 281)
        Me.Controls.Add(Me.cmbFilter)
        Me.Controls.Add(Me.btnDet)
        Me.Controls.Add(Me.btnList)
        Me.Controls.Add(Me.btnHome)
        Me.Controls.Add(Me.btnNew)
        Me.Controls.Add(Me.btnUp)
        Me.Controls.Add(Me.imgCmbdrfl)
        Me.Controls.Add(Me.TextEdit1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.txtPath)
        Me.Controls.Add(Me.lbxctrl)
        Me.Controls.Add(Me.trvFold)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.lvdrfl)
        Me.Controls.Add(Me.PanelControl1)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOpenVault"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "OpenVault"
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbSelectOpen, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemPopupContainerEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemPopupContainerEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trvFold, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lbxctrl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPath.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgCmbdrfl.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbFilter.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
