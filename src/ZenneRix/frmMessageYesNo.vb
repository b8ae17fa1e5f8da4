' Question dialog whose text depends on the constructor flag. The default shows message A136 with
' both buttons moved 100 pixels left. Otherwise it shows A119 and A125 on two lines.
Imports DevExpress.XtraEditors

Public Class frmMessageYesNo

    Private blnDeleteTask As Boolean
    ''' <summary>
    ''' DeleteTask defaults to True, so a plain New gives the A136 layout.
    ''' </summary>
    Public Sub New(Optional ByVal DeleteTask As Boolean = True)
        InitializeComponent()

        blnDeleteTask = DeleteTask
    End Sub
    Private Sub frmMessageYesNo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = strDPETitle

        picicon.Image = SystemIcons.Question.ToBitmap
        If blnDeleteTask = True Then
            lblmessage.Text = vbNewLine & Message("A136")
            btnYes.Left -= 100
            btnNo.Left -= 100
        Else
            lblmessage.Text = Message("A119") & vbNewLine & Message("A125")
        End If

    End Sub

    ''' <summary>
    ''' Setting DialogResult before Close lets a ShowDialog caller read Yes.
    ''' </summary>
    Private Sub btnYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYes.Click
        Me.DialogResult = DialogResult.Yes
        Me.Close()
    End Sub
End Class
