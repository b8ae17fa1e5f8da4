Partial Class frmBackupRestore
    Inherits DevExpress.XtraEditors.XtraForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBackupRestore))
        Me.tcBackupRestore = New DevExpress.XtraTab.XtraTabControl
        Me.tpMain = New DevExpress.XtraTab.XtraTabPage
        Me.gbMain = New DevExpress.XtraEditors.GroupControl
        Me.picmainstat = New System.Windows.Forms.PictureBox
        Me.lblDescription = New System.Windows.Forms.Label
        Me.rbtnBackupRestore = New DevExpress.XtraEditors.RadioGroup
        Me.tpBackup = New DevExpress.XtraTab.XtraTabPage
        Me.gbBackup = New DevExpress.XtraEditors.GroupControl
        Me.rbtnBackupType = New DevExpress.XtraEditors.RadioGroup
        Me.txtFileName = New DevExpress.XtraEditors.TextEdit
        Me.lblBackupName = New System.Windows.Forms.Label
        Me.pnlCDBackup = New DevExpress.XtraEditors.PanelControl
        Me.cbxVerifyDisk = New DevExpress.XtraEditors.CheckEdit
        Me.Label1 = New System.Windows.Forms.Label
        Me.rbtnDiskType = New DevExpress.XtraEditors.RadioGroup
        Me.lblMedia = New System.Windows.Forms.Label
        Me.cmbEraseType = New DevExpress.XtraEditors.ComboBoxEdit
        Me.cbxEraseDisk = New DevExpress.XtraEditors.CheckEdit
        Me.cmbSplitCD = New DevExpress.XtraEditors.ComboBoxEdit
        Me.cmbSpeed = New DevExpress.XtraEditors.ComboBoxEdit
        Me.cmbBackupDevice = New DevExpress.XtraEditors.ComboBoxEdit
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.pnlLocalBackup = New DevExpress.XtraEditors.PanelControl
        Me.cmdBrowse = New DevExpress.XtraEditors.SimpleButton
        Me.txtBackupLocation = New DevExpress.XtraEditors.TextEdit
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.tpRestore = New DevExpress.XtraTab.XtraTabPage
        Me.gbRestore = New DevExpress.XtraEditors.GroupControl
        Me.rbtnRestoreType = New DevExpress.XtraEditors.RadioGroup
        Me.pnlLocalRestore = New DevExpress.XtraEditors.PanelControl
        Me.cmdRestorePath = New DevExpress.XtraEditors.SimpleButton
        Me.txtRestorePath = New DevExpress.XtraEditors.TextEdit
        Me.lblfiledescription1 = New System.Windows.Forms.Label
        Me.lblfilename1 = New System.Windows.Forms.Label
        Me.lbldatetime1 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.pnlCDDVDRestore = New DevExpress.XtraEditors.PanelControl
        Me.cmbBackupFolder = New DevExpress.XtraEditors.ComboBoxEdit
        Me.cmbRestoreDevice = New DevExpress.XtraEditors.ComboBoxEdit
        Me.lblDrive = New System.Windows.Forms.Label
        Me.lblfiledescription = New System.Windows.Forms.Label
        Me.lblfilename = New System.Windows.Forms.Label
        Me.lbldatetime = New System.Windows.Forms.Label
        Me.lblBackup = New System.Windows.Forms.Label
        Me.tpShowProcessing = New DevExpress.XtraTab.XtraTabPage
        Me.gbShowProcess = New DevExpress.XtraEditors.GroupControl
        Me.lblVerifyMessage = New System.Windows.Forms.Label
        Me.pbarProgress = New DevExpress.XtraEditors.ProgressBarControl
        Me.PicStatusImage = New System.Windows.Forms.PictureBox
        Me.lbldevicestat = New System.Windows.Forms.Label
        Me.lblmessage = New System.Windows.Forms.Label
        Me.lblStatus = New System.Windows.Forms.Label
        Me.cmdBack = New DevExpress.XtraEditors.SimpleButton
        Me.cmdNext = New DevExpress.XtraEditors.SimpleButton
        Me.cmdCancel = New DevExpress.XtraEditors.SimpleButton
        Me.tmrMediaCheck = New System.Windows.Forms.Timer(Me.components)
        Me.MCDBurner = New AxMCDBXLib.AxMCDBControl
        CType(Me.tcBackupRestore, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tcBackupRestore.SuspendLayout()
        Me.tpMain.SuspendLayout()
        CType(Me.gbMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbMain.SuspendLayout()
        CType(Me.picmainstat, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rbtnBackupRestore.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpBackup.SuspendLayout()
        CType(Me.gbBackup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbBackup.SuspendLayout()
        CType(Me.rbtnBackupType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFileName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlCDBackup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCDBackup.SuspendLayout()
        CType(Me.cbxVerifyDisk.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rbtnDiskType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbEraseType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbxEraseDisk.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbSplitCD.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbSpeed.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbBackupDevice.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlLocalBackup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLocalBackup.SuspendLayout()
        CType(Me.txtBackupLocation.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpRestore.SuspendLayout()
        CType(Me.gbRestore, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbRestore.SuspendLayout()
        CType(Me.rbtnRestoreType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlLocalRestore, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLocalRestore.SuspendLayout()
        CType(Me.txtRestorePath.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlCDDVDRestore, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCDDVDRestore.SuspendLayout()
        CType(Me.cmbBackupFolder.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbRestoreDevice.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpShowProcessing.SuspendLayout()
        CType(Me.gbShowProcess, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbShowProcess.SuspendLayout()
        CType(Me.pbarProgress.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicStatusImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MCDBurner, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tcBackupRestore
        '
        Me.tcBackupRestore.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.tcBackupRestore.Appearance.Options.UseBackColor = True
        Me.tcBackupRestore.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.tcBackupRestore.BorderStylePage = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.tcBackupRestore.Location = New System.Drawing.Point(-2, -22)
        Me.tcBackupRestore.Name = "tcBackupRestore"
        Me.tcBackupRestore.SelectedTabPage = Me.tpMain
        Me.tcBackupRestore.Size = New System.Drawing.Size(542, 316)
        Me.tcBackupRestore.TabIndex = 0
        Me.tcBackupRestore.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.tpMain, Me.tpBackup, Me.tpRestore, Me.tpShowProcessing})
        Me.tcBackupRestore.TabStop = False
        Me.tcBackupRestore.Text = "Main"
        '
        'tpMain
        '
        Me.tpMain.Controls.Add(Me.gbMain)
        Me.tpMain.Name = "tpMain"
        Me.tpMain.Size = New System.Drawing.Size(533, 286)
        Me.tpMain.Text = "Main"
        '
        'gbMain
        '
        Me.gbMain.Controls.Add(Me.picmainstat)
        Me.gbMain.Controls.Add(Me.lblDescription)
        Me.gbMain.Controls.Add(Me.rbtnBackupRestore)
        Me.gbMain.Location = New System.Drawing.Point(10, 11)
        Me.gbMain.Name = "gbMain"
        Me.gbMain.ShowCaption = False
        Me.gbMain.Size = New System.Drawing.Size(518, 269)
        Me.gbMain.TabIndex = 1
        '
        'picmainstat
        '
        Me.picmainstat.BackColor = System.Drawing.Color.Transparent
        Me.picmainstat.Location = New System.Drawing.Point(16, 104)
        Me.picmainstat.Name = "picmainstat"
        Me.picmainstat.Size = New System.Drawing.Size(168, 102)
        Me.picmainstat.TabIndex = 13
        Me.picmainstat.TabStop = False
        '
        'lblDescription
        '
        Me.lblDescription.Location = New System.Drawing.Point(192, 112)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(296, 120)
        Me.lblDescription.TabIndex = 2
        '
        'rbtnBackupRestore
        '
        Me.rbtnBackupRestore.Location = New System.Drawing.Point(24, 32)
        Me.rbtnBackupRestore.Name = "rbtnBackupRestore"
        Me.rbtnBackupRestore.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.rbtnBackupRestore.Properties.Appearance.Options.UseBackColor = True
        Me.rbtnBackupRestore.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.rbtnBackupRestore.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Backup Documents Repository"), New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Restore Documents Repository")})
        Me.rbtnBackupRestore.Size = New System.Drawing.Size(216, 56)
        Me.rbtnBackupRestore.TabIndex = 0
        '
        'tpBackup
        '
        Me.tpBackup.Appearance.PageClient.BackColor = System.Drawing.SystemColors.Control
        Me.tpBackup.Appearance.PageClient.Options.UseBackColor = True
        Me.tpBackup.Controls.Add(Me.gbBackup)
        Me.tpBackup.Name = "tpBackup"
        Me.tpBackup.Size = New System.Drawing.Size(533, 286)
        Me.tpBackup.Text = "Backup"
        '
        'gbBackup
        '
        Me.gbBackup.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.gbBackup.Appearance.Options.UseBackColor = True
        Me.gbBackup.Controls.Add(Me.rbtnBackupType)
        Me.gbBackup.Controls.Add(Me.txtFileName)
        Me.gbBackup.Controls.Add(Me.lblBackupName)
        Me.gbBackup.Controls.Add(Me.pnlCDBackup)
        Me.gbBackup.Controls.Add(Me.pnlLocalBackup)
        Me.gbBackup.Location = New System.Drawing.Point(10, 11)
        Me.gbBackup.Name = "gbBackup"
        Me.gbBackup.ShowCaption = False
        Me.gbBackup.Size = New System.Drawing.Size(518, 269)
        Me.gbBackup.TabIndex = 1
        '
        'rbtnBackupType
        '
        Me.rbtnBackupType.Location = New System.Drawing.Point(16, 48)
        Me.rbtnBackupType.Name = "rbtnBackupType"
        Me.rbtnBackupType.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.rbtnBackupType.Properties.Appearance.Options.UseBackColor = True
        Me.rbtnBackupType.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.rbtnBackupType.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Local or Network Location"), New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "CD/DVD Media")})
        Me.rbtnBackupType.Size = New System.Drawing.Size(184, 56)
        Me.rbtnBackupType.TabIndex = 2
        '
        'txtFileName
        '
        Me.txtFileName.EditValue = ""
        Me.txtFileName.Location = New System.Drawing.Point(96, 24)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.Size = New System.Drawing.Size(288, 20)
        Me.txtFileName.TabIndex = 1
        '
        'lblBackupName
        '
        Me.lblBackupName.Location = New System.Drawing.Point(16, 24)
        Me.lblBackupName.Name = "lblBackupName"
        Me.lblBackupName.Size = New System.Drawing.Size(80, 16)
        Me.lblBackupName.TabIndex = 0
        Me.lblBackupName.Text = "Backup Name:"
        '
        'pnlCDBackup
        '
        Me.pnlCDBackup.Controls.Add(Me.cbxVerifyDisk)
        Me.pnlCDBackup.Controls.Add(Me.Label1)
        Me.pnlCDBackup.Controls.Add(Me.rbtnDiskType)
        Me.pnlCDBackup.Controls.Add(Me.lblMedia)
        Me.pnlCDBackup.Controls.Add(Me.cmbEraseType)
        Me.pnlCDBackup.Controls.Add(Me.cbxEraseDisk)
        Me.pnlCDBackup.Controls.Add(Me.cmbSplitCD)
        Me.pnlCDBackup.Controls.Add(Me.cmbSpeed)
        Me.pnlCDBackup.Controls.Add(Me.cmbBackupDevice)
        Me.pnlCDBackup.Controls.Add(Me.Label4)
        Me.pnlCDBackup.Controls.Add(Me.Label5)
        Me.pnlCDBackup.Controls.Add(Me.Label14)
        Me.pnlCDBackup.Controls.Add(Me.Label16)
        Me.pnlCDBackup.Location = New System.Drawing.Point(16, 104)
        Me.pnlCDBackup.Name = "pnlCDBackup"
        Me.pnlCDBackup.Size = New System.Drawing.Size(488, 160)
        Me.pnlCDBackup.TabIndex = 4
        Me.pnlCDBackup.Text = "PanelControl1"
        '
        'cbxVerifyDisk
        '
        Me.cbxVerifyDisk.Location = New System.Drawing.Point(16, 124)
        Me.cbxVerifyDisk.Name = "cbxVerifyDisk"
        Me.cbxVerifyDisk.Properties.Caption = "Verify data after burning"
        Me.cbxVerifyDisk.Size = New System.Drawing.Size(168, 19)
        Me.cbxVerifyDisk.TabIndex = 57
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(24, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 16)
        Me.Label1.TabIndex = 56
        Me.Label1.Text = "Media Type:"
        '
        'rbtnDiskType
        '
        Me.rbtnDiskType.Location = New System.Drawing.Point(88, 24)
        Me.rbtnDiskType.Name = "rbtnDiskType"
        Me.rbtnDiskType.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.rbtnDiskType.Properties.Appearance.Options.UseBackColor = True
        Me.rbtnDiskType.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.rbtnDiskType.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "CD"), New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "DVD")})
        Me.rbtnDiskType.Size = New System.Drawing.Size(96, 23)
        Me.rbtnDiskType.TabIndex = 55
        '
        'lblMedia
        '
        Me.lblMedia.Location = New System.Drawing.Point(352, 48)
        Me.lblMedia.Name = "lblMedia"
        Me.lblMedia.Size = New System.Drawing.Size(123, 16)
        Me.lblMedia.TabIndex = 31
        '
        'cmbEraseType
        '
        Me.cmbEraseType.EditValue = "Quick Erase"
        Me.cmbEraseType.Location = New System.Drawing.Point(296, 104)
        Me.cmbEraseType.Name = "cmbEraseType"
        Me.cmbEraseType.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbEraseType.Properties.Items.AddRange(New Object() {"Quick Erase", "Full Erase"})
        Me.cmbEraseType.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbEraseType.Size = New System.Drawing.Size(72, 20)
        Me.cmbEraseType.TabIndex = 30
        '
        'cbxEraseDisk
        '
        Me.cbxEraseDisk.Location = New System.Drawing.Point(16, 104)
        Me.cbxEraseDisk.Name = "cbxEraseDisk"
        Me.cbxEraseDisk.Properties.Caption = "Erase contents of rewritable CD/DVD before backup"
        Me.cbxEraseDisk.Size = New System.Drawing.Size(288, 19)
        Me.cbxEraseDisk.TabIndex = 29
        '
        'cmbSplitCD
        '
        Me.cmbSplitCD.EditValue = "180 MB"
        Me.cmbSplitCD.Location = New System.Drawing.Point(376, 80)
        Me.cmbSplitCD.Name = "cmbSplitCD"
        Me.cmbSplitCD.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbSplitCD.Properties.Items.AddRange(New Object() {"180 MB", "650 MB", "700 MB", "900 MB"})
        Me.cmbSplitCD.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbSplitCD.Size = New System.Drawing.Size(88, 20)
        Me.cmbSplitCD.TabIndex = 27
        Me.cmbSplitCD.Visible = False
        '
        'cmbSpeed
        '
        Me.cmbSpeed.EditValue = ""
        Me.cmbSpeed.Location = New System.Drawing.Point(88, 72)
        Me.cmbSpeed.Name = "cmbSpeed"
        Me.cmbSpeed.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbSpeed.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbSpeed.Size = New System.Drawing.Size(88, 20)
        Me.cmbSpeed.TabIndex = 26
        '
        'cmbBackupDevice
        '
        Me.cmbBackupDevice.EditValue = ""
        Me.cmbBackupDevice.Location = New System.Drawing.Point(88, 48)
        Me.cmbBackupDevice.Name = "cmbBackupDevice"
        Me.cmbBackupDevice.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbBackupDevice.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbBackupDevice.Size = New System.Drawing.Size(256, 20)
        Me.cmbBackupDevice.TabIndex = 25
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 6)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(413, 15)
        Me.Label4.TabIndex = 22
        Me.Label4.Text = "Backup to supported CD-R, CD-RW, DVD-R, DVD-RW,  DVD+R, DVD+RW"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(18, 72)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(70, 13)
        Me.Label5.TabIndex = 19
        Me.Label5.Text = "Write Speed:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(53, 48)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(36, 13)
        Me.Label14.TabIndex = 24
        Me.Label14.Text = "Drive:"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(320, 80)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(53, 13)
        Me.Label16.TabIndex = 23
        Me.Label16.Text = "Split Size:"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label16.Visible = False
        '
        'pnlLocalBackup
        '
        Me.pnlLocalBackup.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.pnlLocalBackup.Appearance.Options.UseBackColor = True
        Me.pnlLocalBackup.Controls.Add(Me.cmdBrowse)
        Me.pnlLocalBackup.Controls.Add(Me.txtBackupLocation)
        Me.pnlLocalBackup.Controls.Add(Me.Label2)
        Me.pnlLocalBackup.Controls.Add(Me.Label3)
        Me.pnlLocalBackup.Location = New System.Drawing.Point(16, 104)
        Me.pnlLocalBackup.Name = "pnlLocalBackup"
        Me.pnlLocalBackup.Size = New System.Drawing.Size(488, 152)
        Me.pnlLocalBackup.TabIndex = 3
        Me.pnlLocalBackup.Text = "PanelControl1"
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Location = New System.Drawing.Point(391, 67)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(88, 24)
        Me.cmdBrowse.TabIndex = 12
        Me.cmdBrowse.Text = "&Browse"
        '
        'txtBackupLocation
        '
        Me.txtBackupLocation.EditValue = ""
        Me.txtBackupLocation.Location = New System.Drawing.Point(8, 68)
        Me.txtBackupLocation.Name = "txtBackupLocation"
        Me.txtBackupLocation.Properties.ReadOnly = True
        Me.txtBackupLocation.Size = New System.Drawing.Size(376, 20)
        Me.txtBackupLocation.TabIndex = 11
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label2.Location = New System.Drawing.Point(11, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(206, 18)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Backup to local or network location"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label3.Location = New System.Drawing.Point(11, 44)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(106, 18)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Backup location:"
        '
        'tpRestore
        '
        Me.tpRestore.Controls.Add(Me.gbRestore)
        Me.tpRestore.Name = "tpRestore"
        Me.tpRestore.Size = New System.Drawing.Size(533, 286)
        Me.tpRestore.Text = "Restore"
        '
        'gbRestore
        '
        Me.gbRestore.Controls.Add(Me.rbtnRestoreType)
        Me.gbRestore.Controls.Add(Me.pnlLocalRestore)
        Me.gbRestore.Controls.Add(Me.pnlCDDVDRestore)
        Me.gbRestore.Location = New System.Drawing.Point(10, 11)
        Me.gbRestore.Name = "gbRestore"
        Me.gbRestore.ShowCaption = False
        Me.gbRestore.Size = New System.Drawing.Size(518, 269)
        Me.gbRestore.TabIndex = 1
        '
        'rbtnRestoreType
        '
        Me.rbtnRestoreType.Location = New System.Drawing.Point(16, 24)
        Me.rbtnRestoreType.Name = "rbtnRestoreType"
        Me.rbtnRestoreType.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.rbtnRestoreType.Properties.Appearance.Options.UseBackColor = True
        Me.rbtnRestoreType.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.rbtnRestoreType.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Restore from local or network location"), New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Restore from CD/DVD")})
        Me.rbtnRestoreType.Size = New System.Drawing.Size(216, 48)
        Me.rbtnRestoreType.TabIndex = 0
        '
        'pnlLocalRestore
        '
        Me.pnlLocalRestore.Controls.Add(Me.cmdRestorePath)
        Me.pnlLocalRestore.Controls.Add(Me.txtRestorePath)
        Me.pnlLocalRestore.Controls.Add(Me.lblfiledescription1)
        Me.pnlLocalRestore.Controls.Add(Me.lblfilename1)
        Me.pnlLocalRestore.Controls.Add(Me.lbldatetime1)
        Me.pnlLocalRestore.Controls.Add(Me.Label6)
        Me.pnlLocalRestore.Location = New System.Drawing.Point(24, 80)
        Me.pnlLocalRestore.Name = "pnlLocalRestore"
        Me.pnlLocalRestore.Size = New System.Drawing.Size(480, 160)
        Me.pnlLocalRestore.TabIndex = 2
        Me.pnlLocalRestore.Text = "PanelControl3"
        '
        'cmdRestorePath
        '
        Me.cmdRestorePath.Location = New System.Drawing.Point(376, 38)
        Me.cmdRestorePath.Name = "cmdRestorePath"
        Me.cmdRestorePath.Size = New System.Drawing.Size(88, 24)
        Me.cmdRestorePath.TabIndex = 18
        Me.cmdRestorePath.Text = "&Browse"
        '
        'txtRestorePath
        '
        Me.txtRestorePath.EditValue = ""
        Me.txtRestorePath.Location = New System.Drawing.Point(16, 39)
        Me.txtRestorePath.Name = "txtRestorePath"
        Me.txtRestorePath.Properties.ReadOnly = True
        Me.txtRestorePath.Size = New System.Drawing.Size(352, 20)
        Me.txtRestorePath.TabIndex = 17
        '
        'lblfiledescription1
        '
        Me.lblfiledescription1.Location = New System.Drawing.Point(16, 136)
        Me.lblfiledescription1.Name = "lblfiledescription1"
        Me.lblfiledescription1.Size = New System.Drawing.Size(246, 16)
        Me.lblfiledescription1.TabIndex = 16
        Me.lblfiledescription1.Visible = False
        '
        'lblfilename1
        '
        Me.lblfilename1.Location = New System.Drawing.Point(16, 80)
        Me.lblfilename1.Name = "lblfilename1"
        Me.lblfilename1.Size = New System.Drawing.Size(392, 16)
        Me.lblfilename1.TabIndex = 15
        '
        'lbldatetime1
        '
        Me.lbldatetime1.Location = New System.Drawing.Point(16, 104)
        Me.lbldatetime1.Name = "lbldatetime1"
        Me.lbldatetime1.Size = New System.Drawing.Size(245, 16)
        Me.lbldatetime1.TabIndex = 14
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(16, 17)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(136, 16)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Select the backup folder:"
        '
        'pnlCDDVDRestore
        '
        Me.pnlCDDVDRestore.Controls.Add(Me.cmbBackupFolder)
        Me.pnlCDDVDRestore.Controls.Add(Me.cmbRestoreDevice)
        Me.pnlCDDVDRestore.Controls.Add(Me.lblDrive)
        Me.pnlCDDVDRestore.Controls.Add(Me.lblfiledescription)
        Me.pnlCDDVDRestore.Controls.Add(Me.lblfilename)
        Me.pnlCDDVDRestore.Controls.Add(Me.lbldatetime)
        Me.pnlCDDVDRestore.Controls.Add(Me.lblBackup)
        Me.pnlCDDVDRestore.Location = New System.Drawing.Point(24, 80)
        Me.pnlCDDVDRestore.Name = "pnlCDDVDRestore"
        Me.pnlCDDVDRestore.Size = New System.Drawing.Size(480, 160)
        Me.pnlCDDVDRestore.TabIndex = 1
        Me.pnlCDDVDRestore.Text = "PanelControl2"
        '
        'cmbBackupFolder
        '
        Me.cmbBackupFolder.EditValue = ""
        Me.cmbBackupFolder.Location = New System.Drawing.Point(128, 48)
        Me.cmbBackupFolder.Name = "cmbBackupFolder"
        Me.cmbBackupFolder.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbBackupFolder.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbBackupFolder.Size = New System.Drawing.Size(304, 20)
        Me.cmbBackupFolder.TabIndex = 15
        '
        'cmbRestoreDevice
        '
        Me.cmbRestoreDevice.EditValue = ""
        Me.cmbRestoreDevice.Location = New System.Drawing.Point(128, 16)
        Me.cmbRestoreDevice.Name = "cmbRestoreDevice"
        Me.cmbRestoreDevice.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbRestoreDevice.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbRestoreDevice.Size = New System.Drawing.Size(304, 20)
        Me.cmbRestoreDevice.TabIndex = 14
        '
        'lblDrive
        '
        Me.lblDrive.AutoSize = True
        Me.lblDrive.Location = New System.Drawing.Point(93, 18)
        Me.lblDrive.Name = "lblDrive"
        Me.lblDrive.Size = New System.Drawing.Size(36, 13)
        Me.lblDrive.TabIndex = 11
        Me.lblDrive.Text = "Drive:"
        '
        'lblfiledescription
        '
        Me.lblfiledescription.BackColor = System.Drawing.Color.Transparent
        Me.lblfiledescription.Location = New System.Drawing.Point(128, 88)
        Me.lblfiledescription.Name = "lblfiledescription"
        Me.lblfiledescription.Size = New System.Drawing.Size(250, 16)
        Me.lblfiledescription.TabIndex = 13
        '
        'lblfilename
        '
        Me.lblfilename.BackColor = System.Drawing.Color.Transparent
        Me.lblfilename.Location = New System.Drawing.Point(128, 112)
        Me.lblfilename.Name = "lblfilename"
        Me.lblfilename.Size = New System.Drawing.Size(336, 16)
        Me.lblfilename.TabIndex = 7
        '
        'lbldatetime
        '
        Me.lbldatetime.BackColor = System.Drawing.Color.Transparent
        Me.lbldatetime.Location = New System.Drawing.Point(128, 136)
        Me.lbldatetime.Name = "lbldatetime"
        Me.lbldatetime.Size = New System.Drawing.Size(250, 16)
        Me.lbldatetime.TabIndex = 8
        '
        'lblBackup
        '
        Me.lblBackup.AutoSize = True
        Me.lblBackup.Location = New System.Drawing.Point(50, 51)
        Me.lblBackup.Name = "lblBackup"
        Me.lblBackup.Size = New System.Drawing.Size(78, 13)
        Me.lblBackup.TabIndex = 9
        Me.lblBackup.Text = "Backup Folder:"
        '
        'tpShowProcessing
        '
        Me.tpShowProcessing.Controls.Add(Me.gbShowProcess)
        Me.tpShowProcessing.Name = "tpShowProcessing"
        Me.tpShowProcessing.Size = New System.Drawing.Size(533, 286)
        Me.tpShowProcessing.Text = "Show Process"
        '
        'gbShowProcess
        '
        Me.gbShowProcess.Controls.Add(Me.lblVerifyMessage)
        Me.gbShowProcess.Controls.Add(Me.pbarProgress)
        Me.gbShowProcess.Controls.Add(Me.PicStatusImage)
        Me.gbShowProcess.Controls.Add(Me.lbldevicestat)
        Me.gbShowProcess.Controls.Add(Me.lblmessage)
        Me.gbShowProcess.Controls.Add(Me.lblStatus)
        Me.gbShowProcess.Location = New System.Drawing.Point(8, 8)
        Me.gbShowProcess.Name = "gbShowProcess"
        Me.gbShowProcess.ShowCaption = False
        Me.gbShowProcess.Size = New System.Drawing.Size(518, 269)
        Me.gbShowProcess.TabIndex = 0
        '
        'lblVerifyMessage
        '
        Me.lblVerifyMessage.Location = New System.Drawing.Point(24, 213)
        Me.lblVerifyMessage.Name = "lblVerifyMessage"
        Me.lblVerifyMessage.Size = New System.Drawing.Size(299, 18)
        Me.lblVerifyMessage.TabIndex = 10
        '
        'pbarProgress
        '
        Me.pbarProgress.Location = New System.Drawing.Point(24, 142)
        Me.pbarProgress.Name = "pbarProgress"
        Me.pbarProgress.Properties.ShowTitle = True
        Me.pbarProgress.Size = New System.Drawing.Size(471, 20)
        Me.pbarProgress.TabIndex = 9
        Me.pbarProgress.TabStop = False
        Me.pbarProgress.Visible = False
        '
        'PicStatusImage
        '
        Me.PicStatusImage.Location = New System.Drawing.Point(127, 40)
        Me.PicStatusImage.Name = "PicStatusImage"
        Me.PicStatusImage.Size = New System.Drawing.Size(265, 60)
        Me.PicStatusImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PicStatusImage.TabIndex = 8
        Me.PicStatusImage.TabStop = False
        '
        'lbldevicestat
        '
        Me.lbldevicestat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbldevicestat.Location = New System.Drawing.Point(24, 235)
        Me.lbldevicestat.Name = "lbldevicestat"
        Me.lbldevicestat.Size = New System.Drawing.Size(358, 18)
        Me.lbldevicestat.TabIndex = 7
        '
        'lblmessage
        '
        Me.lblmessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblmessage.Location = New System.Drawing.Point(24, 183)
        Me.lblmessage.Name = "lblmessage"
        Me.lblmessage.Size = New System.Drawing.Size(471, 18)
        Me.lblmessage.TabIndex = 6
        '
        'lblStatus
        '
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.Location = New System.Drawing.Point(8, 144)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(358, 18)
        Me.lblStatus.TabIndex = 5
        '
        'cmdBack
        '
        Me.cmdBack.Location = New System.Drawing.Point(288, 304)
        Me.cmdBack.Name = "cmdBack"
        Me.cmdBack.Size = New System.Drawing.Size(75, 25)
        Me.cmdBack.TabIndex = 1
        Me.cmdBack.Text = "Back"
        '
        'cmdNext
        '
        Me.cmdNext.Location = New System.Drawing.Point(368, 304)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.Size = New System.Drawing.Size(75, 25)
        Me.cmdNext.TabIndex = 2
        Me.cmdNext.Text = "Next"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(448, 304)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 25)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "Close"
        '
        'tmrMediaCheck
        '
        Me.tmrMediaCheck.Interval = 1000
        '
        'MCDBurner
        '
        Me.MCDBurner.Enabled = True
        Me.MCDBurner.Location = New System.Drawing.Point(20, 302)
        Me.MCDBurner.Name = "MCDBurner"
        Me.MCDBurner.OcxState = CType(resources.GetObject("MCDBurner.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MCDBurner.Size = New System.Drawing.Size(32, 32)
        Me.MCDBurner.TabIndex = 4
        Me.MCDBurner.Visible = False
        '
        'frmBackupRestore
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(538, 335)
        Me.Controls.Add(Me.MCDBurner)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdNext)
        Me.Controls.Add(Me.cmdBack)
        Me.Controls.Add(Me.tcBackupRestore)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBackupRestore"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Backup/Restore Wizard"
        CType(Me.tcBackupRestore, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tcBackupRestore.ResumeLayout(False)
        Me.tpMain.ResumeLayout(False)
        CType(Me.gbMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbMain.ResumeLayout(False)
        CType(Me.picmainstat, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rbtnBackupRestore.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpBackup.ResumeLayout(False)
        CType(Me.gbBackup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbBackup.ResumeLayout(False)
        CType(Me.rbtnBackupType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFileName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlCDBackup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCDBackup.ResumeLayout(False)
        Me.pnlCDBackup.PerformLayout()
        CType(Me.cbxVerifyDisk.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rbtnDiskType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbEraseType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbxEraseDisk.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbSplitCD.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbSpeed.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbBackupDevice.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlLocalBackup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLocalBackup.ResumeLayout(False)
        CType(Me.txtBackupLocation.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpRestore.ResumeLayout(False)
        CType(Me.gbRestore, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbRestore.ResumeLayout(False)
        CType(Me.rbtnRestoreType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlLocalRestore, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLocalRestore.ResumeLayout(False)
        CType(Me.txtRestorePath.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlCDDVDRestore, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCDDVDRestore.ResumeLayout(False)
        Me.pnlCDDVDRestore.PerformLayout()
        CType(Me.cmbBackupFolder.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbRestoreDevice.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpShowProcessing.ResumeLayout(False)
        CType(Me.gbShowProcess, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbShowProcess.ResumeLayout(False)
        Me.gbShowProcess.PerformLayout()
        CType(Me.pbarProgress.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicStatusImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MCDBurner, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
