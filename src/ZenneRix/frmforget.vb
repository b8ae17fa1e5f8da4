Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraEditors
''' <summary>
''' Lets the user recover the master password in one of two ways: by answering a stored security
''' question, or by ticking the recovery box, which takes the password from GetRecoveryDisk instead.
''' The load handler shows the question. The OK handler turns the answer into a key, unlocks the
''' stored password with it, and confirms the result against a fixed login sentence.
''' </summary>
Public Class frmforget
    ''' <summary>
    ''' Encrypted question text read from the setting table at load; Nothing when the column is
    ''' null.
    ''' </summary>
    Private strQuestion As String
    ''' <summary>
    ''' The answer as transformed by Encrypt, which then serves as the key for decrypting spassword.
    ''' </summary>
    Private strAnswer As String
    Private Sub btnok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnok.Click
        Try
            Dim strPassword As String
            ' With the recovery box checked, the checkbox handler supplies the password, so OK
            ' does nothing.
            If ChkRecvoery.Checked = True Then
                Exit Sub
            End If
            Dim cmdAnswer As FbCommand = New FbCommand("select spassword from setting", fbcon)
            strPassword = CStr(cmdAnswer.ExecuteScalar())
            cmdAnswer.Dispose()
            ' The answer is encrypted with the same parameters used to decrypt the question, and
            ' the result becomes the key for spassword, so a different answer yields a different
            ' key.
            strAnswer = Encrypt(txtAnswer.Text.Trim, "<PASS_PHRASE>", "<SALT_VALUE>", "MD5", 9, "<INIT_VECTOR>", 192)
            strPassword = Decrypt(strPassword, strAnswer, "<SALT_VALUE>", "MD5", 9, "<INIT_VECTOR>", 192)
            ' A Nothing result from Decrypt is treated as a failed unlock.
            If strPassword Is Nothing Then
                ' blnDecrypt is read and then reset here; the wrong-answer message and field reset
                ' happen only when it is set, otherwise the form is left unchanged.
                If blnDecrypt = True Then
                    XtraMessageBox.Show(Me, Message("A113"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    txtAnswer.Text = ""
                    txtAnswer.Focus()
                    blnDecrypt = False
                End If
            Else
                Dim ada As New FbDataAdapter
                ada.SelectCommand = New FbCommand("select loginstring from setting", fbcon)
                Dim login As String = CStr(ada.SelectCommand.ExecuteScalar)
                ada.SelectCommand.Dispose()
                ada.Dispose()
                ' The recovered password is verified by using it to decrypt loginstring with
                ' different parameters (2 and 128 rather than 9 and 192); only the expected fixed
                ' sentence confirms it.
                login = Decrypt(login, strPassword, "<SALT_VALUE>", "MD5", 2, "<INIT_VECTOR>", 128)
                If login Is Nothing Then
                    txtAnswer.Text = ""
                    txtAnswer.Focus()
                    Exit Sub
                End If
                ' StrComp defaults to binary comparison, so the sentence must match exactly,
                ' including case.
                If StrComp(login, "This is login text to check that user is correct or not.") = 0 Then
                    XtraMessageBox.Show(Me, Message("A114") & strPassword, "Master Password Recovery", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Me.Close()
                Else
                    XtraMessageBox.Show(Me, Message("A113"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    txtAnswer.Text = ""
                    txtAnswer.Focus()
                End If
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Private Sub frmforget_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadApplicationIcon(Me)
            Me.Text = strDPETitle
            Dim cmdSQ As FbCommand = New FbCommand("select SQUESTION from setting", fbcon)
            Dim objSQ As Object = cmdSQ.ExecuteScalar()
            cmdSQ.Dispose()
            ' CStr on DBNull would throw, so a null column maps to Nothing, which shows A115 and
            ' closes the form.
            strQuestion = If(IsDBNull(objSQ), Nothing, CStr(objSQ))
            If strQuestion IsNot Nothing Then
                ' A question mark is appended to the decrypted question for display.
                LblQuesting.Text = Decrypt(strQuestion, "<PASS_PHRASE>", "<SALT_VALUE>", "MD5", 9, "<INIT_VECTOR>", 192) & "?"
            Else
                XtraMessageBox.Show(Me, Message("A115"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Me.Close()
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Private Sub btncancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btncancel.Click
        Me.Close()
    End Sub

    Private Sub ChkRecvoery_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkRecvoery.CheckedChanged
        Try
            If ChkRecvoery.Checked = True Then
                txtAnswer.Enabled = False
                btnok.Enabled = True
                Dim strMSG As String = Nothing
                strMSG = GetRecoveryDisk()
                ' An empty result leaves the box checked and the answer box disabled. Nothing
                ' unchecks the box, which raises this handler again through the Else branch and
                ' re-enables the answer box.
                If strMSG <> "" Then
                    XtraMessageBox.Show(Me, "Your Master Password is: " & strMSG, "Master Password Recovery", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Close()
                ElseIf strMSG Is Nothing Then
                    ChkRecvoery.CheckState = CheckState.Unchecked
                End If
            Else
                txtAnswer.Enabled = True
                ' OK is disabled only while the answer is blank; TextChanged enables it again once
                ' text is typed but never disables it.
                If Trim(txtAnswer.Text.Trim) = "" Then
                    btnok.Enabled = False
                End If
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub txtAnswer_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAnswer.EditValueChanged

    End Sub

    Private Sub txtAnswer_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAnswer.TextChanged
        Try
            If txtAnswer.Text.Trim <> "" Then
                btnok.Enabled = True
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
End Class
