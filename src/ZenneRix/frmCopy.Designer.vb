<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCopy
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCopy))
        Me.pbxcopy = New DevExpress.XtraEditors.PictureEdit()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.pbxImg1 = New DevExpress.XtraEditors.PictureEdit()
        Me.lblDet1 = New System.Windows.Forms.Label()
        Me.lblDet2 = New System.Windows.Forms.Label()
        Me.pbxImg2 = New DevExpress.XtraEditors.PictureEdit()
        Me.lblDet3 = New System.Windows.Forms.Label()
        Me.lblDet4 = New System.Windows.Forms.Label()
        Me.lblInfo1 = New System.Windows.Forms.Label()
        Me.lblInfo2 = New System.Windows.Forms.Label()
        Me.btnYes = New DevExpress.XtraEditors.SimpleButton()
        Me.btnYesAll = New DevExpress.XtraEditors.SimpleButton()
        Me.btnNo = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.imlImage = New System.Windows.Forms.ImageList(Me.components)
        Me.rbtnVersion = New DevExpress.XtraEditors.RadioGroup()
        Me.pnlFolder = New DevExpress.XtraEditors.PanelControl()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pnlFile = New DevExpress.XtraEditors.PanelControl()
        Me.txtVersionNote = New DevExpress.XtraEditors.TextEdit()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        CType(Me.pbxcopy.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxImg1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxImg2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rbtnVersion.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlFolder, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFolder.SuspendLayout()
        CType(Me.pnlFile, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFile.SuspendLayout()
        CType(Me.txtVersionNote.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pbxcopy
        '
        Me.pbxcopy.Location = New System.Drawing.Point(70, 8)
        Me.pbxcopy.Name = "pbxcopy"
        Me.pbxcopy.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.pbxcopy.Properties.Appearance.Options.UseBackColor = True
        Me.pbxcopy.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pbxcopy.Properties.ShowMenu = False
        Me.pbxcopy.Size = New System.Drawing.Size(28, 28)
        Me.pbxcopy.TabIndex = 0
        '
        'lblTitle
        '
        Me.lblTitle.Location = New System.Drawing.Point(120, 10)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(360, 32)
        Me.lblTitle.TabIndex = 1
        Me.lblTitle.Text = "This matter already contains a file name fasdfsdf asdfasdfas asdfasdfsad sdfasdfas asdfasdfasd asdfasdfasd sadfasdfasdf sadfasdfasd asdfasdfasd aaa"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pbxImg1
        '
        Me.pbxImg1.Location = New System.Drawing.Point(83, 40)
        Me.pbxImg1.Name = "pbxImg1"
        Me.pbxImg1.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.pbxImg1.Properties.Appearance.Options.UseBackColor = True
        Me.pbxImg1.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pbxImg1.Properties.ShowMenu = False
        Me.pbxImg1.Size = New System.Drawing.Size(32, 32)
        Me.pbxImg1.TabIndex = 2
        '
        'lblDet1
        '
        Me.lblDet1.AutoSize = True
        Me.lblDet1.Location = New System.Drawing.Point(131, 41)
        Me.lblDet1.Name = "lblDet1"
        Me.lblDet1.Size = New System.Drawing.Size(40, 13)
        Me.lblDet1.TabIndex = 3
        Me.lblDet1.Text = "lblDet1"
        '
        'lblDet2
        '
        Me.lblDet2.AutoSize = True
        Me.lblDet2.Location = New System.Drawing.Point(131, 60)
        Me.lblDet2.Name = "lblDet2"
        Me.lblDet2.Size = New System.Drawing.Size(40, 13)
        Me.lblDet2.TabIndex = 4
        Me.lblDet2.Text = "lblDet2"
        '
        'pbxImg2
        '
        Me.pbxImg2.Location = New System.Drawing.Point(83, 107)
        Me.pbxImg2.Name = "pbxImg2"
        Me.pbxImg2.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.pbxImg2.Properties.Appearance.Options.UseBackColor = True
        Me.pbxImg2.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pbxImg2.Properties.ShowMenu = False
        Me.pbxImg2.Size = New System.Drawing.Size(32, 32)
        Me.pbxImg2.TabIndex = 5
        '
        'lblDet3
        '
        Me.lblDet3.AutoSize = True
        Me.lblDet3.Location = New System.Drawing.Point(131, 108)
        Me.lblDet3.Name = "lblDet3"
        Me.lblDet3.Size = New System.Drawing.Size(40, 13)
        Me.lblDet3.TabIndex = 6
        Me.lblDet3.Text = "lblDet3"
        '
        'lblDet4
        '
        Me.lblDet4.AutoSize = True
        Me.lblDet4.Location = New System.Drawing.Point(131, 127)
        Me.lblDet4.Name = "lblDet4"
        Me.lblDet4.Size = New System.Drawing.Size(40, 13)
        Me.lblDet4.TabIndex = 7
        Me.lblDet4.Text = "lblDet4"
        '
        'lblInfo1
        '
        Me.lblInfo1.AutoSize = True
        Me.lblInfo1.Location = New System.Drawing.Point(51, 16)
        Me.lblInfo1.Name = "lblInfo1"
        Me.lblInfo1.Size = New System.Drawing.Size(203, 13)
        Me.lblInfo1.TabIndex = 8
        Me.lblInfo1.Text = "Would you like to replace the existing file"
        '
        'lblInfo2
        '
        Me.lblInfo2.AutoSize = True
        Me.lblInfo2.Location = New System.Drawing.Point(51, 83)
        Me.lblInfo2.Name = "lblInfo2"
        Me.lblInfo2.Size = New System.Drawing.Size(73, 13)
        Me.lblInfo2.TabIndex = 9
        Me.lblInfo2.Text = "with this one?"
        '
        'btnYes
        '
        Me.btnYes.Location = New System.Drawing.Point(88, 256)
        Me.btnYes.Name = "btnYes"
        Me.btnYes.Size = New System.Drawing.Size(75, 25)
        Me.btnYes.TabIndex = 2
        Me.btnYes.Text = "&Yes"
        '
        'btnYesAll
        '
        Me.btnYesAll.Location = New System.Drawing.Point(168, 256)
        Me.btnYesAll.Name = "btnYesAll"
        Me.btnYesAll.Size = New System.Drawing.Size(75, 25)
        Me.btnYesAll.TabIndex = 3
        Me.btnYesAll.Text = "Yes to &All"
        '
        'btnNo
        '
        Me.btnNo.Location = New System.Drawing.Point(248, 256)
        Me.btnNo.Name = "btnNo"
        Me.btnNo.Size = New System.Drawing.Size(75, 25)
        Me.btnNo.TabIndex = 4
        Me.btnNo.Text = "&No"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(328, 256)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "&Cancel"
        '
        'imlImage
        '
        Me.imlImage.ImageStream = CType(resources.GetObject("imlImage.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlImage.TransparentColor = System.Drawing.Color.Transparent
        Me.imlImage.Images.SetKeyName(0, "")
        Me.imlImage.Images.SetKeyName(1, "")
        '
        'rbtnVersion
        '
        Me.rbtnVersion.Location = New System.Drawing.Point(8, 6)
        Me.rbtnVersion.Name = "rbtnVersion"
        Me.rbtnVersion.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.rbtnVersion.Properties.Appearance.Options.UseBackColor = True
        Me.rbtnVersion.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.rbtnVersion.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Create new version"), New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Overwrite existing version")})
        Me.rbtnVersion.Size = New System.Drawing.Size(320, 26)
        Me.rbtnVersion.TabIndex = 0
        '
        'pnlFolder
        '
        Me.pnlFolder.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.pnlFolder.Appearance.Options.UseBackColor = True
        Me.pnlFolder.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlFolder.Controls.Add(Me.Label1)
        Me.pnlFolder.Location = New System.Drawing.Point(72, 62)
        Me.pnlFolder.LookAndFeel.UseDefaultLookAndFeel = False
        Me.pnlFolder.Name = "pnlFolder"
        Me.pnlFolder.Size = New System.Drawing.Size(399, 72)
        Me.pnlFolder.TabIndex = 10
        Me.pnlFolder.Text = "PanelControl1"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(6, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(386, 48)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "If the files in the existing folder have the same name as files in the folder you are moving or copying, they will be replaced. Do you still want to move or copy the folder?"
        '
        'pnlFile
        '
        Me.pnlFile.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.pnlFile.Appearance.Options.UseBackColor = True
        Me.pnlFile.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlFile.Controls.Add(Me.pbxImg2)
        Me.pnlFile.Controls.Add(Me.lblInfo2)
        Me.pnlFile.Controls.Add(Me.lblInfo1)
        Me.pnlFile.Controls.Add(Me.lblDet4)
        Me.pnlFile.Controls.Add(Me.lblDet3)
        Me.pnlFile.Controls.Add(Me.lblDet2)
        Me.pnlFile.Controls.Add(Me.lblDet1)
        Me.pnlFile.Controls.Add(Me.pbxImg1)
        Me.pnlFile.Location = New System.Drawing.Point(7, 40)
        Me.pnlFile.LookAndFeel.UseDefaultLookAndFeel = False
        Me.pnlFile.Name = "pnlFile"
        Me.pnlFile.Size = New System.Drawing.Size(473, 208)
        Me.pnlFile.TabIndex = 11
        Me.pnlFile.Text = "PanelControl1"
        '
        'txtVersionNote
        '
        Me.txtVersionNote.EditValue = ""
        Me.txtVersionNote.Location = New System.Drawing.Point(88, 35)
        Me.txtVersionNote.Name = "txtVersionNote"
        Me.txtVersionNote.Properties.MaxLength = 255
        Me.txtVersionNote.Size = New System.Drawing.Size(268, 20)
        Me.txtVersionNote.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 16)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Version Notes:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'PanelControl1
        '
        Me.PanelControl1.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.PanelControl1.Appearance.Options.UseBackColor = True
        Me.PanelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.PanelControl1.Controls.Add(Me.txtVersionNote)
        Me.PanelControl1.Controls.Add(Me.Label2)
        Me.PanelControl1.Controls.Add(Me.rbtnVersion)
        Me.PanelControl1.Location = New System.Drawing.Point(73, 185)
        Me.PanelControl1.LookAndFeel.UseDefaultLookAndFeel = False
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(362, 65)
        Me.PanelControl1.TabIndex = 12
        Me.PanelControl1.Text = "PanelControl1"
        '
        'frmCopy
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(490, 287)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.pbxcopy)
        Me.Controls.Add(Me.PanelControl1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnNo)
        Me.Controls.Add(Me.btnYesAll)
        Me.Controls.Add(Me.btnYes)
        Me.Controls.Add(Me.pnlFolder)
        Me.Controls.Add(Me.pnlFile)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCopy"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.pbxcopy.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxImg1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxImg2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rbtnVersion.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlFolder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFolder.ResumeLayout(False)
        CType(Me.pnlFile, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFile.ResumeLayout(False)
        Me.pnlFile.PerformLayout()
        CType(Me.txtVersionNote.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pbxcopy As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents btnYes As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnYesAll As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnNo As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblDet1 As System.Windows.Forms.Label
    Friend WithEvents lblDet2 As System.Windows.Forms.Label
    Friend WithEvents lblDet3 As System.Windows.Forms.Label
    Friend WithEvents lblDet4 As System.Windows.Forms.Label
    Friend WithEvents lblInfo1 As System.Windows.Forms.Label
    Friend WithEvents lblInfo2 As System.Windows.Forms.Label
    Friend WithEvents pbxImg1 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents pbxImg2 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents imlImage As System.Windows.Forms.ImageList
    Friend WithEvents lblFolderDet As System.Windows.Forms.Label
    Friend WithEvents rbtnVersion As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents pnlFolder As DevExpress.XtraEditors.PanelControl
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pnlFile As DevExpress.XtraEditors.PanelControl
    Friend WithEvents txtVersionNote As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
End Class
