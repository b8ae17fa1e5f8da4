Partial Class frmAddFileFolder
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lblDesc As System.Windows.Forms.Label
    Friend WithEvents txtDesc As DevExpress.XtraEditors.TextEdit
    Friend WithEvents RepositoryItemComboBox1 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents btnOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents gdProfile As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridViewProp As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents chkreqfield As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents txtFileName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents txtVersionnote As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents cmbProfile As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents lblProfile As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAddFileFolder))
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl
        Me.lblProfile = New System.Windows.Forms.Label
        Me.txtVersionnote = New DevExpress.XtraEditors.TextEdit
        Me.lblVersion = New System.Windows.Forms.Label
        Me.gdProfile = New DevExpress.XtraGrid.GridControl
        Me.GridViewProp = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.cmbProfile = New DevExpress.XtraEditors.ComboBoxEdit
        Me.txtDesc = New DevExpress.XtraEditors.TextEdit
        Me.lblDesc = New System.Windows.Forms.Label
        Me.RepositoryItemComboBox1 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
        Me.btnOk = New DevExpress.XtraEditors.SimpleButton
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton
        Me.txtFileName = New DevExpress.XtraEditors.TextEdit
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl
        Me.lblFileName = New System.Windows.Forms.Label
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.txtVersionnote.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gdProfile, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridViewProp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbProfile.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDesc.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFileName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.lblProfile)
        Me.GroupControl1.Controls.Add(Me.txtVersionnote)
        Me.GroupControl1.Controls.Add(Me.lblVersion)
        Me.GroupControl1.Controls.Add(Me.gdProfile)
        Me.GroupControl1.Controls.Add(Me.cmbProfile)
        Me.GroupControl1.Location = New System.Drawing.Point(18, 70)
        Me.GroupControl1.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Skin
        Me.GroupControl1.LookAndFeel.UseDefaultLookAndFeel = False
        Me.GroupControl1.LookAndFeel.UseWindowsXPTheme = False
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.ShowCaption = False
        Me.GroupControl1.Size = New System.Drawing.Size(464, 224)
        Me.GroupControl1.TabIndex = 1
        '
        'lblProfile
        '
        Me.lblProfile.BackColor = System.Drawing.Color.Transparent
        Me.lblProfile.Location = New System.Drawing.Point(8, 8)
        Me.lblProfile.Name = "lblProfile"
        Me.lblProfile.Size = New System.Drawing.Size(56, 20)
        Me.lblProfile.TabIndex = 10
        Me.lblProfile.Text = "Profile:"
        Me.lblProfile.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtVersionnote
        '
        Me.txtVersionnote.EditValue = ""
        Me.txtVersionnote.Location = New System.Drawing.Point(8, 232)
        Me.txtVersionnote.Name = "txtVersionnote"
        Me.txtVersionnote.Size = New System.Drawing.Size(448, 22)
        Me.txtVersionnote.TabIndex = 9
        Me.txtVersionnote.Visible = False
        '
        'lblVersion
        '
        Me.lblVersion.Location = New System.Drawing.Point(8, 224)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(88, 15)
        Me.lblVersion.TabIndex = 8
        Me.lblVersion.Text = "Version Notes:"
        Me.lblVersion.Visible = False
        '
        'gdProfile
        '
        Me.gdProfile.EmbeddedNavigator.Name = ""
        Me.gdProfile.Location = New System.Drawing.Point(8, 38)
        Me.gdProfile.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Skin
        Me.gdProfile.LookAndFeel.UseDefaultLookAndFeel = False
        Me.gdProfile.LookAndFeel.UseWindowsXPTheme = False
        Me.gdProfile.MainView = Me.GridViewProp
        Me.gdProfile.Name = "gdProfile"
        Me.gdProfile.Size = New System.Drawing.Size(448, 176)
        Me.gdProfile.TabIndex = 1
        Me.gdProfile.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridViewProp})
        '
        'GridViewProp
        '
        Me.GridViewProp.GridControl = Me.gdProfile
        Me.GridViewProp.Name = "GridViewProp"
        Me.GridViewProp.OptionsCustomization.AllowColumnMoving = False
        Me.GridViewProp.OptionsCustomization.AllowFilter = False
        Me.GridViewProp.OptionsMenu.EnableColumnMenu = False
        Me.GridViewProp.OptionsMenu.EnableFooterMenu = False
        Me.GridViewProp.OptionsMenu.EnableGroupPanelMenu = False
        Me.GridViewProp.OptionsSelection.EnableAppearanceFocusedRow = False
        Me.GridViewProp.OptionsView.ShowFilterPanel = False
        Me.GridViewProp.OptionsView.ShowGroupPanel = False
        Me.GridViewProp.OptionsView.ShowIndicator = False
        '
        'cmbProfile
        '
        Me.cmbProfile.EditValue = ""
        Me.cmbProfile.Location = New System.Drawing.Point(70, 8)
        Me.cmbProfile.Name = "cmbProfile"
        Me.cmbProfile.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbProfile.Properties.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Skin
        Me.cmbProfile.Properties.LookAndFeel.UseDefaultLookAndFeel = False
        Me.cmbProfile.Properties.LookAndFeel.UseWindowsXPTheme = False
        Me.cmbProfile.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbProfile.Size = New System.Drawing.Size(160, 20)
        Me.cmbProfile.TabIndex = 0
        '
        'txtDesc
        '
        Me.txtDesc.EditValue = ""
        Me.txtDesc.Location = New System.Drawing.Point(88, 37)
        Me.txtDesc.Name = "txtDesc"
        Me.txtDesc.Properties.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Skin
        Me.txtDesc.Properties.LookAndFeel.UseDefaultLookAndFeel = False
        Me.txtDesc.Properties.LookAndFeel.UseWindowsXPTheme = False
        Me.txtDesc.Properties.MaxLength = 400
        Me.txtDesc.Size = New System.Drawing.Size(392, 20)
        Me.txtDesc.TabIndex = 0
        '
        'lblDesc
        '
        Me.lblDesc.Location = New System.Drawing.Point(18, 37)
        Me.lblDesc.Name = "lblDesc"
        Me.lblDesc.Size = New System.Drawing.Size(80, 20)
        Me.lblDesc.TabIndex = 3
        Me.lblDesc.Text = "Description:"
        Me.lblDesc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RepositoryItemComboBox1
        '
        Me.RepositoryItemComboBox1.AutoHeight = False
        Me.RepositoryItemComboBox1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox1.Name = "RepositoryItemComboBox1"
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(321, 300)
        Me.btnOk.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Skin
        Me.btnOk.LookAndFeel.UseDefaultLookAndFeel = False
        Me.btnOk.LookAndFeel.UseWindowsXPTheme = False
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 22)
        Me.btnOk.TabIndex = 2
        Me.btnOk.Text = "&OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(405, 300)
        Me.btnCancel.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Skin
        Me.btnCancel.LookAndFeel.UseDefaultLookAndFeel = False
        Me.btnCancel.LookAndFeel.UseWindowsXPTheme = False
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "&Cancel"
        '
        'txtFileName
        '
        Me.txtFileName.EditValue = ""
        Me.txtFileName.Location = New System.Drawing.Point(88, 12)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.Properties.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Skin
        Me.txtFileName.Properties.LookAndFeel.UseDefaultLookAndFeel = False
        Me.txtFileName.Properties.LookAndFeel.UseWindowsXPTheme = False
        Me.txtFileName.Properties.MaxLength = 150
        Me.txtFileName.Size = New System.Drawing.Size(392, 20)
        Me.txtFileName.TabIndex = 0
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.lblFileName)
        Me.PanelControl1.Controls.Add(Me.txtDesc)
        Me.PanelControl1.Controls.Add(Me.lblDesc)
        Me.PanelControl1.Location = New System.Drawing.Point(0, 1)
        Me.PanelControl1.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Skin
        Me.PanelControl1.LookAndFeel.UseDefaultLookAndFeel = False
        Me.PanelControl1.LookAndFeel.UseWindowsXPTheme = False
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(498, 330)
        Me.PanelControl1.TabIndex = 0
        Me.PanelControl1.Text = "PanelControl1"
        '
        'lblFileName
        '
        Me.lblFileName.Location = New System.Drawing.Point(18, 10)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(80, 20)
        Me.lblFileName.TabIndex = 7
        Me.lblFileName.Text = "File Name:"
        Me.lblFileName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmAddFileFolder
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(497, 330)
        Me.Controls.Add(Me.txtFileName)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.GroupControl1)
        Me.Controls.Add(Me.PanelControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmAddFileFolder"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        CType(Me.txtVersionnote.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gdProfile, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridViewProp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbProfile.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDesc.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFileName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
