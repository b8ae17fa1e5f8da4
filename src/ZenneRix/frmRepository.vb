''' <summary>
''' The Repository Manager (Tools > Repository Manager, Preferences): lists the repositories of
''' DVP.xml (dsRep, table tbRep) and opens frmAdd_EditRepository to add one (mode 1), to edit, move
''' or remove one (mode 2) or to copy one (mode 3). A change it returns is written back to DVP.xml.
''' </summary>
Public Class frmRepository
    Inherits System.Windows.Forms.Form
    Friend lvRep As New ListView
    ''' <summary>
    ''' WithEvents lets all three buttons share the one Click handler below, which tells them apart
    ''' by sender.
    ''' </summary>
    Friend WithEvents btnNew As New Button, btnEdit As New Button, btnCopy As New Button

    Public Sub New()
        Me.Text = strDPETitle & " - Repository Manager"
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(520, 260)
        lvRep.SetBounds(8, 8, 410, 244)
        lvRep.View = View.Details
        lvRep.FullRowSelect = True
        lvRep.MultiSelect = False
        lvRep.HideSelection = False
        lvRep.Columns.Add("Description", 150)
        lvRep.Columns.Add("Location", 255)
        Dim btnClose As New Button
        Dim btn() As Button = {btnNew, btnEdit, btnCopy, btnClose}
        Dim strCaption() As String = {"&New...", "&Edit...", "C&opy...", "&Close"}
        For i As Integer = 0 To 3
            ' Buttons stack down the right edge in 30-pixel steps, at y = 8, 38, 68 and 98.
            btn(i).SetBounds(428, 8 + i * 30, 84, 24)
            btn(i).Text = strCaption(i)
        Next
        ' Close and Esc both end the dialog through this DialogResult, with no handler needed.
        btnClose.DialogResult = DialogResult.Cancel
        Me.Controls.AddRange(New Control() {lvRep, btnNew, btnEdit, btnCopy, btnClose})
        Me.CancelButton = btnClose
    End Sub

    Private Sub frmRepository_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadApplicationIcon(Me)
        FillList()
    End Sub

    Private Sub FillList()
        Try
            ' A fresh DataSet on each load keeps tbRep from gaining duplicate rows on every
            ' refresh.
            dsRep = New DataSet
            dsRep.ReadXml(xmlDocsRepo)
            lvRep.Items.Clear()
            For Each dr As DataRow In dsRep.Tables("tbRep").Rows
                ' Items follow tbRep row order, so a list index is also the row index used by the
                ' click handler. A row with CURR "1" shows, for example, "Main (current)".
                lvRep.Items.Add(dr("DESCRIPTION") & IIf(dr("CURR").ToString = "1", " (current)", "")).SubItems.Add(dr("LOCATION").ToString)
            Next
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click, btnEdit.Click, btnCopy.Click
        ' New gives mode 1, Edit 2 and any other sender, here Copy, 3.
        Dim intMode As Short = IIf(sender Is btnNew, 1, IIf(sender Is btnEdit, 2, 3))
        If intMode <> 1 AndAlso lvRep.SelectedIndices.Count = 0 Then Exit Sub
        ' New passes row 0 and no DataRow. Edit and Copy pass the selected row.
        Dim intRow As Integer = If(intMode = 1, 0, lvRep.SelectedIndices(0))
        Dim frm As New frmAdd_EditRepository(intMode, If(intMode = 1, Nothing, dsRep.Tables("tbRep").Rows(intRow)), intRow)
        ' Only OK saves. FillList then rereads the file, so changes to dsRep that were not saved
        ' are dropped.
        If frm.ShowDialog(Me) = DialogResult.OK Then dsRep.WriteXml(xmlDocsRepo)
        frm.Dispose()
        FillList()
    End Sub
End Class
