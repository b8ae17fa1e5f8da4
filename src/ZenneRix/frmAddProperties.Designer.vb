Partial Class frmAddProperties
#Region "Windows Form Designer generated code "
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtProperty = New DevExpress.XtraEditors.TextEdit
        Me.txtDescr = New DevExpress.XtraEditors.TextEdit
        Me.grpProperty = New DevExpress.XtraEditors.GroupControl
        Me.pnlStatic = New DevExpress.XtraEditors.PanelControl
        Me.lblEnter = New System.Windows.Forms.Label
        Me.txtAdd = New DevExpress.XtraEditors.TextEdit
        Me.lbxValue = New DevExpress.XtraEditors.ListBoxControl
        Me.btnAdd = New DevExpress.XtraEditors.SimpleButton
        Me.btnEdit = New DevExpress.XtraEditors.SimpleButton
        Me.btnDelete = New DevExpress.XtraEditors.SimpleButton
        Me.btnSave = New DevExpress.XtraEditors.SimpleButton
        Me.rdoStatic = New DevExpress.XtraEditors.RadioGroup
        Me.pnlData = New DevExpress.XtraEditors.PanelControl
        Me.lblData = New System.Windows.Forms.Label
        Me.cmbData = New DevExpress.XtraEditors.ComboBoxEdit
        Me.rdoUser = New DevExpress.XtraEditors.RadioGroup
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton
        CType(Me.txtProperty.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDescr.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpProperty, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpProperty.SuspendLayout()
        CType(Me.pnlStatic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlStatic.SuspendLayout()
        CType(Me.txtAdd.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lbxValue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rdoStatic.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlData.SuspendLayout()
        CType(Me.cmbData.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rdoUser.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Property Name:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 18)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Description:"
        '
        'txtProperty
        '
        Me.txtProperty.EditValue = ""
        Me.txtProperty.Location = New System.Drawing.Point(104, 5)
        Me.txtProperty.Name = "txtProperty"
        Me.txtProperty.Properties.Appearance.ForeColor = System.Drawing.Color.Black
        Me.txtProperty.Properties.Appearance.Options.UseForeColor = True
        Me.txtProperty.Properties.MaxLength = 200
        Me.txtProperty.Size = New System.Drawing.Size(312, 22)
        Me.txtProperty.TabIndex = 0
        '
        'txtDescr
        '
        Me.txtDescr.EditValue = ""
        Me.txtDescr.Location = New System.Drawing.Point(104, 30)
        Me.txtDescr.Name = "txtDescr"
        Me.txtDescr.Properties.Appearance.ForeColor = System.Drawing.Color.Black
        Me.txtDescr.Properties.Appearance.Options.UseForeColor = True
        Me.txtDescr.Properties.MaxLength = 450
        Me.txtDescr.Size = New System.Drawing.Size(312, 22)
        Me.txtDescr.TabIndex = 1
        '
        'grpProperty
        '
        Me.grpProperty.Controls.Add(Me.pnlStatic)
        Me.grpProperty.Controls.Add(Me.btnSave)
        Me.grpProperty.Controls.Add(Me.rdoStatic)
        Me.grpProperty.Controls.Add(Me.pnlData)
        Me.grpProperty.Controls.Add(Me.rdoUser)
        Me.grpProperty.Controls.Add(Me.btnCancel)
        Me.grpProperty.Location = New System.Drawing.Point(9, 56)
        Me.grpProperty.Name = "grpProperty"
        Me.grpProperty.Size = New System.Drawing.Size(408, 296)
        Me.grpProperty.TabIndex = 2
        Me.grpProperty.Text = "Property Type"
        '
        'pnlStatic
        '
        Me.pnlStatic.Controls.Add(Me.lblEnter)
        Me.pnlStatic.Controls.Add(Me.txtAdd)
        Me.pnlStatic.Controls.Add(Me.lbxValue)
        Me.pnlStatic.Controls.Add(Me.btnAdd)
        Me.pnlStatic.Controls.Add(Me.btnEdit)
        Me.pnlStatic.Controls.Add(Me.btnDelete)
        Me.pnlStatic.Location = New System.Drawing.Point(8, 112)
        Me.pnlStatic.Name = "pnlStatic"
        Me.pnlStatic.Size = New System.Drawing.Size(392, 144)
        Me.pnlStatic.TabIndex = 3
        '
        'lblEnter
        '
        Me.lblEnter.Location = New System.Drawing.Point(8, 11)
        Me.lblEnter.Name = "lblEnter"
        Me.lblEnter.Size = New System.Drawing.Size(72, 16)
        Me.lblEnter.TabIndex = 1
        Me.lblEnter.Text = "Enter Value:"
        '
        'txtAdd
        '
        Me.txtAdd.EditValue = ""
        Me.txtAdd.Location = New System.Drawing.Point(88, 8)
        Me.txtAdd.Name = "txtAdd"
        Me.txtAdd.Properties.Appearance.ForeColor = System.Drawing.Color.Black
        Me.txtAdd.Properties.Appearance.Options.UseForeColor = True
        Me.txtAdd.Properties.MaxLength = 150
        Me.txtAdd.Size = New System.Drawing.Size(200, 22)
        Me.txtAdd.TabIndex = 0
        '
        'lbxValue
        '
        Me.lbxValue.Appearance.ForeColor = System.Drawing.Color.Black
        Me.lbxValue.Appearance.Options.UseForeColor = True
        Me.lbxValue.ItemHeight = 16
        Me.lbxValue.Location = New System.Drawing.Point(88, 35)
        Me.lbxValue.Name = "lbxValue"
        Me.lbxValue.Size = New System.Drawing.Size(200, 96)
        Me.lbxValue.SortOrder = System.Windows.Forms.SortOrder.Ascending
        Me.lbxValue.TabIndex = 5
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(310, 10)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(75, 25)
        Me.btnAdd.TabIndex = 1
        Me.btnAdd.Text = "&Add"
        '
        'btnEdit
        '
        Me.btnEdit.Location = New System.Drawing.Point(310, 42)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(75, 25)
        Me.btnEdit.TabIndex = 2
        Me.btnEdit.Text = "&Edit"
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(310, 74)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 25)
        Me.btnDelete.TabIndex = 3
        Me.btnDelete.Text = "&Delete"
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(242, 262)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 25)
        Me.btnSave.TabIndex = 4
        Me.btnSave.Text = "&Save"
        '
        'rdoStatic
        '
        Me.rdoStatic.Location = New System.Drawing.Point(8, 88)
        Me.rdoStatic.Name = "rdoStatic"
        Me.rdoStatic.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.rdoStatic.Properties.Appearance.Options.UseBackColor = True
        Me.rdoStatic.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.rdoStatic.Properties.GlyphAlignment = DevExpress.Utils.HorzAlignment.Default
        Me.rdoStatic.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Static List")})
        Me.rdoStatic.Size = New System.Drawing.Size(80, 24)
        Me.rdoStatic.TabIndex = 2
        '
        'pnlData
        '
        Me.pnlData.Controls.Add(Me.lblData)
        Me.pnlData.Controls.Add(Me.cmbData)
        Me.pnlData.Location = New System.Drawing.Point(8, 40)
        Me.pnlData.Name = "pnlData"
        Me.pnlData.Size = New System.Drawing.Size(392, 40)
        Me.pnlData.TabIndex = 1
        Me.pnlData.Text = "PanelControl1"
        '
        'lblData
        '
        Me.lblData.Location = New System.Drawing.Point(8, 8)
        Me.lblData.Name = "lblData"
        Me.lblData.Size = New System.Drawing.Size(72, 18)
        Me.lblData.TabIndex = 0
        Me.lblData.Text = "Data Type:"
        '
        'cmbData
        '
        Me.cmbData.EditValue = "Text"
        Me.cmbData.Location = New System.Drawing.Point(88, 8)
        Me.cmbData.Name = "cmbData"
        Me.cmbData.Properties.Appearance.ForeColor = System.Drawing.Color.Black
        Me.cmbData.Properties.Appearance.Options.UseForeColor = True
        Me.cmbData.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbData.Properties.Items.AddRange(New Object() {"Text", "Numeric", "Date"})
        Me.cmbData.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        Me.cmbData.Size = New System.Drawing.Size(128, 22)
        Me.cmbData.TabIndex = 0
        '
        'rdoUser
        '
        Me.rdoUser.Location = New System.Drawing.Point(8, 16)
        Me.rdoUser.Name = "rdoUser"
        Me.rdoUser.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.rdoUser.Properties.Appearance.Options.UseBackColor = True
        Me.rdoUser.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.rdoUser.Properties.GlyphAlignment = DevExpress.Utils.HorzAlignment.Default
        Me.rdoUser.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "User Defined")})
        Me.rdoUser.Size = New System.Drawing.Size(96, 24)
        Me.rdoUser.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(325, 262)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "&Cancel"
        '
        'frmAddProperties
        '
        Me.AcceptButton = Me.btnSave
        Me.Appearance.ForeColor = System.Drawing.Color.Black
        Me.Appearance.Options.UseForeColor = True
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(426, 359)
        Me.Controls.Add(Me.grpProperty)
        Me.Controls.Add(Me.txtDescr)
        Me.Controls.Add(Me.txtProperty)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddProperties"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Create Property"
        CType(Me.txtProperty.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDescr.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpProperty, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpProperty.ResumeLayout(False)
        CType(Me.pnlStatic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlStatic.ResumeLayout(False)
        CType(Me.txtAdd.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lbxValue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rdoStatic.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlData.ResumeLayout(False)
        CType(Me.cmbData.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rdoUser.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents txtProperty As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtDescr As DevExpress.XtraEditors.TextEdit
    Friend WithEvents grpProperty As DevExpress.XtraEditors.GroupControl
    Friend WithEvents pnlData As DevExpress.XtraEditors.PanelControl
    Friend WithEvents rdoUser As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents cmbData As DevExpress.XtraEditors.ComboBoxEdit
	Friend WithEvents lblData As System.Windows.Forms.Label
    Friend WithEvents rdoStatic As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents txtAdd As DevExpress.XtraEditors.TextEdit
	Friend WithEvents lblEnter As System.Windows.Forms.Label
    Friend WithEvents pnlStatic As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lbxValue As DevExpress.XtraEditors.ListBoxControl
	Friend WithEvents btnAdd As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnEdit As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnDelete As DevExpress.XtraEditors.SimpleButton
#End Region 
End Class
