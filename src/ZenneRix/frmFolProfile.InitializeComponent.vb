Imports FirebirdSql.Data.Firebird
Imports System.IO
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraTab
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Columns

Partial Public Class frmFolProfile
    Inherits DevExpress.XtraEditors.XtraForm
#Region "Designer Generated Code"


    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFolProfile))
        Me.tabctrlPref = New DevExpress.XtraTab.XtraTabControl
        Me.tabpageProfile = New DevExpress.XtraTab.XtraTabPage
        Me.grpFlProfile = New DevExpress.XtraEditors.GroupControl
        Me.cmbtemp3 = New DevExpress.XtraEditors.ComboBoxEdit
        Me.gdProfile = New DevExpress.XtraGrid.GridControl
        Me.GridViewProp = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.txtDesc = New DevExpress.XtraEditors.TextEdit
        Me.lblDesc = New System.Windows.Forms.Label
        Me.cmbProfile = New DevExpress.XtraEditors.ComboBoxEdit
        Me.lblProfile = New System.Windows.Forms.Label
        Me.grpFdprofile = New DevExpress.XtraEditors.GroupControl
        Me.dgridProfile = New DevExpress.XtraGrid.GridControl
        Me.dgridviewprof = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.lblFolProf = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkApfol = New DevExpress.XtraEditors.CheckEdit
        Me.lbldescr = New System.Windows.Forms.Label
        Me.txtDescr1 = New DevExpress.XtraEditors.TextEdit
        Me.pictFol = New System.Windows.Forms.PictureBox
        Me.tabpageGen = New DevExpress.XtraTab.XtraTabPage
        Me.txtVer = New DevExpress.XtraEditors.TextEdit
        Me.lblVersion = New System.Windows.Forms.Label
        Me.lblName = New System.Windows.Forms.Label
        Me.lblDescription = New System.Windows.Forms.Label
        Me.txtDescr = New DevExpress.XtraEditors.TextEdit
        Me.lblIcon = New System.Windows.Forms.Label
        Me.cmbIcon = New DevExpress.XtraEditors.ImageComboBoxEdit
        Me.lblline3 = New System.Windows.Forms.Label
        Me.lblline2 = New System.Windows.Forms.Label
        Me.lblLoc = New System.Windows.Forms.Label
        Me.lblLocation = New System.Windows.Forms.Label
        Me.lblFileFol = New System.Windows.Forms.Label
        Me.lblbyte = New System.Windows.Forms.Label
        Me.lblCrt = New System.Windows.Forms.Label
        Me.lblFile = New System.Windows.Forms.Label
        Me.lblContain = New System.Windows.Forms.Label
        Me.lblCreate = New System.Windows.Forms.Label
        Me.lblSize = New System.Windows.Forms.Label
        Me.lblType = New System.Windows.Forms.Label
        Me.lblline1 = New System.Windows.Forms.Label
        Me.pictFolfil = New System.Windows.Forms.PictureBox
        Me.txtName = New DevExpress.XtraEditors.TextEdit
        Me.lbl = New System.Windows.Forms.Label
        Me.tabpageAudit = New DevExpress.XtraTab.XtraTabPage
        Me.chkSubsettings = New DevExpress.XtraEditors.CheckEdit
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl
        Me.Label2 = New System.Windows.Forms.Label
        Me.ChkAudit = New DevExpress.XtraEditors.CheckEdit
        Me.chkVersion = New DevExpress.XtraEditors.CheckEdit
        Me.chkScanned = New DevExpress.XtraEditors.CheckEdit
        Me.chkView = New DevExpress.XtraEditors.CheckEdit
        Me.chkRestore = New DevExpress.XtraEditors.CheckEdit
        Me.chkRename = New DevExpress.XtraEditors.CheckEdit
        Me.chkPerDeleted = New DevExpress.XtraEditors.CheckEdit
        Me.chkProfile = New DevExpress.XtraEditors.CheckEdit
        Me.chkMoved2Trash = New DevExpress.XtraEditors.CheckEdit
        Me.chkCheckedout = New DevExpress.XtraEditors.CheckEdit
        Me.chkMove = New DevExpress.XtraEditors.CheckEdit
        Me.chkCopy = New DevExpress.XtraEditors.CheckEdit
        Me.chkCheckedin = New DevExpress.XtraEditors.CheckEdit
        Me.chkAdd = New DevExpress.XtraEditors.CheckEdit
        Me.chkAll = New DevExpress.XtraEditors.CheckEdit
        Me.imgUser = New System.Windows.Forms.ImageList(Me.components)
        Me.btnOk = New DevExpress.XtraEditors.SimpleButton
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton
        Me.tabGroup = New DevExpress.XtraTab.XtraTabPage
        Me.tabUser = New DevExpress.XtraTab.XtraTabPage
        Me.btnApply = New DevExpress.XtraEditors.SimpleButton
        Me.imglist = New System.Windows.Forms.ImageList(Me.components)
        Me.imglist2 = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.tabctrlPref, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabctrlPref.SuspendLayout()
        Me.tabpageProfile.SuspendLayout()
        CType(Me.grpFlProfile, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpFlProfile.SuspendLayout()
        CType(Me.cmbtemp3.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gdProfile, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridViewProp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDesc.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbProfile.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpFdprofile, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpFdprofile.SuspendLayout()
        CType(Me.dgridProfile, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgridviewprof, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkApfol.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDescr1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pictFol, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabpageGen.SuspendLayout()
        CType(Me.txtVer.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDescr.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbIcon.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pictFolfil, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabpageAudit.SuspendLayout()
        CType(Me.chkSubsettings.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.ChkAudit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkVersion.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkScanned.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkView.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkRestore.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkRename.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkPerDeleted.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkProfile.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkMoved2Trash.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkCheckedout.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkMove.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkCopy.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkCheckedin.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkAdd.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkAll.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tabctrlPref
        '
        Me.tabctrlPref.Location = New System.Drawing.Point(5, 8)
        Me.tabctrlPref.Name = "tabctrlPref"
        Me.tabctrlPref.SelectedTabPage = Me.tabpageProfile
        Me.tabctrlPref.Size = New System.Drawing.Size(371, 322)
        Me.tabctrlPref.TabIndex = 1
        Me.tabctrlPref.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.tabpageGen, Me.tabpageProfile, Me.tabpageAudit})
        '
        'tabpageProfile
        '
        Me.tabpageProfile.Controls.Add(Me.grpFlProfile)
        Me.tabpageProfile.Controls.Add(Me.grpFdprofile)
        Me.tabpageProfile.Name = "tabpageProfile"
        Me.tabpageProfile.Size = New System.Drawing.Size(362, 292)
        Me.tabpageProfile.Text = "&Profile"
        '
        'grpFlProfile
        '
        Me.grpFlProfile.Controls.Add(Me.cmbtemp3)
        Me.grpFlProfile.Controls.Add(Me.gdProfile)
        Me.grpFlProfile.Controls.Add(Me.txtDesc)
        Me.grpFlProfile.Controls.Add(Me.lblDesc)
        Me.grpFlProfile.Controls.Add(Me.cmbProfile)
        Me.grpFlProfile.Controls.Add(Me.lblProfile)
        Me.grpFlProfile.Location = New System.Drawing.Point(4, 6)
        Me.grpFlProfile.Name = "grpFlProfile"
        Me.grpFlProfile.ShowCaption = False
        Me.grpFlProfile.Size = New System.Drawing.Size(356, 285)
        Me.grpFlProfile.TabIndex = 26
        '
        'cmbtemp3
        '
        Me.cmbtemp3.Location = New System.Drawing.Point(246, 8)
        Me.cmbtemp3.Name = "cmbtemp3"
        Me.cmbtemp3.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbtemp3.Properties.ImmediatePopup = True
        Me.cmbtemp3.Size = New System.Drawing.Size(100, 20)
        Me.cmbtemp3.TabIndex = 6
        Me.cmbtemp3.TabStop = False
        Me.cmbtemp3.Visible = False
        '
        'gdProfile
        '
        Me.gdProfile.EmbeddedNavigator.Name = ""
        Me.gdProfile.Location = New System.Drawing.Point(10, 41)
        Me.gdProfile.MainView = Me.GridViewProp
        Me.gdProfile.Name = "gdProfile"
        Me.gdProfile.Size = New System.Drawing.Size(336, 237)
        Me.gdProfile.TabIndex = 7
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
        Me.GridViewProp.OptionsNavigation.EnterMoveNextColumn = True
        Me.GridViewProp.OptionsSelection.EnableAppearanceFocusedRow = False
        Me.GridViewProp.OptionsView.ShowFilterPanel = False
        Me.GridViewProp.OptionsView.ShowGroupPanel = False
        Me.GridViewProp.OptionsView.ShowIndicator = False
        '
        'txtDesc
        '
        Me.txtDesc.EditValue = ""
        Me.txtDesc.Location = New System.Drawing.Point(24, 232)
        Me.txtDesc.Name = "txtDesc"
        Me.txtDesc.Size = New System.Drawing.Size(312, 20)
        Me.txtDesc.TabIndex = 4
        Me.txtDesc.Visible = False
        '
        'lblDesc
        '
        Me.lblDesc.Location = New System.Drawing.Point(8, 245)
        Me.lblDesc.Name = "lblDesc"
        Me.lblDesc.Size = New System.Drawing.Size(80, 16)
        Me.lblDesc.TabIndex = 3
        Me.lblDesc.Text = "Description:"
        Me.lblDesc.Visible = False
        '
        'cmbProfile
        '
        Me.cmbProfile.EditValue = ""
        Me.cmbProfile.Location = New System.Drawing.Point(49, 13)
        Me.cmbProfile.Name = "cmbProfile"
        Me.cmbProfile.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbProfile.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        Me.cmbProfile.Size = New System.Drawing.Size(184, 20)
        Me.cmbProfile.TabIndex = 1
        '
        'lblProfile
        '
        Me.lblProfile.Location = New System.Drawing.Point(12, 16)
        Me.lblProfile.Name = "lblProfile"
        Me.lblProfile.Size = New System.Drawing.Size(45, 16)
        Me.lblProfile.TabIndex = 0
        Me.lblProfile.Text = "Profile:"
        '
        'grpFdprofile
        '
        Me.grpFdprofile.Controls.Add(Me.dgridProfile)
        Me.grpFdprofile.Controls.Add(Me.lblFolProf)
        Me.grpFdprofile.Controls.Add(Me.Label1)
        Me.grpFdprofile.Controls.Add(Me.chkApfol)
        Me.grpFdprofile.Controls.Add(Me.lbldescr)
        Me.grpFdprofile.Controls.Add(Me.txtDescr1)
        Me.grpFdprofile.Controls.Add(Me.pictFol)
        Me.grpFdprofile.Location = New System.Drawing.Point(4, 6)
        Me.grpFdprofile.Name = "grpFdprofile"
        Me.grpFdprofile.ShowCaption = False
        Me.grpFdprofile.Size = New System.Drawing.Size(356, 285)
        Me.grpFdprofile.TabIndex = 0
        '
        'dgridProfile
        '
        Me.dgridProfile.EmbeddedNavigator.Name = ""
        Me.dgridProfile.Location = New System.Drawing.Point(9, 57)
        Me.dgridProfile.MainView = Me.dgridviewprof
        Me.dgridProfile.Name = "dgridProfile"
        Me.dgridProfile.Size = New System.Drawing.Size(338, 223)
        Me.dgridProfile.TabIndex = 25
        Me.dgridProfile.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.dgridviewprof})
        '
        'dgridviewprof
        '
        Me.dgridviewprof.GridControl = Me.dgridProfile
        Me.dgridviewprof.Name = "dgridviewprof"
        Me.dgridviewprof.OptionsCustomization.AllowColumnMoving = False
        Me.dgridviewprof.OptionsCustomization.AllowFilter = False
        Me.dgridviewprof.OptionsCustomization.AllowSort = False
        Me.dgridviewprof.OptionsMenu.EnableColumnMenu = False
        Me.dgridviewprof.OptionsMenu.EnableFooterMenu = False
        Me.dgridviewprof.OptionsMenu.EnableGroupPanelMenu = False
        Me.dgridviewprof.OptionsNavigation.UseTabKey = False
        Me.dgridviewprof.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.dgridviewprof.OptionsSelection.MultiSelect = True
        Me.dgridviewprof.OptionsView.ShowFilterPanel = False
        Me.dgridviewprof.OptionsView.ShowGroupPanel = False
        Me.dgridviewprof.OptionsView.ShowIndicator = False
        '
        'lblFolProf
        '
        Me.lblFolProf.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.lblFolProf.Location = New System.Drawing.Point(16, 16)
        Me.lblFolProf.Name = "lblFolProf"
        Me.lblFolProf.Size = New System.Drawing.Size(128, 17)
        Me.lblFolProf.TabIndex = 23
        Me.lblFolProf.Text = "Folder Profile"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(8, 46)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(339, 3)
        Me.Label1.TabIndex = 22
        '
        'chkApfol
        '
        Me.chkApfol.Location = New System.Drawing.Point(8, 311)
        Me.chkApfol.Name = "chkApfol"
        Me.chkApfol.Properties.Caption = "Apply settings to subfolders and files"
        Me.chkApfol.Size = New System.Drawing.Size(210, 19)
        Me.chkApfol.TabIndex = 40
        '
        'lbldescr
        '
        Me.lbldescr.Location = New System.Drawing.Point(8, 271)
        Me.lbldescr.Name = "lbldescr"
        Me.lbldescr.Size = New System.Drawing.Size(80, 16)
        Me.lbldescr.TabIndex = 41
        Me.lbldescr.Text = "Description:"
        Me.lbldescr.Visible = False
        '
        'txtDescr1
        '
        Me.txtDescr1.EditValue = ""
        Me.txtDescr1.Location = New System.Drawing.Point(8, 287)
        Me.txtDescr1.Name = "txtDescr1"
        Me.txtDescr1.Size = New System.Drawing.Size(422, 20)
        Me.txtDescr1.TabIndex = 42
        Me.txtDescr1.Visible = False
        '
        'pictFol
        '
        Me.pictFol.Image = CType(resources.GetObject("pictFol.Image"), System.Drawing.Image)
        Me.pictFol.Location = New System.Drawing.Point(16, 8)
        Me.pictFol.Name = "pictFol"
        Me.pictFol.Size = New System.Drawing.Size(32, 32)
        Me.pictFol.TabIndex = 24
        Me.pictFol.TabStop = False
        Me.pictFol.Visible = False
        '
        'tabpageGen
        '
        Me.tabpageGen.Controls.Add(Me.txtVer)
        Me.tabpageGen.Controls.Add(Me.lblVersion)
        Me.tabpageGen.Controls.Add(Me.lblName)
        Me.tabpageGen.Controls.Add(Me.lblDescription)
        Me.tabpageGen.Controls.Add(Me.txtDescr)
        Me.tabpageGen.Controls.Add(Me.lblIcon)
        Me.tabpageGen.Controls.Add(Me.cmbIcon)
        Me.tabpageGen.Controls.Add(Me.lblline3)
        Me.tabpageGen.Controls.Add(Me.lblline2)
        Me.tabpageGen.Controls.Add(Me.lblLoc)
        Me.tabpageGen.Controls.Add(Me.lblLocation)
        Me.tabpageGen.Controls.Add(Me.lblFileFol)
        Me.tabpageGen.Controls.Add(Me.lblbyte)
        Me.tabpageGen.Controls.Add(Me.lblCrt)
        Me.tabpageGen.Controls.Add(Me.lblFile)
        Me.tabpageGen.Controls.Add(Me.lblContain)
        Me.tabpageGen.Controls.Add(Me.lblCreate)
        Me.tabpageGen.Controls.Add(Me.lblSize)
        Me.tabpageGen.Controls.Add(Me.lblType)
        Me.tabpageGen.Controls.Add(Me.lblline1)
        Me.tabpageGen.Controls.Add(Me.pictFolfil)
        Me.tabpageGen.Controls.Add(Me.txtName)
        Me.tabpageGen.Controls.Add(Me.lbl)
        Me.tabpageGen.Name = "tabpageGen"
        Me.tabpageGen.Size = New System.Drawing.Size(362, 292)
        Me.tabpageGen.Text = "&General"
        '
        'txtVer
        '
        Me.txtVer.EditValue = ""
        Me.txtVer.Location = New System.Drawing.Point(104, 250)
        Me.txtVer.Name = "txtVer"
        Me.txtVer.Properties.MaxLength = 250
        Me.txtVer.Size = New System.Drawing.Size(248, 20)
        Me.txtVer.TabIndex = 72
        Me.txtVer.Visible = False
        '
        'lblVersion
        '
        Me.lblVersion.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.lblVersion.Location = New System.Drawing.Point(16, 250)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(96, 24)
        Me.lblVersion.TabIndex = 71
        Me.lblVersion.Text = "Version Notes:"
        Me.lblVersion.Visible = False
        '
        'lblName
        '
        Me.lblName.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.lblName.Location = New System.Drawing.Point(51, 18)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(45, 17)
        Me.lblName.TabIndex = 70
        Me.lblName.Text = "Name:"
        '
        'lblDescription
        '
        Me.lblDescription.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.lblDescription.Location = New System.Drawing.Point(18, 47)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(78, 17)
        Me.lblDescription.TabIndex = 69
        Me.lblDescription.Text = "Description:"
        '
        'txtDescr
        '
        Me.txtDescr.EditValue = ""
        Me.txtDescr.Location = New System.Drawing.Point(96, 45)
        Me.txtDescr.Name = "txtDescr"
        Me.txtDescr.Properties.MaxLength = 400
        Me.txtDescr.Size = New System.Drawing.Size(248, 20)
        Me.txtDescr.TabIndex = 68
        '
        'lblIcon
        '
        Me.lblIcon.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.lblIcon.Location = New System.Drawing.Point(17, 224)
        Me.lblIcon.Name = "lblIcon"
        Me.lblIcon.Size = New System.Drawing.Size(86, 17)
        Me.lblIcon.TabIndex = 66
        Me.lblIcon.Text = "Change Icon:"
        Me.lblIcon.Visible = False
        '
        'cmbIcon
        '
        Me.cmbIcon.EditValue = "ImageComboBoxEdit1"
        Me.cmbIcon.Location = New System.Drawing.Point(104, 224)
        Me.cmbIcon.Name = "cmbIcon"
        Me.cmbIcon.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbIcon.Size = New System.Drawing.Size(49, 20)
        Me.cmbIcon.TabIndex = 65
        Me.cmbIcon.Visible = False
        '
        'lblline3
        '
        Me.lblline3.BackColor = System.Drawing.Color.White
        Me.lblline3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblline3.Location = New System.Drawing.Point(8, 216)
        Me.lblline3.Name = "lblline3"
        Me.lblline3.Size = New System.Drawing.Size(352, 3)
        Me.lblline3.TabIndex = 39
        '
        'lblline2
        '
        Me.lblline2.BackColor = System.Drawing.Color.White
        Me.lblline2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblline2.Location = New System.Drawing.Point(8, 180)
        Me.lblline2.Name = "lblline2"
        Me.lblline2.Size = New System.Drawing.Size(352, 3)
        Me.lblline2.TabIndex = 38
        '
        'lblLoc
        '
        Me.lblLoc.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.lblLoc.Location = New System.Drawing.Point(100, 105)
        Me.lblLoc.Name = "lblLoc"
        Me.lblLoc.Size = New System.Drawing.Size(248, 17)
        Me.lblLoc.TabIndex = 36
        '
        'lblLocation
        '
        Me.lblLocation.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.lblLocation.Location = New System.Drawing.Point(18, 105)
        Me.lblLocation.Name = "lblLocation"
        Me.lblLocation.Size = New System.Drawing.Size(62, 17)
        Me.lblLocation.TabIndex = 35
        Me.lblLocation.Text = "Location:"
        '
        'lblFileFol
        '
        Me.lblFileFol.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.lblFileFol.Location = New System.Drawing.Point(100, 130)
        Me.lblFileFol.Name = "lblFileFol"
        Me.lblFileFol.Size = New System.Drawing.Size(248, 17)
        Me.lblFileFol.TabIndex = 31
        '
        'lblbyte
        '
        Me.lblbyte.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.lblbyte.Location = New System.Drawing.Point(100, 160)
        Me.lblbyte.Name = "lblbyte"
        Me.lblbyte.Size = New System.Drawing.Size(248, 17)
        Me.lblbyte.TabIndex = 30
        '
        'lblCrt
        '
        Me.lblCrt.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.lblCrt.Location = New System.Drawing.Point(104, 189)
        Me.lblCrt.Name = "lblCrt"
        Me.lblCrt.Size = New System.Drawing.Size(248, 17)
        Me.lblCrt.TabIndex = 29
        '
        'lblFile
        '
        Me.lblFile.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.lblFile.Location = New System.Drawing.Point(100, 80)
        Me.lblFile.Name = "lblFile"
        Me.lblFile.Size = New System.Drawing.Size(248, 17)
        Me.lblFile.TabIndex = 28
        Me.lblFile.Text = "File Folder "
        '
        'lblContain
        '
        Me.lblContain.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.lblContain.Location = New System.Drawing.Point(18, 130)
        Me.lblContain.Name = "lblContain"
        Me.lblContain.Size = New System.Drawing.Size(69, 17)
        Me.lblContain.TabIndex = 27
        Me.lblContain.Text = "Contains:"
        '
        'lblCreate
        '
        Me.lblCreate.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.lblCreate.Location = New System.Drawing.Point(18, 189)
        Me.lblCreate.Name = "lblCreate"
        Me.lblCreate.Size = New System.Drawing.Size(70, 17)
        Me.lblCreate.TabIndex = 26
        Me.lblCreate.Text = "Created:"
        '
        'lblSize
        '
        Me.lblSize.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.lblSize.Location = New System.Drawing.Point(18, 155)
        Me.lblSize.Name = "lblSize"
        Me.lblSize.Size = New System.Drawing.Size(53, 17)
        Me.lblSize.TabIndex = 25
        Me.lblSize.Text = "Size:"
        '
        'lblType
        '
        Me.lblType.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.lblType.Location = New System.Drawing.Point(18, 80)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(70, 17)
        Me.lblType.TabIndex = 24
        Me.lblType.Text = "Type:"
        '
        'lblline1
        '
        Me.lblline1.BackColor = System.Drawing.Color.White
        Me.lblline1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblline1.Location = New System.Drawing.Point(8, 72)
        Me.lblline1.Name = "lblline1"
        Me.lblline1.Size = New System.Drawing.Size(352, 3)
        Me.lblline1.TabIndex = 23
        '
        'pictFolfil
        '
        Me.pictFolfil.BackColor = System.Drawing.Color.Transparent
        Me.pictFolfil.Image = CType(resources.GetObject("pictFolfil.Image"), System.Drawing.Image)
        Me.pictFolfil.Location = New System.Drawing.Point(9, 12)
        Me.pictFolfil.Name = "pictFolfil"
        Me.pictFolfil.Size = New System.Drawing.Size(34, 32)
        Me.pictFolfil.TabIndex = 22
        Me.pictFolfil.TabStop = False
        '
        'txtName
        '
        Me.txtName.EditValue = ""
        Me.txtName.Location = New System.Drawing.Point(96, 16)
        Me.txtName.Name = "txtName"
        Me.txtName.Properties.MaxLength = 150
        Me.txtName.Size = New System.Drawing.Size(248, 20)
        Me.txtName.TabIndex = 67
        '
        'lbl
        '
        Me.lbl.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.lbl.Location = New System.Drawing.Point(112, 16)
        Me.lbl.Name = "lbl"
        Me.lbl.Size = New System.Drawing.Size(218, 17)
        Me.lbl.TabIndex = 21
        Me.lbl.Text = "Folder"
        Me.lbl.Visible = False
        '
        'tabpageAudit
        '
        Me.tabpageAudit.Controls.Add(Me.chkSubsettings)
        Me.tabpageAudit.Controls.Add(Me.PanelControl1)
        Me.tabpageAudit.Name = "tabpageAudit"
        Me.tabpageAudit.Size = New System.Drawing.Size(362, 292)
        Me.tabpageAudit.Text = "A&udit Settings"
        '
        'chkSubsettings
        '
        Me.chkSubsettings.Location = New System.Drawing.Point(8, 272)
        Me.chkSubsettings.Name = "chkSubsettings"
        Me.chkSubsettings.Properties.Caption = "Apply settings to subfolders and files"
        Me.chkSubsettings.Size = New System.Drawing.Size(210, 19)
        Me.chkSubsettings.TabIndex = 1
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.Label2)
        Me.PanelControl1.Controls.Add(Me.ChkAudit)
        Me.PanelControl1.Controls.Add(Me.chkVersion)
        Me.PanelControl1.Controls.Add(Me.chkScanned)
        Me.PanelControl1.Controls.Add(Me.chkView)
        Me.PanelControl1.Controls.Add(Me.chkRestore)
        Me.PanelControl1.Controls.Add(Me.chkRename)
        Me.PanelControl1.Controls.Add(Me.chkPerDeleted)
        Me.PanelControl1.Controls.Add(Me.chkProfile)
        Me.PanelControl1.Controls.Add(Me.chkMoved2Trash)
        Me.PanelControl1.Controls.Add(Me.chkCheckedout)
        Me.PanelControl1.Controls.Add(Me.chkMove)
        Me.PanelControl1.Controls.Add(Me.chkCopy)
        Me.PanelControl1.Controls.Add(Me.chkCheckedin)
        Me.PanelControl1.Controls.Add(Me.chkAdd)
        Me.PanelControl1.Controls.Add(Me.chkAll)
        Me.PanelControl1.Location = New System.Drawing.Point(4, 6)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(356, 258)
        Me.PanelControl1.TabIndex = 0
        Me.PanelControl1.Text = "PanelControl1"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(18, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(288, 32)
        Me.Label2.TabIndex = 73
        Me.Label2.Text = "Please select from following, the events you would like to log for this file/fol" & _
            "der."
        '
        'ChkAudit
        '
        Me.ChkAudit.Location = New System.Drawing.Point(48, 147)
        Me.ChkAudit.Name = "ChkAudit"
        Me.ChkAudit.Properties.Caption = "Audit Settings Change"
        Me.ChkAudit.Size = New System.Drawing.Size(136, 19)
        Me.ChkAudit.TabIndex = 4
        '
        'chkVersion
        '
        Me.chkVersion.Location = New System.Drawing.Point(48, 123)
        Me.chkVersion.Name = "chkVersion"
        Me.chkVersion.Properties.Caption = "Version Change"
        Me.chkVersion.Size = New System.Drawing.Size(104, 19)
        Me.chkVersion.TabIndex = 3
        '
        'chkScanned
        '
        Me.chkScanned.Location = New System.Drawing.Point(312, 320)
        Me.chkScanned.Name = "chkScanned"
        Me.chkScanned.Properties.Caption = "Scanned"
        Me.chkScanned.Size = New System.Drawing.Size(88, 19)
        Me.chkScanned.TabIndex = 70
        Me.chkScanned.Visible = False
        '
        'chkView
        '
        Me.chkView.Location = New System.Drawing.Point(48, 219)
        Me.chkView.Name = "chkView"
        Me.chkView.Properties.Caption = "View"
        Me.chkView.Size = New System.Drawing.Size(88, 19)
        Me.chkView.TabIndex = 7
        '
        'chkRestore
        '
        Me.chkRestore.Location = New System.Drawing.Point(189, 195)
        Me.chkRestore.Name = "chkRestore"
        Me.chkRestore.Properties.Caption = "Restore from Recycle Bin"
        Me.chkRestore.Size = New System.Drawing.Size(152, 19)
        Me.chkRestore.TabIndex = 13
        '
        'chkRename
        '
        Me.chkRename.Location = New System.Drawing.Point(189, 72)
        Me.chkRename.Name = "chkRename"
        Me.chkRename.Properties.Caption = "Rename"
        Me.chkRename.Size = New System.Drawing.Size(75, 19)
        Me.chkRename.TabIndex = 8
        '
        'chkPerDeleted
        '
        Me.chkPerDeleted.Location = New System.Drawing.Point(189, 171)
        Me.chkPerDeleted.Name = "chkPerDeleted"
        Me.chkPerDeleted.Properties.Caption = "Delete from Recycle Bin"
        Me.chkPerDeleted.Size = New System.Drawing.Size(152, 19)
        Me.chkPerDeleted.TabIndex = 12
        '
        'chkProfile
        '
        Me.chkProfile.Location = New System.Drawing.Point(48, 97)
        Me.chkProfile.Name = "chkProfile"
        Me.chkProfile.Properties.Caption = "Profile Change"
        Me.chkProfile.Size = New System.Drawing.Size(104, 19)
        Me.chkProfile.TabIndex = 2
        '
        'chkMoved2Trash
        '
        Me.chkMoved2Trash.Location = New System.Drawing.Point(189, 147)
        Me.chkMoved2Trash.Name = "chkMoved2Trash"
        Me.chkMoved2Trash.Properties.Caption = "Move to Recycle Bin"
        Me.chkMoved2Trash.Size = New System.Drawing.Size(136, 19)
        Me.chkMoved2Trash.TabIndex = 11
        '
        'chkCheckedout
        '
        Me.chkCheckedout.Location = New System.Drawing.Point(48, 195)
        Me.chkCheckedout.Name = "chkCheckedout"
        Me.chkCheckedout.Properties.Caption = "Check Out"
        Me.chkCheckedout.Size = New System.Drawing.Size(128, 19)
        Me.chkCheckedout.TabIndex = 6
        '
        'chkMove
        '
        Me.chkMove.Location = New System.Drawing.Point(189, 123)
        Me.chkMove.Name = "chkMove"
        Me.chkMove.Properties.Caption = "Move"
        Me.chkMove.Size = New System.Drawing.Size(104, 19)
        Me.chkMove.TabIndex = 10
        '
        'chkCopy
        '
        Me.chkCopy.Location = New System.Drawing.Point(189, 97)
        Me.chkCopy.Name = "chkCopy"
        Me.chkCopy.Properties.Caption = "Copy"
        Me.chkCopy.Size = New System.Drawing.Size(128, 19)
        Me.chkCopy.TabIndex = 9
        '
        'chkCheckedin
        '
        Me.chkCheckedin.Location = New System.Drawing.Point(48, 171)
        Me.chkCheckedin.Name = "chkCheckedin"
        Me.chkCheckedin.Properties.Caption = "Check In"
        Me.chkCheckedin.Size = New System.Drawing.Size(128, 19)
        Me.chkCheckedin.TabIndex = 5
        '
        'chkAdd
        '
        Me.chkAdd.Location = New System.Drawing.Point(48, 72)
        Me.chkAdd.Name = "chkAdd"
        Me.chkAdd.Properties.Caption = "Import/Scan"
        Me.chkAdd.Size = New System.Drawing.Size(128, 19)
        Me.chkAdd.TabIndex = 1
        '
        'chkAll
        '
        Me.chkAll.Location = New System.Drawing.Point(16, 47)
        Me.chkAll.Name = "chkAll"
        Me.chkAll.Properties.Caption = "Select all events"
        Me.chkAll.Size = New System.Drawing.Size(128, 19)
        Me.chkAll.TabIndex = 0
        '
        'imgUser
        '
        Me.imgUser.ImageStream = CType(resources.GetObject("imgUser.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgUser.TransparentColor = System.Drawing.Color.Transparent
        Me.imgUser.Images.SetKeyName(0, "")
        Me.imgUser.Images.SetKeyName(1, "")
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(136, 336)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 25)
        Me.btnOk.TabIndex = 2
        Me.btnOk.Text = "&OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(216, 336)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "&Cancel"
        '
        'tabGroup
        '
        Me.tabGroup.Name = "tabGroup"
        Me.tabGroup.Size = New System.Drawing.Size(246, 115)
        Me.tabGroup.Text = "&Group"
        '
        'tabUser
        '
        Me.tabUser.Name = "tabUser"
        Me.tabUser.Size = New System.Drawing.Size(246, 115)
        Me.tabUser.Text = "&User"
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(296, 336)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(75, 25)
        Me.btnApply.TabIndex = 37
        Me.btnApply.Text = "&Apply"
        '
        'imglist
        '
        Me.imglist.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.imglist.ImageSize = New System.Drawing.Size(16, 16)
        Me.imglist.TransparentColor = System.Drawing.Color.Transparent
        '
        'imglist2
        '
        Me.imglist2.ImageStream = CType(resources.GetObject("imglist2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imglist2.TransparentColor = System.Drawing.Color.Transparent
        Me.imglist2.Images.SetKeyName(0, "")
        '
        'frmFolProfile
        '
        Me.AcceptButton = Me.btnOk
        Me.Appearance.ForeColor = System.Drawing.Color.Black
        Me.Appearance.Options.UseForeColor = True
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(378, 367)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.tabctrlPref)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFolProfile"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Properties"
        CType(Me.tabctrlPref, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabctrlPref.ResumeLayout(False)
        Me.tabpageProfile.ResumeLayout(False)
        CType(Me.grpFlProfile, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpFlProfile.ResumeLayout(False)
        CType(Me.cmbtemp3.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gdProfile, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridViewProp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDesc.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbProfile.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpFdprofile, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpFdprofile.ResumeLayout(False)
        CType(Me.dgridProfile, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgridviewprof, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkApfol.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDescr1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pictFol, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabpageGen.ResumeLayout(False)
        CType(Me.txtVer.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDescr.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbIcon.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pictFolfil, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabpageAudit.ResumeLayout(False)
        CType(Me.chkSubsettings.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.ChkAudit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkVersion.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkScanned.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkView.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkRestore.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkRename.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkPerDeleted.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkProfile.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkMoved2Trash.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkCheckedout.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkMove.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkCopy.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkCheckedin.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkAdd.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkAll.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
