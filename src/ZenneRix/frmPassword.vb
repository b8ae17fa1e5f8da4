Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Imports System.IO
Imports FirebirdSql.Data.Firebird

''' <summary>
''' Dialog that either sets the master password for the first time or, when its group caption reads
''' "Change Master Password", checks the current password and then re-encrypts the stored category
''' values, the settings row and the FD00000001 folder under the new password.
''' </summary>
Public Class frmPassword
    Inherits DevExpress.XtraEditors.XtraForm

    Dim strurid As String
    Public strGetPasswd As String

    ''' <summary>
    ''' Reused for every Firebird command in btnOk_Click; each query replaces the previous instance,
    ''' and all of them run on the shared connection fbcon.
    ''' </summary>
    Private cmd As FbCommand
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Stores the caller's id before the designer builds the controls.
    ''' </summary>
    Public Sub New(ByVal struid As String)
        ' This call is required by the Windows Form Designer.
        MyBase.New()
        strurid = struid
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' Checks the inputs in a fixed order and stops at the first failure: both new-password boxes
    ''' need at least 6 characters, they must match, and the question and answer must not be empty.
    ''' After that, the group caption chooses between the change path and the first-time path.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim frm As WaitDialogForm
        Try
            Dim SQueston As String
            Dim Sanswer As String
            Dim Spassword As String
            ' Lengths are measured after Trim, so "  abc12 " counts as 5 characters and is
            ' rejected with A105.
            If txtNPassword.Text.Trim.Length < 6 Then
                XtraMessageBox.Show(Me, Message("A105"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtNPassword.Focus()
                txtNPassword.SelectAll()
                Exit Sub
            ElseIf txtCPassword.Text.Trim.Length < 6 Then
                XtraMessageBox.Show(Me, Message("A105"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtCPassword.Focus()
                txtCPassword.SelectAll()
                Exit Sub
            ElseIf StrComp(txtNPassword.Text.Trim, txtCPassword.Text.Trim) <> 0 Then
                XtraMessageBox.Show(Me, Message("A45"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtNPassword.Focus()
                txtNPassword.SelectAll()
                Exit Sub
            ElseIf txtQuestion.Text.Trim = "" Then
                XtraMessageBox.Show(Me, Message("A15"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtQuestion.Focus()
                Exit Sub
            ElseIf txtAnswer.Text.Trim = "" Then
                XtraMessageBox.Show(Me, Message("A15"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtAnswer.Focus()
                Exit Sub
            ElseIf grpPassword.Text = "Change Master Password" Then
                If txtCurrPass.Text.Trim.Length < 6 Then
                    XtraMessageBox.Show(Me, Message("A105"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    txtCurrPass.Focus()
                    txtCurrPass.SelectAll()
                    Exit Sub
                End If

                'Confirm the password with that in database
                Dim oldpasswd1, newpasswd1 As String
                oldpasswd1 = Trim(txtCurrPass.Text)
                newpasswd1 = Trim(txtNPassword.Text)
                cmd = New FbCommand("select loginstring from setting", fbcon)

                ' Appending an empty string turns a Nothing result into "", so PassFile always
                ' receives a String.
                Dim logchk As String = cmd.ExecuteScalar & ""
                ' The stored login string is decrypted with the typed current password. A Nothing
                ' result is treated as a failed decryption (A118). Any other result that differs
                ' from the fixed sentence is treated as a wrong password (A104).
                logchk = PassFile(logchk, False, txtCurrPass.Text.Trim)
                If Not logchk Is Nothing Then
                    ' StrComp gives -1 or 1 on a mismatch, and If reads any non-zero value as
                    ' True, so only an exact match with the sentence gets past this check.
                    If StrComp(logchk, "This is login text to check that user is correct or not.") Then
                        XtraMessageBox.Show(Me, Message("A104"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtCurrPass.Text = ""
                        txtCurrPass.Focus()
                        Exit Sub
                    End If

                End If

                System.Windows.Forms.Application.DoEvents()
                If logchk Is Nothing Then
                    XtraMessageBox.Show(Message("A118"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    txtCurrPass.Text = ""
                    txtCurrPass.Focus()
                    Exit Sub
                End If
                ' The shared passPhrase holds the current password while the data is converted. It
                ' is switched to the new password only after the transaction commits.
                passPhrase = txtCurrPass.Text.Trim

                If Not logchk Is Nothing Then
                    If StrComp(Trim(txtNPassword.Text), Trim(txtCPassword.Text)) = 0 Then

                        'Change Master Password------
                        frm = New WaitDialogForm("", "Password change in progress..." & vbNewLine & "Please wait...", New Size(250, 75), objMain)
                        ' The question and answer are encrypted with the same fixed arguments. The
                        ' new password is then encrypted with the encrypted answer as its
                        ' passphrase argument, which ties SPASSWORD to the answer given here.
                        SQueston = txtQuestion.Text.Trim
                        SQueston = Encrypt(SQueston, "1m22vvv5", "s@1tValue", "MD5", 9, "@1B2c3D4e5F6g7H8", 192)

                        Sanswer = txtAnswer.Text.Trim
                        Sanswer = Encrypt(Sanswer, "1m22vvv5", "s@1tValue", "MD5", 9, "@1B2c3D4e5F6g7H8", 192)

                        Spassword = Encrypt(Trim(txtNPassword.Text), Sanswer, "s@1tValue", "MD5", 9, "@1B2c3D4e5F6g7H8", 192)

                        Dim strOldPassword As String
                        Dim strNewPassword As String
                        strOldPassword = oldpasswd1.Trim
                        strNewPassword = newpasswd1.Trim
                        ' The live folder is renamed to a save point. ChangeSafevault then
                        ' rebuilds FD00000001 from it file by file. blnDecrypt is cleared first
                        ' because ChangeSafevault returns at once when that flag is already set.
                        If Directory.Exists(strMainPath & "\FD00000001") Then
                            Directory.Move(strMainPath & "\FD00000001", strMainPath & "\FD00000001_SavePoint")
                            blnDecrypt = False
                            ChangeSafevault(strMainPath & "\FD00000001_SavePoint", strMainPath & "\FD00000001", strOldPassword, strNewPassword)
                        End If
                        ' A set flag means the folder conversion failed. The partly built folder
                        ' is deleted and the save point is moved back, so the files stay under the
                        ' old password and the database is left untouched.
                        If blnDecrypt Then
                            frm.Close()
                            XtraMessageBox.Show(Me, Message("A135"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            blnDecrypt = False
                            If Directory.Exists(strMainPath & "\FD00000001_SavePoint") Then
                                Directory.Delete(strMainPath & "\FD00000001", True)
                                Directory.Move(strMainPath & "\FD00000001_SavePoint", strMainPath & "\FD00000001")
                            End If
                            frm.Close()
                            Exit Sub
                        End If
                    End If
                    System.Windows.Forms.Application.DoEvents()

                    Dim drs As FbDataReader
                    Dim trs As FbTransaction
                    ' All row updates and the settings update share one transaction, so a failure
                    ' on any row rolls back every change.
                    Try
                        trs = fbcon.BeginTransaction
                        cmd = New Firebirdsql.Data.Firebird.FbCommand("select itemid,catitemid,itemvalue " & _
                                                              "from CATEGORYITEMVALUE", fbcon, trs)

                        drs = cmd.ExecuteReader
                        While drs.Read
                            ' Each row is written back by its catitemid and itemid pair.
                            ' convertData throws if the old-password decryption fails, which jumps
                            ' to the Catch below.
                            cmd = New FbCommand("update CATEGORYITEMVALUE set itemvalue=@ITEMVALUE where catitemid=@CATITEMID and itemid=@ITEMID", fbcon, trs)
                            cmd.Parameters.Add("@ITEMVALUE", convertData(drs.Item(2), oldpasswd1, newpasswd1) & "")
                            cmd.Parameters.Add("@CATITEMID", drs.Item(1))
                            cmd.Parameters.Add("@ITEMID", drs.Item(0))
                            cmd.ExecuteNonQuery()
                        End While
                        drs.Close()
                        ' The login string is read again inside the transaction and re-encrypted
                        ' under the new password. The update has no WHERE clause, so every row in
                        ' setting receives the new question, password and login string.
                        cmd = New FbCommand("select loginstring from setting", fbcon, trs)
                        Dim strconfirm As String = cmd.ExecuteScalar
                        cmd = New FbCommand("update setting set SQUESTION=@SQUESTION,SPASSWORD=@SPASSWORD,loginstring=@LOGINSTRING", fbcon, trs)
                        cmd.Parameters.Add("@SQUESTION", SQueston)
                        cmd.Parameters.Add("@SPASSWORD", Spassword)
                        cmd.Parameters.Add("@LOGINSTRING", convertData(strconfirm, oldpasswd1, newpasswd1) & "")
                        cmd.ExecuteNonQuery()
                        ' The commit comes before the recovery disk and before the save point is
                        ' removed. A failure after this point can no longer roll back the
                        ' database.
                        trs.Commit()
                        frm.Close()
                        passPhrase = newpasswd1
                        If ChkRecovery.Checked = True Then
                            makeRecoveryDisk()
                            System.Windows.Forms.Application.DoEvents()
                        End If

                        XtraMessageBox.Show(Me, Message("A121"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        ' The save point is removed only once the database and the folder have
                        ' both been converted.
                        If Directory.Exists(strMainPath & "\FD00000001_SavePoint") Then
                            Directory.Delete(strMainPath & "\FD00000001_SavePoint", True)
                        End If
                        frm.Close()
                        Me.Close()
                    Catch ex As Exception
                        frm.Close()
                        If Not drs Is Nothing AndAlso Not drs.IsClosed Then drs.Close()
                        trs.Rollback()
                        If Directory.Exists(strMainPath & "\FD00000001_SavePoint") Then
                            Directory.Delete(strMainPath & "\FD00000001", True)
                            Directory.Move(strMainPath & "\FD00000001_SavePoint", strMainPath & "\FD00000001")
                        End If
                        XtraMessageBox.Show(Me, ex.Message, strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End Try
                End If
            Else
                ' First-time path. The new password becomes passPhrase before the question, answer
                ' and password are encrypted in the same way as on the change path.
                If StrComp(txtNPassword.Text.Trim, txtCPassword.Text.Trim) = 0 Then

                    'Save New Password----
                    passPhrase = txtNPassword.Text.Trim
                    SQueston = txtQuestion.Text.Trim
                    SQueston = Encrypt(SQueston, "1m22vvv5", "s@1tValue", "MD5", 9, "@1B2c3D4e5F6g7H8", 192)

                    Sanswer = txtAnswer.Text.Trim
                    Sanswer = Encrypt(Sanswer, "1m22vvv5", "s@1tValue", "MD5", 9, "@1B2c3D4e5F6g7H8", 192)

                    Spassword = Encrypt(passPhrase, Sanswer, "s@1tValue", "MD5", 9, "@1B2c3D4e5F6g7H8", 192)

                    ' Only the settings row whose SR_NO is '1' is written.
                    cmd = New FbCommand("update setting set SQUESTION=@SQUESTION, SPASSWORD=@SPASSWORD, LOGINSTRING=@LOGINSTRING where SR_NO ='1'", fbcon)
                    cmd.Parameters.Add("@SQUESTION", SQueston)
                    cmd.Parameters.Add("@SPASSWORD", Spassword)
                    ' The fixed sentence stored here is the same one the change path compares
                    ' against after decrypting loginstring.
                    cmd.Parameters.Add("@LOGINSTRING", PassFile("This is login text to check that user is correct or not.", True, "") & "")
                    cmd.ExecuteNonQuery()
                    'Save New Password Completed-----

                    'Make recovery Disk

                    If ChkRecovery.Checked = True Then
                        makeRecoveryDisk()
                    End If
                    ' Default data is loaded behind a wait dialog owned by this form, and the form
                    ' closes afterwards.
                    frm = New WaitDialogForm("", "Loading default information..." & vbNewLine & "Please wait...", New Size(250, 75), Me)
                    CreateSafeInfoData()
                    frm.Close()
                    Me.Close()
                Else
                    XtraMessageBox.Show(Me, Message("A104"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    txtNPassword.Text = ""
                    txtCPassword.Text = ""
                    txtNPassword.Focus()
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            ' The outer handler closes any open wait dialog. It shows the error only when
            ' Show_Error is set.
            If Not frm Is Nothing Then frm.Close()
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Decrypts StrData with the old password, then encrypts the result with the new one. A TextBox
    ''' holds the text between the two steps. Exceptions are rethrown, so btnOk_Click's transaction
    ''' handler sees them.
    ''' </summary>
    Public Function convertData(ByVal StrData As String, ByVal oldpasswd1 As String, ByVal newpasswd1 As String) As String
        Dim conv As New TextBox
        Try
            conv.Text = PassFile(StrData, False, oldpasswd1)
            ' blnDecrypt is checked right after the old-password decryption. If it is set and the
            ' input was not empty, the row fails with A135. Empty values pass through without this
            ' check.
            If blnDecrypt AndAlso StrData <> "" Then Throw New Exception(Message("A135"))
            System.Windows.Forms.Application.DoEvents()
            conv.Text = PassFile(conv.Text, True, newpasswd1)
            Return conv.Text
        Catch ex As Exception
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Recursively copies Src into Dst and converts each copied file from the old password to the
    ''' new one. Any exception sets blnDecrypt, and every level checks that flag after each entry,
    ''' so the first failure stops the whole walk, including the callers higher up.
    ''' </summary>
    Private Sub ChangeSafevault(ByVal Src As String, ByVal Dst As String, Optional ByVal oldpass As String = "", Optional ByVal newpass As String = "")
        If blnDecrypt Then Exit Sub
        Try
            Dim lst As String()
            Dim F As String
            ' A trailing separator is added so that appending a name forms a valid path:
            ' "D:\v\FD00000001" becomes "D:\v\FD00000001\", and "a.dat" then gives
            ' "D:\v\FD00000001\a.dat".
            If Dst.EndsWith(Path.DirectorySeparatorChar) = False Then
                Dst += Path.DirectorySeparatorChar
            End If
            If Directory.Exists(Dst) = False Then
                Directory.CreateDirectory(Dst)
            End If

            lst = Directory.GetFileSystemEntries(Src)
            For Each F In lst
                If Directory.Exists(F) Then
                    ChangeSafevault(F, Dst & Path.GetFileName(F), oldpass, newpass)
                    If blnDecrypt Then Exit Sub
                Else
                    ' The copy overwrites any existing file and is then decrypted in place with
                    ' the old password. The new-password encryption runs only if that step left
                    ' the flag clear. The save-point original is never modified.
                    File.Copy(F, Dst & Path.GetFileName(F), True)
                    SecureFile(Dst & Path.GetFileName(F), False, oldpass)
                    If blnDecrypt Then Exit Sub
                    SecureFile(Dst & Path.GetFileName(F), True, newpass)
                End If

            Next
        Catch ex As Exception
            blnDecrypt = True
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Unticking the recovery option asks for confirmation. Answering Yes ticks it again, and that
    ''' second event does nothing because the box is then checked. blnPDF decides which prompt is
    ''' used.
    ''' </summary>
    Private Sub ChkRecovery_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkRecovery.CheckedChanged
        Try
            If ChkRecovery.Checked = False Then
                If blnPDF Then
                    Dim frm As New frmMessageYesNo(False)
                    If frm.ShowDialog(Me) = Windows.Forms.DialogResult.Yes Then
                        ChkRecovery.CheckState = CheckState.Checked
                    End If
                Else
                    If XtraMessageBox.Show(Me, Message("A119") & vbNewLine & Message("A125"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                        ChkRecovery.CheckState = CheckState.Checked
                    End If
                End If
            End If
            Exit Sub
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Uses the application title and icon shared by the other forms.
    ''' </summary>
    Private Sub frmPassword_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = strDPETitle
        Call LoadApplicationIcon(Me)
    End Sub

    Private Sub txtCPassword_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCPassword.KeyPress
        ' Typed spaces are swallowed. Together with Trim in btnOk_Click, this keeps spaces out of
        ' a typed password.
        If Asc(e.KeyChar) = Keys.Space Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtNPassword_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNPassword.KeyPress
        ' Uses the same space filter as the confirm box, so the two entries cannot differ by typed
        ' spaces.
        If Asc(e.KeyChar) = Keys.Space Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtCurrPass_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCurrPass.KeyPress
        ' The current password is filtered the same way, so it is entered just as it was when
        ' first set through these boxes.
        If Asc(e.KeyChar) = Keys.Space Then
            e.Handled = True
        End If
    End Sub
End Class
