''' <summary>
''' Asks how to delete the recurring task focused in the task grid: this occurrence only
''' (DeleteTask(False)) or the task with its recurrence (DeleteTask(True)).
''' </summary>
Public Class frmDeleteRecurrenceTask
    Inherits System.Windows.Forms.Form
    Friend rbtnOccurrence As New RadioButton, rbtnSeries As New RadioButton
    Friend WithEvents btnOK As New Button

    ''' <summary>
    ''' Lays out the dialog in code. Cancel closes through its own DialogResult, but OK has none, so
    ''' the form stays open until btnOK_Click finishes without an error.
    ''' </summary>
    Public Sub New()
        Me.Text = strDPETitle & " - Delete Recurring Task"
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(300, 120)
        Dim lbl As New Label, btnCancel As New Button
        lbl.SetBounds(10, 10, 280, 20)
        lbl.Text = "This is a recurring task. Do you want to delete:"
        rbtnOccurrence.SetBounds(20, 35, 260, 20)
        rbtnOccurrence.Text = "Only this occurrence"
        ' Only this occurrence starts selected, so pressing Enter straight away deletes just the
        ' one occurrence.
        rbtnOccurrence.Checked = True
        rbtnSeries.SetBounds(20, 58, 260, 20)
        rbtnSeries.Text = "The task and its recurrence"
        btnOK.SetBounds(134, 88, 75, 23)
        btnOK.Text = "&OK"
        btnCancel.SetBounds(215, 88, 75, 23)
        btnCancel.Text = "&Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        Me.Controls.AddRange(New Control() {lbl, rbtnOccurrence, rbtnSeries, btnOK, btnCancel})
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            ' The task id is read from the focused row of the main form's active grid view at
            ' click time. If the delete fails, the error is shown only when Show_Error is set, and
            ' the dialog stays open.
            Dim objDelTask As New clsTaskManipulation(CStr(objMain.gvActiveView.GetRowCellValue(objMain.gvActiveView.FocusedRowHandle, "TASKID")))
            objDelTask.DeleteTask(rbtnSeries.Checked)
            ' Setting DialogResult ends a modal ShowDialog and reports OK to the caller.
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
End Class
