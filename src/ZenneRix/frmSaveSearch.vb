''' <summary>
''' Asks for a name and saves the current search under it (toolbar Save Search). With mode 1 it is
''' a plain text prompt: the caller sets the captions and reads tbxSavesearch (version notes).
''' </summary>
Public Class frmSaveSearch
    Inherits DevExpress.XtraEditors.XtraForm
    Friend lblMesg As New Label
    Friend tbxSavesearch As New DevExpress.XtraEditors.TextEdit
    Friend WithEvents btnOK As New DevExpress.XtraEditors.SimpleButton
    Friend SimpleButton2 As New DevExpress.XtraEditors.SimpleButton
    Dim intMode As Integer

    Public Sub New(Optional ByVal mode As Integer = 0)
        intMode = mode
        Me.Text = strDPETitle & " - Save Search"
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(330, 100)
        lblMesg.SetBounds(10, 10, 310, 18)
        lblMesg.Text = "Save this search as:"
        tbxSavesearch.SetBounds(10, 32, 310, 20)
        ' SAVESEARCH.SSNAME holds 100: a longer name would fail ADDSAVESEARCH on every retry of SaveSearch.
        tbxSavesearch.Properties.MaxLength = 100
        btnOK.SetBounds(164, 66, 75, 23)
        btnOK.Text = "&OK"
        SimpleButton2.SetBounds(245, 66, 75, 23)
        SimpleButton2.Text = "&Cancel"
        SimpleButton2.DialogResult = DialogResult.Cancel
        Me.Controls.AddRange(New Control() {lblMesg, tbxSavesearch, btnOK, SimpleButton2})
        Me.AcceptButton = btnOK
        Me.CancelButton = SimpleButton2
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' In mode 1 the caller's DialogResult on btnOK closes the prompt.
        If intMode = 1 OrElse tbxSavesearch.Text.Trim = "" Then Exit Sub
        If objMain.DuplicateSaveSearch(tbxSavesearch.Text) Then
            DevExpress.XtraEditors.XtraMessageBox.Show("A saved search with this name already exists.", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        objMain.SaveSearch(tbxSavesearch.Text)
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
