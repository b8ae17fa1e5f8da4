''' <summary>
''' Shows a progress dialog whose cancel button can be hidden through the constructor. When the
''' button is hidden, the form is also narrowed on load. Clicking Cancel only sets the shared flag
''' blnCancelProg. The form itself never reads that flag and does not close.
''' </summary>
Public Class frmProgress
    Inherits DevExpress.XtraEditors.XtraForm

    Dim blnCancel As Boolean

    Public Sub New(Optional ByVal blnCancelshow As Boolean = True)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Stored so that the Load handler can apply it once the designer controls exist.
        blnCancel = blnCancelshow
        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub frmProgress_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call LoadApplicationIcon(Me)
        Me.Text = strDPETitle.Trim() + " - Progress"
        If blnCancel = True Then
            btnCancel.Visible = True
        Else
            btnCancel.Visible = False
            ' The form is narrowed to 416 pixels so that the space left by the hidden Cancel
            ' button does not show.
            Me.Width = 416
        End If

    End Sub

    Private Sub pbcFile_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbcFile.EditValueChanged

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            ' Only the shared flag changes; the dialog stays open until other code closes it.
            blnCancelProg = True
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
End Class
