Partial Public Class frmPref
  Inherits DevExpress.XtraEditors.XtraForm

#Region " Windows Form Designer generated code "

  'Required by the Windows Form Designer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPref))
    Me.NavBarControl2 = New DevExpress.XtraNavBar.NavBarControl()
    Me.NPreference = New DevExpress.XtraNavBar.NavBarGroup()
    Me.nbiGeneral = New DevExpress.XtraNavBar.NavBarItem()
    Me.nbiRepository = New DevExpress.XtraNavBar.NavBarItem()
    Me.nbiTask = New DevExpress.XtraNavBar.NavBarItem()
    Me.nbiProf = New DevExpress.XtraNavBar.NavBarItem()
    Me.nbiIndex = New DevExpress.XtraNavBar.NavBarItem()
    Me.nbiOther = New DevExpress.XtraNavBar.NavBarItem()
    Me.nbiSafe = New DevExpress.XtraNavBar.NavBarItem()
    Me.imgPrf = New System.Windows.Forms.ImageList(Me.components)
    Me.lbltitle = New System.Windows.Forms.Label()
    Me.pnlPref = New DevExpress.XtraEditors.PanelControl()
    Me.btnok = New DevExpress.XtraEditors.SimpleButton()
    Me.btnCancel = New DevExpress.XtraEditors.SimpleButton()
    Me.fbdBackupRestorePath = New System.Windows.Forms.FolderBrowserDialog()
    Me.pnlTree = New DevExpress.XtraEditors.PanelControl()
    Me.trvOption = New DevExpress.XtraTreeList.TreeList()
    Me.trvcoloption = New DevExpress.XtraTreeList.Columns.TreeListColumn()
    Me.lblpict = New System.Windows.Forms.Label()
    Me.pnltitle = New DevExpress.XtraEditors.PanelControl()
    Me.ToolTipController1 = New DevExpress.Utils.ToolTipController(Me.components)
    Me.MCDBurner = New AxMCDBXLib.AxMCDBControl()
    CType(Me.NavBarControl2, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.pnlPref, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.pnlTree, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.pnlTree.SuspendLayout()
    CType(Me.trvOption, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.pnltitle, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.pnltitle.SuspendLayout()
    CType(Me.MCDBurner, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'NavBarControl2
    '
    Me.NavBarControl2.ActiveGroup = Me.NPreference
    Me.NavBarControl2.Dock = System.Windows.Forms.DockStyle.Right
    Me.NavBarControl2.Groups.AddRange(New DevExpress.XtraNavBar.NavBarGroup() {Me.NPreference})
    Me.NavBarControl2.HideGroupCaptions = True
    Me.NavBarControl2.Items.AddRange(New DevExpress.XtraNavBar.NavBarItem() {Me.nbiGeneral, Me.nbiRepository, Me.nbiTask, Me.nbiProf, Me.nbiSafe, Me.nbiOther, Me.nbiIndex})
    Me.NavBarControl2.LargeImages = Me.imgPrf
    Me.NavBarControl2.LinkInterval = 4
    Me.NavBarControl2.Location = New System.Drawing.Point(411, 0)
    Me.NavBarControl2.Name = "NavBarControl2"
    Me.NavBarControl2.Size = New System.Drawing.Size(120, 397)
    Me.NavBarControl2.SmallImages = Me.imgPrf
    Me.NavBarControl2.StoreDefaultPaintStyleName = True
    Me.NavBarControl2.TabIndex = 7
    Me.NavBarControl2.Text = "NavBarControl2"
    Me.NavBarControl2.Visible = False
    '
    'NPreference
    '
    Me.NPreference.Appearance.Options.UseTextOptions = True
    Me.NPreference.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
    Me.NPreference.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
    Me.NPreference.Caption = "Option"
    Me.NPreference.Expanded = True
    Me.NPreference.GroupStyle = DevExpress.XtraNavBar.NavBarGroupStyle.LargeIconsText
    Me.NPreference.ItemLinks.AddRange(New DevExpress.XtraNavBar.NavBarItemLink() {New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiGeneral), New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiRepository), New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiTask), New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiProf), New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiIndex), New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiOther)})
    Me.NPreference.Name = "NPreference"
    '
    'nbiGeneral
    '
    Me.nbiGeneral.Caption = "General"
    Me.nbiGeneral.LargeImage = CType(resources.GetObject("nbiGeneral.LargeImage"), System.Drawing.Image)
    Me.nbiGeneral.LargeImageIndex = 0
    Me.nbiGeneral.Name = "nbiGeneral"
    Me.nbiGeneral.SmallImage = CType(resources.GetObject("nbiGeneral.SmallImage"), System.Drawing.Image)
    Me.nbiGeneral.SmallImageIndex = 0
    '
    'nbiRepository
    '
    Me.nbiRepository.Caption = "Repository"
    Me.nbiRepository.LargeImage = CType(resources.GetObject("nbiRepository.LargeImage"), System.Drawing.Image)
    Me.nbiRepository.Name = "nbiRepository"
    Me.nbiRepository.SmallImage = CType(resources.GetObject("nbiRepository.SmallImage"), System.Drawing.Image)
    '
    'nbiTask
    '
    Me.nbiTask.Caption = "Task"
    Me.nbiTask.LargeImage = CType(resources.GetObject("nbiTask.LargeImage"), System.Drawing.Image)
    Me.nbiTask.LargeImageIndex = 2
    Me.nbiTask.Name = "nbiTask"
    Me.nbiTask.SmallImage = CType(resources.GetObject("nbiTask.SmallImage"), System.Drawing.Image)
    Me.nbiTask.SmallImageIndex = 2
    '
    'nbiProf
    '
    Me.nbiProf.Caption = "Property/Profile"
    Me.nbiProf.LargeImage = CType(resources.GetObject("nbiProf.LargeImage"), System.Drawing.Image)
    Me.nbiProf.LargeImageIndex = 3
    Me.nbiProf.Name = "nbiProf"
    Me.nbiProf.SmallImageIndex = 3
    '
    'nbiIndex
    '
    Me.nbiIndex.Caption = "Indexing"
    Me.nbiIndex.LargeImageIndex = 6
    Me.nbiIndex.Name = "nbiIndex"
    Me.nbiIndex.SmallImageIndex = 6
    '
    'nbiOther
    '
    Me.nbiOther.Caption = "Others"
    Me.nbiOther.LargeImage = CType(resources.GetObject("nbiOther.LargeImage"), System.Drawing.Image)
    Me.nbiOther.LargeImageIndex = 5
    Me.nbiOther.Name = "nbiOther"
    Me.nbiOther.SmallImage = CType(resources.GetObject("nbiOther.SmallImage"), System.Drawing.Image)
    Me.nbiOther.SmallImageIndex = 5
    '
    'nbiSafe
    '
    Me.nbiSafe.Caption = "Safevault"
    Me.nbiSafe.LargeImageIndex = 7
    Me.nbiSafe.Name = "nbiSafe"
    Me.nbiSafe.SmallImageIndex = 7
    '
    'imgPrf
    '
    Me.imgPrf.ImageStream = CType(resources.GetObject("imgPrf.ImageStream"), System.Windows.Forms.ImageListStreamer)
    Me.imgPrf.TransparentColor = System.Drawing.Color.Transparent
    Me.imgPrf.Images.SetKeyName(0, "")
    Me.imgPrf.Images.SetKeyName(1, "")
    Me.imgPrf.Images.SetKeyName(2, "")
    Me.imgPrf.Images.SetKeyName(3, "")
    Me.imgPrf.Images.SetKeyName(4, "")
    Me.imgPrf.Images.SetKeyName(5, "")
    Me.imgPrf.Images.SetKeyName(6, "")
    Me.imgPrf.Images.SetKeyName(7, "")
    '
    'lbltitle
    '
    Me.lbltitle.BackColor = System.Drawing.Color.Transparent
    Me.lbltitle.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lbltitle.ImageAlign = System.Drawing.ContentAlignment.TopLeft
    Me.lbltitle.Location = New System.Drawing.Point(46, 6)
    Me.lbltitle.Name = "lbltitle"
    Me.lbltitle.Size = New System.Drawing.Size(354, 32)
    Me.lbltitle.TabIndex = 12
    Me.lbltitle.Text = "General"
    Me.lbltitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'pnlPref
    '
    Me.pnlPref.Location = New System.Drawing.Point(120, 43)
    Me.pnlPref.Name = "pnlPref"
    Me.pnlPref.Size = New System.Drawing.Size(408, 320)
    Me.pnlPref.TabIndex = 13
    Me.pnlPref.Text = "c"
    '
    'btnok
    '
    Me.btnok.Location = New System.Drawing.Point(372, 368)
    Me.btnok.Name = "btnok"
    Me.btnok.Size = New System.Drawing.Size(75, 25)
    Me.btnok.TabIndex = 15
    Me.btnok.Text = "&OK"
    '
    'btnCancel
    '
    Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.btnCancel.Location = New System.Drawing.Point(453, 368)
    Me.btnCancel.Name = "btnCancel"
    Me.btnCancel.Size = New System.Drawing.Size(75, 25)
    Me.btnCancel.TabIndex = 16
    Me.btnCancel.Text = "Close"
    '
    'pnlTree
    '
    Me.pnlTree.Appearance.BackColor = System.Drawing.Color.White
    Me.pnlTree.Appearance.Options.UseBackColor = True
    Me.pnlTree.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Style3D
    Me.pnlTree.Controls.Add(Me.trvOption)
    Me.pnlTree.Location = New System.Drawing.Point(0, 3)
    Me.pnlTree.LookAndFeel.UseDefaultLookAndFeel = False
    Me.pnlTree.Name = "pnlTree"
    Me.pnlTree.Size = New System.Drawing.Size(120, 361)
    Me.pnlTree.TabIndex = 0
    '
    'trvOption
    '
    Me.trvOption.Appearance.Row.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
    Me.trvOption.Appearance.Row.Options.UseFont = True
    Me.trvOption.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Style3D
    Me.trvOption.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.trvcoloption})
    Me.trvOption.Location = New System.Drawing.Point(-10, 0)
    Me.trvOption.Name = "trvOption"
    Me.trvOption.BeginUnboundLoad()
    Me.trvOption.AppendNode(New Object() {"General"}, -1)
    Me.trvOption.AppendNode(New Object() {"Repository"}, -1, 7, 7, -1)
    Me.trvOption.AppendNode(New Object() {"Profiles"}, -1, 2, 2, -1)
    Me.trvOption.AppendNode(New Object() {"Safevault"}, -1, 6, 6, -1)
    Me.trvOption.AppendNode(New Object() {"Others"}, -1, 4, 4, -1)
    Me.trvOption.EndUnboundLoad()
    Me.trvOption.OptionsSelection.EnableAppearanceFocusedCell = False
    Me.trvOption.OptionsView.ShowButtons = False
    Me.trvOption.OptionsView.ShowColumns = False
    Me.trvOption.OptionsView.ShowHorzLines = False
    Me.trvOption.OptionsView.ShowIndentAsRowStyle = True
    Me.trvOption.OptionsView.ShowIndicator = False
    Me.trvOption.OptionsView.ShowVertLines = False
    Me.trvOption.RowHeight = 50
    Me.trvOption.SelectImageList = Me.imgPrf
    Me.trvOption.Size = New System.Drawing.Size(130, 359)
    Me.trvOption.TabIndex = 20
    Me.trvOption.TreeLineStyle = DevExpress.XtraTreeList.LineStyle.Percent50
    Me.trvOption.VertScrollVisibility = DevExpress.XtraTreeList.ScrollVisibility.Never
    '
    'trvcoloption
    '
    Me.trvcoloption.Caption = "TreeListColumn1"
    Me.trvcoloption.FieldName = "TreeListColumn1"
    Me.trvcoloption.MinWidth = 57
    Me.trvcoloption.Name = "trvcoloption"
    Me.trvcoloption.OptionsColumn.AllowEdit = False
    Me.trvcoloption.OptionsColumn.AllowMove = False
    Me.trvcoloption.OptionsColumn.AllowMoveToCustomizationForm = False
    Me.trvcoloption.OptionsColumn.AllowSize = False
    Me.trvcoloption.OptionsColumn.AllowSort = False
    Me.trvcoloption.OptionsColumn.FixedWidth = True
    Me.trvcoloption.OptionsColumn.ReadOnly = True
    Me.trvcoloption.VisibleIndex = 0
    Me.trvcoloption.Width = 93
    '
    'lblpict
    '
    Me.lblpict.BackColor = System.Drawing.Color.Transparent
    Me.lblpict.ImageIndex = 0
    Me.lblpict.ImageList = Me.imgPrf
    Me.lblpict.Location = New System.Drawing.Point(4, 6)
    Me.lblpict.Name = "lblpict"
    Me.lblpict.Size = New System.Drawing.Size(40, 32)
    Me.lblpict.TabIndex = 13
    '
    'pnltitle
    '
    Me.pnltitle.Appearance.BackColor = System.Drawing.Color.Orange
    Me.pnltitle.Appearance.BackColor2 = System.Drawing.Color.WhiteSmoke
    Me.pnltitle.Appearance.ForeColor = System.Drawing.Color.Black
    Me.pnltitle.Appearance.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal
    Me.pnltitle.Appearance.Options.UseBackColor = True
    Me.pnltitle.Appearance.Options.UseForeColor = True
    Me.pnltitle.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
    Me.pnltitle.Controls.Add(Me.lbltitle)
    Me.pnltitle.Controls.Add(Me.lblpict)
    Me.pnltitle.Location = New System.Drawing.Point(120, 3)
    Me.pnltitle.LookAndFeel.UseDefaultLookAndFeel = False
    Me.pnltitle.Name = "pnltitle"
    Me.pnltitle.Size = New System.Drawing.Size(408, 40)
    Me.pnltitle.TabIndex = 14
    Me.pnltitle.Text = "PanelControl2"
    '
    'MCDBurner
    '
    Me.MCDBurner.Enabled = True
    Me.MCDBurner.Location = New System.Drawing.Point(12, 365)
    Me.MCDBurner.Name = "MCDBurner"
    Me.MCDBurner.OcxState = CType(resources.GetObject("MCDBurner.OcxState"), System.Windows.Forms.AxHost.State)
    Me.MCDBurner.Size = New System.Drawing.Size(32, 32)
    Me.MCDBurner.TabIndex = 21
    Me.MCDBurner.Visible = False
    '
    'frmPref
    '
    Me.AcceptButton = Me.btnok
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
    Me.CancelButton = Me.btnCancel
    Me.ClientSize = New System.Drawing.Size(531, 397)
    Me.Controls.Add(Me.MCDBurner)
    Me.Controls.Add(Me.pnltitle)
    Me.Controls.Add(Me.btnok)
    Me.Controls.Add(Me.pnlPref)
    Me.Controls.Add(Me.btnCancel)
    Me.Controls.Add(Me.pnlTree)
    Me.Controls.Add(Me.NavBarControl2)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmPref"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Option"
    CType(Me.NavBarControl2, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.pnlPref, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.pnlTree, System.ComponentModel.ISupportInitialize).EndInit()
    Me.pnlTree.ResumeLayout(False)
    CType(Me.trvOption, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.pnltitle, System.ComponentModel.ISupportInitialize).EndInit()
    Me.pnltitle.ResumeLayout(False)
    CType(Me.MCDBurner, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub

#End Region
#Region " Event Procedures "
  ''' <summary>
  ''' Runs when the form loads. It sets the icon and caption, then calls setgencontrol before
  ''' getgensetting; the first exception skips every later step.
  ''' </summary>
  Private Sub frmPref_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Try
      Call LoadApplicationIcon(Me)
      ' Trim drops the spaces around strDPETitle before the suffix is added, so "  App " becomes
      ' "App - Options". If strDPETitle is Nothing, the call throws.
      Me.Text = strDPETitle.Trim & " - Options"
      Call setgencontrol()
      Call getgensetting()
      ' ChkSysStart is declared here but never created in InitializeComponent, so these two focus
      ' calls stay after the general-settings calls. If it is still Nothing at this point, the
      ' exception goes to the Catch below.
      Me.ChkSysStart.Select()
      Me.ChkSysStart.Focus()
    Catch ex As Exception
      ' When Show_Error is off, any failure above is swallowed silently. The dialog then opens
      ' with whatever steps finished before the exception, for example the title set but no
      ' general settings loaded.
      If Show_Error Then
        ' ex.ToString shows the exception type, message and stack trace.
        MessageBox.Show(ex.ToString)
      End If
    End Try
  End Sub
#End Region

  ''' <summary>
  ''' Handles only nbiSafe, which is in the nav bar's Items but not among NPreference's links, and
  ''' NavBarControl2 starts hidden.
  ''' </summary>
  Private Sub nbiCheck_LinkClicked(ByVal sender As System.Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles nbiSafe.LinkClicked
    Try

    Catch ex As Exception
      If Show_Error Then
        MessageBox.Show(ex.ToString)
      End If
    End Try
  End Sub
End Class
