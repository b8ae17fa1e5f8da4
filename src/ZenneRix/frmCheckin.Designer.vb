<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCheckin
	Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	Friend WithEvents grpoptions As DevExpress.XtraEditors.GroupControl
	Friend WithEvents chkNewVersion As DevExpress.XtraEditors.CheckEdit
	Friend WithEvents lblVersion As System.Windows.Forms.Label
	Friend WithEvents btnOk As DevExpress.XtraEditors.SimpleButton
	Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton

    'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.grpoptions = New DevExpress.XtraEditors.GroupControl()
		Me.tbxVersion = New DevExpress.XtraEditors.TextEdit()
		Me.lblVersion = New System.Windows.Forms.Label()
		Me.chkNewVersion = New DevExpress.XtraEditors.CheckEdit()
		Me.btnOk = New DevExpress.XtraEditors.SimpleButton()
		Me.btnCancel = New DevExpress.XtraEditors.SimpleButton()
		CType(Me.grpoptions, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.grpoptions.SuspendLayout
		CType(Me.tbxVersion.Properties, System.ComponentModel.ISupportInitialize).BeginInit
		CType(Me.chkNewVersion.Properties, System.ComponentModel.ISupportInitialize).BeginInit
		Me.SuspendLayout
		'
		'grpoptions
		'
		Me.grpoptions.Controls.Add(Me.tbxVersion)
		Me.grpoptions.Controls.Add(Me.lblVersion)
		Me.grpoptions.Controls.Add(Me.chkNewVersion)
		Me.grpoptions.Location = New System.Drawing.Point(8, 8)
		Me.grpoptions.Name = "grpoptions"
		Me.grpoptions.Size = New System.Drawing.Size(360, 96)
		Me.grpoptions.TabIndex = 0
		Me.grpoptions.Text = "Option"
		'
		'tbxVersion
		'
		Me.tbxVersion.EditValue = ""
		Me.tbxVersion.Location = New System.Drawing.Point(14, 69)
		Me.tbxVersion.Name = "tbxVersion"
		Me.tbxVersion.Properties.MaxLength = 250
		Me.tbxVersion.Size = New System.Drawing.Size(338, 22)
		Me.tbxVersion.TabIndex = 2
		'
		'lblVersion
		'
		Me.lblVersion.Location = New System.Drawing.Point(14, 51)
		Me.lblVersion.Name = "lblVersion"
		Me.lblVersion.Size = New System.Drawing.Size(338, 21)
		Me.lblVersion.TabIndex = 1
		Me.lblVersion.Text = "Version Notes:"
		'
		'chkNewVersion
		'
		Me.chkNewVersion.Location = New System.Drawing.Point(14, 26)
		Me.chkNewVersion.Name = "chkNewVersion"
		Me.chkNewVersion.Properties.Caption = "Create &New Version"
		Me.chkNewVersion.Size = New System.Drawing.Size(338, 18)
		Me.chkNewVersion.TabIndex = 0
		'
		'btnOk
		'
		Me.btnOk.Location = New System.Drawing.Point(208, 112)
		Me.btnOk.Name = "btnOk"
		Me.btnOk.Size = New System.Drawing.Size(75, 24)
		Me.btnOk.TabIndex = 1
		Me.btnOk.Text = "&OK"
		'
		'btnCancel
		'
		Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCancel.Location = New System.Drawing.Point(293, 112)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(75, 24)
		Me.btnCancel.TabIndex = 2
		Me.btnCancel.Text = "&Cancel"
		'
		'frmCheckin
		'
		Me.AcceptButton = Me.btnOk
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
		Me.CancelButton = Me.btnCancel
		Me.ClientSize = New System.Drawing.Size(376, 143)
		Me.Controls.Add(Me.btnCancel)
		Me.Controls.Add(Me.btnOk)
		Me.Controls.Add(Me.grpoptions)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = false
		Me.MinimizeBox = false
		Me.Name = "frmCheckin"
		Me.ShowInTaskbar = false
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		CType(Me.grpoptions, System.ComponentModel.ISupportInitialize).EndInit
		Me.grpoptions.ResumeLayout(false)
		CType(Me.tbxVersion.Properties, System.ComponentModel.ISupportInitialize).EndInit
		CType(Me.chkNewVersion.Properties, System.ComponentModel.ISupportInitialize).EndInit
		Me.ResumeLayout(false)

	End Sub
	Friend WithEvents tbxVersion As DevExpress.XtraEditors.TextEdit
End Class
