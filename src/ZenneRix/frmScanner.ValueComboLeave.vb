' Writes the cmbtemp combo's value into the DEFAULTVALUE cell of gvprofile's focused row whenever
' the combo loses focus.
Partial Public Class frmScanner
    Inherits DevExpress.XtraEditors.XtraForm

    Private Sub cmbtemp_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbtemp.Leave
        Try
            gvprofile.SetRowCellValue(gvprofile.FocusedRowHandle, gvprofile.Columns("DEFAULTVALUE"), cmbtemp.EditValue)
        Catch ex As Exception
            ' Any failure is swallowed, and the full exception text is shown only when Show_Error
            ' is True.
            If Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub
End Class
