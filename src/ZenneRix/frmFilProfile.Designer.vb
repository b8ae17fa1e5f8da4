<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFilProfile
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

    Friend WithEvents chkreqfield As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents lbxval As DevExpress.XtraEditors.Repository.RepositoryItemPopupContainerEdit
    Friend WithEvents lbxpopup As DevExpress.XtraEditors.PopupContainerControl
    Friend WithEvents cmbval As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents btnClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblLoc As System.Windows.Forms.Label
    Friend WithEvents lblLocation As System.Windows.Forms.Label
    Friend WithEvents lblbyte As System.Windows.Forms.Label
    Friend WithEvents lblCrt As System.Windows.Forms.Label
    Friend WithEvents lblFile As System.Windows.Forms.Label
    Friend WithEvents lblCreate As System.Windows.Forms.Label
    Friend WithEvents lblSize As System.Windows.Forms.Label
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents ptLogo As System.Windows.Forms.PictureBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmFilProfile))
        Me.btnClose = New DevExpress.XtraEditors.SimpleButton
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblLoc = New System.Windows.Forms.Label
        Me.lblLocation = New System.Windows.Forms.Label
        Me.lblbyte = New System.Windows.Forms.Label
        Me.lblCrt = New System.Windows.Forms.Label
        Me.lblFile = New System.Windows.Forms.Label
        Me.lblCreate = New System.Windows.Forms.Label
        Me.lblSize = New System.Windows.Forms.Label
        Me.lblType = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.ptLogo = New System.Windows.Forms.PictureBox
        Me.lblName = New System.Windows.Forms.Label
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(285, 180)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 25)
        Me.btnClose.TabIndex = 4
        Me.btnClose.Text = "&Close"
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.Label5)
        Me.GroupControl1.Controls.Add(Me.lblLoc)
        Me.GroupControl1.Controls.Add(Me.lblLocation)
        Me.GroupControl1.Controls.Add(Me.lblbyte)
        Me.GroupControl1.Controls.Add(Me.lblCrt)
        Me.GroupControl1.Controls.Add(Me.lblFile)
        Me.GroupControl1.Controls.Add(Me.lblCreate)
        Me.GroupControl1.Controls.Add(Me.lblSize)
        Me.GroupControl1.Controls.Add(Me.lblType)
        Me.GroupControl1.Controls.Add(Me.Label3)
        Me.GroupControl1.Controls.Add(Me.ptLogo)
        Me.GroupControl1.Controls.Add(Me.lblName)
        Me.GroupControl1.Location = New System.Drawing.Point(5, 6)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.ShowCaption = False
        Me.GroupControl1.Size = New System.Drawing.Size(356, 168)
        Me.GroupControl1.TabIndex = 85
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.White
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(16, 132)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(320, 3)
        Me.Label5.TabIndex = 119
        '
        'lblLoc
        '
        Me.lblLoc.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.lblLoc.Location = New System.Drawing.Point(72, 82)
        Me.lblLoc.Name = "lblLoc"
        Me.lblLoc.Size = New System.Drawing.Size(259, 17)
        Me.lblLoc.TabIndex = 118
        '
        'lblLocation
        '
        Me.lblLocation.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.lblLocation.Location = New System.Drawing.Point(16, 82)
        Me.lblLocation.Name = "lblLocation"
        Me.lblLocation.Size = New System.Drawing.Size(64, 19)
        Me.lblLocation.TabIndex = 117
        Me.lblLocation.Text = "Location:"
        '
        'lblbyte
        '
        Me.lblbyte.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.lblbyte.Location = New System.Drawing.Point(72, 106)
        Me.lblbyte.Name = "lblbyte"
        Me.lblbyte.Size = New System.Drawing.Size(259, 17)
        Me.lblbyte.TabIndex = 113
        '
        'lblCrt
        '
        Me.lblCrt.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.lblCrt.Location = New System.Drawing.Point(72, 142)
        Me.lblCrt.Name = "lblCrt"
        Me.lblCrt.Size = New System.Drawing.Size(259, 17)
        Me.lblCrt.TabIndex = 112
        '
        'lblFile
        '
        Me.lblFile.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.lblFile.Location = New System.Drawing.Point(72, 58)
        Me.lblFile.Name = "lblFile"
        Me.lblFile.Size = New System.Drawing.Size(259, 17)
        Me.lblFile.TabIndex = 111
        '
        'lblCreate
        '
        Me.lblCreate.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.lblCreate.Location = New System.Drawing.Point(16, 142)
        Me.lblCreate.Name = "lblCreate"
        Me.lblCreate.Size = New System.Drawing.Size(64, 18)
        Me.lblCreate.TabIndex = 110
        Me.lblCreate.Text = "Created:"
        '
        'lblSize
        '
        Me.lblSize.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.lblSize.Location = New System.Drawing.Point(16, 106)
        Me.lblSize.Name = "lblSize"
        Me.lblSize.Size = New System.Drawing.Size(40, 19)
        Me.lblSize.TabIndex = 109
        Me.lblSize.Text = "Size:"
        '
        'lblType
        '
        Me.lblType.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.lblType.Location = New System.Drawing.Point(16, 58)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(40, 19)
        Me.lblType.TabIndex = 108
        Me.lblType.Text = "Type:"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.White
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(16, 49)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(320, 3)
        Me.Label3.TabIndex = 107
        '
        'ptLogo
        '
        Me.ptLogo.Image = CType(resources.GetObject("ptLogo.Image"), System.Drawing.Image)
        Me.ptLogo.Location = New System.Drawing.Point(16, 9)
        Me.ptLogo.Name = "ptLogo"
        Me.ptLogo.Size = New System.Drawing.Size(48, 34)
        Me.ptLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.ptLogo.TabIndex = 106
        Me.ptLogo.TabStop = False
        '
        'lblName
        '
        Me.lblName.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.lblName.Location = New System.Drawing.Point(72, 20)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(258, 17)
        Me.lblName.TabIndex = 105
        '
        'frmFilProfile
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(366, 211)
        Me.Controls.Add(Me.GroupControl1)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFilProfile"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Properties"
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
