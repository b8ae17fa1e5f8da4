<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReminder
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents pnlReminder As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblDueDate As System.Windows.Forms.Label
    Friend WithEvents lblDueDatePrompt As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblReminder As System.Windows.Forms.Label
    Friend WithEvents cmdMarkDone As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmbSnooze As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents PictureEdit1 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents txtTask As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents SimpleButton1 As DevExpress.XtraEditors.SimpleButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmReminder))
        Me.pnlReminder = New DevExpress.XtraEditors.PanelControl
        Me.txtTask = New DevExpress.XtraEditors.MemoEdit
        Me.PictureEdit1 = New DevExpress.XtraEditors.PictureEdit
        Me.cmbSnooze = New DevExpress.XtraEditors.ComboBoxEdit
        Me.cmdClose = New DevExpress.XtraEditors.SimpleButton
        Me.cmdMarkDone = New DevExpress.XtraEditors.SimpleButton
        Me.lblDueDate = New System.Windows.Forms.Label
        Me.lblDueDatePrompt = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblReminder = New System.Windows.Forms.Label
        Me.SimpleButton1 = New DevExpress.XtraEditors.SimpleButton
        CType(Me.pnlReminder, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlReminder.SuspendLayout()
        CType(Me.txtTask.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbSnooze.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlReminder
        '
        Me.pnlReminder.Controls.Add(Me.txtTask)
        Me.pnlReminder.Controls.Add(Me.PictureEdit1)
        Me.pnlReminder.Controls.Add(Me.cmbSnooze)
        Me.pnlReminder.Controls.Add(Me.cmdClose)
        Me.pnlReminder.Controls.Add(Me.cmdMarkDone)
        Me.pnlReminder.Controls.Add(Me.lblDueDate)
        Me.pnlReminder.Controls.Add(Me.lblDueDatePrompt)
        Me.pnlReminder.Controls.Add(Me.Label1)
        Me.pnlReminder.Controls.Add(Me.lblReminder)
        Me.pnlReminder.Controls.Add(Me.SimpleButton1)
        Me.pnlReminder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlReminder.Location = New System.Drawing.Point(0, 0)
        Me.pnlReminder.Name = "pnlReminder"
        Me.pnlReminder.Size = New System.Drawing.Size(390, 193)
        Me.pnlReminder.TabIndex = 0
        Me.pnlReminder.Text = "PanelControl1"
        '
        'txtTask
        '
        Me.txtTask.EditValue = ""
        Me.txtTask.Location = New System.Drawing.Point(12, 84)
        Me.txtTask.Name = "txtTask"
        Me.txtTask.Properties.ReadOnly = True
        Me.txtTask.Size = New System.Drawing.Size(367, 64)
        Me.txtTask.TabIndex = 24
        '
        'PictureEdit1
        '
        Me.PictureEdit1.EditValue = resources.GetObject("PictureEdit1.EditValue")
        Me.PictureEdit1.Location = New System.Drawing.Point(343, 40)
        Me.PictureEdit1.Name = "PictureEdit1"
        Me.PictureEdit1.Properties.ShowMenu = False
        Me.PictureEdit1.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Clip
        Me.PictureEdit1.Size = New System.Drawing.Size(36, 36)
        Me.PictureEdit1.TabIndex = 23
        '
        'cmbSnooze
        '
        Me.cmbSnooze.EditValue = "Do not remind me again"
        Me.cmbSnooze.Location = New System.Drawing.Point(160, 157)
        Me.cmbSnooze.Name = "cmbSnooze"
        Me.cmbSnooze.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbSnooze.Properties.Items.AddRange(New Object() {"Do not remind me again", "5 Mins", "15 Mins", "30 Mins", "1 Hr", "2 Hrs", "6 Hrs", "1 Day", "2 Days", "1 Week"})
        Me.cmbSnooze.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        Me.cmbSnooze.Size = New System.Drawing.Size(138, 22)
        Me.cmbSnooze.TabIndex = 22
        '
        'cmdClose
        '
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(304, 156)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(75, 25)
        Me.cmdClose.TabIndex = 21
        Me.cmdClose.Text = "&OK"
        '
        'cmdMarkDone
        '
        Me.cmdMarkDone.Location = New System.Drawing.Point(12, 156)
        Me.cmdMarkDone.Name = "cmdMarkDone"
        Me.cmdMarkDone.Size = New System.Drawing.Size(75, 25)
        Me.cmdMarkDone.TabIndex = 20
        Me.cmdMarkDone.Text = "&Mark Done"
        '
        'lblDueDate
        '
        Me.lblDueDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDueDate.ForeColor = System.Drawing.Color.Red
        Me.lblDueDate.Location = New System.Drawing.Point(80, 44)
        Me.lblDueDate.Name = "lblDueDate"
        Me.lblDueDate.Size = New System.Drawing.Size(80, 23)
        Me.lblDueDate.TabIndex = 17
        '
        'lblDueDatePrompt
        '
        Me.lblDueDatePrompt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDueDatePrompt.ForeColor = System.Drawing.Color.Red
        Me.lblDueDatePrompt.Location = New System.Drawing.Point(12, 44)
        Me.lblDueDatePrompt.Name = "lblDueDatePrompt"
        Me.lblDueDatePrompt.Size = New System.Drawing.Size(68, 24)
        Me.lblDueDatePrompt.TabIndex = 16
        Me.lblDueDatePrompt.Text = "Due Date:"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(88, 160)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 19)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Remind me in"
        '
        'lblReminder
        '
        Me.lblReminder.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReminder.Location = New System.Drawing.Point(12, 12)
        Me.lblReminder.Name = "lblReminder"
        Me.lblReminder.Size = New System.Drawing.Size(367, 24)
        Me.lblReminder.TabIndex = 11
        '
        'SimpleButton1
        '
        Me.SimpleButton1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.SimpleButton1.Location = New System.Drawing.Point(352, 160)
        Me.SimpleButton1.Name = "SimpleButton1"
        Me.SimpleButton1.Size = New System.Drawing.Size(8, 8)
        Me.SimpleButton1.TabIndex = 25
        Me.SimpleButton1.Text = "&OK"
        '
        'frmReminder
        '
        Me.AcceptButton = Me.cmdClose
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.SimpleButton1
        Me.ClientSize = New System.Drawing.Size(390, 193)
        Me.Controls.Add(Me.pnlReminder)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReminder"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        CType(Me.pnlReminder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlReminder.ResumeLayout(False)
        CType(Me.txtTask.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbSnooze.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
