<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRecyclebin
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents btnRestore As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnDelete As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnEmptyReBin As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents gViewRecyclebin As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gdRecyclebin As DevExpress.XtraGrid.GridControl
    Friend WithEvents popupRecycleBin As DevExpress.XtraBars.PopupMenu
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents impopup_Restore As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents imPopup_Delete As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents imPopup_Empty As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Bar2 As DevExpress.XtraBars.Bar
    Friend WithEvents StPanel1 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barStaticPanel As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents barstaticSelected As DevExpress.XtraBars.BarStaticItem
    'Required by the Windows Form Designer    
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.gdRecyclebin = New DevExpress.XtraGrid.GridControl()
        Me.gViewRecyclebin = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.btnEmptyReBin = New DevExpress.XtraEditors.SimpleButton()
        Me.btnRestore = New DevExpress.XtraEditors.SimpleButton()
        Me.btnDelete = New DevExpress.XtraEditors.SimpleButton()
        Me.btnClose = New DevExpress.XtraEditors.SimpleButton()
        Me.popupRecycleBin = New DevExpress.XtraBars.PopupMenu()
        Me.impopup_Restore = New DevExpress.XtraBars.BarButtonItem()
        Me.imPopup_Delete = New DevExpress.XtraBars.BarButtonItem()
        Me.imPopup_Empty = New DevExpress.XtraBars.BarButtonItem()
        Me.BarManager1 = New DevExpress.XtraBars.BarManager()
        Me.Bar2 = New DevExpress.XtraBars.Bar()
        Me.barStaticPanel = New DevExpress.XtraBars.BarStaticItem()
        Me.barstaticSelected = New DevExpress.XtraBars.BarStaticItem()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.StPanel1 = New DevExpress.XtraBars.BarButtonItem()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.gdRecyclebin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gViewRecyclebin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.popupRecycleBin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.gdRecyclebin)
        Me.PanelControl1.Location = New System.Drawing.Point(4, 8)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(626, 408)
        Me.PanelControl1.TabIndex = 0
        Me.PanelControl1.Text = "PanelControl1"
        '
        'gdRecyclebin
        '
        '
        'gdRecyclebin.EmbeddedNavigator
        '
        Me.gdRecyclebin.EmbeddedNavigator.Name = ""
        Me.gdRecyclebin.Location = New System.Drawing.Point(9, 8)
        Me.gdRecyclebin.MainView = Me.gViewRecyclebin
        Me.gdRecyclebin.Name = "gdRecyclebin"
        Me.gdRecyclebin.Size = New System.Drawing.Size(608, 392)
        Me.gdRecyclebin.TabIndex = 7
        Me.gdRecyclebin.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gViewRecyclebin})
        '
        'gViewRecyclebin
        '
        Me.gViewRecyclebin.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.gViewRecyclebin.GridControl = Me.gdRecyclebin
        Me.gViewRecyclebin.Name = "gViewRecyclebin"
        Me.gViewRecyclebin.OptionsBehavior.Editable = False
        Me.gViewRecyclebin.OptionsCustomization.AllowColumnMoving = False
        Me.gViewRecyclebin.OptionsCustomization.AllowFilter = False
        Me.gViewRecyclebin.OptionsMenu.EnableColumnMenu = False
        Me.gViewRecyclebin.OptionsMenu.EnableFooterMenu = False
        Me.gViewRecyclebin.OptionsMenu.EnableGroupPanelMenu = False
        Me.gViewRecyclebin.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gViewRecyclebin.OptionsSelection.MultiSelect = True
        Me.gViewRecyclebin.OptionsView.ShowFilterPanel = False
        Me.gViewRecyclebin.OptionsView.ShowGroupPanel = False
        Me.gViewRecyclebin.OptionsView.ShowHorzLines = False
        Me.gViewRecyclebin.OptionsView.ShowIndicator = False
        Me.gViewRecyclebin.OptionsView.ShowVertLines = False
        '
        'btnEmptyReBin
        '
        Me.btnEmptyReBin.Location = New System.Drawing.Point(15, 423)
        Me.btnEmptyReBin.Name = "btnEmptyReBin"
        Me.btnEmptyReBin.Size = New System.Drawing.Size(120, 25)
        Me.btnEmptyReBin.TabIndex = 6
        Me.btnEmptyReBin.Text = "&Empty Recycle Bin"
        '
        'btnRestore
        '
        Me.btnRestore.Location = New System.Drawing.Point(391, 423)
        Me.btnRestore.Name = "btnRestore"
        Me.btnRestore.Size = New System.Drawing.Size(75, 25)
        Me.btnRestore.TabIndex = 1
        Me.btnRestore.Text = "&Restore"
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(471, 423)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 25)
        Me.btnDelete.TabIndex = 2
        Me.btnDelete.Text = "&Delete"
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(551, 423)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 25)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "&Close"
        '
        'popupRecycleBin
        '
        Me.popupRecycleBin.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.impopup_Restore), New DevExpress.XtraBars.LinkPersistInfo(Me.imPopup_Delete), New DevExpress.XtraBars.LinkPersistInfo(Me.imPopup_Empty, True)})
        Me.popupRecycleBin.Manager = Me.BarManager1
        Me.popupRecycleBin.Name = "popupRecycleBin"
        '
        'impopup_Restore
        '
        Me.impopup_Restore.Caption = "&Restore"
        Me.impopup_Restore.Id = 0
        Me.impopup_Restore.Name = "impopup_Restore"
        '
        'imPopup_Delete
        '
        Me.imPopup_Delete.Caption = "&Delete"
        Me.imPopup_Delete.Id = 1
        Me.imPopup_Delete.Name = "imPopup_Delete"
        '
        'imPopup_Empty
        '
        Me.imPopup_Empty.Caption = "&Empty Recycle Bin"
        Me.imPopup_Empty.Id = 2
        Me.imPopup_Empty.Name = "imPopup_Empty"
        '
        'BarManager1
        '
        Me.BarManager1.AllowCustomization = False
        Me.BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar2})
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.impopup_Restore, Me.imPopup_Delete, Me.imPopup_Empty, Me.StPanel1, Me.barStaticPanel, Me.barstaticSelected})
        Me.BarManager1.MaxItemId = 6
        Me.BarManager1.StatusBar = Me.Bar2
        '
        'Bar2
        '
        Me.Bar2.BarName = "Custom 2"
        Me.Bar2.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Bottom
        Me.Bar2.DockCol = 0
        Me.Bar2.DockRow = 0
        Me.Bar2.DockStyle = DevExpress.XtraBars.BarDockStyle.Bottom
        Me.Bar2.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.barStaticPanel), New DevExpress.XtraBars.LinkPersistInfo(Me.barstaticSelected)})
        Me.Bar2.OptionsBar.AllowQuickCustomization = False
        Me.Bar2.OptionsBar.DrawDragBorder = False
        Me.Bar2.OptionsBar.Hidden = True
        Me.Bar2.OptionsBar.UseWholeRow = True
        Me.Bar2.Text = "Custom 2"
        '
        'barStaticPanel
        '
        Me.barStaticPanel.AutoSize = DevExpress.XtraBars.BarStaticItemSize.Spring
        Me.barStaticPanel.Caption = "BarStaticItem1"
        Me.barStaticPanel.Id = 4
        Me.barStaticPanel.Name = "barStaticPanel"
        Me.barStaticPanel.TextAlignment = System.Drawing.StringAlignment.Near
        Me.barStaticPanel.Width = 32
        '
        'barstaticSelected
        '
        Me.barstaticSelected.AutoSize = DevExpress.XtraBars.BarStaticItemSize.Spring
        Me.barstaticSelected.Caption = "BarStaticItem1"
        Me.barstaticSelected.Id = 5
        Me.barstaticSelected.Name = "barstaticSelected"
        Me.barstaticSelected.TextAlignment = System.Drawing.StringAlignment.Near
        Me.barstaticSelected.Width = 32
        '
        'StPanel1
        '
        Me.StPanel1.Id = 3
        Me.StPanel1.Name = "StPanel1"
        '
        'frmRecyclebin
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(634, 479)
        Me.Controls.Add(Me.PanelControl1)
        Me.Controls.Add(Me.btnEmptyReBin)
        Me.Controls.Add(Me.btnRestore)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRecyclebin"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Recycle Bin"
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.gdRecyclebin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gViewRecyclebin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.popupRecycleBin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
