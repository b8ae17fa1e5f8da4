<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReorder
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents btnDown As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnUp As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents gdCategory As DevExpress.XtraGrid.GridControl
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtCatName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btnOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents gvCategory As DevExpress.XtraGrid.Views.Grid.GridView
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmReorder))
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl
        Me.btnDown = New DevExpress.XtraEditors.SimpleButton
        Me.btnUp = New DevExpress.XtraEditors.SimpleButton
        Me.gdCategory = New DevExpress.XtraGrid.GridControl
        Me.gvCategory = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.lblName = New System.Windows.Forms.Label
        Me.txtCatName = New DevExpress.XtraEditors.TextEdit
        Me.btnOk = New DevExpress.XtraEditors.SimpleButton
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.gdCategory, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvCategory, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCatName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.PanelControl1)
        Me.GroupControl1.Controls.Add(Me.lblName)
        Me.GroupControl1.Controls.Add(Me.txtCatName)
        Me.GroupControl1.Controls.Add(Me.btnOk)
        Me.GroupControl1.Controls.Add(Me.btnCancel)
        Me.GroupControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupControl1.Location = New System.Drawing.Point(0, 0)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.ShowCaption = False
        Me.GroupControl1.Size = New System.Drawing.Size(436, 303)
        Me.GroupControl1.TabIndex = 12
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.btnDown)
        Me.PanelControl1.Controls.Add(Me.btnUp)
        Me.PanelControl1.Controls.Add(Me.gdCategory)
        Me.PanelControl1.Location = New System.Drawing.Point(11, 41)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(415, 221)
        Me.PanelControl1.TabIndex = 4
        Me.PanelControl1.Text = "PanelControl1"
        '
        'btnDown
        '
        Me.btnDown.Image = CType(resources.GetObject("btnDown.Image"), System.Drawing.Image)
        Me.btnDown.Location = New System.Drawing.Point(375, 112)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(24, 32)
        Me.btnDown.TabIndex = 0
        Me.btnDown.Tag = "D"
        Me.btnDown.Text = "SimpleButton2"
        '
        'btnUp
        '
        Me.btnUp.Image = CType(resources.GetObject("btnUp.Image"), System.Drawing.Image)
        Me.btnUp.Location = New System.Drawing.Point(375, 76)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(24, 32)
        Me.btnUp.TabIndex = 1
        Me.btnUp.Tag = "U"
        Me.btnUp.Text = "SimpleButton1"
        '
        'gdCategory
        '
        '
        'gdCategory.EmbeddedNavigator
        '
        Me.gdCategory.EmbeddedNavigator.Name = ""
        Me.gdCategory.Location = New System.Drawing.Point(7, 6)
        Me.gdCategory.MainView = Me.gvCategory
        Me.gdCategory.Name = "gdCategory"
        Me.gdCategory.Size = New System.Drawing.Size(360, 208)
        Me.gdCategory.TabIndex = 10
        Me.gdCategory.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvCategory})
        '
        'gvCategory
        '
        Me.gvCategory.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Me.gvCategory.GridControl = Me.gdCategory
        Me.gvCategory.Name = "gvCategory"
        Me.gvCategory.OptionsBehavior.Editable = False
        Me.gvCategory.OptionsCustomization.AllowColumnMoving = False
        Me.gvCategory.OptionsCustomization.AllowFilter = False
        Me.gvCategory.OptionsNavigation.UseTabKey = False
        Me.gvCategory.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gvCategory.OptionsView.ShowFilterPanel = False
        Me.gvCategory.OptionsView.ShowGroupPanel = False
        Me.gvCategory.OptionsView.ShowIndicator = False
        '
        'lblName
        '
        Me.lblName.Location = New System.Drawing.Point(12, 13)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(88, 16)
        Me.lblName.TabIndex = 8
        Me.lblName.Text = "Category Name:"
        '
        'txtCatName
        '
        Me.txtCatName.EditValue = ""
        Me.txtCatName.Location = New System.Drawing.Point(100, 11)
        Me.txtCatName.Name = "txtCatName"
        Me.txtCatName.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.txtCatName.Properties.ReadOnly = True
        Me.txtCatName.Size = New System.Drawing.Size(325, 20)
        Me.txtCatName.TabIndex = 9
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(268, 270)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 25)
        Me.btnOk.TabIndex = 2
        Me.btnOk.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(350, 270)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        '
        'frmReorder
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(436, 303)
        Me.Controls.Add(Me.GroupControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReorder"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Reorder Property"
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.gdCategory, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvCategory, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCatName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
