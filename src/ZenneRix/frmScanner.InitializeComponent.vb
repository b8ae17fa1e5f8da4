Partial Public Class frmScanner
    Inherits DevExpress.XtraEditors.XtraForm

#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmScanner))
        Me.pnlpicbox = New DevExpress.XtraEditors.PanelControl()
        Me.pbxImagePreview = New DevExpress.XtraEditors.PictureEdit()
        Me.pnlfileinfo = New DevExpress.XtraEditors.PanelControl()
        Me.cmdFlName = New DevExpress.XtraEditors.ButtonEdit()
        Me.cmdsaveto = New DevExpress.XtraEditors.ButtonEdit()
        Me.txtdesc = New DevExpress.XtraEditors.TextEdit()
        Me.txtFlname = New DevExpress.XtraEditors.TextEdit()
        Me.lblSaveTo = New System.Windows.Forms.Label()
        Me.lbldesc = New System.Windows.Forms.Label()
        Me.chkNewFile = New DevExpress.XtraEditors.CheckEdit()
        Me.chkApndToFile = New DevExpress.XtraEditors.CheckEdit()
        Me.lblFilename = New System.Windows.Forms.Label()
        Me.grpProfile = New DevExpress.XtraEditors.GroupControl()
        Me.cmbtemp = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.gdprofile = New DevExpress.XtraGrid.GridControl()
        Me.gvprofile = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.cmbProfile = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.lblProfile = New System.Windows.Forms.Label()
        Me.grpScanner = New DevExpress.XtraEditors.GroupControl()
        Me.lnkChngScanner = New DevExpress.XtraEditors.HyperLinkEdit()
        Me.chkscanUI = New DevExpress.XtraEditors.CheckEdit()
        Me.lblselscan = New System.Windows.Forms.Label()
        Me.lblSource = New System.Windows.Forms.Label()
        Me.grpOptions = New DevExpress.XtraEditors.GroupControl()
        Me.lnkAdvSetting = New DevExpress.XtraEditors.HyperLinkEdit()
        Me.lblpages = New System.Windows.Forms.Label()
        Me.spnNoOfPages = New DevExpress.XtraEditors.SpinEdit()
        Me.chkMakeNewFile = New DevExpress.XtraEditors.CheckEdit()
        Me.chkMultiplePage = New DevExpress.XtraEditors.CheckEdit()
        Me.cmbFileFormat = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cmbPaperSize = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cmbQuality = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cmbScanMode = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.lblPapersize = New System.Windows.Forms.Label()
        Me.lblQuality = New System.Windows.Forms.Label()
        Me.lblscanmode = New System.Windows.Forms.Label()
        Me.lblFileFormat = New System.Windows.Forms.Label()
        Me.cmdScan = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdSave = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdClose = New DevExpress.XtraEditors.SimpleButton()
        Me.BarManager1 = New DevExpress.XtraBars.BarManager()
        Me.barstatus = New DevExpress.XtraBars.Bar()
        Me.BarbtnStatusbar = New DevExpress.XtraBars.BarStaticItem()
        Me.barbtnpagecount = New DevExpress.XtraBars.BarStaticItem()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.ImglstScan1 = New DevExpress.Utils.ImageCollection(Me.components)
        Me.Imglstscan2 = New DevExpress.Utils.ImageCollection(Me.components)
        CType(Me.pnlpicbox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlpicbox.SuspendLayout()
        CType(Me.pbxImagePreview.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlfileinfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlfileinfo.SuspendLayout()
        CType(Me.cmdFlName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdsaveto.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtdesc.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFlname.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkNewFile.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkApndToFile.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpProfile, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpProfile.SuspendLayout()
        CType(Me.cmbtemp.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gdprofile, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvprofile, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbProfile.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpScanner, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpScanner.SuspendLayout()
        CType(Me.lnkChngScanner.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkscanUI.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpOptions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpOptions.SuspendLayout()
        CType(Me.lnkAdvSetting.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spnNoOfPages.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkMakeNewFile.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkMultiplePage.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbFileFormat.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbPaperSize.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbQuality.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbScanMode.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImglstScan1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Imglstscan2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlpicbox
        '
        Me.pnlpicbox.Appearance.BackColor = System.Drawing.Color.LightGray
        Me.pnlpicbox.Appearance.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlpicbox.Appearance.Options.UseBackColor = True
        Me.pnlpicbox.Appearance.Options.UseFont = True
        Me.pnlpicbox.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Office2003
        Me.pnlpicbox.Controls.Add(Me.pbxImagePreview)
        Me.pnlpicbox.Location = New System.Drawing.Point(336, 5)
        Me.pnlpicbox.Name = "pnlpicbox"
        Me.pnlpicbox.Size = New System.Drawing.Size(392, 608)
        Me.pnlpicbox.TabIndex = 0
        Me.pnlpicbox.Text = "PanelControl1"
        '
        'pbxImagePreview
        '
        Me.pbxImagePreview.Location = New System.Drawing.Point(12, 12)
        Me.pbxImagePreview.Name = "pbxImagePreview"
        Me.pbxImagePreview.Properties.AllowFocused = False
        Me.pbxImagePreview.Properties.Appearance.BackColor = System.Drawing.Color.LightGray
        Me.pbxImagePreview.Properties.Appearance.ForeColor = System.Drawing.Color.LightGray
        Me.pbxImagePreview.Properties.Appearance.Options.UseBackColor = True
        Me.pbxImagePreview.Properties.Appearance.Options.UseForeColor = True
        Me.pbxImagePreview.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
        Me.pbxImagePreview.Properties.ShowMenu = False
        Me.pbxImagePreview.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Stretch
        Me.pbxImagePreview.Size = New System.Drawing.Size(368, 585)
        Me.pbxImagePreview.TabIndex = 0
        '
        'pnlfileinfo
        '
        Me.pnlfileinfo.Appearance.BackColor = System.Drawing.Color.LightGray
        Me.pnlfileinfo.Appearance.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlfileinfo.Appearance.Options.UseBackColor = True
        Me.pnlfileinfo.Appearance.Options.UseFont = True
        Me.pnlfileinfo.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Office2003
        Me.pnlfileinfo.Controls.Add(Me.cmdFlName)
        Me.pnlfileinfo.Controls.Add(Me.cmdsaveto)
        Me.pnlfileinfo.Controls.Add(Me.txtdesc)
        Me.pnlfileinfo.Controls.Add(Me.txtFlname)
        Me.pnlfileinfo.Controls.Add(Me.lblSaveTo)
        Me.pnlfileinfo.Controls.Add(Me.lbldesc)
        Me.pnlfileinfo.Controls.Add(Me.chkNewFile)
        Me.pnlfileinfo.Controls.Add(Me.chkApndToFile)
        Me.pnlfileinfo.Controls.Add(Me.lblFilename)
        Me.pnlfileinfo.Location = New System.Drawing.Point(8, 5)
        Me.pnlfileinfo.Name = "pnlfileinfo"
        Me.pnlfileinfo.Size = New System.Drawing.Size(318, 121)
        Me.pnlfileinfo.TabIndex = 1
        Me.pnlfileinfo.Text = "PanelControl1"
        '
        'cmdFlName
        '
        Me.cmdFlName.EditValue = ""
        Me.cmdFlName.Location = New System.Drawing.Point(72, 32)
        Me.cmdFlName.Name = "cmdFlName"
        Me.cmdFlName.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.cmdFlName.Size = New System.Drawing.Size(240, 20)
        Me.cmdFlName.TabIndex = 3
        '
        'cmdsaveto
        '
        Me.cmdsaveto.EditValue = ""
        Me.cmdsaveto.Location = New System.Drawing.Point(72, 94)
        Me.cmdsaveto.Name = "cmdsaveto"
        Me.cmdsaveto.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.cmdsaveto.Size = New System.Drawing.Size(240, 20)
        Me.cmdsaveto.TabIndex = 7
        '
        'txtdesc
        '
        Me.txtdesc.EditValue = ""
        Me.txtdesc.Location = New System.Drawing.Point(72, 62)
        Me.txtdesc.Name = "txtdesc"
        Me.txtdesc.Size = New System.Drawing.Size(240, 20)
        Me.txtdesc.TabIndex = 5
        '
        'txtFlname
        '
        Me.txtFlname.EditValue = ""
        Me.txtFlname.Location = New System.Drawing.Point(72, 32)
        Me.txtFlname.Name = "txtFlname"
        Me.txtFlname.Properties.Appearance.BackColor = System.Drawing.Color.White
        Me.txtFlname.Properties.Appearance.Options.UseBackColor = True
        Me.txtFlname.Size = New System.Drawing.Size(240, 20)
        Me.txtFlname.TabIndex = 4
        '
        'lblSaveTo
        '
        Me.lblSaveTo.BackColor = System.Drawing.Color.Transparent
        Me.lblSaveTo.Location = New System.Drawing.Point(6, 96)
        Me.lblSaveTo.Name = "lblSaveTo"
        Me.lblSaveTo.Size = New System.Drawing.Size(56, 16)
        Me.lblSaveTo.TabIndex = 6
        Me.lblSaveTo.Text = "Save To: "
        '
        'lbldesc
        '
        Me.lbldesc.BackColor = System.Drawing.Color.Transparent
        Me.lbldesc.Location = New System.Drawing.Point(6, 64)
        Me.lbldesc.Name = "lbldesc"
        Me.lbldesc.Size = New System.Drawing.Size(64, 16)
        Me.lbldesc.TabIndex = 4
        Me.lbldesc.Text = "Description: "
        '
        'chkNewFile
        '
        Me.chkNewFile.Location = New System.Drawing.Point(40, 8)
        Me.chkNewFile.Name = "chkNewFile"
        Me.chkNewFile.Properties.Caption = "New File"
        Me.chkNewFile.Properties.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Radio
        Me.chkNewFile.Size = New System.Drawing.Size(64, 19)
        Me.chkNewFile.TabIndex = 0
        '
        'chkApndToFile
        '
        Me.chkApndToFile.Location = New System.Drawing.Point(184, 8)
        Me.chkApndToFile.Name = "chkApndToFile"
        Me.chkApndToFile.Properties.Caption = "Append..."
        Me.chkApndToFile.Properties.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Radio
        Me.chkApndToFile.Size = New System.Drawing.Size(88, 19)
        Me.chkApndToFile.TabIndex = 1
        '
        'lblFilename
        '
        Me.lblFilename.BackColor = System.Drawing.Color.Transparent
        Me.lblFilename.Location = New System.Drawing.Point(6, 34)
        Me.lblFilename.Name = "lblFilename"
        Me.lblFilename.Size = New System.Drawing.Size(64, 16)
        Me.lblFilename.TabIndex = 2
        Me.lblFilename.Text = "File Name: "
        '
        'grpProfile
        '
        Me.grpProfile.Controls.Add(Me.cmbtemp)
        Me.grpProfile.Controls.Add(Me.gdprofile)
        Me.grpProfile.Controls.Add(Me.cmbProfile)
        Me.grpProfile.Controls.Add(Me.lblProfile)
        Me.grpProfile.Location = New System.Drawing.Point(8, 132)
        Me.grpProfile.Name = "grpProfile"
        Me.grpProfile.ShowCaption = False
        Me.grpProfile.Size = New System.Drawing.Size(318, 156)
        Me.grpProfile.TabIndex = 2
        Me.grpProfile.Text = "GroupControl1"
        '
        'cmbtemp
        '
        Me.cmbtemp.Location = New System.Drawing.Point(107, 14)
        Me.cmbtemp.Name = "cmbtemp"
        Me.cmbtemp.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbtemp.Properties.ImmediatePopup = True
        Me.cmbtemp.Size = New System.Drawing.Size(100, 20)
        Me.cmbtemp.TabIndex = 2
        Me.cmbtemp.TabStop = False
        Me.cmbtemp.Visible = False
        '
        'gdprofile
        '
        Me.gdprofile.EmbeddedNavigator.Name = ""
        Me.gdprofile.Location = New System.Drawing.Point(8, 40)
        Me.gdprofile.MainView = Me.gvprofile
        Me.gdprofile.Name = "gdprofile"
        Me.gdprofile.Size = New System.Drawing.Size(304, 109)
        Me.gdprofile.TabIndex = 3
        Me.gdprofile.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvprofile})
        '
        'gvprofile
        '
        Me.gvprofile.GridControl = Me.gdprofile
        Me.gvprofile.Name = "gvprofile"
        Me.gvprofile.OptionsCustomization.AllowColumnMoving = False
        Me.gvprofile.OptionsCustomization.AllowFilter = False
        Me.gvprofile.OptionsCustomization.AllowSort = False
        Me.gvprofile.OptionsMenu.EnableColumnMenu = False
        Me.gvprofile.OptionsNavigation.EnterMoveNextColumn = True
        Me.gvprofile.OptionsSelection.EnableAppearanceFocusedRow = False
        Me.gvprofile.OptionsView.ShowFilterPanel = False
        Me.gvprofile.OptionsView.ShowGroupPanel = False
        Me.gvprofile.OptionsView.ShowIndicator = False
        '
        'cmbProfile
        '
        Me.cmbProfile.EditValue = ""
        Me.cmbProfile.Location = New System.Drawing.Point(72, 8)
        Me.cmbProfile.Name = "cmbProfile"
        Me.cmbProfile.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbProfile.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbProfile.Size = New System.Drawing.Size(240, 20)
        Me.cmbProfile.TabIndex = 1
        '
        'lblProfile
        '
        Me.lblProfile.Location = New System.Drawing.Point(6, 10)
        Me.lblProfile.Name = "lblProfile"
        Me.lblProfile.Size = New System.Drawing.Size(39, 17)
        Me.lblProfile.TabIndex = 0
        Me.lblProfile.Text = "Profile: "
        '
        'grpScanner
        '
        Me.grpScanner.Controls.Add(Me.lnkChngScanner)
        Me.grpScanner.Controls.Add(Me.chkscanUI)
        Me.grpScanner.Controls.Add(Me.lblselscan)
        Me.grpScanner.Controls.Add(Me.lblSource)
        Me.grpScanner.Location = New System.Drawing.Point(8, 295)
        Me.grpScanner.Name = "grpScanner"
        Me.grpScanner.ShowCaption = False
        Me.grpScanner.Size = New System.Drawing.Size(318, 70)
        Me.grpScanner.TabIndex = 3
        '
        'lnkChngScanner
        '
        Me.lnkChngScanner.EditValue = "Change Scanner..."
        Me.lnkChngScanner.Location = New System.Drawing.Point(216, 46)
        Me.lnkChngScanner.Name = "lnkChngScanner"
        Me.lnkChngScanner.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lnkChngScanner.Properties.Appearance.Options.UseBackColor = True
        Me.lnkChngScanner.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.lnkChngScanner.Size = New System.Drawing.Size(96, 18)
        Me.lnkChngScanner.TabIndex = 3
        '
        'chkscanUI
        '
        Me.chkscanUI.Location = New System.Drawing.Point(8, 46)
        Me.chkscanUI.Name = "chkscanUI"
        Me.chkscanUI.Properties.Caption = "Use scanner's interface"
        Me.chkscanUI.Size = New System.Drawing.Size(144, 19)
        Me.chkscanUI.TabIndex = 2
        '
        'lblselscan
        '
        Me.lblselscan.Location = New System.Drawing.Point(8, 16)
        Me.lblselscan.Name = "lblselscan"
        Me.lblselscan.Size = New System.Drawing.Size(94, 17)
        Me.lblselscan.TabIndex = 0
        Me.lblselscan.Text = "Selected Scanner: "
        '
        'lblSource
        '
        Me.lblSource.Location = New System.Drawing.Point(104, 16)
        Me.lblSource.Name = "lblSource"
        Me.lblSource.Size = New System.Drawing.Size(208, 17)
        Me.lblSource.TabIndex = 1
        '
        'grpOptions
        '
        Me.grpOptions.Controls.Add(Me.lnkAdvSetting)
        Me.grpOptions.Controls.Add(Me.lblpages)
        Me.grpOptions.Controls.Add(Me.spnNoOfPages)
        Me.grpOptions.Controls.Add(Me.chkMakeNewFile)
        Me.grpOptions.Controls.Add(Me.chkMultiplePage)
        Me.grpOptions.Controls.Add(Me.cmbFileFormat)
        Me.grpOptions.Controls.Add(Me.cmbPaperSize)
        Me.grpOptions.Controls.Add(Me.cmbQuality)
        Me.grpOptions.Controls.Add(Me.cmbScanMode)
        Me.grpOptions.Controls.Add(Me.lblPapersize)
        Me.grpOptions.Controls.Add(Me.lblQuality)
        Me.grpOptions.Controls.Add(Me.lblscanmode)
        Me.grpOptions.Controls.Add(Me.lblFileFormat)
        Me.grpOptions.Location = New System.Drawing.Point(8, 372)
        Me.grpOptions.Name = "grpOptions"
        Me.grpOptions.Size = New System.Drawing.Size(318, 216)
        Me.grpOptions.TabIndex = 4
        Me.grpOptions.Text = "Options"
        '
        'lnkAdvSetting
        '
        Me.lnkAdvSetting.EditValue = "Advanced Settings..."
        Me.lnkAdvSetting.Location = New System.Drawing.Point(208, 194)
        Me.lnkAdvSetting.Name = "lnkAdvSetting"
        Me.lnkAdvSetting.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.lnkAdvSetting.Properties.Appearance.Options.UseBackColor = True
        Me.lnkAdvSetting.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.lnkAdvSetting.Size = New System.Drawing.Size(108, 18)
        Me.lnkAdvSetting.TabIndex = 12
        '
        'lblpages
        '
        Me.lblpages.Location = New System.Drawing.Point(224, 170)
        Me.lblpages.Name = "lblpages"
        Me.lblpages.Size = New System.Drawing.Size(40, 18)
        Me.lblpages.TabIndex = 11
        Me.lblpages.Text = "pages."
        '
        'spnNoOfPages
        '
        Me.spnNoOfPages.EditValue = New Decimal(New Integer() {2, 0, 0, 0})
        Me.spnNoOfPages.Location = New System.Drawing.Point(176, 170)
        Me.spnNoOfPages.Name = "spnNoOfPages"
        Me.spnNoOfPages.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.spnNoOfPages.Size = New System.Drawing.Size(39, 20)
        Me.spnNoOfPages.TabIndex = 10
        '
        'chkMakeNewFile
        '
        Me.chkMakeNewFile.EditValue = True
        Me.chkMakeNewFile.Location = New System.Drawing.Point(40, 170)
        Me.chkMakeNewFile.Name = "chkMakeNewFile"
        Me.chkMakeNewFile.Properties.Caption = "Make a new file every "
        Me.chkMakeNewFile.Size = New System.Drawing.Size(128, 19)
        Me.chkMakeNewFile.TabIndex = 9
        '
        'chkMultiplePage
        '
        Me.chkMultiplePage.EditValue = True
        Me.chkMultiplePage.Location = New System.Drawing.Point(32, 147)
        Me.chkMultiplePage.Name = "chkMultiplePage"
        Me.chkMultiplePage.Properties.Caption = "Create multiple page file"
        Me.chkMultiplePage.Size = New System.Drawing.Size(144, 19)
        Me.chkMultiplePage.TabIndex = 8
        '
        'cmbFileFormat
        '
        Me.cmbFileFormat.EditValue = ""
        Me.cmbFileFormat.Location = New System.Drawing.Point(72, 118)
        Me.cmbFileFormat.Name = "cmbFileFormat"
        Me.cmbFileFormat.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbFileFormat.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbFileFormat.Size = New System.Drawing.Size(240, 20)
        Me.cmbFileFormat.TabIndex = 7
        '
        'cmbPaperSize
        '
        Me.cmbPaperSize.EditValue = ""
        Me.cmbPaperSize.Location = New System.Drawing.Point(72, 86)
        Me.cmbPaperSize.Name = "cmbPaperSize"
        Me.cmbPaperSize.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbPaperSize.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbPaperSize.Size = New System.Drawing.Size(240, 20)
        Me.cmbPaperSize.TabIndex = 5
        '
        'cmbQuality
        '
        Me.cmbQuality.EditValue = ""
        Me.cmbQuality.Location = New System.Drawing.Point(72, 56)
        Me.cmbQuality.Name = "cmbQuality"
        Me.cmbQuality.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbQuality.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbQuality.Size = New System.Drawing.Size(240, 20)
        Me.cmbQuality.TabIndex = 3
        '
        'cmbScanMode
        '
        Me.cmbScanMode.EditValue = ""
        Me.cmbScanMode.Location = New System.Drawing.Point(72, 24)
        Me.cmbScanMode.Name = "cmbScanMode"
        Me.cmbScanMode.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbScanMode.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbScanMode.Size = New System.Drawing.Size(240, 20)
        Me.cmbScanMode.TabIndex = 1
        '
        'lblPapersize
        '
        Me.lblPapersize.Location = New System.Drawing.Point(8, 86)
        Me.lblPapersize.Name = "lblPapersize"
        Me.lblPapersize.Size = New System.Drawing.Size(63, 16)
        Me.lblPapersize.TabIndex = 4
        Me.lblPapersize.Text = "Paper Size: "
        '
        'lblQuality
        '
        Me.lblQuality.Location = New System.Drawing.Point(8, 54)
        Me.lblQuality.Name = "lblQuality"
        Me.lblQuality.Size = New System.Drawing.Size(56, 16)
        Me.lblQuality.TabIndex = 2
        Me.lblQuality.Text = "Quality: "
        '
        'lblscanmode
        '
        Me.lblscanmode.Location = New System.Drawing.Point(8, 26)
        Me.lblscanmode.Name = "lblscanmode"
        Me.lblscanmode.Size = New System.Drawing.Size(64, 16)
        Me.lblscanmode.TabIndex = 0
        Me.lblscanmode.Text = "Scan Mode: "
        '
        'lblFileFormat
        '
        Me.lblFileFormat.Location = New System.Drawing.Point(8, 118)
        Me.lblFileFormat.Name = "lblFileFormat"
        Me.lblFileFormat.Size = New System.Drawing.Size(64, 16)
        Me.lblFileFormat.TabIndex = 6
        Me.lblFileFormat.Text = "File Format: "
        '
        'cmdScan
        '
        Me.cmdScan.Location = New System.Drawing.Point(88, 591)
        Me.cmdScan.Name = "cmdScan"
        Me.cmdScan.Size = New System.Drawing.Size(75, 25)
        Me.cmdScan.TabIndex = 27
        Me.cmdScan.Text = "&Scan"
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(169, 591)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(75, 25)
        Me.cmdSave.TabIndex = 28
        Me.cmdSave.Text = "Sa&ve"
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(250, 591)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(75, 25)
        Me.cmdClose.TabIndex = 29
        Me.cmdClose.Text = "&Close"
        '
        'BarManager1
        '
        Me.BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.barstatus})
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.BarbtnStatusbar, Me.barbtnpagecount})
        Me.BarManager1.MaxItemId = 2
        '
        'barstatus
        '
        Me.barstatus.BarName = "barstatus"
        Me.barstatus.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Bottom
        Me.barstatus.DockCol = 0
        Me.barstatus.DockRow = 0
        Me.barstatus.DockStyle = DevExpress.XtraBars.BarDockStyle.Bottom
        Me.barstatus.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarbtnStatusbar), New DevExpress.XtraBars.LinkPersistInfo(Me.barbtnpagecount)})
        Me.barstatus.OptionsBar.AllowQuickCustomization = False
        Me.barstatus.OptionsBar.DrawDragBorder = False
        Me.barstatus.OptionsBar.UseWholeRow = True
        Me.barstatus.Text = "barstatus"
        '
        'BarbtnStatusbar
        '
        Me.BarbtnStatusbar.Border = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.BarbtnStatusbar.Caption = "Ready..."
        Me.BarbtnStatusbar.Id = 0
        Me.BarbtnStatusbar.Name = "BarbtnStatusbar"
        Me.BarbtnStatusbar.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'barbtnpagecount
        '
        Me.barbtnpagecount.Border = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.barbtnpagecount.Id = 1
        Me.barbtnpagecount.Name = "barbtnpagecount"
        Me.barbtnpagecount.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'ImglstScan1
        '
        Me.ImglstScan1.ImageSize = New System.Drawing.Size(350, 46)
        Me.ImglstScan1.ImageStream = CType(resources.GetObject("ImglstScan1.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        '
        'Imglstscan2
        '
        Me.Imglstscan2.ImageSize = New System.Drawing.Size(350, 70)
        Me.Imglstscan2.ImageStream = CType(resources.GetObject("Imglstscan2.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        '
        'frmScanner
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(732, 641)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdScan)
        Me.Controls.Add(Me.grpOptions)
        Me.Controls.Add(Me.grpScanner)
        Me.Controls.Add(Me.grpProfile)
        Me.Controls.Add(Me.pnlfileinfo)
        Me.Controls.Add(Me.pnlpicbox)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "frmScanner"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmScanner"
        CType(Me.pnlpicbox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlpicbox.ResumeLayout(False)
        CType(Me.pbxImagePreview.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlfileinfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlfileinfo.ResumeLayout(False)
        CType(Me.cmdFlName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdsaveto.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtdesc.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFlname.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkNewFile.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkApndToFile.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpProfile, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpProfile.ResumeLayout(False)
        CType(Me.cmbtemp.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gdprofile, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvprofile, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbProfile.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpScanner, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpScanner.ResumeLayout(False)
        CType(Me.lnkChngScanner.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkscanUI.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpOptions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpOptions.ResumeLayout(False)
        CType(Me.lnkAdvSetting.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spnNoOfPages.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkMakeNewFile.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkMultiplePage.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbFileFormat.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbPaperSize.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbQuality.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbScanMode.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImglstScan1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Imglstscan2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
