<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmoptimize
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
    Friend WithEvents lblmessage As System.Windows.Forms.Label
    Friend WithEvents lblrepBefore As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pbcOpt As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents btnRemind As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnSkip As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnStart As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblprogress As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblmessage = New System.Windows.Forms.Label
        Me.lblrepBefore = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.pbcOpt = New DevExpress.XtraEditors.ProgressBarControl
        Me.btnRemind = New DevExpress.XtraEditors.SimpleButton
        Me.btnSkip = New DevExpress.XtraEditors.SimpleButton
        Me.btnStart = New DevExpress.XtraEditors.SimpleButton
        Me.lblprogress = New System.Windows.Forms.Label
        CType(Me.pbcOpt.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblmessage
        '
        Me.lblmessage.Location = New System.Drawing.Point(16, 14)
        Me.lblmessage.Name = "lblmessage"
        Me.lblmessage.Size = New System.Drawing.Size(432, 78)
        Me.lblmessage.TabIndex = 5
        '
        'lblrepBefore
        '
        Me.lblrepBefore.Location = New System.Drawing.Point(16, 104)
        Me.lblrepBefore.Name = "lblrepBefore"
        Me.lblrepBefore.Size = New System.Drawing.Size(375, 15)
        Me.lblrepBefore.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(8, 151)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(429, 3)
        Me.Label1.TabIndex = 7
        '
        'pbcOpt
        '
        Me.pbcOpt.Location = New System.Drawing.Point(8, 128)
        Me.pbcOpt.Name = "pbcOpt"
        Me.pbcOpt.Size = New System.Drawing.Size(432, 15)
        Me.pbcOpt.TabIndex = 8
        Me.pbcOpt.TabStop = False
        Me.pbcOpt.Visible = False
        '
        'btnRemind
        '
        Me.btnRemind.Location = New System.Drawing.Point(8, 162)
        Me.btnRemind.Name = "btnRemind"
        Me.btnRemind.Size = New System.Drawing.Size(144, 25)
        Me.btnRemind.TabIndex = 9
        Me.btnRemind.Text = "Remind On Next Start Up"
        '
        'btnSkip
        '
        Me.btnSkip.Location = New System.Drawing.Point(288, 162)
        Me.btnSkip.Name = "btnSkip"
        Me.btnSkip.Size = New System.Drawing.Size(75, 25)
        Me.btnSkip.TabIndex = 10
        Me.btnSkip.Text = "Skip"
        '
        'btnStart
        '
        Me.btnStart.Location = New System.Drawing.Point(368, 162)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(75, 25)
        Me.btnStart.TabIndex = 11
        Me.btnStart.Text = "&Start Now ..."
        '
        'lblprogress
        '
        Me.lblprogress.Location = New System.Drawing.Point(16, 56)
        Me.lblprogress.Name = "lblprogress"
        Me.lblprogress.Size = New System.Drawing.Size(414, 42)
        Me.lblprogress.TabIndex = 12
        Me.lblprogress.Text = "Optimising repository ..."
        '
        'frmoptimize
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(456, 197)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.btnSkip)
        Me.Controls.Add(Me.btnRemind)
        Me.Controls.Add(Me.pbcOpt)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblrepBefore)
        Me.Controls.Add(Me.lblmessage)
        Me.Controls.Add(Me.lblprogress)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmoptimize"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ZenneRix"
        CType(Me.pbcOpt.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
