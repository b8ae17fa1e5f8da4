<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLogin
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents pbxLogin As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents btnOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents grpLogin As DevExpress.XtraEditors.GroupControl
    Friend WithEvents imgFolder As System.Windows.Forms.ImageList
    Friend WithEvents ConMenuSystemTray As System.Windows.Forms.ContextMenu
    Friend WithEvents cbxPassRem As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents txtpasswd As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lnkPassword As System.Windows.Forms.LinkLabel
    Friend WithEvents GrpMaster As DevExpress.XtraEditors.GroupControl
    Friend WithEvents Label2 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmLogin))
        Me.pbxLogin = New DevExpress.XtraEditors.PictureEdit
        Me.txtpasswd = New DevExpress.XtraEditors.TextEdit
        Me.btnOk = New DevExpress.XtraEditors.SimpleButton
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton
        Me.grpLogin = New DevExpress.XtraEditors.GroupControl
        Me.Label2 = New System.Windows.Forms.Label
        Me.lnkPassword = New System.Windows.Forms.LinkLabel
        Me.cbxPassRem = New DevExpress.XtraEditors.CheckEdit
        Me.imgFolder = New System.Windows.Forms.ImageList(Me.components)
        Me.ConMenuSystemTray = New System.Windows.Forms.ContextMenu
        Me.GrpMaster = New DevExpress.XtraEditors.GroupControl
        CType(Me.pbxLogin.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtpasswd.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpLogin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpLogin.SuspendLayout()
        CType(Me.cbxPassRem.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GrpMaster, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pbxLogin
        '
        Me.pbxLogin.EditValue = resources.GetObject("pbxLogin.EditValue")
        Me.pbxLogin.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.pbxLogin.Location = New System.Drawing.Point(16, 16)
        Me.pbxLogin.Name = "pbxLogin"
        Me.pbxLogin.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.pbxLogin.Properties.Appearance.Options.UseBackColor = True
        Me.pbxLogin.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pbxLogin.Properties.ShowMenu = False
        Me.pbxLogin.Size = New System.Drawing.Size(56, 56)
        Me.pbxLogin.TabIndex = 1
        '
        'txtpasswd
        '
        Me.txtpasswd.EditValue = ""
        Me.txtpasswd.Location = New System.Drawing.Point(90, 39)
        Me.txtpasswd.Name = "txtpasswd"
        Me.txtpasswd.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtpasswd.Size = New System.Drawing.Size(256, 20)
        Me.txtpasswd.TabIndex = 1
        '
        'btnOk
        '
        Me.btnOk.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.btnOk.Appearance.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(233, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.btnOk.Appearance.Options.UseBackColor = True
        Me.btnOk.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.Office2003
        Me.btnOk.Location = New System.Drawing.Point(220, 135)
        Me.btnOk.LookAndFeel.UseDefaultLookAndFeel = False
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 25)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "&OK"
        '
        'btnCancel
        '
        Me.btnCancel.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.btnCancel.Appearance.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(233, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.btnCancel.Appearance.Options.UseBackColor = True
        Me.btnCancel.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.Office2003
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(300, 135)
        Me.btnCancel.LookAndFeel.UseDefaultLookAndFeel = False
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "&Cancel"
        '
        'grpLogin
        '
        Me.grpLogin.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(233, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.grpLogin.Appearance.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.grpLogin.Appearance.Options.UseBackColor = True
        Me.grpLogin.Controls.Add(Me.Label2)
        Me.grpLogin.Controls.Add(Me.lnkPassword)
        Me.grpLogin.Controls.Add(Me.txtpasswd)
        Me.grpLogin.Controls.Add(Me.pbxLogin)
        Me.grpLogin.Controls.Add(Me.cbxPassRem)
        Me.grpLogin.Location = New System.Drawing.Point(11, 14)
        Me.grpLogin.LookAndFeel.UseDefaultLookAndFeel = False
        Me.grpLogin.LookAndFeel.UseWindowsXPTheme = False
        Me.grpLogin.Name = "grpLogin"
        Me.grpLogin.ShowCaption = False
        Me.grpLogin.Size = New System.Drawing.Size(365, 114)
        Me.grpLogin.TabIndex = 0
        Me.grpLogin.Text = "Master Password"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(194, Byte), Integer), CType(CType(141, Byte), Integer), CType(CType(61, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(89, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(151, 20)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Master Password"
        '
        'lnkPassword
        '
        Me.lnkPassword.AutoSize = True
        Me.lnkPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkPassword.Location = New System.Drawing.Point(203, 64)
        Me.lnkPassword.Name = "lnkPassword"
        Me.lnkPassword.Size = New System.Drawing.Size(153, 16)
        Me.lnkPassword.TabIndex = 5
        Me.lnkPassword.TabStop = True
        Me.lnkPassword.Text = "Forgot your master password?"
        '
        'cbxPassRem
        '
        Me.cbxPassRem.Location = New System.Drawing.Point(13, 88)
        Me.cbxPassRem.Name = "cbxPassRem"
        Me.cbxPassRem.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.cbxPassRem.Properties.Appearance.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cbxPassRem.Properties.Appearance.Options.UseFont = True
        Me.cbxPassRem.Properties.Appearance.Options.UseForeColor = True
        Me.cbxPassRem.Properties.Caption = "Remember my master password for this session"
        Me.cbxPassRem.Properties.LookAndFeel.UseDefaultLookAndFeel = False
        Me.cbxPassRem.Size = New System.Drawing.Size(346, 18)
        Me.cbxPassRem.TabIndex = 2
        '
        'imgFolder
        '
        Me.imgFolder.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgFolder.ImageStream = CType(resources.GetObject("imgFolder.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgFolder.TransparentColor = System.Drawing.Color.Transparent
        '
        'GrpMaster
        '
        Me.GrpMaster.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.GrpMaster.Appearance.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(202, Byte), Integer), CType(CType(206, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.GrpMaster.Appearance.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        Me.GrpMaster.Appearance.Options.UseBackColor = True
        Me.GrpMaster.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.GrpMaster.Location = New System.Drawing.Point(2, -5)
        Me.GrpMaster.LookAndFeel.UseDefaultLookAndFeel = False
        Me.GrpMaster.Name = "GrpMaster"
        Me.GrpMaster.Size = New System.Drawing.Size(382, 171)
        Me.GrpMaster.TabIndex = 3
        '
        'frmLogin
        '
        Me.AcceptButton = Me.btnOk
        Me.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.Appearance.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Appearance.Options.UseBackColor = True
        Me.Appearance.Options.UseForeColor = True
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(384, 168)
        Me.Controls.Add(Me.grpLogin)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.GrpMaster)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Skin
        Me.LookAndFeel.UseDefaultLookAndFeel = False
        Me.LookAndFeel.UseWindowsXPTheme = False
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLogin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Master Password"
        CType(Me.pbxLogin.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtpasswd.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpLogin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpLogin.ResumeLayout(False)
        CType(Me.cbxPassRem.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GrpMaster, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
