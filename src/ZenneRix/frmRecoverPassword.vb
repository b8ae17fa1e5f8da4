''' <summary>
''' Lets the user choose a .prd file path and writes one line to it, produced by
''' PassFile(passPhrase, True, "Password Recover Disk.prd"), replacing any existing content. The
''' Create button is enabled only while the location box holds non-blank text. After Create, the
''' public strFile holds the path that was used.
''' </summary>
Public Class frmRecoverPassword
    Inherits DevExpress.XtraEditors.XtraForm
    Public strFile As String
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Try
            Dim objSave As New SaveFileDialog
            objSave.Title = "Password Recovery Disk"
            objSave.Filter = "Password Recovery Disk|*.prd"
            objSave.FileName = "DVP Password Recovery Disk"
            objSave.DefaultExt = ".prd"
            ' The path is copied only on OK, so cancelling the dialog leaves any earlier location
            ' untouched.
            If objSave.ShowDialog() = DialogResult.OK Then
                txtLocation.Text = objSave.FileName
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub btnCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreate.Click
        Try
            strFile = txtLocation.Text
            ' An empty location returns without writing anything or closing the form.
            If strFile Is Nothing Or strFile = "" Then
                Exit Sub
            End If
            If IO.File.Exists(strFile) Then
                ' Setting the attributes to Normal clears read-only and similar flags, so the
                ' StreamWriter can overwrite an existing file.
                IO.File.SetAttributes(strFile, IO.FileAttributes.Normal)
            End If
            ' The False argument truncates the file instead of appending to it.
            Using sw As New IO.StreamWriter(strFile, False)
                sw.WriteLine(PassFile(passPhrase, True, "Password Recover Disk.prd"))
            End Using
            ' The form closes only after a successful write; any exception skips this and leaves
            ' the form open.
            Me.Close()
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub txtlocation_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLocation.TextChanged

        ' Because of Trim, whitespace-only text keeps Create disabled.
        If Trim(txtLocation.Text) <> "" Then
            btnCreate.Enabled = True
        Else
            btnCreate.Enabled = False
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub frmRecoverPassword_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call LoadApplicationIcon(Me)
        Me.Text = strDPETitle
    End Sub
End Class
