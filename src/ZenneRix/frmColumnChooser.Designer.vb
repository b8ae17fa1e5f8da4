<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmColumnChooser
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents chkreqfield As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents btnOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblClick As System.Windows.Forms.Label
    Friend WithEvents ClboxColumn As DevExpress.XtraEditors.CheckedListBoxControl

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnOk = New DevExpress.XtraEditors.SimpleButton
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton
        Me.lblClick = New System.Windows.Forms.Label
        Me.ClboxColumn = New DevExpress.XtraEditors.CheckedListBoxControl
        CType(Me.ClboxColumn, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(16, 152)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 25)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "&OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(96, 152)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "&Cancel"
        '
        'lblClick
        '
        Me.lblClick.Location = New System.Drawing.Point(12, 1)
        Me.lblClick.Name = "lblClick"
        Me.lblClick.Size = New System.Drawing.Size(176, 28)
        Me.lblClick.TabIndex = 3
        Me.lblClick.Text = "Click the columns that you would like to be visible "
        '
        'ClboxColumn
        '
        Me.ClboxColumn.ItemHeight = 17
        Me.ClboxColumn.Items.AddRange(New DevExpress.XtraEditors.Controls.CheckedListBoxItem() {New DevExpress.XtraEditors.Controls.CheckedListBoxItem("Description"), New DevExpress.XtraEditors.Controls.CheckedListBoxItem("Size"), New DevExpress.XtraEditors.Controls.CheckedListBoxItem("Created"), New DevExpress.XtraEditors.Controls.CheckedListBoxItem("Modified"), New DevExpress.XtraEditors.Controls.CheckedListBoxItem("Accessed"), New DevExpress.XtraEditors.Controls.CheckedListBoxItem("Ver")})
        Me.ClboxColumn.Location = New System.Drawing.Point(13, 34)
        Me.ClboxColumn.Name = "ClboxColumn"
        Me.ClboxColumn.Size = New System.Drawing.Size(152, 110)
        Me.ClboxColumn.TabIndex = 4
        '
        'frmColumnChooser
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(178, 183)
        Me.Controls.Add(Me.ClboxColumn)
        Me.Controls.Add(Me.lblClick)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmColumnChooser"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Column Settings"
        CType(Me.ClboxColumn, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
