Partial Class frmCopy
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmCopy))
        Me.pcCopy = New DevExpress.XtraEditors.PanelControl
        Me.Label1 = New System.Windows.Forms.Label
        Me.pbxcopy = New DevExpress.XtraEditors.PictureEdit
        Me.lblOldTime = New System.Windows.Forms.Label
        Me.lblOldBytes = New System.Windows.Forms.Label
        Me.lblNewTime = New System.Windows.Forms.Label
        Me.lblNewBytes = New System.Windows.Forms.Label
        Me.pbxOld = New DevExpress.XtraEditors.PictureEdit
        Me.pbxNew = New DevExpress.XtraEditors.PictureEdit
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton
        Me.btnNo = New DevExpress.XtraEditors.SimpleButton
        Me.btnYesAll = New DevExpress.XtraEditors.SimpleButton
        Me.btnYes = New DevExpress.XtraEditors.SimpleButton
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl
        Me.txtVersionNote = New DevExpress.XtraEditors.TextEdit
        Me.lblVersion = New System.Windows.Forms.Label
        Me.rbtnVersion = New DevExpress.XtraEditors.RadioGroup
        Me.lblInfo2 = New System.Windows.Forms.Label
        Me.lblTitle = New System.Windows.Forms.Label
        Me.imlImage = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.pcCopy, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pcCopy.SuspendLayout()
        CType(Me.pbxcopy.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxOld.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxNew.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.txtVersionNote.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rbtnVersion.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pcCopy
        '
        Me.pcCopy.Controls.Add(Me.Label1)
        Me.pcCopy.Controls.Add(Me.pbxcopy)
        Me.pcCopy.Controls.Add(Me.lblOldTime)
        Me.pcCopy.Controls.Add(Me.lblOldBytes)
        Me.pcCopy.Controls.Add(Me.lblNewTime)
        Me.pcCopy.Controls.Add(Me.lblNewBytes)
        Me.pcCopy.Controls.Add(Me.pbxOld)
        Me.pcCopy.Controls.Add(Me.pbxNew)
        Me.pcCopy.Controls.Add(Me.btnCancel)
        Me.pcCopy.Controls.Add(Me.btnNo)
        Me.pcCopy.Controls.Add(Me.btnYesAll)
        Me.pcCopy.Controls.Add(Me.btnYes)
        Me.pcCopy.Controls.Add(Me.PanelControl1)
        Me.pcCopy.Controls.Add(Me.lblInfo2)
        Me.pcCopy.Controls.Add(Me.lblTitle)
        Me.pcCopy.Location = New System.Drawing.Point(0, 1)
        Me.pcCopy.LookAndFeel.Style = CType(4, DevExpress.LookAndFeel.LookAndFeelStyle)
        Me.pcCopy.Name = "pcCopy"
        Me.pcCopy.Size = New System.Drawing.Size(479, 315)
        Me.pcCopy.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(43, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(208, 16)
        Me.Label1.TabIndex = 25
        Me.Label1.Text = "Would you like to replace the existing file"
        '
        'pbxcopy
        '
        Me.pbxcopy.Location = New System.Drawing.Point(35, 12)
        Me.pbxcopy.Name = "pbxcopy"
        Me.pbxcopy.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.pbxcopy.Properties.Appearance.Options.UseBackColor = True
        Me.pbxcopy.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pbxcopy.Properties.ShowMenu = False
        Me.pbxcopy.Size = New System.Drawing.Size(32, 32)
        Me.pbxcopy.TabIndex = 24
        '
        'lblOldTime
        '
        Me.lblOldTime.AutoSize = True
        Me.lblOldTime.Location = New System.Drawing.Point(131, 103)
        Me.lblOldTime.Name = "lblOldTime"
        Me.lblOldTime.Size = New System.Drawing.Size(38, 16)
        Me.lblOldTime.TabIndex = 23
        Me.lblOldTime.Text = "Label1"
        '
        'lblOldBytes
        '
        Me.lblOldBytes.AutoSize = True
        Me.lblOldBytes.Location = New System.Drawing.Point(131, 81)
        Me.lblOldBytes.Name = "lblOldBytes"
        Me.lblOldBytes.Size = New System.Drawing.Size(43, 16)
        Me.lblOldBytes.TabIndex = 22
        Me.lblOldBytes.Text = "labelold"
        '
        'lblNewTime
        '
        Me.lblNewTime.AutoSize = True
        Me.lblNewTime.Location = New System.Drawing.Point(131, 175)
        Me.lblNewTime.Name = "lblNewTime"
        Me.lblNewTime.Size = New System.Drawing.Size(40, 16)
        Me.lblNewTime.TabIndex = 21
        Me.lblNewTime.Text = "lblDet4"
        '
        'lblNewBytes
        '
        Me.lblNewBytes.AutoSize = True
        Me.lblNewBytes.Location = New System.Drawing.Point(131, 153)
        Me.lblNewBytes.Name = "lblNewBytes"
        Me.lblNewBytes.Size = New System.Drawing.Size(40, 16)
        Me.lblNewBytes.TabIndex = 20
        Me.lblNewBytes.Text = "lblDet3"
        '
        'pbxOld
        '
        Me.pbxOld.Location = New System.Drawing.Point(67, 81)
        Me.pbxOld.Name = "pbxOld"
        Me.pbxOld.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.pbxOld.Properties.Appearance.Options.UseBackColor = True
        Me.pbxOld.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pbxOld.Properties.ShowMenu = False
        Me.pbxOld.Size = New System.Drawing.Size(32, 32)
        Me.pbxOld.TabIndex = 19
        '
        'pbxNew
        '
        Me.pbxNew.Location = New System.Drawing.Point(67, 153)
        Me.pbxNew.Name = "pbxNew"
        Me.pbxNew.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.pbxNew.Properties.Appearance.Options.UseBackColor = True
        Me.pbxNew.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pbxNew.Properties.ShowMenu = False
        Me.pbxNew.Size = New System.Drawing.Size(32, 32)
        Me.pbxNew.TabIndex = 18
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(332, 277)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 17
        Me.btnCancel.Text = "&Cancel"
        '
        'btnNo
        '
        Me.btnNo.Location = New System.Drawing.Point(252, 277)
        Me.btnNo.Name = "btnNo"
        Me.btnNo.Size = New System.Drawing.Size(75, 25)
        Me.btnNo.TabIndex = 16
        Me.btnNo.Text = "&No"
        '
        'btnYesAll
        '
        Me.btnYesAll.Location = New System.Drawing.Point(172, 277)
        Me.btnYesAll.Name = "btnYesAll"
        Me.btnYesAll.Size = New System.Drawing.Size(75, 25)
        Me.btnYesAll.TabIndex = 15
        Me.btnYesAll.Text = "Yes to &All"
        '
        'btnYes
        '
        Me.btnYes.Location = New System.Drawing.Point(92, 277)
        Me.btnYes.Name = "btnYes"
        Me.btnYes.Size = New System.Drawing.Size(75, 25)
        Me.btnYes.TabIndex = 14
        Me.btnYes.Text = "&Yes"
        '
        'PanelControl1
        '
        Me.PanelControl1.Appearance.Options.UseBackColor = True
        Me.PanelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.PanelControl1.Controls.Add(Me.txtVersionNote)
        Me.PanelControl1.Controls.Add(Me.lblVersion)
        Me.PanelControl1.Controls.Add(Me.rbtnVersion)
        Me.PanelControl1.Location = New System.Drawing.Point(67, 197)
        Me.PanelControl1.LookAndFeel.UseDefaultLookAndFeel = False
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(376, 65)
        Me.PanelControl1.TabIndex = 13
        Me.PanelControl1.Text = "PanelControl1"
        '
        'txtVersionNote
        '
        Me.txtVersionNote.EditValue = ""
        Me.txtVersionNote.Location = New System.Drawing.Point(96, 35)
        Me.txtVersionNote.Name = "txtVersionNote"
        Me.txtVersionNote.Properties.MaxLength = 255
        Me.txtVersionNote.Size = New System.Drawing.Size(272, 22)
        Me.txtVersionNote.TabIndex = 1
        '
        'lblVersion
        '
        Me.lblVersion.Location = New System.Drawing.Point(12, 38)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(80, 16)
        Me.lblVersion.TabIndex = 10
        Me.lblVersion.Text = "Version Notes:"
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.TopRight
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
        'lblInfo2
        '
        Me.lblInfo2.AutoSize = True
        Me.lblInfo2.Location = New System.Drawing.Point(43, 129)
        Me.lblInfo2.Name = "lblInfo2"
        Me.lblInfo2.Size = New System.Drawing.Size(73, 16)
        Me.lblInfo2.TabIndex = 10
        Me.lblInfo2.Text = "with this one?"
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Location = New System.Drawing.Point(83, 20)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(207, 16)
        Me.lblTitle.TabIndex = 9
        Me.lblTitle.Text = "This folder already contains a file named"
        '
        'imlImage
        '
        Me.imlImage.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imlImage.ImageSize = New System.Drawing.Size(32, 32)
        Me.imlImage.ImageStream = CType(resources.GetObject("imlImage.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlImage.TransparentColor = System.Drawing.Color.Transparent
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'frmCopy
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(479, 315)
        Me.Controls.Add(Me.pcCopy)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCopy"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.pcCopy, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pcCopy.ResumeLayout(False)
        CType(Me.pbxcopy.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxOld.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxNew.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.txtVersionNote.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rbtnVersion.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region

    Friend WithEvents pcCopy As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblInfo2 As System.Windows.Forms.Label
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents txtVersionNote As DevExpress.XtraEditors.TextEdit
    Friend WithEvents rbtnVersion As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnNo As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnYesAll As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnYes As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents pbxNew As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents pbxOld As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents lblNewTime As System.Windows.Forms.Label
    Friend WithEvents lblNewBytes As System.Windows.Forms.Label
    Friend WithEvents lblOldTime As System.Windows.Forms.Label
    Friend WithEvents lblOldBytes As System.Windows.Forms.Label
    Friend WithEvents pbxcopy As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents imlImage As System.Windows.Forms.ImageList
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
End Class
