Partial Class frmTask
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    Friend WithEvents gbxContainer As DevExpress.XtraEditors.GroupControl
    Friend WithEvents gbxTaskRecurrence As DevExpress.XtraEditors.GroupControl
    Friend WithEvents gbxReminder As DevExpress.XtraEditors.GroupControl
    Friend WithEvents gbxTaskProperties As DevExpress.XtraEditors.GroupControl
    Friend WithEvents txtTaskTitle As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents lblPriority As System.Windows.Forms.Label
    Friend WithEvents rbtnPriority As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents dtpDueDate As DevExpress.XtraEditors.DateEdit
    Friend WithEvents lblDueDate As System.Windows.Forms.Label
    Friend WithEvents lblTaskTitle As System.Windows.Forms.Label
    Friend WithEvents rbtnTaskRecurrence As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents gbxDocuments As DevExpress.XtraEditors.GroupControl
    Friend WithEvents cbxDone As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cmdCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdRemoveAll As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdRemove As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdAdd As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cbxReminder As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents pnlReminder As DevExpress.XtraEditors.PanelControl
    Friend WithEvents dtpReminderTime As DevExpress.XtraEditors.TimeEdit
    Friend WithEvents lblTime As System.Windows.Forms.Label
    Friend WithEvents lblReminderDate As System.Windows.Forms.Label
    Friend WithEvents dtpReminderDate As DevExpress.XtraEditors.DateEdit
    Friend WithEvents cbxRepeatTask As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cbxDocuments As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents lbDocuments As DevExpress.XtraEditors.ImageListBoxControl
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.gbxContainer = New DevExpress.XtraEditors.GroupControl()
        Me.cbxDocuments = New DevExpress.XtraEditors.CheckEdit()
        Me.cbxDone = New DevExpress.XtraEditors.CheckEdit()
        Me.cmdCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdSave = New DevExpress.XtraEditors.SimpleButton()
        Me.gbxDocuments = New DevExpress.XtraEditors.GroupControl()
        Me.lbDocuments = New DevExpress.XtraEditors.ImageListBoxControl()
        Me.cmdRemoveAll = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdRemove = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdAdd = New DevExpress.XtraEditors.SimpleButton()
        Me.gbxTaskProperties = New DevExpress.XtraEditors.GroupControl()
        Me.txtTaskTitle = New DevExpress.XtraEditors.MemoEdit()
        Me.lblPriority = New System.Windows.Forms.Label()
        Me.rbtnPriority = New DevExpress.XtraEditors.RadioGroup()
        Me.dtpDueDate = New DevExpress.XtraEditors.DateEdit()
        Me.lblDueDate = New System.Windows.Forms.Label()
        Me.lblTaskTitle = New System.Windows.Forms.Label()
        Me.gbxTaskRecurrence = New DevExpress.XtraEditors.GroupControl()
        Me.cbxRepeatTask = New DevExpress.XtraEditors.CheckEdit()
        Me.rbtnTaskRecurrence = New DevExpress.XtraEditors.RadioGroup()
        Me.gbxReminder = New DevExpress.XtraEditors.GroupControl()
        Me.pnlReminder = New DevExpress.XtraEditors.PanelControl()
        Me.dtpReminderTime = New DevExpress.XtraEditors.TimeEdit()
        Me.lblTime = New System.Windows.Forms.Label()
        Me.lblReminderDate = New System.Windows.Forms.Label()
        Me.dtpReminderDate = New DevExpress.XtraEditors.DateEdit()
        Me.cbxReminder = New DevExpress.XtraEditors.CheckEdit()
        CType(Me.gbxContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbxContainer.SuspendLayout()
        CType(Me.cbxDocuments.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbxDone.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gbxDocuments, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbxDocuments.SuspendLayout()
        CType(Me.lbDocuments, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gbxTaskProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbxTaskProperties.SuspendLayout()
        CType(Me.txtTaskTitle.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rbtnPriority.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtpDueDate.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gbxTaskRecurrence, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbxTaskRecurrence.SuspendLayout()
        CType(Me.cbxRepeatTask.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rbtnTaskRecurrence.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gbxReminder, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbxReminder.SuspendLayout()
        CType(Me.pnlReminder, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlReminder.SuspendLayout()
        CType(Me.dtpReminderTime.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtpReminderDate.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbxReminder.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gbxContainer
        '
        Me.gbxContainer.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
        Me.gbxContainer.Controls.Add(Me.cbxDocuments)
        Me.gbxContainer.Controls.Add(Me.cbxDone)
        Me.gbxContainer.Controls.Add(Me.cmdCancel)
        Me.gbxContainer.Controls.Add(Me.cmdSave)
        Me.gbxContainer.Controls.Add(Me.gbxDocuments)
        Me.gbxContainer.Controls.Add(Me.gbxTaskProperties)
        Me.gbxContainer.Controls.Add(Me.gbxTaskRecurrence)
        Me.gbxContainer.Controls.Add(Me.gbxReminder)
        Me.gbxContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbxContainer.Location = New System.Drawing.Point(0, 0)
        Me.gbxContainer.Name = "gbxContainer"
        Me.gbxContainer.ShowCaption = False
        Me.gbxContainer.Size = New System.Drawing.Size(488, 495)
        Me.gbxContainer.TabIndex = 0
        '
        'cbxDocuments
        '
        Me.cbxDocuments.Location = New System.Drawing.Point(16, 285)
        Me.cbxDocuments.Name = "cbxDocuments"
        Me.cbxDocuments.Properties.Caption = "Link Documents"
        Me.cbxDocuments.Size = New System.Drawing.Size(112, 18)
        Me.cbxDocuments.TabIndex = 7
        '
        'cbxDone
        '
        Me.cbxDone.Location = New System.Drawing.Point(16, 258)
        Me.cbxDone.Name = "cbxDone"
        Me.cbxDone.Properties.Caption = "Done"
        Me.cbxDone.Size = New System.Drawing.Size(48, 18)
        Me.cbxDone.TabIndex = 5
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(395, 459)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 25)
        Me.cmdCancel.TabIndex = 9
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(314, 459)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(75, 25)
        Me.cmdSave.TabIndex = 8
        Me.cmdSave.Text = "&Save"
        '
        'gbxDocuments
        '
        Me.gbxDocuments.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
        Me.gbxDocuments.Controls.Add(Me.lbDocuments)
        Me.gbxDocuments.Controls.Add(Me.cmdRemoveAll)
        Me.gbxDocuments.Controls.Add(Me.cmdRemove)
        Me.gbxDocuments.Controls.Add(Me.cmdAdd)
        Me.gbxDocuments.Location = New System.Drawing.Point(12, 312)
        Me.gbxDocuments.Name = "gbxDocuments"
        Me.gbxDocuments.Size = New System.Drawing.Size(464, 139)
        Me.gbxDocuments.TabIndex = 6
        Me.gbxDocuments.Text = "Documents"
        '
        'lbDocuments
        '
        Me.lbDocuments.Appearance.BackColor = System.Drawing.SystemColors.Window
        Me.lbDocuments.Appearance.Options.UseBackColor = True
        Me.lbDocuments.ItemHeight = 16
        Me.lbDocuments.Location = New System.Drawing.Point(10, 26)
        Me.lbDocuments.Name = "lbDocuments"
        Me.lbDocuments.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lbDocuments.Size = New System.Drawing.Size(444, 72)
        Me.lbDocuments.TabIndex = 3
        '
        'cmdRemoveAll
        '
        Me.cmdRemoveAll.Location = New System.Drawing.Point(382, 106)
        Me.cmdRemoveAll.Name = "cmdRemoveAll"
        Me.cmdRemoveAll.Size = New System.Drawing.Size(75, 25)
        Me.cmdRemoveAll.TabIndex = 2
        Me.cmdRemoveAll.Text = "Re&move All"
        '
        'cmdRemove
        '
        Me.cmdRemove.Location = New System.Drawing.Point(301, 106)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.Size = New System.Drawing.Size(75, 25)
        Me.cmdRemove.TabIndex = 1
        Me.cmdRemove.Text = "&Remove"
        '
        'cmdAdd
        '
        Me.cmdAdd.Location = New System.Drawing.Point(220, 106)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(75, 25)
        Me.cmdAdd.TabIndex = 0
        Me.cmdAdd.Text = "&Add"
        '
        'gbxTaskProperties
        '
        Me.gbxTaskProperties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
        Me.gbxTaskProperties.Controls.Add(Me.txtTaskTitle)
        Me.gbxTaskProperties.Controls.Add(Me.lblPriority)
        Me.gbxTaskProperties.Controls.Add(Me.rbtnPriority)
        Me.gbxTaskProperties.Controls.Add(Me.dtpDueDate)
        Me.gbxTaskProperties.Controls.Add(Me.lblDueDate)
        Me.gbxTaskProperties.Controls.Add(Me.lblTaskTitle)
        Me.gbxTaskProperties.Location = New System.Drawing.Point(12, 12)
        Me.gbxTaskProperties.Name = "gbxTaskProperties"
        Me.gbxTaskProperties.Size = New System.Drawing.Size(464, 102)
        Me.gbxTaskProperties.TabIndex = 0
        Me.gbxTaskProperties.Text = "Task Properties"
        '
        'txtTaskTitle
        '
        Me.txtTaskTitle.EditValue = ""
        Me.txtTaskTitle.Location = New System.Drawing.Point(80, 26)
        Me.txtTaskTitle.Name = "txtTaskTitle"
        Me.txtTaskTitle.Size = New System.Drawing.Size(376, 40)
        Me.txtTaskTitle.TabIndex = 0
        '
        'lblPriority
        '
        Me.lblPriority.Location = New System.Drawing.Point(280, 72)
        Me.lblPriority.Name = "lblPriority"
        Me.lblPriority.Size = New System.Drawing.Size(48, 24)
        Me.lblPriority.TabIndex = 43
        Me.lblPriority.Text = "Priority:"
        Me.lblPriority.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'rbtnPriority
        '
        Me.rbtnPriority.Location = New System.Drawing.Point(328, 72)
        Me.rbtnPriority.Name = "rbtnPriority"
        Me.rbtnPriority.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.rbtnPriority.Properties.Appearance.Options.UseBackColor = True
        Me.rbtnPriority.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.rbtnPriority.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "High"), New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Normal")})
        Me.rbtnPriority.Size = New System.Drawing.Size(120, 24)
        Me.rbtnPriority.TabIndex = 2
        '
        'dtpDueDate
        '
        Me.dtpDueDate.EditValue = New Date(2005, 8, 10, 18, 15, 42, 687)
        Me.dtpDueDate.Location = New System.Drawing.Point(80, 72)
        Me.dtpDueDate.Name = "dtpDueDate"
        Me.dtpDueDate.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.dtpDueDate.Size = New System.Drawing.Size(88, 22)
        Me.dtpDueDate.TabIndex = 1
        '
        'lblDueDate
        '
        Me.lblDueDate.Location = New System.Drawing.Point(24, 70)
        Me.lblDueDate.Name = "lblDueDate"
        Me.lblDueDate.Size = New System.Drawing.Size(56, 22)
        Me.lblDueDate.TabIndex = 40
        Me.lblDueDate.Text = "Due Date:"
        Me.lblDueDate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTaskTitle
        '
        Me.lblTaskTitle.Location = New System.Drawing.Point(48, 26)
        Me.lblTaskTitle.Name = "lblTaskTitle"
        Me.lblTaskTitle.Size = New System.Drawing.Size(32, 16)
        Me.lblTaskTitle.TabIndex = 39
        Me.lblTaskTitle.Text = "Task:"
        '
        'gbxTaskRecurrence
        '
        Me.gbxTaskRecurrence.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
        Me.gbxTaskRecurrence.Controls.Add(Me.cbxRepeatTask)
        Me.gbxTaskRecurrence.Controls.Add(Me.rbtnTaskRecurrence)
        Me.gbxTaskRecurrence.Location = New System.Drawing.Point(12, 194)
        Me.gbxTaskRecurrence.Name = "gbxTaskRecurrence"
        Me.gbxTaskRecurrence.Size = New System.Drawing.Size(464, 56)
        Me.gbxTaskRecurrence.TabIndex = 2
        Me.gbxTaskRecurrence.Text = "Task Recurrence Pattern"
        '
        'cbxRepeatTask
        '
        Me.cbxRepeatTask.Location = New System.Drawing.Point(24, 24)
        Me.cbxRepeatTask.Name = "cbxRepeatTask"
        Me.cbxRepeatTask.Properties.Caption = "Repeat Task"
        Me.cbxRepeatTask.Size = New System.Drawing.Size(88, 18)
        Me.cbxRepeatTask.TabIndex = 6
        '
        'rbtnTaskRecurrence
        '
        Me.rbtnTaskRecurrence.Location = New System.Drawing.Point(128, 24)
        Me.rbtnTaskRecurrence.Name = "rbtnTaskRecurrence"
        Me.rbtnTaskRecurrence.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.rbtnTaskRecurrence.Properties.Appearance.Options.UseBackColor = True
        Me.rbtnTaskRecurrence.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.rbtnTaskRecurrence.Properties.Enabled = False
        Me.rbtnTaskRecurrence.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Daily"), New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Weekly"), New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Monthly"), New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Yearly")})
        Me.rbtnTaskRecurrence.Size = New System.Drawing.Size(296, 24)
        Me.rbtnTaskRecurrence.TabIndex = 7
        '
        'gbxReminder
        '
        Me.gbxReminder.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
        Me.gbxReminder.Controls.Add(Me.pnlReminder)
        Me.gbxReminder.Controls.Add(Me.cbxReminder)
        Me.gbxReminder.Location = New System.Drawing.Point(12, 122)
        Me.gbxReminder.Name = "gbxReminder"
        Me.gbxReminder.Size = New System.Drawing.Size(464, 62)
        Me.gbxReminder.TabIndex = 1
        Me.gbxReminder.Text = "Reminder"
        '
        'pnlReminder
        '
        Me.pnlReminder.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlReminder.Controls.Add(Me.dtpReminderTime)
        Me.pnlReminder.Controls.Add(Me.lblTime)
        Me.pnlReminder.Controls.Add(Me.lblReminderDate)
        Me.pnlReminder.Controls.Add(Me.dtpReminderDate)
        Me.pnlReminder.Enabled = False
        Me.pnlReminder.Location = New System.Drawing.Point(96, 24)
        Me.pnlReminder.Name = "pnlReminder"
        Me.pnlReminder.Size = New System.Drawing.Size(328, 32)
        Me.pnlReminder.TabIndex = 5
        Me.pnlReminder.Text = "PanelControl1"
        '
        'dtpReminderTime
        '
        Me.dtpReminderTime.EditValue = Nothing
        Me.dtpReminderTime.Location = New System.Drawing.Point(232, 6)
        Me.dtpReminderTime.Name = "dtpReminderTime"
        Me.dtpReminderTime.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.dtpReminderTime.Properties.DisplayFormat.FormatString = "hh:mm tt"
        Me.dtpReminderTime.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.dtpReminderTime.Properties.EditFormat.FormatString = "d"
        Me.dtpReminderTime.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.dtpReminderTime.Properties.Mask.EditMask = "t"
        Me.dtpReminderTime.Size = New System.Drawing.Size(72, 22)
        Me.dtpReminderTime.TabIndex = 5
        '
        'lblTime
        '
        Me.lblTime.Location = New System.Drawing.Point(184, 10)
        Me.lblTime.Name = "lblTime"
        Me.lblTime.Size = New System.Drawing.Size(48, 16)
        Me.lblTime.TabIndex = 6
        Me.lblTime.Text = "At Time:"
        '
        'lblReminderDate
        '
        Me.lblReminderDate.Location = New System.Drawing.Point(37, 9)
        Me.lblReminderDate.Name = "lblReminderDate"
        Me.lblReminderDate.Size = New System.Drawing.Size(32, 16)
        Me.lblReminderDate.TabIndex = 5
        Me.lblReminderDate.Text = "Date:"
        '
        'dtpReminderDate
        '
        Me.dtpReminderDate.EditValue = Nothing
        Me.dtpReminderDate.Location = New System.Drawing.Point(69, 6)
        Me.dtpReminderDate.Name = "dtpReminderDate"
        Me.dtpReminderDate.Properties.AllowNullInput = DevExpress.Utils.DefaultBoolean.[False]
        Me.dtpReminderDate.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.dtpReminderDate.Size = New System.Drawing.Size(88, 22)
        Me.dtpReminderDate.TabIndex = 4
        '
        'cbxReminder
        '
        Me.cbxReminder.Location = New System.Drawing.Point(24, 30)
        Me.cbxReminder.Name = "cbxReminder"
        Me.cbxReminder.Properties.Caption = "Reminder"
        Me.cbxReminder.Size = New System.Drawing.Size(72, 18)
        Me.cbxReminder.TabIndex = 3
        '
        'frmTask
        '
        Me.AcceptButton = Me.cmdSave
        Me.Appearance.BackColor = System.Drawing.SystemColors.Control
        Me.Appearance.Options.UseBackColor = True
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(488, 495)
        Me.Controls.Add(Me.gbxContainer)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTask"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        CType(Me.gbxContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbxContainer.ResumeLayout(False)
        CType(Me.cbxDocuments.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbxDone.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gbxDocuments, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbxDocuments.ResumeLayout(False)
        CType(Me.lbDocuments, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gbxTaskProperties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbxTaskProperties.ResumeLayout(False)
        CType(Me.txtTaskTitle.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rbtnPriority.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtpDueDate.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gbxTaskRecurrence, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbxTaskRecurrence.ResumeLayout(False)
        CType(Me.cbxRepeatTask.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rbtnTaskRecurrence.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gbxReminder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbxReminder.ResumeLayout(False)
        CType(Me.pnlReminder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlReminder.ResumeLayout(False)
        CType(Me.dtpReminderTime.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtpReminderDate.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbxReminder.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
