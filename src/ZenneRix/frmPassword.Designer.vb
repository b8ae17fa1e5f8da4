<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPassword
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents grpPassword As DevExpress.XtraEditors.GroupControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpPassword = New DevExpress.XtraEditors.GroupControl
        Me.grpline = New DevExpress.XtraEditors.GroupControl
        Me.txtCurrPass = New DevExpress.XtraEditors.TextEdit
        Me.lblCurrPass = New System.Windows.Forms.Label
        Me.lblAnswer = New System.Windows.Forms.Label
        Me.lblquestion = New System.Windows.Forms.Label
        Me.txtAnswer = New DevExpress.XtraEditors.TextEdit
        Me.txtQuestion = New DevExpress.XtraEditors.TextEdit
        Me.lblNote = New System.Windows.Forms.Label
        Me.txtCPassword = New DevExpress.XtraEditors.TextEdit
        Me.lblConfirmMpass = New System.Windows.Forms.Label
        Me.txtNPassword = New DevExpress.XtraEditors.TextEdit
        Me.lblMasterPass = New System.Windows.Forms.Label
        Me.lblOld = New System.Windows.Forms.Label
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton
        Me.btnOk = New DevExpress.XtraEditors.SimpleButton
        Me.ChkRecovery = New DevExpress.XtraEditors.CheckEdit
        CType(Me.grpPassword, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpPassword.SuspendLayout()
        CType(Me.grpline, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCurrPass.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtAnswer.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtQuestion.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCPassword.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNPassword.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ChkRecovery.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpPassword
        '
        Me.grpPassword.Controls.Add(Me.grpline)
        Me.grpPassword.Controls.Add(Me.txtCurrPass)
        Me.grpPassword.Controls.Add(Me.lblCurrPass)
        Me.grpPassword.Controls.Add(Me.lblAnswer)
        Me.grpPassword.Controls.Add(Me.lblquestion)
        Me.grpPassword.Controls.Add(Me.txtAnswer)
        Me.grpPassword.Controls.Add(Me.txtQuestion)
        Me.grpPassword.Controls.Add(Me.lblNote)
        Me.grpPassword.Controls.Add(Me.txtCPassword)
        Me.grpPassword.Controls.Add(Me.lblConfirmMpass)
        Me.grpPassword.Controls.Add(Me.txtNPassword)
        Me.grpPassword.Controls.Add(Me.lblMasterPass)
        Me.grpPassword.Controls.Add(Me.lblOld)
        Me.grpPassword.Location = New System.Drawing.Point(7, 7)
        Me.grpPassword.Name = "grpPassword"
        Me.grpPassword.Size = New System.Drawing.Size(408, 231)
        Me.grpPassword.TabIndex = 0
        Me.grpPassword.TabStop = True
        Me.grpPassword.Text = "Create Master Password"
        '
        'grpline
        '
        Me.grpline.Location = New System.Drawing.Point(9, 119)
        Me.grpline.Name = "grpline"
        Me.grpline.ShowCaption = False
        Me.grpline.Size = New System.Drawing.Size(391, 4)
        Me.grpline.TabIndex = 14
        '
        'txtCurrPass
        '
        Me.txtCurrPass.EditValue = ""
        Me.txtCurrPass.Location = New System.Drawing.Point(145, 27)
        Me.txtCurrPass.Name = "txtCurrPass"
        Me.txtCurrPass.Properties.MaxLength = 50
        Me.txtCurrPass.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtCurrPass.Size = New System.Drawing.Size(248, 22)
        Me.txtCurrPass.TabIndex = 0
        '
        'lblCurrPass
        '
        Me.lblCurrPass.AutoSize = True
        Me.lblCurrPass.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrPass.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCurrPass.Location = New System.Drawing.Point(8, 28)
        Me.lblCurrPass.Name = "lblCurrPass"
        Me.lblCurrPass.Size = New System.Drawing.Size(133, 17)
        Me.lblCurrPass.TabIndex = 13
        Me.lblCurrPass.Text = "Current Master Password:"
        Me.lblCurrPass.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblAnswer
        '
        Me.lblAnswer.AutoSize = True
        Me.lblAnswer.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAnswer.Location = New System.Drawing.Point(70, 198)
        Me.lblAnswer.Name = "lblAnswer"
        Me.lblAnswer.Size = New System.Drawing.Size(71, 17)
        Me.lblAnswer.TabIndex = 9
        Me.lblAnswer.Text = "Your Answer:"
        '
        'lblquestion
        '
        Me.lblquestion.AutoSize = True
        Me.lblquestion.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblquestion.Location = New System.Drawing.Point(45, 166)
        Me.lblquestion.Name = "lblquestion"
        Me.lblquestion.Size = New System.Drawing.Size(96, 17)
        Me.lblquestion.TabIndex = 8
        Me.lblquestion.Text = "Security Question:"
        '
        'txtAnswer
        '
        Me.txtAnswer.EditValue = ""
        Me.txtAnswer.Location = New System.Drawing.Point(145, 197)
        Me.txtAnswer.Name = "txtAnswer"
        Me.txtAnswer.Properties.MaxLength = 100
        Me.txtAnswer.Size = New System.Drawing.Size(248, 22)
        Me.txtAnswer.TabIndex = 4
        '
        'txtQuestion
        '
        Me.txtQuestion.EditValue = ""
        Me.txtQuestion.Location = New System.Drawing.Point(145, 165)
        Me.txtQuestion.Name = "txtQuestion"
        Me.txtQuestion.Properties.MaxLength = 100
        Me.txtQuestion.Size = New System.Drawing.Size(248, 22)
        Me.txtQuestion.TabIndex = 3
        '
        'lblNote
        '
        Me.lblNote.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNote.Location = New System.Drawing.Point(32, 127)
        Me.lblNote.Name = "lblNote"
        Me.lblNote.Size = New System.Drawing.Size(360, 32)
        Me.lblNote.TabIndex = 7
        Me.lblNote.Text = "Please enter a question to which only you would know the answer. This will help y" & _
            "ou recover the Master Password in case you forget it."
        '
        'txtCPassword
        '
        Me.txtCPassword.EditValue = ""
        Me.txtCPassword.Location = New System.Drawing.Point(145, 87)
        Me.txtCPassword.Name = "txtCPassword"
        Me.txtCPassword.Properties.MaxLength = 50
        Me.txtCPassword.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtCPassword.Size = New System.Drawing.Size(248, 22)
        Me.txtCPassword.TabIndex = 2
        '
        'lblConfirmMpass
        '
        Me.lblConfirmMpass.AutoSize = True
        Me.lblConfirmMpass.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConfirmMpass.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblConfirmMpass.Location = New System.Drawing.Point(6, 89)
        Me.lblConfirmMpass.Name = "lblConfirmMpass"
        Me.lblConfirmMpass.Size = New System.Drawing.Size(135, 17)
        Me.lblConfirmMpass.TabIndex = 5
        Me.lblConfirmMpass.Text = "Confirm Master Password:"
        Me.lblConfirmMpass.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNPassword
        '
        Me.txtNPassword.EditValue = ""
        Me.txtNPassword.Location = New System.Drawing.Point(145, 57)
        Me.txtNPassword.Name = "txtNPassword"
        Me.txtNPassword.Properties.MaxLength = 50
        Me.txtNPassword.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtNPassword.Size = New System.Drawing.Size(248, 22)
        Me.txtNPassword.TabIndex = 1
        '
        'lblMasterPass
        '
        Me.lblMasterPass.AutoSize = True
        Me.lblMasterPass.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMasterPass.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMasterPass.Location = New System.Drawing.Point(20, 59)
        Me.lblMasterPass.Name = "lblMasterPass"
        Me.lblMasterPass.Size = New System.Drawing.Size(121, 17)
        Me.lblMasterPass.TabIndex = 4
        Me.lblMasterPass.Text = "New  Master Password:"
        Me.lblMasterPass.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblOld
        '
        Me.lblOld.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOld.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblOld.Location = New System.Drawing.Point(16, 256)
        Me.lblOld.Name = "lblOld"
        Me.lblOld.Size = New System.Drawing.Size(88, 16)
        Me.lblOld.TabIndex = 6
        Me.lblOld.Text = "Old Password:"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(340, 244)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "&Cancel"
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(259, 244)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 25)
        Me.btnOk.TabIndex = 5
        Me.btnOk.Text = "&OK"
        '
        'ChkRecovery
        '
        Me.ChkRecovery.EditValue = True
        Me.ChkRecovery.Location = New System.Drawing.Point(7, 248)
        Me.ChkRecovery.Name = "ChkRecovery"
        Me.ChkRecovery.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic)
        Me.ChkRecovery.Properties.Appearance.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.ChkRecovery.Properties.Appearance.Options.UseFont = True
        Me.ChkRecovery.Properties.Appearance.Options.UseForeColor = True
        Me.ChkRecovery.Properties.Caption = "Create Master Password Recovery Disk"
        Me.ChkRecovery.Size = New System.Drawing.Size(225, 18)
        Me.ChkRecovery.TabIndex = 7
        '
        'frmPassword
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(422, 279)
        Me.Controls.Add(Me.ChkRecovery)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.grpPassword)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPassword"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Password"
        CType(Me.grpPassword, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpPassword.ResumeLayout(False)
        CType(Me.grpline, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCurrPass.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtAnswer.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtQuestion.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCPassword.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNPassword.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ChkRecovery.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblOld As System.Windows.Forms.Label
    Friend WithEvents txtAnswer As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtQuestion As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblConfirmMpass As System.Windows.Forms.Label
    Friend WithEvents lblMasterPass As System.Windows.Forms.Label
    Friend WithEvents lblAnswer As System.Windows.Forms.Label
    Friend WithEvents lblquestion As System.Windows.Forms.Label
    Friend WithEvents txtNPassword As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtCPassword As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblCurrPass As System.Windows.Forms.Label
    Friend WithEvents txtCurrPass As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblNote As System.Windows.Forms.Label
    Friend WithEvents grpline As DevExpress.XtraEditors.GroupControl
    Friend WithEvents ChkRecovery As DevExpress.XtraEditors.CheckEdit
End Class
