<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEventViewer
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents dtpPurgeDate As DevExpress.XtraEditors.DateEdit
    Friend WithEvents chkPurge As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdPurge As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents grpPurge As DevExpress.XtraEditors.GroupControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents gdAuditEvents As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvAuditEvents As DevExpress.XtraGrid.Views.Grid.GridView

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl
        Me.grpPurge = New DevExpress.XtraEditors.GroupControl
        Me.cmdPurge = New DevExpress.XtraEditors.SimpleButton
        Me.dtpPurgeDate = New DevExpress.XtraEditors.DateEdit
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkPurge = New DevExpress.XtraEditors.CheckEdit
        Me.btnPrint = New DevExpress.XtraEditors.SimpleButton
        Me.btnOk = New DevExpress.XtraEditors.SimpleButton
        Me.gdAuditEvents = New DevExpress.XtraGrid.GridControl
        Me.gvAuditEvents = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.pnAdminView = New DevExpress.XtraEditors.PanelControl
        Me.btnShowTrail = New DevExpress.XtraEditors.SimpleButton
        Me.chkFrom = New DevExpress.XtraEditors.CheckEdit
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.dtpTrailto = New DevExpress.XtraEditors.DateEdit
        Me.dtpTrailFrom = New DevExpress.XtraEditors.DateEdit
        Me.lblAudittrail = New System.Windows.Forms.Label
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.grpPurge, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpPurge.SuspendLayout()
        CType(Me.dtpPurgeDate.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkPurge.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gdAuditEvents, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvAuditEvents, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnAdminView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnAdminView.SuspendLayout()
        CType(Me.chkFrom.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtpTrailto.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtpTrailFrom.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.grpPurge)
        Me.PanelControl1.Controls.Add(Me.chkPurge)
        Me.PanelControl1.Controls.Add(Me.btnPrint)
        Me.PanelControl1.Controls.Add(Me.btnOk)
        Me.PanelControl1.Controls.Add(Me.gdAuditEvents)
        Me.PanelControl1.Controls.Add(Me.pnAdminView)
        Me.PanelControl1.Controls.Add(Me.lblAudittrail)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(626, 496)
        Me.PanelControl1.TabIndex = 0
        Me.PanelControl1.Text = "PanelControl1"
        '
        'grpPurge
        '
        Me.grpPurge.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.grpPurge.Controls.Add(Me.cmdPurge)
        Me.grpPurge.Controls.Add(Me.dtpPurgeDate)
        Me.grpPurge.Controls.Add(Me.Label1)
        Me.grpPurge.Location = New System.Drawing.Point(60, 458)
        Me.grpPurge.Name = "grpPurge"
        Me.grpPurge.ShowCaption = False
        Me.grpPurge.Size = New System.Drawing.Size(370, 34)
        Me.grpPurge.TabIndex = 12
        Me.grpPurge.Visible = False
        '
        'cmdPurge
        '
        Me.cmdPurge.Location = New System.Drawing.Point(291, 6)
        Me.cmdPurge.Name = "cmdPurge"
        Me.cmdPurge.Size = New System.Drawing.Size(75, 25)
        Me.cmdPurge.TabIndex = 11
        Me.cmdPurge.Text = "Pur&ge"
        '
        'dtpPurgeDate
        '
        Me.dtpPurgeDate.EditValue = Nothing
        Me.dtpPurgeDate.Location = New System.Drawing.Point(189, 8)
        Me.dtpPurgeDate.Name = "dtpPurgeDate"
        Me.dtpPurgeDate.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.dtpPurgeDate.Size = New System.Drawing.Size(96, 20)
        Me.dtpPurgeDate.TabIndex = 9
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(5, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(167, 13)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Purge audit log events older than"
        '
        'chkPurge
        '
        Me.chkPurge.Location = New System.Drawing.Point(4, 465)
        Me.chkPurge.Name = "chkPurge"
        Me.chkPurge.Properties.Caption = "P&urge"
        Me.chkPurge.Size = New System.Drawing.Size(54, 19)
        Me.chkPurge.TabIndex = 8
        '
        'btnPrint
        '
        Me.btnPrint.Location = New System.Drawing.Point(453, 464)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(75, 25)
        Me.btnPrint.TabIndex = 6
        Me.btnPrint.Text = "&Print"
        '
        'btnOk
        '
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnOk.Location = New System.Drawing.Point(536, 464)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 25)
        Me.btnOk.TabIndex = 7
        Me.btnOk.Text = "&Close"
        '
        'gdAuditEvents
        '
        '
        'gdAuditEvents.EmbeddedNavigator
        '
        Me.gdAuditEvents.EmbeddedNavigator.Name = ""
        Me.gdAuditEvents.Location = New System.Drawing.Point(9, 51)
        Me.gdAuditEvents.MainView = Me.gvAuditEvents
        Me.gdAuditEvents.Name = "gdAuditEvents"
        Me.gdAuditEvents.Size = New System.Drawing.Size(607, 405)
        Me.gdAuditEvents.TabIndex = 5
        Me.gdAuditEvents.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvAuditEvents})
        '
        'gvAuditEvents
        '
        Me.gvAuditEvents.Appearance.GroupPanel.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gvAuditEvents.Appearance.GroupPanel.ForeColor = System.Drawing.Color.Black
        Me.gvAuditEvents.Appearance.GroupPanel.Options.UseFont = True
        Me.gvAuditEvents.Appearance.GroupPanel.Options.UseForeColor = True
        Me.gvAuditEvents.Appearance.GroupPanel.Options.UseTextOptions = True
        Me.gvAuditEvents.Appearance.GroupPanel.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        Me.gvAuditEvents.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.gvAuditEvents.GridControl = Me.gdAuditEvents
        Me.gvAuditEvents.Name = "gvAuditEvents"
        Me.gvAuditEvents.OptionsBehavior.Editable = False
        Me.gvAuditEvents.OptionsCustomization.AllowColumnMoving = False
        Me.gvAuditEvents.OptionsMenu.EnableColumnMenu = False
        Me.gvAuditEvents.OptionsNavigation.UseTabKey = False
        Me.gvAuditEvents.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gvAuditEvents.OptionsView.ShowFilterPanel = False
        Me.gvAuditEvents.OptionsView.ShowGroupPanel = False
        Me.gvAuditEvents.OptionsView.ShowIndicator = False
        '
        'pnAdminView
        '
        Me.pnAdminView.Controls.Add(Me.btnShowTrail)
        Me.pnAdminView.Controls.Add(Me.chkFrom)
        Me.pnAdminView.Controls.Add(Me.Label3)
        Me.pnAdminView.Controls.Add(Me.Label2)
        Me.pnAdminView.Controls.Add(Me.dtpTrailto)
        Me.pnAdminView.Controls.Add(Me.dtpTrailFrom)
        Me.pnAdminView.Location = New System.Drawing.Point(9, 8)
        Me.pnAdminView.Name = "pnAdminView"
        Me.pnAdminView.Size = New System.Drawing.Size(608, 40)
        Me.pnAdminView.TabIndex = 0
        Me.pnAdminView.Text = "PanelControl3"
        Me.pnAdminView.Visible = False
        '
        'btnShowTrail
        '
        Me.btnShowTrail.Location = New System.Drawing.Point(504, 9)
        Me.btnShowTrail.Name = "btnShowTrail"
        Me.btnShowTrail.Size = New System.Drawing.Size(96, 25)
        Me.btnShowTrail.TabIndex = 4
        Me.btnShowTrail.Text = "Show &AuditTrail"
        '
        'chkFrom
        '
        Me.chkFrom.Location = New System.Drawing.Point(16, 12)
        Me.chkFrom.Name = "chkFrom"
        Me.chkFrom.Properties.Caption = "&Trail Date From:"
        Me.chkFrom.Size = New System.Drawing.Size(96, 19)
        Me.chkFrom.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(230, 14)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 16)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Through"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(416, 13)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Trail Date From:"
        Me.Label2.Visible = False
        '
        'dtpTrailto
        '
        Me.dtpTrailto.EditValue = New Date(2005, 7, 28, 0, 0, 0, 0)
        Me.dtpTrailto.Location = New System.Drawing.Point(280, 11)
        Me.dtpTrailto.Name = "dtpTrailto"
        Me.dtpTrailto.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.dtpTrailto.Size = New System.Drawing.Size(112, 20)
        Me.dtpTrailto.TabIndex = 2
        '
        'dtpTrailFrom
        '
        Me.dtpTrailFrom.EditValue = New Date(2005, 7, 28, 0, 0, 0, 0)
        Me.dtpTrailFrom.Location = New System.Drawing.Point(114, 11)
        Me.dtpTrailFrom.Name = "dtpTrailFrom"
        Me.dtpTrailFrom.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.dtpTrailFrom.Size = New System.Drawing.Size(112, 20)
        Me.dtpTrailFrom.TabIndex = 1
        '
        'lblAudittrail
        '
        Me.lblAudittrail.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblAudittrail.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAudittrail.Location = New System.Drawing.Point(288, 24)
        Me.lblAudittrail.Name = "lblAudittrail"
        Me.lblAudittrail.Size = New System.Drawing.Size(152, 16)
        Me.lblAudittrail.TabIndex = 5
        Me.lblAudittrail.Text = "File Event Log"
        Me.lblAudittrail.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmEventViewer
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.btnOk
        Me.ClientSize = New System.Drawing.Size(626, 496)
        Me.Controls.Add(Me.PanelControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEventViewer"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Event Viewer"
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.grpPurge, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpPurge.ResumeLayout(False)
        Me.grpPurge.PerformLayout()
        CType(Me.dtpPurgeDate.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkPurge.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gdAuditEvents, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvAuditEvents, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnAdminView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnAdminView.ResumeLayout(False)
        CType(Me.chkFrom.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtpTrailto.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtpTrailFrom.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents dtpTrailFrom As DevExpress.XtraEditors.DateEdit
    Friend WithEvents dtpTrailto As DevExpress.XtraEditors.DateEdit
    Friend WithEvents pnAdminView As DevExpress.XtraEditors.PanelControl
    Friend WithEvents chkFrom As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents btnOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblAudittrail As System.Windows.Forms.Label
    Friend WithEvents btnShowTrail As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnPrint As DevExpress.XtraEditors.SimpleButton
End Class
