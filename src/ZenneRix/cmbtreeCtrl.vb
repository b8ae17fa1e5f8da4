''' <summary>
''' Acts as a drop-down: on load the tree is hidden and the panel shrinks to the combo's height.
''' Clicking the combo shows the tree and stretches the panel down to reveal it, while clicking the
''' tree hides it.
''' </summary>
Public Class cmbtreeCtrl
    Private Sub cmbtreeCtrl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        trvFold.Visible = False
        pnlFile.Height = cmbFileOpen.Height
        trvFold.RootValue = "ZenneRix"
    End Sub

    Private Sub trvFold_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles trvFold.Click
        trvFold.Visible = False
    End Sub

    Private Sub cmbFileOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFileOpen.Click
        trvFold.Visible = True
        pnlFile.Height = trvFold.Bottom + cmbFileOpen.Top
    End Sub

End Class
