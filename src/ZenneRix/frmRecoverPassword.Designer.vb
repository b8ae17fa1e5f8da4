<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRecoverPassword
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

    Friend WithEvents txtLocation As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCreate As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnBrowse As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblLocation As System.Windows.Forms.Label
    Friend WithEvents GrpPassword As DevExpress.XtraEditors.GroupControl
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GrpPassword = New DevExpress.XtraEditors.GroupControl()
        Me.lblLocation = New System.Windows.Forms.Label()
        Me.btnBrowse = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCreate = New DevExpress.XtraEditors.SimpleButton()
        Me.txtLocation = New DevExpress.XtraEditors.TextEdit()
        CType(Me.GrpPassword, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpPassword.SuspendLayout()
        CType(Me.txtLocation.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GrpPassword
        '
        Me.GrpPassword.Controls.Add(Me.lblLocation)
        Me.GrpPassword.Controls.Add(Me.btnBrowse)
        Me.GrpPassword.Controls.Add(Me.btnCancel)
        Me.GrpPassword.Controls.Add(Me.btnCreate)
        Me.GrpPassword.Controls.Add(Me.txtLocation)
        Me.GrpPassword.Location = New System.Drawing.Point(6, 4)
        Me.GrpPassword.Name = "GrpPassword"
        Me.GrpPassword.Size = New System.Drawing.Size(468, 116)
        Me.GrpPassword.TabIndex = 4
        Me.GrpPassword.Text = "Create Password Recovery Disk"
        '
        'lblLocation
        '
        Me.lblLocation.Location = New System.Drawing.Point(13, 26)
        Me.lblLocation.Name = "lblLocation"
        Me.lblLocation.Size = New System.Drawing.Size(96, 16)
        Me.lblLocation.TabIndex = 7
        Me.lblLocation.Text = "Choose Location:"
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(384, 52)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(75, 25)
        Me.btnBrowse.TabIndex = 6
        Me.btnBrowse.Text = "Browse"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(384, 84)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        '
        'btnCreate
        '
        Me.btnCreate.Location = New System.Drawing.Point(300, 84)
        Me.btnCreate.Name = "btnCreate"
        Me.btnCreate.Size = New System.Drawing.Size(75, 25)
        Me.btnCreate.TabIndex = 4
        Me.btnCreate.Text = "Create"
        '
        'txtLocation
        '
        Me.txtLocation.EditValue = ""
        Me.txtLocation.Location = New System.Drawing.Point(15, 52)
        Me.txtLocation.Name = "txtLocation"
        Me.txtLocation.Properties.Appearance.BackColor = System.Drawing.SystemColors.Control
        Me.txtLocation.Properties.Appearance.Options.UseBackColor = True
        Me.txtLocation.Properties.ReadOnly = True
        Me.txtLocation.Size = New System.Drawing.Size(361, 22)
        Me.txtLocation.TabIndex = 3
        Me.txtLocation.TabStop = False
        '
        'frmRecoverPassword
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(480, 125)
        Me.Controls.Add(Me.GrpPassword)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRecoverPassword"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmRecoverPassword"
        CType(Me.GrpPassword, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpPassword.ResumeLayout(False)
        CType(Me.txtLocation.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
