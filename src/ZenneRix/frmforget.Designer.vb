<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmforget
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

    Friend WithEvents LblQuesting As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtAnswer As DevExpress.XtraEditors.TextEdit
    Friend WithEvents grpForgetPass As DevExpress.XtraEditors.GroupControl
    Friend WithEvents btncancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnok As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ChkRecvoery As DevExpress.XtraEditors.CheckEdit

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LblQuesting = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtAnswer = New DevExpress.XtraEditors.TextEdit()
        Me.btncancel = New DevExpress.XtraEditors.SimpleButton()
        Me.btnok = New DevExpress.XtraEditors.SimpleButton()
        Me.grpForgetPass = New DevExpress.XtraEditors.GroupControl()
        Me.ChkRecvoery = New DevExpress.XtraEditors.CheckEdit()
        CType(Me.txtAnswer.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpForgetPass, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpForgetPass.SuspendLayout()
        CType(Me.ChkRecvoery.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LblQuesting
        '
        Me.LblQuesting.BackColor = System.Drawing.Color.Transparent
        Me.LblQuesting.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.LblQuesting.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.LblQuesting.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LblQuesting.Location = New System.Drawing.Point(8, 72)
        Me.LblQuesting.Name = "LblQuesting"
        Me.LblQuesting.Size = New System.Drawing.Size(344, 16)
        Me.LblQuesting.TabIndex = 12
        Me.LblQuesting.Text = "Qustion???????"
        Me.LblQuesting.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(344, 16)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Please answer your security question:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(344, 26)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Display your Master Password"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label4.Location = New System.Drawing.Point(8, 163)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(352, 4)
        Me.Label4.TabIndex = 9
        '
        'txtAnswer
        '
        Me.txtAnswer.EditValue = ""
        Me.txtAnswer.Location = New System.Drawing.Point(12, 95)
        Me.txtAnswer.Name = "txtAnswer"
        Me.txtAnswer.Properties.MaxLength = 100
        Me.txtAnswer.Size = New System.Drawing.Size(348, 20)
        Me.txtAnswer.TabIndex = 0
        '
        'btncancel
        '
        Me.btncancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btncancel.Location = New System.Drawing.Point(193, 129)
        Me.btncancel.Name = "btncancel"
        Me.btncancel.Size = New System.Drawing.Size(75, 25)
        Me.btncancel.TabIndex = 2
        Me.btncancel.Text = "&Cancel"
        '
        'btnok
        '
        Me.btnok.Location = New System.Drawing.Point(105, 129)
        Me.btnok.Name = "btnok"
        Me.btnok.Size = New System.Drawing.Size(75, 25)
        Me.btnok.TabIndex = 1
        Me.btnok.Text = "&Get it!"
        '
        'grpForgetPass
        '
        Me.grpForgetPass.Controls.Add(Me.ChkRecvoery)
        Me.grpForgetPass.Controls.Add(Me.LblQuesting)
        Me.grpForgetPass.Controls.Add(Me.Label2)
        Me.grpForgetPass.Controls.Add(Me.Label1)
        Me.grpForgetPass.Controls.Add(Me.Label4)
        Me.grpForgetPass.Controls.Add(Me.txtAnswer)
        Me.grpForgetPass.Controls.Add(Me.btncancel)
        Me.grpForgetPass.Controls.Add(Me.btnok)
        Me.grpForgetPass.Location = New System.Drawing.Point(4, 0)
        Me.grpForgetPass.Name = "grpForgetPass"
        Me.grpForgetPass.Size = New System.Drawing.Size(372, 196)
        Me.grpForgetPass.TabIndex = 0
        Me.grpForgetPass.Text = "Forgot Master Password"
        '
        'ChkRecvoery
        '
        Me.ChkRecvoery.Location = New System.Drawing.Point(7, 172)
        Me.ChkRecvoery.Name = "ChkRecvoery"
        Me.ChkRecvoery.Properties.Caption = "Use My Master Password Recovery Disk."
        Me.ChkRecvoery.Size = New System.Drawing.Size(216, 19)
        Me.ChkRecvoery.TabIndex = 13
        '
        'frmforget
        '
        Me.AcceptButton = Me.btnok
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.btncancel
        Me.ClientSize = New System.Drawing.Size(380, 201)
        Me.Controls.Add(Me.grpForgetPass)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmforget"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmforget"
        CType(Me.txtAnswer.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpForgetPass, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpForgetPass.ResumeLayout(False)
        CType(Me.ChkRecvoery.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
