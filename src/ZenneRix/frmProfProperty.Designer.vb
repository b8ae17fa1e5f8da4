Partial Class frmProfProperty
    Inherits DevExpress.XtraEditors.XtraForm
#Region " Windows Form Designer generated code "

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
    Friend WithEvents btnOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents gdProfile As DevExpress.XtraGrid.GridControl
    Friend WithEvents txtVersionnote As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents cmbProfile As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblProfile As System.Windows.Forms.Label
    Friend WithEvents GridViewProp As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnOk = New DevExpress.XtraEditors.SimpleButton
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl
        Me.gdProfile = New DevExpress.XtraGrid.GridControl
        Me.GridViewProp = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.txtVersionnote = New DevExpress.XtraEditors.TextEdit
        Me.lblVersion = New System.Windows.Forms.Label
        Me.cmbProfile = New DevExpress.XtraEditors.ComboBoxEdit
        Me.lblProfile = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.gdProfile, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridViewProp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtVersionnote.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbProfile.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOk
        '
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnOk.Location = New System.Drawing.Point(397, 240)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 25)
        Me.btnOk.TabIndex = 9
        Me.btnOk.Text = "&OK"
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.gdProfile)
        Me.GroupControl1.Controls.Add(Me.txtVersionnote)
        Me.GroupControl1.Controls.Add(Me.lblVersion)
        Me.GroupControl1.Controls.Add(Me.cmbProfile)
        Me.GroupControl1.Controls.Add(Me.lblProfile)
        Me.GroupControl1.Controls.Add(Me.Label1)
        Me.GroupControl1.Location = New System.Drawing.Point(8, 8)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.ShowCaption = False
        Me.GroupControl1.Size = New System.Drawing.Size(464, 224)
        Me.GroupControl1.TabIndex = 8
        '
        'gdProfile
        '
        Me.gdProfile.EmbeddedNavigator.Name = ""
        Me.gdProfile.Location = New System.Drawing.Point(8, 68)
        Me.gdProfile.MainView = Me.GridViewProp
        Me.gdProfile.Name = "gdProfile"
        Me.gdProfile.Size = New System.Drawing.Size(448, 144)
        Me.gdProfile.TabIndex = 2
        Me.gdProfile.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridViewProp})
        '
        'GridViewProp
        '
        Me.GridViewProp.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.GridViewProp.GridControl = Me.gdProfile
        Me.GridViewProp.Name = "GridViewProp"
        Me.GridViewProp.OptionsCustomization.AllowFilter = False
        Me.GridViewProp.OptionsView.ShowFilterPanel = False
        Me.GridViewProp.OptionsView.ShowGroupPanel = False
        Me.GridViewProp.OptionsView.ShowIndicator = False
        '
        'txtVersionnote
        '
        Me.txtVersionnote.EditValue = ""
        Me.txtVersionnote.Location = New System.Drawing.Point(8, 256)
        Me.txtVersionnote.Name = "txtVersionnote"
        Me.txtVersionnote.Properties.Appearance.ForeColor = System.Drawing.Color.Black
        Me.txtVersionnote.Properties.Appearance.Options.UseForeColor = True
        Me.txtVersionnote.Size = New System.Drawing.Size(528, 20)
        Me.txtVersionnote.TabIndex = 4
        Me.txtVersionnote.Visible = False
        '
        'lblVersion
        '
        Me.lblVersion.Location = New System.Drawing.Point(8, 240)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(88, 16)
        Me.lblVersion.TabIndex = 5
        Me.lblVersion.Text = "Version Notes:"
        Me.lblVersion.Visible = False
        '
        'cmbProfile
        '
        Me.cmbProfile.EditValue = ""
        Me.cmbProfile.Location = New System.Drawing.Point(48, 39)
        Me.cmbProfile.Name = "cmbProfile"
        Me.cmbProfile.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbProfile.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbProfile.Size = New System.Drawing.Size(152, 20)
        Me.cmbProfile.TabIndex = 1
        '
        'lblProfile
        '
        Me.lblProfile.Location = New System.Drawing.Point(8, 41)
        Me.lblProfile.Name = "lblProfile"
        Me.lblProfile.Size = New System.Drawing.Size(64, 16)
        Me.lblProfile.TabIndex = 0
        Me.lblProfile.Text = "Profile:"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(448, 24)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Please enter property values for files being pasted"
        '
        'frmProfProperty
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.btnOk
        Me.ClientSize = New System.Drawing.Size(480, 271)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.GroupControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmProfProperty"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Profile property"
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        CType(Me.gdProfile, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridViewProp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVersionnote.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbProfile.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region
End Class
