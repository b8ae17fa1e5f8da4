<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCanbinet_Folder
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

    Friend WithEvents tabbctrlNew As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents tabpageGen As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents tabpagProf As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents tabpageAud As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents dgridProfile As DevExpress.XtraGrid.GridControl
    Friend WithEvents dgridviewprof As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents lblFolProf As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents deffield As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents chkreqfield As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents imglist As System.Windows.Forms.ImageList
    Friend WithEvents PanelControl2 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents ChkAudit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkVersion As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkScanned As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkSubsettings As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkView As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkRestore As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkRename As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkPerDeleted As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkProfile As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkMoved2Trash As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkCheckedout As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkMove As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkCopy As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkCheckedin As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkAdd As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkAll As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents chkSetVersion As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkSetAudit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents imgUser As System.Windows.Forms.ImageList
    Friend WithEvents grp As DevExpress.XtraEditors.GroupControl
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbIcon As DevExpress.XtraEditors.ImageComboBoxEdit
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents txtName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtDesc As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btnSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnAdvance As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LargeIcon As System.Windows.Forms.ImageList
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmCanbinet_Folder))
        Me.tabbctrlNew = New DevExpress.XtraTab.XtraTabControl
        Me.tabpagProf = New DevExpress.XtraTab.XtraTabPage
        Me.dgridProfile = New DevExpress.XtraGrid.GridControl
        Me.dgridviewprof = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.lblFolProf = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.tabpageGen = New DevExpress.XtraTab.XtraTabPage
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl
        Me.chkSetVersion = New DevExpress.XtraEditors.CheckEdit
        Me.chkSetAudit = New DevExpress.XtraEditors.CheckEdit
        Me.tabpageAud = New DevExpress.XtraTab.XtraTabPage
        Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl
        Me.Label3 = New System.Windows.Forms.Label
        Me.ChkAudit = New DevExpress.XtraEditors.CheckEdit
        Me.chkVersion = New DevExpress.XtraEditors.CheckEdit
        Me.chkScanned = New DevExpress.XtraEditors.CheckEdit
        Me.chkSubsettings = New DevExpress.XtraEditors.CheckEdit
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
        Me.imglist = New System.Windows.Forms.ImageList(Me.components)
        Me.grp = New DevExpress.XtraEditors.GroupControl
        Me.btnAdvance = New DevExpress.XtraEditors.SimpleButton
        Me.btnSave = New DevExpress.XtraEditors.SimpleButton
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmbIcon = New DevExpress.XtraEditors.ImageComboBoxEdit
        Me.lblName = New System.Windows.Forms.Label
        Me.lblDescription = New System.Windows.Forms.Label
        Me.txtName = New DevExpress.XtraEditors.TextEdit
        Me.txtDesc = New DevExpress.XtraEditors.TextEdit
        Me.LargeIcon = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.tabbctrlNew, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabbctrlNew.SuspendLayout()
        Me.tabpagProf.SuspendLayout()
        CType(Me.dgridProfile, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgridviewprof, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabpageGen.SuspendLayout()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.chkSetVersion.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkSetAudit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabpageAud.SuspendLayout()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl2.SuspendLayout()
        CType(Me.ChkAudit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkVersion.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkScanned.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkSubsettings.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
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
        CType(Me.grp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grp.SuspendLayout()
        CType(Me.cmbIcon.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDesc.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tabbctrlNew
        '
        Me.tabbctrlNew.Controls.Add(Me.tabpageGen)
        Me.tabbctrlNew.Controls.Add(Me.tabpagProf)
        Me.tabbctrlNew.Controls.Add(Me.tabpageAud)
        Me.tabbctrlNew.Location = New System.Drawing.Point(7, 119)
        Me.tabbctrlNew.Name = "tabbctrlNew"
        Me.tabbctrlNew.SelectedTabPage = Me.tabpagProf
        Me.tabbctrlNew.Size = New System.Drawing.Size(374, 317)
        Me.tabbctrlNew.TabIndex = 99
        Me.tabbctrlNew.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.tabpageGen, Me.tabpagProf, Me.tabpageAud})
        Me.tabbctrlNew.TabStop = False
        '
        'tabpagProf
        '
        Me.tabpagProf.Appearance.PageClient.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tabpagProf.Appearance.PageClient.Options.UseBackColor = True
        Me.tabpagProf.Controls.Add(Me.dgridProfile)
        Me.tabpagProf.Controls.Add(Me.lblFolProf)
        Me.tabpagProf.Controls.Add(Me.Label1)
        Me.tabpagProf.Controls.Add(Me.PictureBox1)
        Me.tabpagProf.Name = "tabpagProf"
        Me.tabpagProf.Size = New System.Drawing.Size(370, 291)
        Me.tabpagProf.Text = "&Profile"
        '
        'dgridProfile
        '
        '
        'dgridProfile.EmbeddedNavigator
        '
        Me.dgridProfile.EmbeddedNavigator.Name = ""
        Me.dgridProfile.Location = New System.Drawing.Point(6, 47)
        Me.dgridProfile.MainView = Me.dgridviewprof
        Me.dgridProfile.Name = "dgridProfile"
        Me.dgridProfile.Size = New System.Drawing.Size(354, 235)
        Me.dgridProfile.TabIndex = 0
        Me.dgridProfile.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.dgridviewprof})
        '
        'dgridviewprof
        '
        Me.dgridviewprof.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.dgridviewprof.GridControl = Me.dgridProfile
        Me.dgridviewprof.Name = "dgridviewprof"
        Me.dgridviewprof.OptionsCustomization.AllowColumnMoving = False
        Me.dgridviewprof.OptionsCustomization.AllowFilter = False
        Me.dgridviewprof.OptionsCustomization.AllowSort = False
        Me.dgridviewprof.OptionsMenu.EnableColumnMenu = False
        Me.dgridviewprof.OptionsMenu.EnableFooterMenu = False
        Me.dgridviewprof.OptionsMenu.EnableGroupPanelMenu = False
        Me.dgridviewprof.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.dgridviewprof.OptionsView.ShowFilterPanel = False
        Me.dgridviewprof.OptionsView.ShowGroupPanel = False
        Me.dgridviewprof.OptionsView.ShowIndicator = False
        '
        'lblFolProf
        '
        Me.lblFolProf.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFolProf.Location = New System.Drawing.Point(46, 16)
        Me.lblFolProf.Name = "lblFolProf"
        Me.lblFolProf.Size = New System.Drawing.Size(100, 16)
        Me.lblFolProf.TabIndex = 23
        Me.lblFolProf.Text = "Folder Profile"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(8, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(344, 3)
        Me.Label1.TabIndex = 0
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(10, 8)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox1.TabIndex = 25
        Me.PictureBox1.TabStop = False
        '
        'tabpageGen
        '
        Me.tabpageGen.Appearance.PageClient.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tabpageGen.Appearance.PageClient.Options.UseBackColor = True
        Me.tabpageGen.Controls.Add(Me.PanelControl1)
        Me.tabpageGen.Name = "tabpageGen"
        Me.tabpageGen.PageVisible = False
        Me.tabpageGen.Size = New System.Drawing.Size(370, 291)
        Me.tabpageGen.Text = "&General"
        '
        'PanelControl1
        '
        Me.PanelControl1.Appearance.ForeColor = System.Drawing.Color.Black
        Me.PanelControl1.Appearance.Options.UseForeColor = True
        Me.PanelControl1.Controls.Add(Me.chkSetVersion)
        Me.PanelControl1.Controls.Add(Me.chkSetAudit)
        Me.PanelControl1.Location = New System.Drawing.Point(112, 308)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(208, 32)
        Me.PanelControl1.TabIndex = 0
        Me.PanelControl1.Text = "PanelControl1"
        Me.PanelControl1.Visible = False
        '
        'chkSetVersion
        '
        Me.chkSetVersion.Location = New System.Drawing.Point(132, 8)
        Me.chkSetVersion.Name = "chkSetVersion"
        Me.chkSetVersion.Properties.Caption = "Version"
        Me.chkSetVersion.Size = New System.Drawing.Size(64, 18)
        Me.chkSetVersion.TabIndex = 0
        '
        'chkSetAudit
        '
        Me.chkSetAudit.Location = New System.Drawing.Point(12, 8)
        Me.chkSetAudit.Name = "chkSetAudit"
        Me.chkSetAudit.Properties.Appearance.ForeColor = System.Drawing.Color.Black
        Me.chkSetAudit.Properties.Appearance.Options.UseForeColor = True
        Me.chkSetAudit.Properties.Caption = "Audit Trail"
        Me.chkSetAudit.Size = New System.Drawing.Size(88, 18)
        Me.chkSetAudit.TabIndex = 0
        Me.chkSetAudit.Visible = False
        '
        'tabpageAud
        '
        Me.tabpageAud.Appearance.PageClient.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tabpageAud.Appearance.PageClient.Options.UseBackColor = True
        Me.tabpageAud.Controls.Add(Me.PanelControl2)
        Me.tabpageAud.Name = "tabpageAud"
        Me.tabpageAud.Size = New System.Drawing.Size(370, 291)
        Me.tabpageAud.Text = "A&udit Settings"
        '
        'PanelControl2
        '
        Me.PanelControl2.Appearance.BackColor = System.Drawing.Color.WhiteSmoke
        Me.PanelControl2.Appearance.Options.UseBackColor = True
        Me.PanelControl2.Controls.Add(Me.Label3)
        Me.PanelControl2.Controls.Add(Me.ChkAudit)
        Me.PanelControl2.Controls.Add(Me.chkVersion)
        Me.PanelControl2.Controls.Add(Me.chkScanned)
        Me.PanelControl2.Controls.Add(Me.chkSubsettings)
        Me.PanelControl2.Controls.Add(Me.chkView)
        Me.PanelControl2.Controls.Add(Me.chkRestore)
        Me.PanelControl2.Controls.Add(Me.chkRename)
        Me.PanelControl2.Controls.Add(Me.chkPerDeleted)
        Me.PanelControl2.Controls.Add(Me.chkProfile)
        Me.PanelControl2.Controls.Add(Me.chkMoved2Trash)
        Me.PanelControl2.Controls.Add(Me.chkCheckedout)
        Me.PanelControl2.Controls.Add(Me.chkMove)
        Me.PanelControl2.Controls.Add(Me.chkCopy)
        Me.PanelControl2.Controls.Add(Me.chkCheckedin)
        Me.PanelControl2.Controls.Add(Me.chkAdd)
        Me.PanelControl2.Controls.Add(Me.chkAll)
        Me.PanelControl2.Location = New System.Drawing.Point(5, 6)
        Me.PanelControl2.Name = "PanelControl2"
        Me.PanelControl2.Size = New System.Drawing.Size(355, 271)
        Me.PanelControl2.TabIndex = 0
        Me.PanelControl2.Text = "PanelControl2"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 7)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(288, 32)
        Me.Label3.TabIndex = 74
        Me.Label3.Text = "Please select from following, the events you would like to log for this file/fold" & _
            "er."
        '
        'ChkAudit
        '
        Me.ChkAudit.Location = New System.Drawing.Point(32, 140)
        Me.ChkAudit.Name = "ChkAudit"
        Me.ChkAudit.Properties.Caption = "Audit Settings Change"
        Me.ChkAudit.Size = New System.Drawing.Size(136, 18)
        Me.ChkAudit.TabIndex = 4
        '
        'chkVersion
        '
        Me.chkVersion.Location = New System.Drawing.Point(32, 116)
        Me.chkVersion.Name = "chkVersion"
        Me.chkVersion.Properties.Caption = "Version Change"
        Me.chkVersion.Size = New System.Drawing.Size(104, 18)
        Me.chkVersion.TabIndex = 3
        '
        'chkScanned
        '
        Me.chkScanned.Location = New System.Drawing.Point(264, 272)
        Me.chkScanned.Name = "chkScanned"
        Me.chkScanned.Properties.Caption = "Scanned"
        Me.chkScanned.Size = New System.Drawing.Size(88, 18)
        Me.chkScanned.TabIndex = 14
        Me.chkScanned.Visible = False
        '
        'chkSubsettings
        '
        Me.chkSubsettings.Location = New System.Drawing.Point(16, 304)
        Me.chkSubsettings.Name = "chkSubsettings"
        Me.chkSubsettings.Properties.Caption = "Apply settings to subfolders and files"
        Me.chkSubsettings.Size = New System.Drawing.Size(208, 18)
        Me.chkSubsettings.TabIndex = 18
        Me.chkSubsettings.Visible = False
        '
        'chkView
        '
        Me.chkView.Location = New System.Drawing.Point(32, 212)
        Me.chkView.Name = "chkView"
        Me.chkView.Properties.Caption = "View"
        Me.chkView.Size = New System.Drawing.Size(88, 18)
        Me.chkView.TabIndex = 7
        '
        'chkRestore
        '
        Me.chkRestore.Location = New System.Drawing.Point(192, 188)
        Me.chkRestore.Name = "chkRestore"
        Me.chkRestore.Properties.Caption = "Restore from Recycle Bin"
        Me.chkRestore.Size = New System.Drawing.Size(152, 18)
        Me.chkRestore.TabIndex = 13
        '
        'chkRename
        '
        Me.chkRename.Location = New System.Drawing.Point(192, 68)
        Me.chkRename.Name = "chkRename"
        Me.chkRename.Properties.Caption = "Rename"
        Me.chkRename.Size = New System.Drawing.Size(75, 18)
        Me.chkRename.TabIndex = 8
        '
        'chkPerDeleted
        '
        Me.chkPerDeleted.Location = New System.Drawing.Point(192, 164)
        Me.chkPerDeleted.Name = "chkPerDeleted"
        Me.chkPerDeleted.Properties.Caption = "Delete from Recycle Bin"
        Me.chkPerDeleted.Size = New System.Drawing.Size(136, 18)
        Me.chkPerDeleted.TabIndex = 12
        '
        'chkProfile
        '
        Me.chkProfile.Location = New System.Drawing.Point(32, 92)
        Me.chkProfile.Name = "chkProfile"
        Me.chkProfile.Properties.Caption = "Profile Change"
        Me.chkProfile.Size = New System.Drawing.Size(104, 18)
        Me.chkProfile.TabIndex = 2
        '
        'chkMoved2Trash
        '
        Me.chkMoved2Trash.Location = New System.Drawing.Point(192, 140)
        Me.chkMoved2Trash.Name = "chkMoved2Trash"
        Me.chkMoved2Trash.Properties.Caption = "Move to Recycle Bin"
        Me.chkMoved2Trash.Size = New System.Drawing.Size(128, 18)
        Me.chkMoved2Trash.TabIndex = 11
        '
        'chkCheckedout
        '
        Me.chkCheckedout.Location = New System.Drawing.Point(32, 188)
        Me.chkCheckedout.Name = "chkCheckedout"
        Me.chkCheckedout.Properties.Caption = "Check Out"
        Me.chkCheckedout.Size = New System.Drawing.Size(112, 18)
        Me.chkCheckedout.TabIndex = 6
        '
        'chkMove
        '
        Me.chkMove.Location = New System.Drawing.Point(192, 116)
        Me.chkMove.Name = "chkMove"
        Me.chkMove.Properties.Caption = "Move"
        Me.chkMove.Size = New System.Drawing.Size(112, 18)
        Me.chkMove.TabIndex = 10
        '
        'chkCopy
        '
        Me.chkCopy.Location = New System.Drawing.Point(192, 92)
        Me.chkCopy.Name = "chkCopy"
        Me.chkCopy.Properties.Caption = "Copy"
        Me.chkCopy.Size = New System.Drawing.Size(112, 18)
        Me.chkCopy.TabIndex = 9
        '
        'chkCheckedin
        '
        Me.chkCheckedin.Location = New System.Drawing.Point(32, 164)
        Me.chkCheckedin.Name = "chkCheckedin"
        Me.chkCheckedin.Properties.Caption = "Check In"
        Me.chkCheckedin.Size = New System.Drawing.Size(112, 18)
        Me.chkCheckedin.TabIndex = 5
        '
        'chkAdd
        '
        Me.chkAdd.Location = New System.Drawing.Point(32, 68)
        Me.chkAdd.Name = "chkAdd"
        Me.chkAdd.Properties.Caption = "Import/Scan"
        Me.chkAdd.Size = New System.Drawing.Size(112, 18)
        Me.chkAdd.TabIndex = 1
        '
        'chkAll
        '
        Me.chkAll.Location = New System.Drawing.Point(16, 43)
        Me.chkAll.Name = "chkAll"
        Me.chkAll.Properties.Caption = "Select all events"
        Me.chkAll.Size = New System.Drawing.Size(128, 18)
        Me.chkAll.TabIndex = 0
        '
        'imgUser
        '
        Me.imgUser.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgUser.ImageStream = CType(resources.GetObject("imgUser.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgUser.TransparentColor = System.Drawing.Color.Transparent
        '
        'imglist
        '
        Me.imglist.ImageSize = New System.Drawing.Size(18, 18)
        Me.imglist.TransparentColor = System.Drawing.Color.Transparent
        '
        'grp
        '
        Me.grp.Appearance.BackColor = System.Drawing.Color.WhiteSmoke
        Me.grp.Appearance.BackColor2 = System.Drawing.Color.WhiteSmoke
        Me.grp.Appearance.BorderColor = System.Drawing.Color.WhiteSmoke
        Me.grp.Appearance.ForeColor = System.Drawing.Color.Black
        Me.grp.Appearance.Options.UseBackColor = True
        Me.grp.Appearance.Options.UseBorderColor = True
        Me.grp.Appearance.Options.UseFont = True
        Me.grp.Appearance.Options.UseForeColor = True
        Me.grp.Appearance.Options.UseTextOptions = True
        Me.grp.Controls.Add(Me.btnAdvance)
        Me.grp.Controls.Add(Me.btnSave)
        Me.grp.Controls.Add(Me.btnCancel)
        Me.grp.Controls.Add(Me.Label2)
        Me.grp.Controls.Add(Me.cmbIcon)
        Me.grp.Controls.Add(Me.lblName)
        Me.grp.Controls.Add(Me.lblDescription)
        Me.grp.Controls.Add(Me.txtName)
        Me.grp.Controls.Add(Me.txtDesc)
        Me.grp.Location = New System.Drawing.Point(6, 8)
        Me.grp.Name = "grp"
        Me.grp.ShowCaption = False
        Me.grp.Size = New System.Drawing.Size(375, 104)
        Me.grp.TabIndex = 3
        Me.grp.TabStop = True
        '
        'btnAdvance
        '
        Me.btnAdvance.ImageAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.btnAdvance.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAdvance.Location = New System.Drawing.Point(11, 72)
        Me.btnAdvance.Name = "btnAdvance"
        Me.btnAdvance.Size = New System.Drawing.Size(81, 25)
        Me.btnAdvance.TabIndex = 8
        Me.btnAdvance.Text = "&Advanced"
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(208, 72)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 25)
        Me.btnSave.TabIndex = 6
        Me.btnSave.Text = "&Save"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(289, 72)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "&Cancel"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(268, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 16)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Icon:"
        '
        'cmbIcon
        '
        Me.cmbIcon.EditValue = "ImageComboBoxEdit1"
        Me.cmbIcon.Location = New System.Drawing.Point(304, 13)
        Me.cmbIcon.Name = "cmbIcon"
        Me.cmbIcon.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbIcon.Size = New System.Drawing.Size(60, 22)
        Me.cmbIcon.TabIndex = 2
        '
        'lblName
        '
        Me.lblName.BackColor = System.Drawing.Color.Transparent
        Me.lblName.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lblName.ForeColor = System.Drawing.Color.Black
        Me.lblName.Location = New System.Drawing.Point(10, 16)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(78, 16)
        Me.lblName.TabIndex = 1
        Me.lblName.Text = "Cabinet Name: "
        '
        'lblDescription
        '
        Me.lblDescription.BackColor = System.Drawing.Color.Transparent
        Me.lblDescription.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lblDescription.ForeColor = System.Drawing.Color.Black
        Me.lblDescription.Location = New System.Drawing.Point(10, 45)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(64, 16)
        Me.lblDescription.TabIndex = 3
        Me.lblDescription.Text = "Description:"
        '
        'txtName
        '
        Me.txtName.EditValue = ""
        Me.txtName.Location = New System.Drawing.Point(92, 15)
        Me.txtName.Name = "txtName"
        Me.txtName.Properties.MaxLength = 150
        Me.txtName.Size = New System.Drawing.Size(168, 22)
        Me.txtName.TabIndex = 0
        '
        'txtDesc
        '
        Me.txtDesc.EditValue = ""
        Me.txtDesc.Location = New System.Drawing.Point(92, 42)
        Me.txtDesc.Name = "txtDesc"
        Me.txtDesc.Properties.MaxLength = 400
        Me.txtDesc.Size = New System.Drawing.Size(272, 22)
        Me.txtDesc.TabIndex = 1
        '
        'LargeIcon
        '
        Me.LargeIcon.ImageSize = New System.Drawing.Size(28, 28)
        Me.LargeIcon.TransparentColor = System.Drawing.Color.Transparent
        '
        'frmCanbinet_Folder
        '
        Me.AcceptButton = Me.btnSave
        Me.Appearance.ForeColor = System.Drawing.Color.Black
        Me.Appearance.Options.UseForeColor = True
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(386, 444)
        Me.Controls.Add(Me.grp)
        Me.Controls.Add(Me.tabbctrlNew)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCanbinet_Folder"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "New Cabinet/Folder"
        Me.TopMost = True
        CType(Me.tabbctrlNew, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabbctrlNew.ResumeLayout(False)
        Me.tabpagProf.ResumeLayout(False)
        CType(Me.dgridProfile, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgridviewprof, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabpageGen.ResumeLayout(False)
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.chkSetVersion.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkSetAudit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabpageAud.ResumeLayout(False)
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl2.ResumeLayout(False)
        CType(Me.ChkAudit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkVersion.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkScanned.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkSubsettings.Properties, System.ComponentModel.ISupportInitialize).EndInit()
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
        CType(Me.grp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grp.ResumeLayout(False)
        CType(Me.cmbIcon.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDesc.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
