Partial Class frmAddItem
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents btnSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkHidden As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents rdbtnType As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents txtItemName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents GroupControl2 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents chkDefault As DevExpress.XtraEditors.CheckEdit

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl
        Me.GroupControl2 = New DevExpress.XtraEditors.GroupControl
        Me.chkDefault = New DevExpress.XtraEditors.CheckEdit
        Me.lblName = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkHidden = New DevExpress.XtraEditors.CheckEdit
        Me.rdbtnType = New DevExpress.XtraEditors.RadioGroup
        Me.txtItemName = New DevExpress.XtraEditors.TextEdit
        Me.btnSave = New DevExpress.XtraEditors.SimpleButton
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl2.SuspendLayout()
        CType(Me.chkDefault.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkHidden.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rdbtnType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtItemName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.GroupControl2)
        Me.GroupControl1.Controls.Add(Me.btnSave)
        Me.GroupControl1.Controls.Add(Me.btnCancel)
        Me.GroupControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupControl1.Location = New System.Drawing.Point(0, 0)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.ShowCaption = False
        Me.GroupControl1.Size = New System.Drawing.Size(392, 159)
        Me.GroupControl1.TabIndex = 10
        Me.GroupControl1.Text = "GroupControl1"
        '
        'GroupControl2
        '
        Me.GroupControl2.Controls.Add(Me.chkDefault)
        Me.GroupControl2.Controls.Add(Me.lblName)
        Me.GroupControl2.Controls.Add(Me.Label1)
        Me.GroupControl2.Controls.Add(Me.chkHidden)
        Me.GroupControl2.Controls.Add(Me.rdbtnType)
        Me.GroupControl2.Controls.Add(Me.txtItemName)
        Me.GroupControl2.Location = New System.Drawing.Point(8, 12)
        Me.GroupControl2.Name = "GroupControl2"
        Me.GroupControl2.ShowCaption = False
        Me.GroupControl2.Size = New System.Drawing.Size(376, 108)
        Me.GroupControl2.TabIndex = 1
        Me.GroupControl2.Text = "GroupControl2"
        '
        'chkDefault
        '
        Me.chkDefault.Location = New System.Drawing.Point(208, 72)
        Me.chkDefault.Name = "chkDefault"
        Me.chkDefault.Properties.Caption = "Set as default"
        Me.chkDefault.Size = New System.Drawing.Size(96, 18)
        Me.chkDefault.TabIndex = 4
        Me.chkDefault.Visible = False
        '
        'lblName
        '
        Me.lblName.Location = New System.Drawing.Point(11, 13)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(83, 16)
        Me.lblName.TabIndex = 10
        Me.lblName.Text = "Property Name:"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(11, 44)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 16)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Type:"
        '
        'chkHidden
        '
        Me.chkHidden.Location = New System.Drawing.Point(95, 69)
        Me.chkHidden.Name = "chkHidden"
        Me.chkHidden.Properties.Caption = "Hidden"
        Me.chkHidden.Size = New System.Drawing.Size(64, 18)
        Me.chkHidden.TabIndex = 3
        '
        'rdbtnType
        '
        Me.rdbtnType.Location = New System.Drawing.Point(93, 39)
        Me.rdbtnType.Name = "rdbtnType"
        Me.rdbtnType.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.rdbtnType.Properties.Appearance.Options.UseBackColor = True
        Me.rdbtnType.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.rdbtnType.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Text"), New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Memo")})
        Me.rdbtnType.Size = New System.Drawing.Size(179, 32)
        Me.rdbtnType.TabIndex = 2
        '
        'txtItemName
        '
        Me.txtItemName.EditValue = ""
        Me.txtItemName.Location = New System.Drawing.Point(97, 10)
        Me.txtItemName.Name = "txtItemName"
        Me.txtItemName.Properties.MaxLength = 100
        Me.txtItemName.Size = New System.Drawing.Size(271, 22)
        Me.txtItemName.TabIndex = 0
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(222, 125)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 25)
        Me.btnSave.TabIndex = 5
        Me.btnSave.Text = "&Save"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(302, 125)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        '
        'frmAddItem
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(392, 159)
        Me.Controls.Add(Me.GroupControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddItem"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Add Property"
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl2.ResumeLayout(False)
        CType(Me.chkDefault.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkHidden.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rdbtnType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtItemName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
