<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMessageYesNo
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

    Friend WithEvents btnNo As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnYes As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblmessage As System.Windows.Forms.Label
    Friend WithEvents picicon As DevExpress.XtraEditors.PictureEdit
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.picicon = New DevExpress.XtraEditors.PictureEdit
        Me.lblmessage = New System.Windows.Forms.Label
        Me.btnNo = New DevExpress.XtraEditors.SimpleButton
        Me.btnYes = New DevExpress.XtraEditors.SimpleButton
        CType(Me.picicon.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picicon
        '
        Me.picicon.Location = New System.Drawing.Point(4, 12)
        Me.picicon.Name = "picicon"
        Me.picicon.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.picicon.Properties.Appearance.Options.UseBackColor = True
        Me.picicon.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.picicon.Properties.ShowMenu = False
        Me.picicon.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Clip
        Me.picicon.Size = New System.Drawing.Size(40, 40)
        Me.picicon.TabIndex = 7
        '
        'lblmessage
        '
        Me.lblmessage.BackColor = System.Drawing.Color.Transparent
        Me.lblmessage.Location = New System.Drawing.Point(48, 12)
        Me.lblmessage.Name = "lblmessage"
        Me.lblmessage.Size = New System.Drawing.Size(522, 40)
        Me.lblmessage.TabIndex = 6
        Me.lblmessage.Text = "text"
        '
        'btnNo
        '
        Me.btnNo.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnNo.Location = New System.Drawing.Point(282, 55)
        Me.btnNo.Name = "btnNo"
        Me.btnNo.Size = New System.Drawing.Size(75, 25)
        Me.btnNo.TabIndex = 5
        Me.btnNo.Text = "&No"
        '
        'btnYes
        '
        Me.btnYes.Location = New System.Drawing.Point(192, 55)
        Me.btnYes.Name = "btnYes"
        Me.btnYes.Size = New System.Drawing.Size(75, 25)
        Me.btnYes.TabIndex = 4
        Me.btnYes.Text = "&Yes"
        '
        'frmMessageYesNo
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(554, 91)
        Me.ControlBox = False
        Me.Controls.Add(Me.picicon)
        Me.Controls.Add(Me.lblmessage)
        Me.Controls.Add(Me.btnNo)
        Me.Controls.Add(Me.btnYes)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMessageYesNo"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmMessageYesNo"
        Me.TopMost = True
        CType(Me.picicon.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
