<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class cmbtreeCtrl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents cmbFileOpen As DevExpress.XtraEditors.ComboBoxEdit

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents trvFold As DevExpress.XtraTreeList.TreeList
    Friend WithEvents pnlFile As DevExpress.XtraEditors.PanelControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmbFileOpen = New DevExpress.XtraEditors.ComboBoxEdit
        Me.pnlFile = New DevExpress.XtraEditors.PanelControl
        Me.trvFold = New DevExpress.XtraTreeList.TreeList
        CType(Me.cmbFileOpen.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlFile, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFile.SuspendLayout()
        CType(Me.trvFold, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmbFileOpen
        '
        Me.cmbFileOpen.EditValue = ""
        Me.cmbFileOpen.Location = New System.Drawing.Point(8, 8)
        Me.cmbFileOpen.Name = "cmbFileOpen"
        Me.cmbFileOpen.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbFileOpen.Size = New System.Drawing.Size(192, 22)
        Me.cmbFileOpen.TabIndex = 0
        '
        'pnlFile
        '
        Me.pnlFile.Controls.Add(Me.trvFold)
        Me.pnlFile.Controls.Add(Me.cmbFileOpen)
        Me.pnlFile.Location = New System.Drawing.Point(8, 8)
        Me.pnlFile.Name = "pnlFile"
        Me.pnlFile.Size = New System.Drawing.Size(208, 152)
        Me.pnlFile.TabIndex = 1
        Me.pnlFile.Text = "PanelControl1"
        '
        'trvFold
        '
        Me.trvFold.Location = New System.Drawing.Point(8, 32)
        Me.trvFold.Name = "trvFold"
        Me.trvFold.OptionsView.ShowHorzLines = False
        Me.trvFold.OptionsView.ShowIndicator = False
        Me.trvFold.OptionsView.ShowVertLines = False
        Me.trvFold.Size = New System.Drawing.Size(192, 112)
        Me.trvFold.TabIndex = 1
        '
        'cmbtreeCtrl
        '
        Me.Controls.Add(Me.pnlFile)
        Me.Name = "cmbtreeCtrl"
        Me.Size = New System.Drawing.Size(224, 168)
        CType(Me.cmbFileOpen.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlFile, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFile.ResumeLayout(False)
        CType(Me.trvFold, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
