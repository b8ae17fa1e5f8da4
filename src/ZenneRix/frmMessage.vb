''' <summary>
''' Modal prompt with a fixed title that asks whether to keep the application's data folder. Yes and
''' No only set DialogResult, which closes a ShowDialog call and hands the choice to the caller.
''' </summary>
Public Class frmMessage

    Private Sub frmMessage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Text = "ZenneRix"

        lblMessage.Text = "Would you like to keep the data folder 'Melranex Data' that contains all your files and information" & vbNewLine & _
        "in case you want to install Melranex again later?"

    End Sub

    Private Sub btnYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYes.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.Yes

    End Sub

    Private Sub btnNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNo.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.No

    End Sub
End Class
