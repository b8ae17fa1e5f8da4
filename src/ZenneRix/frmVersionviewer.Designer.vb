<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVersionviewer
    Inherits DevExpress.XtraEditors.XtraForm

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVersionviewer))
        Me.btnOk = New DevExpress.XtraEditors.SimpleButton
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton
        Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl
        Me.gdVersion = New DevExpress.XtraGrid.GridControl
        Me.gvVersion = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.btnDelete = New DevExpress.XtraEditors.SimpleButton
        Me.popUpVersion = New DevExpress.XtraBars.PopupMenu
        Me.miOpen = New DevExpress.XtraBars.BarButtonItem
        Me.mi_Delete = New DevExpress.XtraBars.BarButtonItem
        Me.mi_setascurrent = New DevExpress.XtraBars.BarButtonItem
        Me.mi_Copy = New DevExpress.XtraBars.BarButtonItem
        Me.mi_properties = New DevExpress.XtraBars.BarButtonItem
        Me.blnEditVersion = New DevExpress.XtraBars.BarButtonItem
        Me.mi_sendto = New DevExpress.XtraBars.BarSubItem
        Me.mi_attachment = New DevExpress.XtraBars.BarButtonItem
        Me.mi_Folder = New DevExpress.XtraBars.BarButtonItem
        Me.BarManager1 = New DevExpress.XtraBars.BarManager
        Me.Bar1 = New DevExpress.XtraBars.Bar
        Me.Bar2 = New DevExpress.XtraBars.Bar
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl
        Me.miSendto = New DevExpress.XtraBars.BarButtonItem
        Me.AxMAPIMessages1 = New AxMSMAPI.AxMAPIMessages
        Me.AxMAPISession1 = New AxMSMAPI.AxMAPISession
        Me.btnfocus = New System.Windows.Forms.Button
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl2.SuspendLayout()
        CType(Me.gdVersion, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvVersion, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.popUpVersion, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AxMAPIMessages1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AxMAPISession1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(424, 368)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 25)
        Me.btnOk.TabIndex = 4
        Me.btnOk.Text = "&Make Current"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(504, 368)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "&Close"
        '
        'PanelControl2
        '
        Me.PanelControl2.Controls.Add(Me.gdVersion)
        Me.PanelControl2.Location = New System.Drawing.Point(0, 8)
        Me.PanelControl2.Name = "PanelControl2"
        Me.PanelControl2.Size = New System.Drawing.Size(584, 352)
        Me.PanelControl2.TabIndex = 3
        Me.PanelControl2.Text = "PanelControl2"
        '
        'gdVersion
        '
        Me.gdVersion.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'gdVersion.EmbeddedNavigator
        '
        Me.gdVersion.EmbeddedNavigator.Name = ""
        Me.gdVersion.Location = New System.Drawing.Point(2, 2)
        Me.gdVersion.MainView = Me.gvVersion
        Me.gdVersion.Name = "gdVersion"
        Me.gdVersion.Size = New System.Drawing.Size(580, 348)
        Me.gdVersion.TabIndex = 2
        Me.gdVersion.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvVersion})
        '
        'gvVersion
        '
        Me.gvVersion.Appearance.ColumnFilterButton.Options.UseTextOptions = True
        Me.gvVersion.Appearance.ColumnFilterButton.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.gvVersion.Appearance.ColumnFilterButton.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
        Me.gvVersion.AppearancePrint.Preview.BackColor = System.Drawing.Color.IndianRed
        Me.gvVersion.AppearancePrint.Preview.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.gvVersion.AppearancePrint.Preview.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        Me.gvVersion.AppearancePrint.Preview.Options.UseBackColor = True
        Me.gvVersion.AppearancePrint.Preview.Options.UseForeColor = True
        Me.gvVersion.AppearancePrint.Preview.Options.UseTextOptions = True
        Me.gvVersion.AppearancePrint.Preview.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        Me.gvVersion.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.gvVersion.GridControl = Me.gdVersion
        Me.gvVersion.Name = "gvVersion"
        Me.gvVersion.OptionsBehavior.Editable = False
        Me.gvVersion.OptionsCustomization.AllowColumnMoving = False
        Me.gvVersion.OptionsCustomization.AllowFilter = False
        Me.gvVersion.OptionsMenu.EnableColumnMenu = False
        Me.gvVersion.OptionsMenu.EnableFooterMenu = False
        Me.gvVersion.OptionsMenu.EnableGroupPanelMenu = False
        Me.gvVersion.OptionsNavigation.UseTabKey = False
        Me.gvVersion.OptionsPrint.PrintPreview = True
        Me.gvVersion.OptionsPrint.UsePrintStyles = True
        Me.gvVersion.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gvVersion.OptionsSelection.MultiSelect = True
        Me.gvVersion.OptionsView.ShowFilterPanel = False
        Me.gvVersion.OptionsView.ShowGroupPanel = False
        Me.gvVersion.OptionsView.ShowIndicator = False
        Me.gvVersion.PaintStyleName = "Skin"
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(344, 368)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 25)
        Me.btnDelete.TabIndex = 3
        Me.btnDelete.Text = "&Delete"
        '
        'popUpVersion
        '
        Me.popUpVersion.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.miOpen), New DevExpress.XtraBars.LinkPersistInfo(Me.mi_Delete), New DevExpress.XtraBars.LinkPersistInfo(Me.mi_setascurrent), New DevExpress.XtraBars.LinkPersistInfo(Me.mi_Copy), New DevExpress.XtraBars.LinkPersistInfo(Me.mi_properties), New DevExpress.XtraBars.LinkPersistInfo(Me.blnEditVersion), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.None, False, Me.mi_sendto, False)})
        Me.popUpVersion.Manager = Me.BarManager1
        Me.popUpVersion.Name = "popUpVersion"
        '
        'miOpen
        '
        Me.miOpen.Caption = "Open"
        Me.miOpen.Id = 10
        Me.miOpen.Name = "miOpen"
        '
        'mi_Delete
        '
        Me.mi_Delete.Caption = "&Delete"
        Me.mi_Delete.Id = 0
        Me.mi_Delete.Name = "mi_Delete"
        '
        'mi_setascurrent
        '
        Me.mi_setascurrent.Caption = "Make Current"
        Me.mi_setascurrent.Id = 1
        Me.mi_setascurrent.Name = "mi_setascurrent"
        '
        'mi_Copy
        '
        Me.mi_Copy.Caption = "Copy"
        Me.mi_Copy.Id = 8
        Me.mi_Copy.Name = "mi_Copy"
        '
        'mi_properties
        '
        Me.mi_properties.Caption = "Properties"
        Me.mi_properties.Id = 9
        Me.mi_properties.Name = "mi_properties"
        '
        'blnEditVersion
        '
        Me.blnEditVersion.Caption = "&Edit Version Note"
        Me.blnEditVersion.Id = 11
        Me.blnEditVersion.Name = "blnEditVersion"
        '
        'mi_sendto
        '
        Me.mi_sendto.Caption = "Send To"
        Me.mi_sendto.Id = 5
        Me.mi_sendto.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.mi_attachment), New DevExpress.XtraBars.LinkPersistInfo(Me.mi_Folder)})
        Me.mi_sendto.Name = "mi_sendto"
        '
        'mi_attachment
        '
        Me.mi_attachment.Caption = "Email Attachment"
        Me.mi_attachment.Id = 6
        Me.mi_attachment.Name = "mi_attachment"
        '
        'mi_Folder
        '
        Me.mi_Folder.Caption = "Folder"
        Me.mi_Folder.Id = 7
        Me.mi_Folder.Name = "mi_Folder"
        '
        'BarManager1
        '
        Me.BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar1, Me.Bar2})
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.mi_Delete, Me.mi_setascurrent, Me.miSendto, Me.mi_sendto, Me.mi_attachment, Me.mi_Folder, Me.mi_Copy, Me.mi_properties, Me.miOpen, Me.blnEditVersion})
        Me.BarManager1.MaxItemId = 12
        '
        'Bar1
        '
        Me.Bar1.BarName = "Custom 1"
        Me.Bar1.DockCol = 0
        Me.Bar1.DockRow = 0
        Me.Bar1.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar1.FloatLocation = New System.Drawing.Point(46, 205)
        Me.Bar1.Offset = 7
        Me.Bar1.OptionsBar.AllowRename = True
        Me.Bar1.Text = "Custom 1"
        Me.Bar1.Visible = False
        '
        'Bar2
        '
        Me.Bar2.BarName = "Custom 2"
        Me.Bar2.DockCol = 0
        Me.Bar2.DockRow = 0
        Me.Bar2.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar2.Text = "Custom 2"
        Me.Bar2.Visible = False
        '
        'miSendto
        '
        Me.miSendto.Caption = "Send to"
        Me.miSendto.Id = 2
        Me.miSendto.Name = "miSendto"
        '
        'AxMAPIMessages1
        '
        Me.AxMAPIMessages1.Enabled = True
        Me.AxMAPIMessages1.Location = New System.Drawing.Point(40, 352)
        Me.AxMAPIMessages1.Name = "AxMAPIMessages1"
        Me.AxMAPIMessages1.OcxState = CType(resources.GetObject("AxMAPIMessages1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxMAPIMessages1.Size = New System.Drawing.Size(38, 38)
        Me.AxMAPIMessages1.TabIndex = 5
        '
        'AxMAPISession1
        '
        Me.AxMAPISession1.Enabled = True
        Me.AxMAPISession1.Location = New System.Drawing.Point(112, 352)
        Me.AxMAPISession1.Name = "AxMAPISession1"
        Me.AxMAPISession1.OcxState = CType(resources.GetObject("AxMAPISession1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxMAPISession1.Size = New System.Drawing.Size(38, 38)
        Me.AxMAPISession1.TabIndex = 6
        '
        'btnfocus
        '
        Me.btnfocus.Location = New System.Drawing.Point(240, 376)
        Me.btnfocus.Name = "btnfocus"
        Me.btnfocus.Size = New System.Drawing.Size(75, 23)
        Me.btnfocus.TabIndex = 7
        Me.btnfocus.Text = "Button1"
        Me.btnfocus.Visible = False
        '
        'frmVersionviewer
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(586, 399)
        Me.Controls.Add(Me.btnfocus)
        Me.Controls.Add(Me.AxMAPISession1)
        Me.Controls.Add(Me.AxMAPIMessages1)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.PanelControl2)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmVersionviewer"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Version Viewer"
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl2.ResumeLayout(False)
        CType(Me.gdVersion, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvVersion, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.popUpVersion, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AxMAPIMessages1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AxMAPISession1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents PanelControl2 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents gdVersion As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvVersion As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents btnDelete As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents popUpVersion As DevExpress.XtraBars.PopupMenu
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents Bar1 As DevExpress.XtraBars.Bar
    Friend WithEvents mi_Delete As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents mi_setascurrent As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miSendto As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents mi_sendto As DevExpress.XtraBars.BarSubItem
    Friend WithEvents mi_attachment As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents mi_Folder As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents AxMAPIMessages1 As AxMSMAPI.AxMAPIMessages
    Friend WithEvents AxMAPISession1 As AxMSMAPI.AxMAPISession
    Friend WithEvents mi_Copy As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents mi_properties As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Bar2 As DevExpress.XtraBars.Bar
    Friend WithEvents miOpen As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents blnEditVersion As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnfocus As System.Windows.Forms.Button
End Class
