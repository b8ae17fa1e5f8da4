Imports System.IO
Imports Microsoft.VisualBasic
Imports FirebirdSql.Data.Firebird
Imports Microsoft.Win32
Imports DevExpress.XtraEditors
Imports System.Net
Imports System.Text.RegularExpressions

''' <summary>
''' A two-step license activation dialog. The first OK click swaps the welcome panel for the key and
''' registration fields. The second click checks the five-part key and the user's details, sends
''' them as one "**"-joined query value to an activation web service, and acts on the one-digit
''' status read from the response headers. On success it encrypts the key, the user name, today's
''' date and a flag into the machine registry, updates the main window and shared globals, then
''' closes with blnOK set. The Closing handler reads blnOK and the shared blnRegIn flag to choose
''' between ending the whole program and returning OK to the caller.
''' </summary>
Public Class frmRegister
    ''' <summary>
    ''' Set True only by a successful activation or by choosing the trial; Closing and btnClose end
    ''' the program while it is still False.
    ''' </summary>
    Dim blnOK As Boolean = False
    ''' <summary>
    ''' Set only by the second constructor; when True, an OK close also writes RegHandle and shows
    ''' the main window.
    ''' </summary>
    Dim blnSilent As Boolean
    ''' <summary>
    ''' Scratch holder for the encrypted install date and then the encrypted flag before each is
    ''' written to the registry.
    ''' </summary>
    Dim strFlag As String
    Dim dlg As DevExpress.Utils.WaitDialogForm

    Public Sub New()
        MyBase.New()
        InitializeComponent()

    End Sub

    Public Sub New(ByVal SlientMode As Boolean)
        MyBase.New()
        blnSilent = SlientMode
        InitializeComponent()

    End Sub


    ''' <summary>
    ''' The same button does two jobs: while the welcome panel is visible it only switches panels
    ''' and relabels itself "&amp;Activate", so the next click takes the Else branch.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim dlg As DevExpress.Utils.WaitDialogForm
        If grpWelcome.Visible Then
            GrpActivation.Visible = True
            btnPurchaseOnline.Visible = True
            btnSupport.Visible = True
            grpWelcome.Visible = False
            btnOk.Text = "&Activate"
            txtStrKey1.Focus()
        Else
            Try
                ' The five boxes are joined with no separator, so five full boxes of five
                ' characters give a 25-character key.
                Dim strDPEKey As String = txtStrKey1.Text & txtStrKey2.Text & txtStrKey3.Text & txtStrKey4.Text & txtStrKey5.Text

                ' The key is checked before the personal details, so a bad key is reported even
                ' when other fields are empty.
                If Not ValidateKey(txtStrKey1.Text, txtStrKey2.Text, txtStrKey3.Text, txtStrKey4.Text, txtStrKey5.Text) Then
                    XtraMessageBox.Show(Me, "Invalid License Key", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    txtStrKey1.Focus()
                    Exit Sub
                End If

                If checkValidate() = False Then Exit Sub

                dlg = New DevExpress.Utils.WaitDialogForm("", "Activating Melranex..." & vbCrLf & "Please wait...", New Size(250, 75), Me)

                ' Field order is first name, last name, country, occupation, email, key, source,
                ' detail, and the receiving service has to split on "**" in this same order.
                Dim order_detail As String = txtFName.Text & "**" & txtLname.Text & "**" & cmbCountry.Text & "**" & cmbOccuption.Text & "**" & txtEmail.Text & "**" & strDPEKey & "**" & cmbHere.Text & "**" & txtHere.Text

                Dim myHttpWebRequest As HttpWebRequest = WebRequest.Create("https://www.vendor.example/redir/dvp/activation.php?active_str=" + Uri.EscapeDataString(order_detail))
                ' GetResponse throws a WebException on network failure or an error HTTP status,
                ' which lands in the Catch below.
                Dim myHttpWebResponse As HttpWebResponse = myHttpWebRequest.GetResponse()


                ' Headers.ToString gives "Name: value" lines split by CRLF. A line whose first six
                ' characters are "status" in any case is taken, and Substring(8, 1) reads the
                ' character after "Status: ", so "Status: 2" yields "2".
                Dim separate() As String = Split(myHttpWebResponse.Headers.ToString, vbCrLf)
                Dim result As String

                For i As Integer = 0 To separate.Length - 1
                    If separate(i) <> "" Then
                        If StrComp(separate(i).Substring(0, 6).ToLower, "status", CompareMethod.Text) = 0 Then
                            result = separate(i).Substring(8, 1)
                            Exit For
                        End If
                    End If
                Next

                dlg.Close()

                ' 1 means activated, 2 means the key was refused, 3 means this copy was already
                ' activated; any other value matches no case, so no message is shown and the form
                ' stays open.
                Select Case result
                    Case 1
                        ' Every Encrypt call in this form uses the same passphrase, salt, hash,
                        ' iteration and key-size arguments. Writing under LocalMachine needs write
                        ' access to that hive.
                        strEncryptedKey = Encrypt(strDPEKey, "<ENCRYPTION_PASSPHRASE>", "<ENCRYPTION_SALT>", "MD5", 9, "<ENCRYPTION_IV>", 192)
                        Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser", True)
                        regKey.SetValue("DVPKEY", strEncryptedKey)

                        strUserName = Encrypt(txtFName.Text & " " & txtLname.Text, "<ENCRYPTION_PASSPHRASE>", "<ENCRYPTION_SALT>", "MD5", 9, "<ENCRYPTION_IV>", 192)
                        regKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser", True)
                        regKey.SetValue("DVPUSER", strUserName)

                        ' Thank you for activating your Melranex
                        XtraMessageBox.Show(Me, "Congratulations! You have successfully activated and registered this product.", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)

                        ' The main window's trial and activation items are hidden only when
                        ' blnRegIn is set.
                        If blnRegIn Then
                            objMain.barTrialInfo.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                            objMain.btnActivateNow.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                            objMain.miActivateMelranex.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                        End If

                        ' The globals get the plain key and name, so strUserName, which was just
                        ' set to the encrypted name, now holds plain text.
                        strDecryptedKey = strDPEKey
                        strUserName = txtFName.Text & " " & txtLname.Text
                        ' Today's date is formatted MM/dd/yyyy before encryption. CreateSubKey
                        ' makes the key if it is missing, unlike the OpenSubKey calls above.
                        strFlag = Encrypt(Format(Today, "MM/dd/yyyy"), "<ENCRYPTION_PASSPHRASE>", "<ENCRYPTION_SALT>", "MD5", 9, "<ENCRYPTION_IV>", 192)
                        Registry.LocalMachine.CreateSubKey("Software\SYSDK").SetValue("INSTALLDATE", strFlag)

                        strFlag = Encrypt("FALSE", "<ENCRYPTION_PASSPHRASE>", "<ENCRYPTION_SALT>", "MD5", 9, "<ENCRYPTION_IV>", 192)
                        Registry.LocalMachine.CreateSubKey("Software\SYSDK").SetValue("INSTALLFLAG", strFlag)

                        ' blnOK must be set before Close, so that Closing returns OK instead of
                        ' ending the program.
                        blnOK = True
                        blnRegister = True
                        Me.Close()
                    Case 2
                        ' Incorrect or Duplicated Key
                        XtraMessageBox.Show(Me, "Sorry! We could not activate this key. For further assistance, please contact us" & vbCrLf & "by opening a support ticket from the support section of our website.", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtStrKey1.Focus()
                    Case 3
                        ' Suspected Duplication Attempt
                        XtraMessageBox.Show(Me, "Our records indicate that this copy has already been activated before." & vbCrLf & "For further assistance, please contact us by opening a support ticket" & vbCrLf & "from the support section of our website.", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtStrKey1.Focus()
                End Select
            Catch ex As Exception
                ' Any exception inside the Try, not only a network one, is reported with this same
                ' unreachable-server message.
                dlg.Close()
                XtraMessageBox.Show(Me, "Activation server cannot be reached. Please check the internet connection and try again", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Fields are checked in a fixed order and the first empty one gets focus and a message; the
    ''' email is checked last, for emptiness and then for shape.
    ''' </summary>
    Private Function checkValidate() As Boolean
        Dim strag As String
        Try
            If Me.txtFName.Text.Trim = "" Then
                Me.txtFName.Focus()
                XtraMessageBox.Show(Me, "Please enter first name", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False

            ElseIf Me.txtLname.Text.Trim = "" Then
                Me.txtLname.Focus()
                XtraMessageBox.Show(Me, "Please enter last name", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False


            ElseIf Me.cmbCountry.Text.Trim = "" Then
                Me.cmbCountry.Focus()
                XtraMessageBox.Show(Me, "Please select a country", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False

            ElseIf Me.cmbOccuption.Text.Trim = "" Then
                Me.cmbOccuption.Focus()
                XtraMessageBox.Show(Me, "Please select profession", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False

            ElseIf Me.cmbHere.Text.Trim = "" Then
                Me.cmbHere.Focus()
                XtraMessageBox.Show(Me, "Please enter where did you hear about us", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False

            ElseIf Me.txtHere.Text.Trim = "" Then
                Me.txtHere.Focus()
                XtraMessageBox.Show(Me, "Please enter specific information", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False

            ElseIf Me.txtEmail.Text.Trim = "" Then
                Me.txtEmail.Focus()
                XtraMessageBox.Show(Me, "Please enter email", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False

            ElseIf Trim(Me.txtEmail.Text) <> "" Then
                strag = "^([\w-]+\.)*?[\w-]+@[\w-]+\.([\w-]+\.)*?[\w]+$"
                Dim rx As New Regex(strag)
                Dim blnSuccess As Boolean
                blnSuccess = rx.Match(Me.txtEmail.Text).Success
                If blnSuccess = False Then
                    XtraMessageBox.Show(Me, "Invalid email address", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.txtEmail.Focus()
                    ' Home then Shift+End selects the whole email text so the user can type over
                    ' it.
                    SendKeys.Send("{home}+{end}")
                    Return False
                End If
            End If

            Return True
        Catch ex As Exception
            ' After an exception the function returns its default False, so activation stops.
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Choosing the trial sets blnOK, so Closing returns OK with nothing written to the registry.
    ''' </summary>
    Private Sub btnTrail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTrail.Click
        blnOK = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each box moves focus on when it reaches five characters, so typing the fifth character in
    ''' box 1 jumps to box 2.
    ''' </summary>
    Private Sub txtStrKey1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtStrKey1.TextChanged
        If Len(txtStrKey1.Text) = 5 Then
            txtStrKey2.Focus()
        End If
    End Sub

    Private Sub txtStrKey2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtStrKey2.TextChanged
        If Len(txtStrKey2.Text) = 5 Then
            txtStrKey3.Focus()
        End If
    End Sub

    Private Sub txtStrKey3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtStrKey3.TextChanged
        If Len(txtStrKey3.Text) = 5 Then
            txtStrKey4.Focus()
        End If
    End Sub

    Private Sub txtStrKey4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtStrKey4.TextChanged
        If Len(txtStrKey4.Text) = 5 Then
            txtStrKey5.Focus()
        End If
    End Sub

    Private Sub txtStrKey5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtStrKey5.TextChanged
        ' The last box hands focus to the button instead of another box.
        If Len(txtStrKey5.Text) = 5 Then
            btnOk.Focus()
        End If
    End Sub

    ''' <summary>
    ''' With blnRegIn False and blnOK False the program ends, after cleanup when blnRegistration is
    ''' set. With blnOK True the dialog returns OK. With blnRegIn True the flag is cleared and Close
    ''' is called again.
    ''' </summary>
    Private Sub frmRegister_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If blnRegIn = False Then
            If blnOK = False Then
                ' Cleanup errors are swallowed, so the End statement after this block is always
                ' reached and the process exits.
                Try
                    If blnRegistration Then
                        objMain.dvpNotifyIcon.Icon = Nothing
                        ' The connection is closed and all Firebird pools are cleared before it is
                        ' disposed.
                        fbcon.Close()
                        FbConnection.ClearAllPools()
                        fbcon.Dispose()
                        cdi.RestoreDefaultPrinter()
                        cdi.DriverEnd()
                        cdi = Nothing
                        objMain.Dispose()
                    End If

                Catch ex As Exception
                End Try
                End
            Else
                If blnSilent Then
                    ' In silent mode a successful close marks RegHandle as "Nothing", clears
                    ' blnRegistration and brings the main window forward.
                    Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser", True)
                    regKey.SetValue("RegHandle", "Nothing")
                    blnRegistration = False
                    objMain.Visible = True
                    objMain.setFocus()
                End If
                Me.DialogResult = DialogResult.OK
                Exit Sub
            End If
        Else
            blnRegIn = False
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Ends the program only when neither blnRegIn nor blnOK is set; otherwise this handler does
    ''' nothing.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        If blnRegIn = False Then
            If blnOK = False Then
                End
            End If
        End If
    End Sub

    Private Sub btnPurchaseOnline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPurchaseOnline.Click
        Try
            ' Process.Start with a URL opens it in the system's default browser.
            System.Diagnostics.Process.Start("http://www.vendor.example/redir/dvp/get_activ_key.php")
        Catch ex As Exception
            XtraMessageBox.Show(Me, "Activation server cannot be reached .Please check the internet connection and try again", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub btnSupport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSupport.Click
        Try
            System.Diagnostics.Process.Start("http://www.vendor.example/redir/dvp/support.html")
        Catch ex As Exception
            XtraMessageBox.Show(Me, "Activation server cannot be reached .Please check the internet connection and try again", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub lnkAgree_OpenLink(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs) Handles lnkAgree.OpenLink
        Try
            ' license.txt is looked for next to the executable and opened with whatever program is
            ' associated with .txt files.
            If System.IO.File.Exists(Application.StartupPath & "\license.txt") Then
                System.Diagnostics.Process.Start(Application.StartupPath & "\license.txt")
            Else
                XtraMessageBox.Show(Me, "File not found", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub frmRegister_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The caption comes from the shared title string used by every message box in this
            ' form.
            Me.Text = strDPETitle
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

End Class
