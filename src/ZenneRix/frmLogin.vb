' Gates access to the safe vault behind a password. The OK handler requires at least six
' characters and stores the entry in the shared passPhrase. It then reads the loginstring value
' from the Firebird setting table over fbcon and passes it through PassFile, and login succeeds
' only if the result equals the fixed check sentence. On success it saves the remember-password
' choice to XML, expands the vault node in the main explorer tree and sets blnLoginFlag before
' closing.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList.Nodes
Imports FirebirdSql.Data.Firebird

Public Class frmLogin
#Region "Button_Click"

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Try
            ' A five-character entry is rejected here before the database is queried, and the box
            ' is cleared so the user retypes from scratch.
            If txtpasswd.Text.Length < 6 Then
                XtraMessageBox.Show(Me, Message("A104"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                txtpasswd.Text = ""
                txtpasswd.Focus()
                Exit Sub
            End If
            passPhrase = txtpasswd.Text
            Application.DoEvents()
            Dim strtemp As String = Nothing
            Using daFbLoginDecrypted As New FirebirdSql.Data.Firebird.FbDataAdapter
                Using cmdLogin As New FirebirdSql.Data.Firebird.FbCommand("select loginstring from setting", fbcon)
                    daFbLoginDecrypted.SelectCommand = cmdLogin
                    strtemp = CStr(daFbLoginDecrypted.SelectCommand.ExecuteScalar())
                End Using
            End Using
            strtemp = PassFile(strtemp, False, "")
            ' Together with the Nothing check below, only an exact, case-sensitive match lets
            ' execution continue. A differing string and Nothing both show the same A104 message
            ' and set blnLoginFlag to False.
            If strtemp IsNot Nothing AndAlso StrComp(strtemp, "This is login text to check that user is correct or not.", CompareMethod.Binary) <> 0 Then
                XtraMessageBox.Show(Me, Message("A104"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                blnLoginFlag = False
                txtpasswd.Text = ""
                txtpasswd.Focus()
                Exit Sub
            End If
            Application.DoEvents()
            If strtemp Is Nothing Then
                XtraMessageBox.Show(Me, Message("A104"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                blnLoginFlag = False
                txtpasswd.Text = ""
                txtpasswd.Focus()
                Exit Sub
            End If
            If cbxPassRem.CheckState = CheckState.Checked Then
                blnRemPass = True
                editXml("SafevaultPassword", "True")
            Else
                blnRemPass = False
                editXml("SafevaultPassword", "False")
            End If
            ' Node ID 5 is treated as the vault root. Setting HasChildren on each of its children
            ' makes every file node show as expandable.
            Dim ndesafevault As TreeListNode = objMain.trvExplorer.FindNodeByID(5)
            If ndesafevault.Expanded = False Then
                ndesafevault.Expanded = True
            End If
            For Each nodefile As TreeListNode In ndesafevault.Nodes
                nodefile.HasChildren = True
            Next
            ' Only this path sets the flag True. Cancel closes the form without changing it.
            blnLoginFlag = True
            txtpasswd.Text = ""
            Me.Close()
        Catch ex As Exception
            ' Exceptions are swallowed, and their details are shown only when Show_Error is True.
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub lnkPassword_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkPassword.LinkClicked
        Try
            Dim objFrmForget As New frmforget
            ' While blnPDF is set, TopMost keeps the reset dialog above other windows.
            If blnPDF = True Then
                objFrmForget.TopMost = True
            End If
            objFrmForget.ShowDialog()
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

#End Region

    Private Sub frmLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadApplicationIcon(Me)
        ' Reads the value that btnOk_Click writes, so the checkbox reflects the choice made at the
        ' last successful login.
        cbxPassRem.Checked = CBool(getXml("SafevaultPassword"))
    End Sub

    Private Sub txtpasswd_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtpasswd.KeyPress
        ' Typed spaces never reach the password.
        If (Asc(e.KeyChar) = Keys.Space) Then
            e.Handled = True
        End If
    End Sub

End Class
