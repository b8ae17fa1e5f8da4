<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProgress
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

    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Public WithEvents pbcFile As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pbcFile = New DevExpress.XtraEditors.ProgressBarControl()
        Me.lblMsg = New System.Windows.Forms.Label()
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.pbcFile.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pbcFile
        '
        Me.pbcFile.Location = New System.Drawing.Point(8, 32)
        Me.pbcFile.Name = "pbcFile"
        Me.pbcFile.Properties.Appearance.ForeColor = System.Drawing.Color.Black
        Me.pbcFile.Properties.Appearance.Options.UseForeColor = True
        Me.pbcFile.Properties.EndColor = System.Drawing.Color.Blue
        Me.pbcFile.Properties.LookAndFeel.UseDefaultLookAndFeel = False
        Me.pbcFile.Properties.LookAndFeel.UseWindowsXPTheme = False
        Me.pbcFile.Properties.ShowTitle = True
        Me.pbcFile.Properties.StartColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pbcFile.Size = New System.Drawing.Size(392, 24)
        Me.pbcFile.TabIndex = 0
        Me.pbcFile.TabStop = False
        '
        'lblMsg
        '
        Me.lblMsg.Location = New System.Drawing.Point(8, 8)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(392, 16)
        Me.lblMsg.TabIndex = 2
        Me.lblMsg.Text = "Importing files:     "
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(408, 32)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "&Cancel"
        '
        'frmProgress
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(490, 62)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblMsg)
        Me.Controls.Add(Me.pbcFile)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmProgress"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Progress"
        CType(Me.pbcFile.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
