Partial Class frmAbout
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblAbout As System.Windows.Forms.Label
    Friend WithEvents lblLicenseTo1 As System.Windows.Forms.Label
    Friend WithEvents lbllicenseTo As System.Windows.Forms.Label
    Friend WithEvents lblKey As System.Windows.Forms.Label
    Friend WithEvents lblKey1 As System.Windows.Forms.Label
    Friend WithEvents cmdClose As DevExpress.XtraEditors.SimpleButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAbout))
        Me.lblAbout = New System.Windows.Forms.Label
        Me.lblLicenseTo1 = New System.Windows.Forms.Label
        Me.lbllicenseTo = New System.Windows.Forms.Label
        Me.lblKey = New System.Windows.Forms.Label
        Me.lblKey1 = New System.Windows.Forms.Label
        Me.cmdClose = New DevExpress.XtraEditors.SimpleButton
        Me.SuspendLayout()
        '
        'lblAbout
        '
        Me.lblAbout.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblAbout.Location = New System.Drawing.Point(5, 56)
        Me.lblAbout.Name = "lblAbout"
        Me.lblAbout.Size = New System.Drawing.Size(464, 192)
        Me.lblAbout.TabIndex = 1
        Me.lblAbout.Text = "text"
        '
        'lblLicenseTo1
        '
        Me.lblLicenseTo1.AutoSize = True
        Me.lblLicenseTo1.BackColor = System.Drawing.Color.Transparent
        Me.lblLicenseTo1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblLicenseTo1.ForeColor = System.Drawing.Color.White
        Me.lblLicenseTo1.Location = New System.Drawing.Point(7, 257)
        Me.lblLicenseTo1.Name = "lblLicenseTo1"
        Me.lblLicenseTo1.Size = New System.Drawing.Size(75, 17)
        Me.lblLicenseTo1.TabIndex = 0
        Me.lblLicenseTo1.Text = "Licensed To:"
        '
        'lbllicenseTo
        '
        Me.lbllicenseTo.AutoSize = True
        Me.lbllicenseTo.BackColor = System.Drawing.Color.Transparent
        Me.lbllicenseTo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lbllicenseTo.ForeColor = System.Drawing.Color.White
        Me.lbllicenseTo.Location = New System.Drawing.Point(85, 257)
        Me.lbllicenseTo.Name = "lbllicenseTo"
        Me.lbllicenseTo.Size = New System.Drawing.Size(0, 17)
        Me.lbllicenseTo.TabIndex = 0
        '
        'lblKey
        '
        Me.lblKey.AutoSize = True
        Me.lblKey.BackColor = System.Drawing.Color.Transparent
        Me.lblKey.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblKey.ForeColor = System.Drawing.Color.White
        Me.lblKey.Location = New System.Drawing.Point(85, 282)
        Me.lblKey.Name = "lblKey"
        Me.lblKey.Size = New System.Drawing.Size(0, 17)
        Me.lblKey.TabIndex = 5
        '
        'lblKey1
        '
        Me.lblKey1.AutoSize = True
        Me.lblKey1.BackColor = System.Drawing.Color.Transparent
        Me.lblKey1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblKey1.ForeColor = System.Drawing.Color.White
        Me.lblKey1.Location = New System.Drawing.Point(7, 282)
        Me.lblKey1.Name = "lblKey1"
        Me.lblKey1.Size = New System.Drawing.Size(29, 17)
        Me.lblKey1.TabIndex = 4
        Me.lblKey1.Text = "Key:"
        '
        'cmdClose
        '
        Me.cmdClose.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.cmdClose.Appearance.Options.UseBackColor = True
        Me.cmdClose.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.cmdClose.Image = CType(resources.GetObject("cmdClose.Image"), System.Drawing.Image)
        Me.cmdClose.Location = New System.Drawing.Point(450, 2)
        Me.cmdClose.LookAndFeel.UseDefaultLookAndFeel = False
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(20, 15)
        Me.cmdClose.TabIndex = 6
        Me.cmdClose.TabStop = False
        '
        'frmAbout
        '
        Me.Appearance.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Appearance.Options.UseBackColor = True
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(472, 314)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.lblKey)
        Me.Controls.Add(Me.lblKey1)
        Me.Controls.Add(Me.lblLicenseTo1)
        Me.Controls.Add(Me.lbllicenseTo)
        Me.Controls.Add(Me.lblAbout)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmAbout"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)

    End Sub

End Class
