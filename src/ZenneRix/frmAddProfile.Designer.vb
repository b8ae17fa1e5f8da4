<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddProfile
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtDescr As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btnAdd As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnAddAll As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents lblDescr As System.Windows.Forms.Label
    Friend WithEvents txtProfile As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblAvailProp As System.Windows.Forms.Label
    Friend WithEvents lblAssProp As System.Windows.Forms.Label
    Friend WithEvents dgridAvailProp As DevExpress.XtraGrid.GridControl
    Friend WithEvents dgridAssinProp As DevExpress.XtraGrid.GridControl
    Friend WithEvents dgridViewProp As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents dgridViewProf As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents btnRemall As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnRemove As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnUp As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnDown As DevExpress.XtraEditors.SimpleButton

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAddProfile))
        Me.lblName = New System.Windows.Forms.Label()
        Me.lblDescr = New System.Windows.Forms.Label()
        Me.txtDescr = New DevExpress.XtraEditors.TextEdit()
        Me.dgridAvailProp = New DevExpress.XtraGrid.GridControl()
        Me.dgridViewProp = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.dgridAssinProp = New DevExpress.XtraGrid.GridControl()
        Me.dgridViewProf = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.btnAdd = New DevExpress.XtraEditors.SimpleButton()
        Me.btnAddAll = New DevExpress.XtraEditors.SimpleButton()
        Me.btnSave = New DevExpress.XtraEditors.SimpleButton()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.btnDown = New DevExpress.XtraEditors.SimpleButton()
        Me.btnUp = New DevExpress.XtraEditors.SimpleButton()
        Me.btnRemall = New DevExpress.XtraEditors.SimpleButton()
        Me.btnRemove = New DevExpress.XtraEditors.SimpleButton()
        Me.lblAssProp = New System.Windows.Forms.Label()
        Me.lblAvailProp = New System.Windows.Forms.Label()
        Me.txtProfile = New DevExpress.XtraEditors.TextEdit()
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.txtDescr.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgridAvailProp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgridViewProp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgridAssinProp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgridViewProf, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.txtProfile.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblName
        '
        Me.lblName.Location = New System.Drawing.Point(8, 8)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(72, 16)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "Profile Name:"
        '
        'lblDescr
        '
        Me.lblDescr.Location = New System.Drawing.Point(8, 38)
        Me.lblDescr.Name = "lblDescr"
        Me.lblDescr.Size = New System.Drawing.Size(80, 16)
        Me.lblDescr.TabIndex = 18
        Me.lblDescr.Text = "Description:"
        '
        'txtDescr
        '
        Me.txtDescr.EditValue = ""
        Me.txtDescr.Location = New System.Drawing.Point(88, 35)
        Me.txtDescr.Name = "txtDescr"
        Me.txtDescr.Properties.MaxLength = 400
        Me.txtDescr.Size = New System.Drawing.Size(400, 20)
        Me.txtDescr.TabIndex = 1
        '
        'dgridAvailProp
        '
        '
        '
        '
        Me.dgridAvailProp.EmbeddedNavigator.Name = ""
        Me.dgridAvailProp.Location = New System.Drawing.Point(8, 80)
        Me.dgridAvailProp.MainView = Me.dgridViewProp
        Me.dgridAvailProp.Name = "dgridAvailProp"
        Me.dgridAvailProp.Size = New System.Drawing.Size(480, 140)
        Me.dgridAvailProp.TabIndex = 2
        Me.dgridAvailProp.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.dgridViewProp})
        '
        'dgridViewProp
        '
        Me.dgridViewProp.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.dgridViewProp.GridControl = Me.dgridAvailProp
        Me.dgridViewProp.Name = "dgridViewProp"
        Me.dgridViewProp.OptionsBehavior.Editable = False
        Me.dgridViewProp.OptionsCustomization.AllowColumnMoving = False
        Me.dgridViewProp.OptionsCustomization.AllowFilter = False
        Me.dgridViewProp.OptionsMenu.EnableColumnMenu = False
        Me.dgridViewProp.OptionsNavigation.UseTabKey = False
        Me.dgridViewProp.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.dgridViewProp.OptionsSelection.MultiSelect = True
        Me.dgridViewProp.OptionsView.ShowFilterPanel = False
        Me.dgridViewProp.OptionsView.ShowGroupPanel = False
        Me.dgridViewProp.OptionsView.ShowIndicator = False
        '
        'dgridAssinProp
        '
        '
        '
        '
        Me.dgridAssinProp.EmbeddedNavigator.Name = ""
        Me.dgridAssinProp.Location = New System.Drawing.Point(8, 258)
        Me.dgridAssinProp.MainView = Me.dgridViewProf
        Me.dgridAssinProp.Name = "dgridAssinProp"
        Me.dgridAssinProp.Size = New System.Drawing.Size(480, 140)
        Me.dgridAssinProp.TabIndex = 5
        Me.dgridAssinProp.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.dgridViewProf})
        '
        'dgridViewProf
        '
        Me.dgridViewProf.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.dgridViewProf.GridControl = Me.dgridAssinProp
        Me.dgridViewProf.Name = "dgridViewProf"
        Me.dgridViewProf.OptionsCustomization.AllowColumnMoving = False
        Me.dgridViewProf.OptionsCustomization.AllowFilter = False
        Me.dgridViewProf.OptionsMenu.EnableColumnMenu = False
        Me.dgridViewProf.OptionsNavigation.UseTabKey = False
        Me.dgridViewProf.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.dgridViewProf.OptionsSelection.MultiSelect = True
        Me.dgridViewProf.OptionsView.ShowFilterPanel = False
        Me.dgridViewProf.OptionsView.ShowGroupPanel = False
        Me.dgridViewProf.OptionsView.ShowIndicator = False
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(331, 227)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(75, 25)
        Me.btnAdd.TabIndex = 3
        Me.btnAdd.Text = "A&dd"
        '
        'btnAddAll
        '
        Me.btnAddAll.Location = New System.Drawing.Point(412, 227)
        Me.btnAddAll.Name = "btnAddAll"
        Me.btnAddAll.Size = New System.Drawing.Size(75, 25)
        Me.btnAddAll.TabIndex = 4
        Me.btnAddAll.Text = "Add Al&l"
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(341, 454)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 25)
        Me.btnSave.TabIndex = 1
        Me.btnSave.Text = "&Save"
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.btnDown)
        Me.PanelControl1.Controls.Add(Me.btnUp)
        Me.PanelControl1.Controls.Add(Me.btnRemall)
        Me.PanelControl1.Controls.Add(Me.btnRemove)
        Me.PanelControl1.Controls.Add(Me.lblAssProp)
        Me.PanelControl1.Controls.Add(Me.lblAvailProp)
        Me.PanelControl1.Controls.Add(Me.txtProfile)
        Me.PanelControl1.Controls.Add(Me.btnAdd)
        Me.PanelControl1.Controls.Add(Me.btnAddAll)
        Me.PanelControl1.Controls.Add(Me.lblDescr)
        Me.PanelControl1.Controls.Add(Me.lblName)
        Me.PanelControl1.Controls.Add(Me.dgridAvailProp)
        Me.PanelControl1.Controls.Add(Me.dgridAssinProp)
        Me.PanelControl1.Controls.Add(Me.txtDescr)
        Me.PanelControl1.Location = New System.Drawing.Point(10, 8)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(519, 440)
        Me.PanelControl1.TabIndex = 0
        Me.PanelControl1.Text = "PanelControl1"
        '
        'btnDown
        '
        Me.btnDown.Image = CType(resources.GetObject("btnDown.Image"), System.Drawing.Image)
        Me.btnDown.Location = New System.Drawing.Point(491, 328)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(24, 32)
        Me.btnDown.TabIndex = 20
        Me.btnDown.Text = "SimpleButton2"
        '
        'btnUp
        '
        Me.btnUp.Image = CType(resources.GetObject("btnUp.Image"), System.Drawing.Image)
        Me.btnUp.Location = New System.Drawing.Point(491, 288)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(24, 32)
        Me.btnUp.TabIndex = 19
        Me.btnUp.Text = "SimpleButton1"
        '
        'btnRemall
        '
        Me.btnRemall.Location = New System.Drawing.Point(413, 405)
        Me.btnRemall.Name = "btnRemall"
        Me.btnRemall.Size = New System.Drawing.Size(75, 25)
        Me.btnRemall.TabIndex = 7
        Me.btnRemall.Text = "Re&move All"
        '
        'btnRemove
        '
        Me.btnRemove.Location = New System.Drawing.Point(331, 405)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(75, 25)
        Me.btnRemove.TabIndex = 6
        Me.btnRemove.Text = "Remov&e "
        '
        'lblAssProp
        '
        Me.lblAssProp.Location = New System.Drawing.Point(8, 242)
        Me.lblAssProp.Name = "lblAssProp"
        Me.lblAssProp.Size = New System.Drawing.Size(120, 16)
        Me.lblAssProp.TabIndex = 11
        Me.lblAssProp.Text = "Assigned Properties:"
        '
        'lblAvailProp
        '
        Me.lblAvailProp.Location = New System.Drawing.Point(8, 64)
        Me.lblAvailProp.Name = "lblAvailProp"
        Me.lblAvailProp.Size = New System.Drawing.Size(112, 16)
        Me.lblAvailProp.TabIndex = 11
        Me.lblAvailProp.Text = "Available Properties:"
        '
        'txtProfile
        '
        Me.txtProfile.EditValue = ""
        Me.txtProfile.Location = New System.Drawing.Point(88, 8)
        Me.txtProfile.Name = "txtProfile"
        Me.txtProfile.Properties.MaxLength = 150
        Me.txtProfile.Size = New System.Drawing.Size(400, 20)
        Me.txtProfile.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(424, 454)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        '
        'frmAddProfile
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(538, 487)
        Me.Controls.Add(Me.PanelControl1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddProfile"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Create Profile "
        CType(Me.txtDescr.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgridAvailProp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgridViewProp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgridAssinProp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgridViewProf, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.txtProfile.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
