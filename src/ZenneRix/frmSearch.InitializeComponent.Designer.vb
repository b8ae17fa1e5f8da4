Partial Class frmSearch
    Inherits DevExpress.XtraEditors.XtraForm

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim SerializableAppearanceObject2 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject
        Me.gbxSimpleSearch = New DevExpress.XtraEditors.GroupControl
        Me.gbxCriteria = New DevExpress.XtraEditors.GroupControl
        Me.btnEditPath = New DevExpress.XtraEditors.ButtonEdit
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmbOwner = New DevExpress.XtraEditors.ComboBoxEdit
        Me.cmbCheckOut = New DevExpress.XtraEditors.ComboBoxEdit
        Me.lblOwner = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.gbxSearch = New DevExpress.XtraEditors.GroupControl
        Me.Label5 = New System.Windows.Forms.Label
        Me.cbkVersionNote = New DevExpress.XtraEditors.CheckEdit
        Me.cbkContent = New DevExpress.XtraEditors.CheckEdit
        Me.cbkDescription = New DevExpress.XtraEditors.CheckEdit
        Me.cbkFileName = New DevExpress.XtraEditors.CheckEdit
        Me.rbtnOpt = New DevExpress.XtraEditors.RadioGroup
        Me.tbxSearchText = New DevExpress.XtraEditors.TextEdit
        Me.rbtnVersion = New DevExpress.XtraEditors.RadioGroup
        Me.lblVersion = New System.Windows.Forms.Label
        Me.lblTitle = New System.Windows.Forms.Label
        Me.gdProfile = New DevExpress.XtraGrid.GridControl
        Me.GridViewProp = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.gbxOtherDet = New DevExpress.XtraEditors.GroupControl
        Me.cbkSize = New DevExpress.XtraEditors.CheckEdit
        Me.gbkSize = New DevExpress.XtraEditors.GroupControl
        Me.Label3 = New System.Windows.Forms.Label
        Me.spnSize = New DevExpress.XtraEditors.SpinEdit
        Me.cmbSize = New DevExpress.XtraEditors.ComboBoxEdit
        Me.gbxDate = New DevExpress.XtraEditors.GroupControl
        Me.rbtnDays = New DevExpress.XtraEditors.RadioGroup
        Me.rbtnDate = New DevExpress.XtraEditors.RadioGroup
        Me.lblDay = New System.Windows.Forms.Label
        Me.spnDays = New DevExpress.XtraEditors.SpinEdit
        Me.lblDays = New System.Windows.Forms.Label
        Me.dtpThrough = New DevExpress.XtraEditors.DateEdit
        Me.lblThrough = New System.Windows.Forms.Label
        Me.dtpFrom = New DevExpress.XtraEditors.DateEdit
        Me.lblBetween = New System.Windows.Forms.Label
        Me.cmbDate = New DevExpress.XtraEditors.ComboBoxEdit
        Me.cbkDate = New DevExpress.XtraEditors.CheckEdit
        Me.gbxAdvSearch = New DevExpress.XtraEditors.GroupControl
        Me.btnRemove = New DevExpress.XtraEditors.SimpleButton
        Me.gdSearch = New DevExpress.XtraGrid.GridControl
        Me.GridViewSearch = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.cmbProfile = New DevExpress.XtraEditors.ComboBoxEdit
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnAddCondition = New DevExpress.XtraEditors.SimpleButton
        Me.btnAdvSearch = New DevExpress.XtraEditors.SimpleButton
        Me.btnResult = New DevExpress.XtraEditors.SimpleButton
        Me.btnClose = New DevExpress.XtraEditors.SimpleButton
        CType(Me.gbxSimpleSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbxSimpleSearch.SuspendLayout()
        CType(Me.gbxCriteria, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbxCriteria.SuspendLayout()
        CType(Me.btnEditPath.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbOwner.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbCheckOut.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gbxSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbxSearch.SuspendLayout()
        CType(Me.cbkVersionNote.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbkContent.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbkDescription.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbkFileName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rbtnOpt.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbxSearchText.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rbtnVersion.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gdProfile, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridViewProp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gbxOtherDet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbxOtherDet.SuspendLayout()
        CType(Me.cbkSize.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gbkSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbkSize.SuspendLayout()
        CType(Me.spnSize.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbSize.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gbxDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbxDate.SuspendLayout()
        CType(Me.rbtnDays.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rbtnDate.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spnDays.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtpThrough.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtpFrom.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbDate.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbkDate.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gbxAdvSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbxAdvSearch.SuspendLayout()
        CType(Me.gdSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridViewSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbProfile.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gbxSimpleSearch
        '
        Me.gbxSimpleSearch.Controls.Add(Me.gbxCriteria)
        Me.gbxSimpleSearch.Controls.Add(Me.gbxSearch)
        Me.gbxSimpleSearch.Controls.Add(Me.lblTitle)
        Me.gbxSimpleSearch.Location = New System.Drawing.Point(8, 6)
        Me.gbxSimpleSearch.Name = "gbxSimpleSearch"
        Me.gbxSimpleSearch.ShowCaption = False
        Me.gbxSimpleSearch.Size = New System.Drawing.Size(340, 254)
        Me.gbxSimpleSearch.TabIndex = 0
        '
        'gbxCriteria
        '
        Me.gbxCriteria.Controls.Add(Me.btnEditPath)
        Me.gbxCriteria.Controls.Add(Me.Label2)
        Me.gbxCriteria.Controls.Add(Me.cmbOwner)
        Me.gbxCriteria.Controls.Add(Me.cmbCheckOut)
        Me.gbxCriteria.Controls.Add(Me.lblOwner)
        Me.gbxCriteria.Controls.Add(Me.Label4)
        Me.gbxCriteria.Location = New System.Drawing.Point(8, 188)
        Me.gbxCriteria.Name = "gbxCriteria"
        Me.gbxCriteria.ShowCaption = False
        Me.gbxCriteria.Size = New System.Drawing.Size(324, 60)
        Me.gbxCriteria.TabIndex = 2
        '
        'btnEditPath
        '
        Me.btnEditPath.EditValue = ""
        Me.btnEditPath.Location = New System.Drawing.Point(8, 28)
        Me.btnEditPath.Name = "btnEditPath"
        Me.btnEditPath.Properties.Appearance.BackColor = System.Drawing.SystemColors.Control
        Me.btnEditPath.Properties.Appearance.Options.UseBackColor = True
        Me.btnEditPath.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.btnEditPath.Properties.HideSelection = False
        Me.btnEditPath.Properties.ReadOnly = True
        Me.btnEditPath.Size = New System.Drawing.Size(308, 20)
        Me.btnEditPath.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(46, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Look In:"
        '
        'cmbOwner
        '
        Me.cmbOwner.EditValue = ""
        Me.cmbOwner.Location = New System.Drawing.Point(52, 28)
        Me.cmbOwner.Name = "cmbOwner"
        Me.cmbOwner.Properties.Appearance.BackColor = System.Drawing.Color.White
        Me.cmbOwner.Properties.Appearance.Options.UseBackColor = True
        SerializableAppearanceObject2.BackColor2 = System.Drawing.Color.Transparent
        Me.cmbOwner.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo, "", -1, True, True, False, DevExpress.Utils.HorzAlignment.Center, Nothing, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject2)})
        Me.cmbOwner.Properties.Mask.AutoComplete = DevExpress.XtraEditors.Mask.AutoCompleteType.None
        Me.cmbOwner.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbOwner.Properties.ValidateOnEnterKey = True
        Me.cmbOwner.Size = New System.Drawing.Size(96, 20)
        Me.cmbOwner.TabIndex = 1
        Me.cmbOwner.Visible = False
        '
        'cmbCheckOut
        '
        Me.cmbCheckOut.EditValue = ""
        Me.cmbCheckOut.Location = New System.Drawing.Point(224, 28)
        Me.cmbCheckOut.Name = "cmbCheckOut"
        Me.cmbCheckOut.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbCheckOut.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbCheckOut.Size = New System.Drawing.Size(96, 20)
        Me.cmbCheckOut.TabIndex = 2
        Me.cmbCheckOut.Visible = False
        '
        'lblOwner
        '
        Me.lblOwner.AutoSize = True
        Me.lblOwner.Location = New System.Drawing.Point(8, 32)
        Me.lblOwner.Name = "lblOwner"
        Me.lblOwner.Size = New System.Drawing.Size(43, 13)
        Me.lblOwner.TabIndex = 31
        Me.lblOwner.Text = "Owner:"
        Me.lblOwner.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(152, 32)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(74, 13)
        Me.Label4.TabIndex = 34
        Me.Label4.Text = "Check out by:"
        Me.Label4.Visible = False
        '
        'gbxSearch
        '
        Me.gbxSearch.Controls.Add(Me.Label5)
        Me.gbxSearch.Controls.Add(Me.cbkVersionNote)
        Me.gbxSearch.Controls.Add(Me.cbkContent)
        Me.gbxSearch.Controls.Add(Me.cbkDescription)
        Me.gbxSearch.Controls.Add(Me.cbkFileName)
        Me.gbxSearch.Controls.Add(Me.rbtnOpt)
        Me.gbxSearch.Controls.Add(Me.tbxSearchText)
        Me.gbxSearch.Controls.Add(Me.rbtnVersion)
        Me.gbxSearch.Controls.Add(Me.lblVersion)
        Me.gbxSearch.Location = New System.Drawing.Point(8, 26)
        Me.gbxSearch.Name = "gbxSearch"
        Me.gbxSearch.ShowCaption = False
        Me.gbxSearch.Size = New System.Drawing.Size(324, 158)
        Me.gbxSearch.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Location = New System.Drawing.Point(8, 52)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(308, 2)
        Me.Label5.TabIndex = 2
        '
        'cbkVersionNote
        '
        Me.cbkVersionNote.Location = New System.Drawing.Point(8, 129)
        Me.cbkVersionNote.Name = "cbkVersionNote"
        Me.cbkVersionNote.Properties.Caption = "Search in Version notes"
        Me.cbkVersionNote.Size = New System.Drawing.Size(156, 19)
        Me.cbkVersionNote.TabIndex = 5
        '
        'cbkContent
        '
        Me.cbkContent.Location = New System.Drawing.Point(8, 105)
        Me.cbkContent.Name = "cbkContent"
        Me.cbkContent.Properties.Caption = "Search in text inside files"
        Me.cbkContent.Size = New System.Drawing.Size(156, 19)
        Me.cbkContent.TabIndex = 4
        '
        'cbkDescription
        '
        Me.cbkDescription.Location = New System.Drawing.Point(8, 81)
        Me.cbkDescription.Name = "cbkDescription"
        Me.cbkDescription.Properties.Caption = "Search in Description"
        Me.cbkDescription.Size = New System.Drawing.Size(156, 19)
        Me.cbkDescription.TabIndex = 3
        '
        'cbkFileName
        '
        Me.cbkFileName.Location = New System.Drawing.Point(8, 57)
        Me.cbkFileName.Name = "cbkFileName"
        Me.cbkFileName.Properties.Caption = "Search in File Name"
        Me.cbkFileName.Size = New System.Drawing.Size(156, 19)
        Me.cbkFileName.TabIndex = 2
        '
        'rbtnOpt
        '
        Me.rbtnOpt.Location = New System.Drawing.Point(68, 29)
        Me.rbtnOpt.Name = "rbtnOpt"
        Me.rbtnOpt.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.rbtnOpt.Properties.Appearance.Options.UseBackColor = True
        Me.rbtnOpt.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.rbtnOpt.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Any word"), New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "All words"), New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Exact phrase")})
        Me.rbtnOpt.Size = New System.Drawing.Size(248, 24)
        Me.rbtnOpt.TabIndex = 1
        '
        'tbxSearchText
        '
        Me.tbxSearchText.EditValue = ""
        Me.tbxSearchText.Location = New System.Drawing.Point(8, 8)
        Me.tbxSearchText.Name = "tbxSearchText"
        Me.tbxSearchText.Properties.MaxLength = 100
        Me.tbxSearchText.Size = New System.Drawing.Size(308, 20)
        Me.tbxSearchText.TabIndex = 0
        '
        'rbtnVersion
        '
        Me.rbtnVersion.Location = New System.Drawing.Point(172, 104)
        Me.rbtnVersion.Name = "rbtnVersion"
        Me.rbtnVersion.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.rbtnVersion.Properties.Appearance.Options.UseBackColor = True
        Me.rbtnVersion.Properties.AppearanceFocused.Options.UseTextOptions = True
        Me.rbtnVersion.Properties.AppearanceFocused.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.rbtnVersion.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.rbtnVersion.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Most Recent Version"), New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "All Versions")})
        Me.rbtnVersion.Size = New System.Drawing.Size(148, 48)
        Me.rbtnVersion.TabIndex = 6
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.Location = New System.Drawing.Point(256, 128)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(46, 13)
        Me.lblVersion.TabIndex = 7
        Me.lblVersion.Text = "Version:"
        '
        'lblTitle
        '
        Me.lblTitle.Location = New System.Drawing.Point(16, 8)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(80, 14)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "Search Text"
        '
        'gdProfile
        '
        Me.gdProfile.EmbeddedNavigator.Name = ""
        Me.gdProfile.Location = New System.Drawing.Point(4, 48)
        Me.gdProfile.MainView = Me.GridViewProp
        Me.gdProfile.Name = "gdProfile"
        Me.gdProfile.Size = New System.Drawing.Size(544, 100)
        Me.gdProfile.TabIndex = 2
        Me.gdProfile.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridViewProp})
        '
        'GridViewProp
        '
        Me.GridViewProp.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.GridViewProp.GridControl = Me.gdProfile
        Me.GridViewProp.Name = "GridViewProp"
        Me.GridViewProp.OptionsCustomization.AllowColumnMoving = False
        Me.GridViewProp.OptionsCustomization.AllowFilter = False
        Me.GridViewProp.OptionsView.ShowFilterPanel = False
        Me.GridViewProp.OptionsView.ShowGroupPanel = False
        Me.GridViewProp.OptionsView.ShowIndicator = False
        '
        'gbxOtherDet
        '
        Me.gbxOtherDet.Controls.Add(Me.cbkSize)
        Me.gbxOtherDet.Controls.Add(Me.gbkSize)
        Me.gbxOtherDet.Controls.Add(Me.gbxDate)
        Me.gbxOtherDet.Controls.Add(Me.cbkDate)
        Me.gbxOtherDet.Location = New System.Drawing.Point(348, 6)
        Me.gbxOtherDet.Name = "gbxOtherDet"
        Me.gbxOtherDet.ShowCaption = False
        Me.gbxOtherDet.Size = New System.Drawing.Size(216, 254)
        Me.gbxOtherDet.TabIndex = 1
        '
        'cbkSize
        '
        Me.cbkSize.Location = New System.Drawing.Point(8, 145)
        Me.cbkSize.Name = "cbkSize"
        Me.cbkSize.Properties.Caption = "Size"
        Me.cbkSize.Size = New System.Drawing.Size(56, 19)
        Me.cbkSize.TabIndex = 12
        '
        'gbkSize
        '
        Me.gbkSize.Controls.Add(Me.Label3)
        Me.gbkSize.Controls.Add(Me.spnSize)
        Me.gbkSize.Controls.Add(Me.cmbSize)
        Me.gbkSize.Enabled = False
        Me.gbkSize.Location = New System.Drawing.Point(8, 168)
        Me.gbkSize.Name = "gbkSize"
        Me.gbkSize.ShowCaption = False
        Me.gbkSize.Size = New System.Drawing.Size(200, 37)
        Me.gbkSize.TabIndex = 11
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(172, 12)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(24, 16)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "KB"
        '
        'spnSize
        '
        Me.spnSize.EditValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.spnSize.Location = New System.Drawing.Point(98, 8)
        Me.spnSize.Name = "spnSize"
        Me.spnSize.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton})
        Me.spnSize.Properties.IsFloatValue = False
        Me.spnSize.Properties.Mask.EditMask = "N00"
        Me.spnSize.Properties.MaxValue = New Decimal(New Integer() {1215752192, 23, 0, 0})
        Me.spnSize.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.spnSize.Size = New System.Drawing.Size(66, 20)
        Me.spnSize.TabIndex = 1
        '
        'cmbSize
        '
        Me.cmbSize.EditValue = ""
        Me.cmbSize.Location = New System.Drawing.Point(8, 8)
        Me.cmbSize.Name = "cmbSize"
        Me.cmbSize.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbSize.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbSize.Size = New System.Drawing.Size(86, 20)
        Me.cmbSize.TabIndex = 0
        '
        'gbxDate
        '
        Me.gbxDate.Controls.Add(Me.rbtnDays)
        Me.gbxDate.Controls.Add(Me.rbtnDate)
        Me.gbxDate.Controls.Add(Me.lblDay)
        Me.gbxDate.Controls.Add(Me.spnDays)
        Me.gbxDate.Controls.Add(Me.lblDays)
        Me.gbxDate.Controls.Add(Me.dtpThrough)
        Me.gbxDate.Controls.Add(Me.lblThrough)
        Me.gbxDate.Controls.Add(Me.dtpFrom)
        Me.gbxDate.Controls.Add(Me.lblBetween)
        Me.gbxDate.Controls.Add(Me.cmbDate)
        Me.gbxDate.Enabled = False
        Me.gbxDate.Location = New System.Drawing.Point(9, 26)
        Me.gbxDate.Name = "gbxDate"
        Me.gbxDate.ShowCaption = False
        Me.gbxDate.Size = New System.Drawing.Size(200, 106)
        Me.gbxDate.TabIndex = 10
        '
        'rbtnDays
        '
        Me.rbtnDays.Location = New System.Drawing.Point(8, 76)
        Me.rbtnDays.Name = "rbtnDays"
        Me.rbtnDays.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.rbtnDays.Properties.Appearance.Options.UseBackColor = True
        Me.rbtnDays.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.rbtnDays.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Between")})
        Me.rbtnDays.Size = New System.Drawing.Size(24, 24)
        Me.rbtnDays.TabIndex = 11
        '
        'rbtnDate
        '
        Me.rbtnDate.Location = New System.Drawing.Point(8, 32)
        Me.rbtnDate.Name = "rbtnDate"
        Me.rbtnDate.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.rbtnDate.Properties.Appearance.Options.UseBackColor = True
        Me.rbtnDate.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.rbtnDate.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Between")})
        Me.rbtnDate.Size = New System.Drawing.Size(24, 24)
        Me.rbtnDate.TabIndex = 10
        '
        'lblDay
        '
        Me.lblDay.Location = New System.Drawing.Point(160, 84)
        Me.lblDay.Name = "lblDay"
        Me.lblDay.Size = New System.Drawing.Size(32, 16)
        Me.lblDay.TabIndex = 17
        Me.lblDay.Text = "Days"
        '
        'spnDays
        '
        Me.spnDays.EditValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.spnDays.Location = New System.Drawing.Point(88, 80)
        Me.spnDays.Name = "spnDays"
        Me.spnDays.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton})
        Me.spnDays.Properties.IsFloatValue = False
        Me.spnDays.Properties.Mask.EditMask = "N00"
        Me.spnDays.Properties.MaxValue = New Decimal(New Integer() {365, 0, 0, 0})
        Me.spnDays.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.spnDays.Size = New System.Drawing.Size(64, 20)
        Me.spnDays.TabIndex = 3
        '
        'lblDays
        '
        Me.lblDays.AutoSize = True
        Me.lblDays.Location = New System.Drawing.Point(31, 80)
        Me.lblDays.Name = "lblDays"
        Me.lblDays.Size = New System.Drawing.Size(56, 13)
        Me.lblDays.TabIndex = 15
        Me.lblDays.Text = "In the last"
        '
        'dtpThrough
        '
        Me.dtpThrough.EditValue = New Date(CType(0, Long))
        Me.dtpThrough.Location = New System.Drawing.Point(72, 56)
        Me.dtpThrough.Name = "dtpThrough"
        Me.dtpThrough.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.dtpThrough.Size = New System.Drawing.Size(120, 20)
        Me.dtpThrough.TabIndex = 2
        '
        'lblThrough
        '
        Me.lblThrough.AutoSize = True
        Me.lblThrough.Location = New System.Drawing.Point(20, 56)
        Me.lblThrough.Name = "lblThrough"
        Me.lblThrough.Size = New System.Drawing.Size(47, 13)
        Me.lblThrough.TabIndex = 9
        Me.lblThrough.Text = "Through"
        '
        'dtpFrom
        '
        Me.dtpFrom.EditValue = New Date(CType(0, Long))
        Me.dtpFrom.Location = New System.Drawing.Point(72, 32)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.dtpFrom.Size = New System.Drawing.Size(120, 20)
        Me.dtpFrom.TabIndex = 1
        '
        'lblBetween
        '
        Me.lblBetween.AutoSize = True
        Me.lblBetween.Location = New System.Drawing.Point(36, 36)
        Me.lblBetween.Name = "lblBetween"
        Me.lblBetween.Size = New System.Drawing.Size(31, 13)
        Me.lblBetween.TabIndex = 7
        Me.lblBetween.Text = "From"
        '
        'cmbDate
        '
        Me.cmbDate.EditValue = ""
        Me.cmbDate.Location = New System.Drawing.Point(8, 8)
        Me.cmbDate.Name = "cmbDate"
        Me.cmbDate.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbDate.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbDate.Size = New System.Drawing.Size(184, 20)
        Me.cmbDate.TabIndex = 0
        '
        'cbkDate
        '
        Me.cbkDate.Location = New System.Drawing.Point(8, 8)
        Me.cbkDate.Name = "cbkDate"
        Me.cbkDate.Properties.Caption = "Date"
        Me.cbkDate.Size = New System.Drawing.Size(56, 19)
        Me.cbkDate.TabIndex = 0
        '
        'gbxAdvSearch
        '
        Me.gbxAdvSearch.Controls.Add(Me.btnRemove)
        Me.gbxAdvSearch.Controls.Add(Me.gdSearch)
        Me.gbxAdvSearch.Controls.Add(Me.gdProfile)
        Me.gbxAdvSearch.Controls.Add(Me.cmbProfile)
        Me.gbxAdvSearch.Controls.Add(Me.Label1)
        Me.gbxAdvSearch.Location = New System.Drawing.Point(8, 296)
        Me.gbxAdvSearch.Name = "gbxAdvSearch"
        Me.gbxAdvSearch.Size = New System.Drawing.Size(556, 156)
        Me.gbxAdvSearch.TabIndex = 5
        Me.gbxAdvSearch.Text = "Profile Search"
        '
        'btnRemove
        '
        Me.btnRemove.Location = New System.Drawing.Point(456, 278)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(92, 25)
        Me.btnRemove.TabIndex = 20
        Me.btnRemove.Text = "&Remove"
        '
        'gdSearch
        '
        Me.gdSearch.EmbeddedNavigator.Name = ""
        Me.gdSearch.Location = New System.Drawing.Point(4, 175)
        Me.gdSearch.MainView = Me.GridViewSearch
        Me.gdSearch.Name = "gdSearch"
        Me.gdSearch.Size = New System.Drawing.Size(544, 96)
        Me.gdSearch.TabIndex = 4
        Me.gdSearch.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridViewSearch})
        '
        'GridViewSearch
        '
        Me.GridViewSearch.GridControl = Me.gdSearch
        Me.GridViewSearch.Name = "GridViewSearch"
        Me.GridViewSearch.OptionsBehavior.Editable = False
        Me.GridViewSearch.OptionsView.ShowGroupPanel = False
        '
        'cmbProfile
        '
        Me.cmbProfile.EditValue = ""
        Me.cmbProfile.Location = New System.Drawing.Point(72, 23)
        Me.cmbProfile.Name = "cmbProfile"
        Me.cmbProfile.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbProfile.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbProfile.Size = New System.Drawing.Size(184, 20)
        Me.cmbProfile.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Profile:"
        '
        'btnAddCondition
        '
        Me.btnAddCondition.Location = New System.Drawing.Point(464, 460)
        Me.btnAddCondition.Name = "btnAddCondition"
        Me.btnAddCondition.Size = New System.Drawing.Size(92, 25)
        Me.btnAddCondition.TabIndex = 19
        Me.btnAddCondition.Text = "Add for Search"
        Me.btnAddCondition.Visible = False
        '
        'btnAdvSearch
        '
        Me.btnAdvSearch.ImageAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.btnAdvSearch.Location = New System.Drawing.Point(8, 266)
        Me.btnAdvSearch.Name = "btnAdvSearch"
        Me.btnAdvSearch.Size = New System.Drawing.Size(108, 25)
        Me.btnAdvSearch.TabIndex = 4
        Me.btnAdvSearch.Text = "&Profile Search"
        '
        'btnResult
        '
        Me.btnResult.Location = New System.Drawing.Point(406, 266)
        Me.btnResult.Name = "btnResult"
        Me.btnResult.Size = New System.Drawing.Size(80, 25)
        Me.btnResult.TabIndex = 2
        Me.btnResult.Text = "&Search"
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(490, 266)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 25)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "&Close"
        '
        'frmSearch
        '
        Me.AcceptButton = Me.btnResult
        Me.Appearance.ForeColor = System.Drawing.Color.Black
        Me.Appearance.Options.UseForeColor = True
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(570, 300)
        Me.Controls.Add(Me.btnAdvSearch)
        Me.Controls.Add(Me.btnResult)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.gbxSimpleSearch)
        Me.Controls.Add(Me.gbxOtherDet)
        Me.Controls.Add(Me.gbxAdvSearch)
        Me.Controls.Add(Me.btnAddCondition)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSearch"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.gbxSimpleSearch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbxSimpleSearch.ResumeLayout(False)
        CType(Me.gbxCriteria, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbxCriteria.ResumeLayout(False)
        Me.gbxCriteria.PerformLayout()
        CType(Me.btnEditPath.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbOwner.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbCheckOut.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gbxSearch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbxSearch.ResumeLayout(False)
        Me.gbxSearch.PerformLayout()
        CType(Me.cbkVersionNote.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbkContent.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbkDescription.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbkFileName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rbtnOpt.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbxSearchText.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rbtnVersion.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gdProfile, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridViewProp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gbxOtherDet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbxOtherDet.ResumeLayout(False)
        CType(Me.cbkSize.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gbkSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbkSize.ResumeLayout(False)
        CType(Me.spnSize.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbSize.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gbxDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbxDate.ResumeLayout(False)
        Me.gbxDate.PerformLayout()
        CType(Me.rbtnDays.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rbtnDate.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spnDays.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtpThrough.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtpFrom.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbDate.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbkDate.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gbxAdvSearch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbxAdvSearch.ResumeLayout(False)
        CType(Me.gdSearch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridViewSearch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbProfile.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
