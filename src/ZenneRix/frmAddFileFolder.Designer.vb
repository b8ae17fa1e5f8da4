Partial Class frmAddFileFolder
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents cmbtemp3 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents btnAddFile As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblline As System.Windows.Forms.Label
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lblProfile As System.Windows.Forms.Label
    Friend WithEvents cmbProfile As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblDesc As System.Windows.Forms.Label
    Friend WithEvents txtDesc As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents RepositoryItemComboBox1 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents btnOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents fbd1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ofd1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnRemoveFile As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnSelectAll As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblFileCount As System.Windows.Forms.Label
    Friend WithEvents gdProfile As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridViewProp As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents chkreqfield As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents txtVersionnote As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lbxFile1 As DevExpress.XtraEditors.ImageListBoxControl
    Friend WithEvents lbxFile As System.Windows.Forms.ListView
    Friend WithEvents colFileName As System.Windows.Forms.ColumnHeader
    Friend WithEvents clmParntPath As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnEdit As DevExpress.XtraEditors.SimpleButton

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddFileFolder))
        Me.lblFileCount = New System.Windows.Forms.Label
        Me.lbxFile1 = New DevExpress.XtraEditors.ImageListBoxControl
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.btnAddFile = New DevExpress.XtraEditors.SimpleButton
        Me.btnRemoveFile = New DevExpress.XtraEditors.SimpleButton
        Me.btnSelectAll = New DevExpress.XtraEditors.SimpleButton
        Me.lblline = New System.Windows.Forms.Label
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl
        Me.cmbtemp3 = New DevExpress.XtraEditors.ComboBoxEdit
        Me.gdProfile = New DevExpress.XtraGrid.GridControl
        Me.GridViewProp = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.txtVersionnote = New DevExpress.XtraEditors.TextEdit
        Me.lblVersion = New System.Windows.Forms.Label
        Me.cmbProfile = New DevExpress.XtraEditors.ComboBoxEdit
        Me.lblProfile = New System.Windows.Forms.Label
        Me.txtDesc = New DevExpress.XtraEditors.TextEdit
        Me.lblDesc = New System.Windows.Forms.Label
        Me.RepositoryItemComboBox1 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
        Me.btnOk = New DevExpress.XtraEditors.SimpleButton
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton
        Me.fbd1 = New System.Windows.Forms.FolderBrowserDialog
        Me.ofd1 = New System.Windows.Forms.OpenFileDialog
        Me.lbxFile = New System.Windows.Forms.ListView
        Me.colFileName = New System.Windows.Forms.ColumnHeader
        Me.clmParntPath = New System.Windows.Forms.ColumnHeader
        Me.btnEdit = New DevExpress.XtraEditors.SimpleButton
        CType(Me.lbxFile1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.cmbtemp3.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gdProfile, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridViewProp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtVersionnote.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbProfile.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDesc.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblFileCount
        '
        Me.lblFileCount.Location = New System.Drawing.Point(8, 18)
        Me.lblFileCount.Name = "lblFileCount"
        Me.lblFileCount.Size = New System.Drawing.Size(296, 16)
        Me.lblFileCount.TabIndex = 9
        Me.lblFileCount.Text = "Import:"
        '
        'lbxFile1
        '
        Me.lbxFile1.ImageList = Me.ImageList1
        Me.lbxFile1.ItemHeight = 18
        Me.lbxFile1.Location = New System.Drawing.Point(128, 24)
        Me.lbxFile1.Name = "lbxFile1"
        Me.lbxFile1.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lbxFile1.Size = New System.Drawing.Size(48, 8)
        Me.lbxFile1.SortOrder = System.Windows.Forms.SortOrder.Ascending
        Me.lbxFile1.TabIndex = 3
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "")
        Me.ImageList1.Images.SetKeyName(6, "")
        Me.ImageList1.Images.SetKeyName(7, "")
        Me.ImageList1.Images.SetKeyName(8, "")
        Me.ImageList1.Images.SetKeyName(9, "")
        Me.ImageList1.Images.SetKeyName(10, "")
        '
        'btnAddFile
        '
        Me.btnAddFile.Location = New System.Drawing.Point(400, 13)
        Me.btnAddFile.Name = "btnAddFile"
        Me.btnAddFile.Size = New System.Drawing.Size(75, 25)
        Me.btnAddFile.TabIndex = 6
        Me.btnAddFile.Text = "&Add..."
        Me.btnAddFile.Visible = False
        '
        'btnRemoveFile
        '
        Me.btnRemoveFile.Enabled = False
        Me.btnRemoveFile.Location = New System.Drawing.Point(320, 13)
        Me.btnRemoveFile.Name = "btnRemoveFile"
        Me.btnRemoveFile.Size = New System.Drawing.Size(75, 25)
        Me.btnRemoveFile.TabIndex = 10
        Me.btnRemoveFile.Text = "&Remove Files"
        Me.btnRemoveFile.Visible = False
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Enabled = False
        Me.btnSelectAll.Location = New System.Drawing.Point(400, 13)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(75, 25)
        Me.btnSelectAll.TabIndex = 4
        Me.btnSelectAll.Text = "&Select All"
        Me.btnSelectAll.Visible = False
        '
        'lblline
        '
        Me.lblline.BackColor = System.Drawing.Color.DarkGray
        Me.lblline.Location = New System.Drawing.Point(8, 78)
        Me.lblline.Name = "lblline"
        Me.lblline.Size = New System.Drawing.Size(464, 3)
        Me.lblline.TabIndex = 8
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.cmbtemp3)
        Me.GroupControl1.Controls.Add(Me.gdProfile)
        Me.GroupControl1.Controls.Add(Me.txtVersionnote)
        Me.GroupControl1.Controls.Add(Me.lblVersion)
        Me.GroupControl1.Controls.Add(Me.cmbProfile)
        Me.GroupControl1.Controls.Add(Me.lblProfile)
        Me.GroupControl1.Controls.Add(Me.lbxFile1)
        Me.GroupControl1.Location = New System.Drawing.Point(8, 88)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.ShowCaption = False
        Me.GroupControl1.Size = New System.Drawing.Size(464, 200)
        Me.GroupControl1.TabIndex = 1
        '
        'cmbtemp3
        '
        Me.cmbtemp3.Location = New System.Drawing.Point(298, 24)
        Me.cmbtemp3.Name = "cmbtemp3"
        Me.cmbtemp3.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.cmbtemp3.Properties.Appearance.Options.UseBackColor = True
        Me.cmbtemp3.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbtemp3.Properties.ImmediatePopup = True
        Me.cmbtemp3.Size = New System.Drawing.Size(100, 20)
        Me.cmbtemp3.TabIndex = 1
        Me.cmbtemp3.TabStop = False
        Me.cmbtemp3.Visible = False
        '
        'gdProfile
        '
        Me.gdProfile.EmbeddedNavigator.Name = ""
        Me.gdProfile.Location = New System.Drawing.Point(8, 44)
        Me.gdProfile.MainView = Me.GridViewProp
        Me.gdProfile.Name = "gdProfile"
        Me.gdProfile.Size = New System.Drawing.Size(448, 144)
        Me.gdProfile.TabIndex = 2
        Me.gdProfile.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridViewProp})
        '
        'GridViewProp
        '
        Me.GridViewProp.GridControl = Me.gdProfile
        Me.GridViewProp.Name = "GridViewProp"
        Me.GridViewProp.OptionsCustomization.AllowColumnMoving = False
        Me.GridViewProp.OptionsCustomization.AllowFilter = False
        Me.GridViewProp.OptionsMenu.EnableColumnMenu = False
        Me.GridViewProp.OptionsMenu.EnableFooterMenu = False
        Me.GridViewProp.OptionsMenu.EnableGroupPanelMenu = False
        Me.GridViewProp.OptionsNavigation.EnterMoveNextColumn = True
        Me.GridViewProp.OptionsSelection.EnableAppearanceFocusedRow = False
        Me.GridViewProp.OptionsView.ShowFilterPanel = False
        Me.GridViewProp.OptionsView.ShowGroupPanel = False
        Me.GridViewProp.OptionsView.ShowIndicator = False
        '
        'txtVersionnote
        '
        Me.txtVersionnote.EditValue = ""
        Me.txtVersionnote.Location = New System.Drawing.Point(8, 256)
        Me.txtVersionnote.Name = "txtVersionnote"
        Me.txtVersionnote.Properties.Appearance.ForeColor = System.Drawing.Color.Black
        Me.txtVersionnote.Properties.Appearance.Options.UseForeColor = True
        Me.txtVersionnote.Size = New System.Drawing.Size(528, 20)
        Me.txtVersionnote.TabIndex = 7
        Me.txtVersionnote.Visible = False
        '
        'lblVersion
        '
        Me.lblVersion.Location = New System.Drawing.Point(8, 240)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(88, 16)
        Me.lblVersion.TabIndex = 5
        Me.lblVersion.Text = "Version Notes:"
        Me.lblVersion.Visible = False
        '
        'cmbProfile
        '
        Me.cmbProfile.EditValue = ""
        Me.cmbProfile.Location = New System.Drawing.Point(53, 15)
        Me.cmbProfile.Name = "cmbProfile"
        Me.cmbProfile.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbProfile.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        Me.cmbProfile.Size = New System.Drawing.Size(152, 20)
        Me.cmbProfile.TabIndex = 0
        '
        'lblProfile
        '
        Me.lblProfile.Location = New System.Drawing.Point(8, 18)
        Me.lblProfile.Name = "lblProfile"
        Me.lblProfile.Size = New System.Drawing.Size(64, 16)
        Me.lblProfile.TabIndex = 4
        Me.lblProfile.Text = "Profile:"
        '
        'txtDesc
        '
        Me.txtDesc.EditValue = ""
        Me.txtDesc.Location = New System.Drawing.Point(72, 48)
        Me.txtDesc.Name = "txtDesc"
        Me.txtDesc.Properties.Appearance.ForeColor = System.Drawing.Color.Black
        Me.txtDesc.Properties.Appearance.Options.UseForeColor = True
        Me.txtDesc.Properties.MaxLength = 475
        Me.txtDesc.Size = New System.Drawing.Size(400, 20)
        Me.txtDesc.TabIndex = 0
        '
        'lblDesc
        '
        Me.lblDesc.Location = New System.Drawing.Point(5, 48)
        Me.lblDesc.Name = "lblDesc"
        Me.lblDesc.Size = New System.Drawing.Size(64, 16)
        Me.lblDesc.TabIndex = 8
        Me.lblDesc.Text = "Description:"
        '
        'RepositoryItemComboBox1
        '
        Me.RepositoryItemComboBox1.AutoHeight = False
        Me.RepositoryItemComboBox1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox1.Name = "RepositoryItemComboBox1"
        '
        'btnOk
        '
        Me.btnOk.Enabled = False
        Me.btnOk.Location = New System.Drawing.Point(320, 296)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 25)
        Me.btnOk.TabIndex = 2
        Me.btnOk.Text = "&Import"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(400, 296)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "&Cancel"
        '
        'lbxFile
        '
        Me.lbxFile.BackColor = System.Drawing.SystemColors.Window
        Me.lbxFile.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colFileName, Me.clmParntPath})
        Me.lbxFile.ForeColor = System.Drawing.Color.Black
        Me.lbxFile.FullRowSelect = True
        Me.lbxFile.ImeMode = System.Windows.Forms.ImeMode.On
        Me.lbxFile.Location = New System.Drawing.Point(16, 48)
        Me.lbxFile.Name = "lbxFile"
        Me.lbxFile.Size = New System.Drawing.Size(456, 72)
        Me.lbxFile.SmallImageList = Me.ImageList1
        Me.lbxFile.Sorting = System.Windows.Forms.SortOrder.Descending
        Me.lbxFile.StateImageList = Me.ImageList1
        Me.lbxFile.TabIndex = 12
        Me.lbxFile.UseCompatibleStateImageBehavior = False
        Me.lbxFile.View = System.Windows.Forms.View.Details
        Me.lbxFile.Visible = False
        '
        'colFileName
        '
        Me.colFileName.Text = "FileName"
        Me.colFileName.Width = 540
        '
        'clmParntPath
        '
        Me.clmParntPath.Text = "ParentPath"
        Me.clmParntPath.Width = 0
        '
        'btnEdit
        '
        Me.btnEdit.Location = New System.Drawing.Point(234, 13)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(80, 25)
        Me.btnEdit.TabIndex = 9
        Me.btnEdit.Text = "&Add/Remove..."
        Me.btnEdit.Visible = False
        '
        'frmAddFileFolder
        '
        Me.AcceptButton = Me.btnOk
        Me.Appearance.ForeColor = System.Drawing.Color.Black
        Me.Appearance.Options.UseForeColor = True
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(482, 327)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.GroupControl1)
        Me.Controls.Add(Me.lblline)
        Me.Controls.Add(Me.btnRemoveFile)
        Me.Controls.Add(Me.btnAddFile)
        Me.Controls.Add(Me.lbxFile)
        Me.Controls.Add(Me.txtDesc)
        Me.Controls.Add(Me.lblDesc)
        Me.Controls.Add(Me.btnEdit)
        Me.Controls.Add(Me.lblFileCount)
        Me.Controls.Add(Me.btnSelectAll)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddFileFolder"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.lbxFile1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        CType(Me.cmbtemp3.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gdProfile, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridViewProp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVersionnote.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbProfile.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDesc.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
