<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExportToCD
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents picCDBurning As System.Windows.Forms.PictureBox
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents cmdBurn As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tmrMediaCheck As System.Windows.Forms.Timer
    Friend WithEvents pnlArchiveProcess As DevExpress.XtraEditors.PanelControl
    Friend WithEvents pnlArchiveData As DevExpress.XtraEditors.PanelControl
    Friend WithEvents rbtnArchiveType As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents lblMedia As System.Windows.Forms.Label
    Friend WithEvents cmbSpeed As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cmbDevices As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExportToCD))
        Me.picCDBurning = New System.Windows.Forms.PictureBox()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.cmdBurn = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.tmrMediaCheck = New System.Windows.Forms.Timer(Me.components)
        Me.pnlArchiveProcess = New DevExpress.XtraEditors.PanelControl()
        Me.pbarProgress = New DevExpress.XtraEditors.ProgressBarControl()
        Me.lblVerifyMessage = New System.Windows.Forms.Label()
        Me.pnlArchiveData = New DevExpress.XtraEditors.PanelControl()
        Me.cbxVerifyDisk = New DevExpress.XtraEditors.CheckEdit()
        Me.rbtnArchiveType = New DevExpress.XtraEditors.RadioGroup()
        Me.lblMedia = New System.Windows.Forms.Label()
        Me.cmbSpeed = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cmbDevices = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MCDBurner = New AxMCDBXLib.AxMCDBControl()
        CType(Me.picCDBurning, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlArchiveProcess, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlArchiveProcess.SuspendLayout()
        CType(Me.pbarProgress.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlArchiveData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlArchiveData.SuspendLayout()
        CType(Me.cbxVerifyDisk.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rbtnArchiveType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbSpeed.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbDevices.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MCDBurner, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picCDBurning
        '
        Me.picCDBurning.Image = CType(resources.GetObject("picCDBurning.Image"), System.Drawing.Image)
        Me.picCDBurning.Location = New System.Drawing.Point(24, 56)
        Me.picCDBurning.Name = "picCDBurning"
        Me.picCDBurning.Size = New System.Drawing.Size(72, 64)
        Me.picCDBurning.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picCDBurning.TabIndex = 43
        Me.picCDBurning.TabStop = False
        '
        'lblMessage
        '
        Me.lblMessage.Location = New System.Drawing.Point(21, 132)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(280, 16)
        Me.lblMessage.TabIndex = 35
        '
        'cmdBurn
        '
        Me.cmdBurn.Location = New System.Drawing.Point(256, 208)
        Me.cmdBurn.Name = "cmdBurn"
        Me.cmdBurn.Size = New System.Drawing.Size(75, 25)
        Me.cmdBurn.TabIndex = 25
        Me.cmdBurn.Text = "&Burn"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(336, 208)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 25)
        Me.cmdCancel.TabIndex = 26
        Me.cmdCancel.Text = "&Cancel"
        '
        'tmrMediaCheck
        '
        Me.tmrMediaCheck.Interval = 1000
        '
        'pnlArchiveProcess
        '
        Me.pnlArchiveProcess.Controls.Add(Me.pbarProgress)
        Me.pnlArchiveProcess.Controls.Add(Me.lblVerifyMessage)
        Me.pnlArchiveProcess.Controls.Add(Me.picCDBurning)
        Me.pnlArchiveProcess.Controls.Add(Me.lblMessage)
        Me.pnlArchiveProcess.Location = New System.Drawing.Point(8, 8)
        Me.pnlArchiveProcess.Name = "pnlArchiveProcess"
        Me.pnlArchiveProcess.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pnlArchiveProcess.Size = New System.Drawing.Size(408, 192)
        Me.pnlArchiveProcess.TabIndex = 49
        Me.pnlArchiveProcess.Text = "PanelControl1"
        '
        'pbarProgress
        '
        Me.pbarProgress.Location = New System.Drawing.Point(19, 83)
        Me.pbarProgress.Name = "pbarProgress"
        Me.pbarProgress.Properties.ShowTitle = True
        Me.pbarProgress.Size = New System.Drawing.Size(370, 20)
        Me.pbarProgress.TabIndex = 51
        Me.pbarProgress.TabStop = False
        Me.pbarProgress.Visible = False
        '
        'lblVerifyMessage
        '
        Me.lblVerifyMessage.Location = New System.Drawing.Point(21, 152)
        Me.lblVerifyMessage.Name = "lblVerifyMessage"
        Me.lblVerifyMessage.Size = New System.Drawing.Size(263, 13)
        Me.lblVerifyMessage.TabIndex = 50
        '
        'pnlArchiveData
        '
        Me.pnlArchiveData.Controls.Add(Me.cbxVerifyDisk)
        Me.pnlArchiveData.Controls.Add(Me.rbtnArchiveType)
        Me.pnlArchiveData.Controls.Add(Me.lblMedia)
        Me.pnlArchiveData.Controls.Add(Me.cmbSpeed)
        Me.pnlArchiveData.Controls.Add(Me.cmbDevices)
        Me.pnlArchiveData.Controls.Add(Me.Label2)
        Me.pnlArchiveData.Controls.Add(Me.Label3)
        Me.pnlArchiveData.Controls.Add(Me.Label1)
        Me.pnlArchiveData.Location = New System.Drawing.Point(8, 8)
        Me.pnlArchiveData.Name = "pnlArchiveData"
        Me.pnlArchiveData.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pnlArchiveData.Size = New System.Drawing.Size(408, 192)
        Me.pnlArchiveData.TabIndex = 50
        Me.pnlArchiveData.Text = "PanelControl1"
        '
        'cbxVerifyDisk
        '
        Me.cbxVerifyDisk.Location = New System.Drawing.Point(19, 160)
        Me.cbxVerifyDisk.Name = "cbxVerifyDisk"
        Me.cbxVerifyDisk.Properties.Caption = "Verify data after burning"
        Me.cbxVerifyDisk.Size = New System.Drawing.Size(189, 19)
        Me.cbxVerifyDisk.TabIndex = 54
        '
        'rbtnArchiveType
        '
        Me.rbtnArchiveType.Location = New System.Drawing.Point(20, 29)
        Me.rbtnArchiveType.Name = "rbtnArchiveType"
        Me.rbtnArchiveType.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.rbtnArchiveType.Properties.Appearance.Options.UseBackColor = True
        Me.rbtnArchiveType.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.rbtnArchiveType.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "CD"), New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "DVD")})
        Me.rbtnArchiveType.Size = New System.Drawing.Size(96, 23)
        Me.rbtnArchiveType.TabIndex = 52
        '
        'lblMedia
        '
        Me.lblMedia.Location = New System.Drawing.Point(269, 83)
        Me.lblMedia.Name = "lblMedia"
        Me.lblMedia.Size = New System.Drawing.Size(120, 16)
        Me.lblMedia.TabIndex = 49
        '
        'cmbSpeed
        '
        Me.cmbSpeed.EditValue = ""
        Me.cmbSpeed.Location = New System.Drawing.Point(20, 129)
        Me.cmbSpeed.Name = "cmbSpeed"
        Me.cmbSpeed.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbSpeed.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbSpeed.Size = New System.Drawing.Size(112, 20)
        Me.cmbSpeed.TabIndex = 48
        '
        'cmbDevices
        '
        Me.cmbDevices.EditValue = ""
        Me.cmbDevices.Location = New System.Drawing.Point(20, 82)
        Me.cmbDevices.Name = "cmbDevices"
        Me.cmbDevices.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbDevices.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbDevices.Size = New System.Drawing.Size(236, 20)
        Me.cmbDevices.TabIndex = 46
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 111)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 16)
        Me.Label2.TabIndex = 51
        Me.Label2.Tag = ""
        Me.Label2.Text = "Write Speed:"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 11)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(68, 16)
        Me.Label3.TabIndex = 53
        Me.Label3.Text = "Media Type:"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 64)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 16)
        Me.Label1.TabIndex = 50
        Me.Label1.Text = "Select Device:"
        '
        'MCDBurner
        '
        Me.MCDBurner.Enabled = True
        Me.MCDBurner.Location = New System.Drawing.Point(10, 202)
        Me.MCDBurner.Name = "MCDBurner"
        Me.MCDBurner.OcxState = CType(resources.GetObject("MCDBurner.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MCDBurner.Size = New System.Drawing.Size(32, 32)
        Me.MCDBurner.TabIndex = 51
        Me.MCDBurner.Visible = False
        '
        'frmExportToCD
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(426, 239)
        Me.Controls.Add(Me.MCDBurner)
        Me.Controls.Add(Me.cmdBurn)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.pnlArchiveData)
        Me.Controls.Add(Me.pnlArchiveProcess)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExportToCD"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.picCDBurning, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlArchiveProcess, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlArchiveProcess.ResumeLayout(False)
        CType(Me.pbarProgress.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlArchiveData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlArchiveData.ResumeLayout(False)
        CType(Me.cbxVerifyDisk.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rbtnArchiveType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbSpeed.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbDevices.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MCDBurner, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MCDBurner As AxMCDBXLib.AxMCDBControl
    Friend WithEvents cbxVerifyDisk As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents lblVerifyMessage As System.Windows.Forms.Label
    Friend WithEvents pbarProgress As DevExpress.XtraEditors.ProgressBarControl
End Class
