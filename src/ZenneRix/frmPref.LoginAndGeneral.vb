' Handles the preferences form's database-optimize button, the password login that unlocks the
' protected part of the form, and the general-settings page. Login reads a stored string from the
' Firebird setting table, passes it through PassFile and accepts the password only when the result
' equals a fixed sentence; success rebuilds the preference panel and makes the explorer's child
' nodes expandable. getgensetting copies values from the XML settings store into the checkboxes
' and skin combo, and setgensetting writes them back, updates the startup registry entry, moves
' the checkout folder and applies the changes to the main window objMain. GetSkin and SetSkin
' share one skin index-to-name table that must match in both directions.
Imports System.ServiceProcess
Imports System.Security.Cryptography
Imports FirebirdSql.Data.Firebird
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports DevExpress
Imports DevExpress.Skins


Partial Public Class frmPref
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Declaration"

#End Region

#Region "Optimize Button Click"

    ''' <summary>
    ''' This functio is used to optimize the database
    ''' </summary>
    Private Sub btnOptNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOptNow.Click
        Dim strCaption = ""
        Dim strStatus As String = "Optimization is in progress." & vbNewLine & "Please wait..."
        Dim sz As New System.Drawing.Size(250, 75)
        ' The wait dialog stays up while the optimization runs synchronously on the UI thread, so
        ' every branch below, including the exception path, must close it.
        Dim wdf As New DevExpress.Utils.WaitDialogForm(strCaption, strStatus, sz, Me)
        Try
            ' The optimizer is pointed at the Docs subfolder of the folder stored under the
            ' docslocation setting.
            Dim objOptimize As New clsOptimize(getXml("docslocation") & "\Docs")
            ' A True result shows the success message A223; False shows the error message A226.
            If objOptimize.Optimize(False) = True Then
                wdf.Close()
                DevExpress.XtraEditors.XtraMessageBox.Show(Message("A223"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                wdf.Close()
                DevExpress.XtraEditors.XtraMessageBox.Show(Message("A226"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Error)

            End If
        Catch Err As Exception
            ' Errors appear only when Show_Error is set; otherwise a failed optimization ends
            ' silently once the dialog is closed.
            If Show_Error Then MessageBox.Show(Err.ToString)
            wdf.Close()

        End Try
    End Sub

#End Region

#Region "Login"
    ''' <summary>
    ''' This function is used to for login purpose. 
    ''' </summary>
    Private Sub btnoklog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnoklog.Click
        Try
            ' Passwords shorter than six characters are rejected before the database is queried,
            ' with the same message A104 used for a wrong password.
            If txtpasswd.Text.Length < 6 Then
                'Show alert User is incorrect
                DevExpress.XtraEditors.XtraMessageBox.Show(Message("A104"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtpasswd.Text = ""
                txtpasswd.Focus()
                Exit Sub
            End If

            ' passPhrase is assigned before PassFile is called, so anything that reads passPhrase
            ' during that call already sees the typed password.
            passPhrase = txtpasswd.Text


            Application.DoEvents()
            Dim fbDataAdapter As FbDataAdapter
            fbDataAdapter = New FbDataAdapter
            Dim fbComm As FbCommand
            ' The query reads one value from the setting table over the shared connection fbcon;
            ' ExecuteScalar returns the first column of the first row.
            fbComm = New FbCommand("select loginstring from setting", fbcon)
            fbDataAdapter.SelectCommand = fbComm
            Dim str As String
            str = CType(fbDataAdapter.SelectCommand.ExecuteScalar, String)
            ' The stored login string is passed through PassFile; a correct password must turn it
            ' back into the exact check sentence below.
            str = PassFile(str, False, "")

            If str IsNot Nothing Then
                ' StrComp returns 0 only on an exact match, so any other text, such as a result
                ' from a wrong password, clears the box and leaves blnLoginFlag False.
                If StrComp(str, "This is login text to check that user is correct or not.") <> 0 Then
                    DevExpress.XtraEditors.XtraMessageBox.Show(Message("A104"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    blnLoginFlag = False
                    txtpasswd.Text = ""
                    txtpasswd.Focus()
                    Exit Sub
                End If
            End If

            Application.DoEvents()
            ' A Nothing result, for example when PassFile yields nothing, is also treated as a
            ' failed login.
            If str Is Nothing Then
                DevExpress.XtraEditors.XtraMessageBox.Show(Message("A104"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                blnLoginFlag = False
                txtpasswd.Text = ""
                txtpasswd.Focus()
            Else
                ' The remember-password choice is saved both in blnRemPass and in the
                ' SafevaultPassword XML setting.
                If cbxPassRem.CheckState = CheckState.Checked Then
                    blnRemPass = True
                    editXml("SafevaultPassword", "True")
                Else
                    blnRemPass = False
                    editXml("SafevaultPassword", "False")
                End If
                blnLoginFlag = True

                ' Node ID 5 of the main explorer tree is expanded, and each of its children is
                ' flagged HasChildren so it shows an expand button before its own nodes are
                ' loaded.
                Dim nodTree As DevExpress.XtraTreeList.Nodes.TreeListNode = objMain.trvExplorer.FindNodeByID(5)
                If nodTree.Expanded = False Then
                    nodTree.Expanded = True
                End If
                Dim rNod As DevExpress.XtraTreeList.Nodes.TreeListNode
                For Each rNod In nodTree.Nodes
                    rNod.HasChildren = True
                Next
                ' The login controls are removed from pnlPref and replaced by the protected
                ' settings and categories, in that order.
                pnlPref.Controls.Clear()
                setsafecontrol()
                catload()
            End If
            ' AcceptButton is restored on the success, the Nothing-result and the exception paths,
            ' but the two early Exit Sub paths for a short or wrong password leave it unchanged.
            Me.AcceptButton = btnok
        Catch Err As Exception
            If Show_Error Then MessageBox.Show(Err.ToString)
            Me.AcceptButton = btnok

        End Try
    End Sub
    ''' <summary>
    ''' This function is used to login true if user press Enter key
    ''' </summary>
    Private Sub txtpasswd_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtpasswd.KeyDown
        ' Pressing Enter in the password box runs the same handler as the login button.
        If e.KeyCode = Keys.Enter Then
            btnoklog.PerformClick()
        End If
    End Sub
    ''' <summary>
    ''' This function is used to open forgot password form 
    ''' </summary>
    Private Sub lnkforgot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkforgot.Click
        Try
            Dim frmfg As frmforget
            ' The forgot-password form is shown modally, so this form waits until it closes.
            frmfg = New frmforget
            frmfg.ShowDialog()
        Catch Err As Exception
            If Show_Error Then MessageBox.Show(Err.ToString)

        End Try
    End Sub

#End Region

#Region "General Settings"
    ''' <summary>
    ''' This function is used to set general setings from xml file
    ''' </summary>
    Private Sub getgensetting()
        Try
            ' Enhanced view mirrors the in-memory blncolor flag rather than reading the XML
            ' setting.
            If blncolor = True Then
                chkEnhancedview.Checked = True
            Else
                chkEnhancedview.Checked = False
            End If
            ' Startdocs and Dvaddins are compared with the Boolean True, while OpenCheckout and
            ' useDVPDFView are compared with the string "True".
            If getXml("Startdocs") = True Then
                ChkSysStart.Checked = True
            Else
                ChkSysStart.Checked = False
            End If
            If getXml("Dvaddins") = True Then
                ChkAddins.Checked = True
            Else
                ChkAddins.Checked = False
            End If
            If getXml("OpenCheckout") = "True" Then
                chkOpen.Checked = True
            Else
                chkOpen.Checked = False
            End If
            ' InitSkins must run first: it fills the combo and selects the current skin, and
            ' GetSkin then overwrites the text with the name stored as an index in the XML.
            InitSkins()
            GetSkin()

            chkProfPnl.Checked = getXml("ShowProfile")
            chkPrevPnl.Checked = getXml("PreviewImage")
            ' The preview-image option can be changed only while the profile panel option is
            ' checked.
            If chkProfPnl.Checked = True Then
                chkPrevPnl.Enabled = True
            Else
                chkPrevPnl.Enabled = False

            End If
            'Check the following to open pdf file in directly Melranex PDF view
            If getXml("useDVPDFView") = "True" Then
                chkPdfOpen.Checked = True
            Else
                chkPdfOpen.Checked = False
            End If

        Catch Err As Exception
            If Show_Error Then MessageBox.Show(Err.ToString)

        End Try
    End Sub
    ''' <summary>
    ''' This function is used to add skin name in combobox
    ''' </summary>
    Private Sub InitSkins()
        Dim skin As SkinContainer
        Try
            ' Every skin registered with the default SkinManager is appended to the combo's item
            ' list.
            For Each skin In SkinManager.Default.Skins
                cmbSkin.Properties.Items.Add(skin.SkinName)
            Next
            ' The combo starts on the skin the form is currently using, which stays shown if
            ' GetSkin finds no matching index.
            cmbSkin.EditValue = LookAndFeel.SkinName
        Catch Err As Exception
            If Show_Error Then MsgBox(Err.ToString)

        End Try
    End Sub
    ''' <summary>
    ''' This function is used to set general setings to xml file
    ''' </summary>
    Private Sub setgensetting()
        Try

            ' Checking enhanced view recolors the main window's active grid view at once;
            ' unchecking rebuilds the tab pages through FillTabPage.
            If chkEnhancedview.Checked = True Then
                editXml("showcolor", "True")
                blncolor = True
                setcolor(objMain.gvActiveView)

            Else
                blncolor = False
                editXml("showcolor", "False")
                objMain.FillTabPage()
            End If

            If ChkSysStart.Checked = True Then
                'add read registry
                Dim rReg1 As RegistryKey
                ' The AllUser value under this key decides whether the startup entry goes in the
                ' machine-wide Run key or in the current user's Run key.
                rReg1 = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser")
                Dim strAllUser As String = rReg1.GetValue("AllUser")
                If strAllUser = "True" Then
                    Dim rReg As RegistryKey
                    rReg = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\currentversion\run", True)
                    ' The Run entry holds the quoted path of DVProf.exe in the startup folder
                    ' followed by the argument "S".
                    rReg.SetValue("DVProf", """" & Application.StartupPath.ToString & "\DVProf.exe"" ""S""")
                Else
                    Dim rReg As RegistryKey
                    rReg = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\currentversion\run", True)
                    rReg.SetValue("DVProf", """" & Application.StartupPath.ToString & "\DVProf.exe"" ""S""")
                End If

                editXml("Startdocs", True)
            Else
                Dim rReg1 As RegistryKey
                rReg1 = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser")
                Dim strAllUser As String = rReg1.GetValue("AllUser")
                If strAllUser = "True" Then
                    Dim rReg As RegistryKey
                    rReg = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\currentversion\run", True)
                    ' Turning startup off writes an empty DVProf value instead of deleting it.
                    rReg.SetValue("DVProf", "")
                Else
                    Dim rReg As RegistryKey
                    rReg = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\currentversion\run", True)
                    rReg.SetValue("DVProf", "")

                End If
                editXml("Startdocs", False)
            End If

            ' AddinPlugin is called with the checkbox state before the choice is saved to
            ' Dvaddins.
            If ChkAddins.Checked = True Then
                AddinPlugin(True)
                editXml("Dvaddins", True)
            Else
                AddinPlugin(False)
                editXml("Dvaddins", False)

            End If

            If chkOpen.Checked = True Then
                editXml("OpenCheckout", "True")
            Else
                editXml("OpenCheckout", "False")
            End If

            ' A changed checkout folder is copied to the new location before the old one is
            ' deleted with everything in it, unless the new one lies inside it. The new path is
            ' only saved after the move.
            If strCheckoutPath.Trim <> txtCheckOutLoc.Text.Trim Then
                'if path not exist then create path and copy data in those directory
                If System.IO.Directory.Exists(txtCheckOutLoc.Text.Trim) = False Then
                    System.IO.Directory.CreateDirectory(txtCheckOutLoc.Text.Trim)
                    ' The old path is read from strCheckoutPath, so a folder that never existed is
                    ' skipped and only the new directory and setting are created.
                    Dim strOldCheckoutPath As String = strCheckoutPath.Trim
                    If System.IO.Directory.Exists(strOldCheckoutPath) = True Then
                        copyDirectory(strOldCheckoutPath, txtCheckOutLoc.Text.Trim)
                        ' IsInsideFolder guards the recursive delete; when it returns True for the
                        ' two paths, the old folder is kept.
                        If Not clsCheckinCheckout.IsInsideFolder(strOldCheckoutPath, txtCheckOutLoc.Text.Trim) Then System.IO.Directory.Delete(strOldCheckoutPath, True)
                    End If
                Else
                    Dim strOldCheckoutPath As String = strCheckoutPath.Trim
                    If System.IO.Directory.Exists(strOldCheckoutPath) = True Then
                        copyDirectory(strOldCheckoutPath, txtCheckOutLoc.Text.Trim)
                        If Not clsCheckinCheckout.IsInsideFolder(strOldCheckoutPath, txtCheckOutLoc.Text.Trim) Then System.IO.Directory.Delete(strOldCheckoutPath, True)
                    End If
                End If
                editXml("CheckoutPath", txtCheckOutLoc.Text.Trim)
            Else
                ' With the path unchanged, only a missing non-blank checkout folder is created,
                ' and nothing is copied or saved.
                If txtCheckOutLoc.Text.Trim <> "" Then
                    'if path not exist then create path
                    If Not System.IO.Directory.Exists(txtCheckOutLoc.Text.Trim) And Not txtCheckOutLoc.Text = "" Then
                        System.IO.Directory.CreateDirectory(txtCheckOutLoc.Text.Trim)
                    End If
                End If
            End If
            ' SetSkin must save the index before objMain.setSkin reads it back from the Skin
            ' setting, or the main window would apply the previous skin.
            SetSkin()
            objMain.setSkin(getXml("Skin"))

            ' The global useDVPDFView takes effect at once, and the XML value keeps it for later
            ' sessions.
            useDVPDFView = chkPdfOpen.Checked

            'Check the following  code to open pdf in directly MelranexPDF view
            If chkPdfOpen.Checked = True Then
                editXml("useDVPDFView", "True")
            Else
                editXml("useDVPDFView", "False")
            End If

            ' SetProfilePanel runs last, after all other settings are saved.
            SetProfilePanel()

        Catch Err As Exception
            If Show_Error Then MessageBox.Show(Err.ToString)

        End Try

    End Sub
    ''' <summary>
    ''' This function is used to add skin name from xml(number only eg. 0,1, etc)
    ''' </summary>
    Private Sub GetSkin()
        Try
            ' Stored indexes 0 to 9 map to skin names; any other value leaves the combo text
            ' unchanged. For example, a stored 5 selects Coffee.
            Select Case getXml("Skin")
                Case 0
                    cmbSkin.Text = "Caramel"
                Case 1
                    cmbSkin.Text = "Money Twins"
                Case 2
                    cmbSkin.Text = "Lilian"
                Case 3
                    cmbSkin.Text = "The Asphalt World"
                Case 4
                    cmbSkin.Text = "iMaginary"
                Case 5
                    cmbSkin.Text = "Coffee"
                Case 6
                    cmbSkin.Text = "Liquid Sky"
                Case 7
                    cmbSkin.Text = "London Liquid Sky"
                Case 8
                    cmbSkin.Text = "Glass Oceans"
                Case 9
                    cmbSkin.Text = "Stardust"
            End Select
        Catch Err As Exception
            If Show_Error Then MessageBox.Show(Err.ToString)

        End Try
    End Sub
    ''' <summary>
    ''' This function is used to show and hide Profilepanel and ImagePanel from xml
    ''' </summary>
    Private Sub SetProfilePanel()
        Try
            ' The XML flags and the main window's toolbar buttons are always updated, even when
            ' panel visibility is left alone below.
            If chkProfPnl.Checked = True Then
                editXml("ShowProfile", "True")
                objMain.btnProfilePanel.Checked = True
                objMain.btnPrevImg.Enabled = True
            Else
                editXml("ShowProfile", "False")
                objMain.btnProfilePanel.Checked = False
                objMain.btnPrevImg.Enabled = False
            End If

            If chkPrevPnl.Checked = True Then
                editXml("PreviewImage", "True")
                objMain.btnPrevImg.Checked = True
            Else
                editXml("PreviewImage", "False")
                objMain.btnPrevImg.Checked = False
            End If
            ' In the Explorer module, the panels are left as they are when the focused node sits
            ' under the SV root and its second column does not start with FD, or sits under the LC
            ' root.
            If objMain.strModule = "Explorer" Then
                If objMain.trvExplorer.FocusedNode.RootNode.Tag.ToString = "SV" Then
                    If objMain.trvExplorer.FocusedNode.Item(1).ToString.Substring(0, 2) <> "FD" Then
                        Exit Sub
                    End If
                ElseIf objMain.trvExplorer.FocusedNode.RootNode.Tag.ToString = "LC" Then
                    Exit Sub

                End If


            End If
            ' The panels are also left alone while the selected main tab is tagged <Task>.
            If objMain.tabcMain.SelectedTabPage.Tag.ToString = "<Task>" Then
                Exit Sub
            End If
            If chkProfPnl.Checked = True Then
                objMain.GrpProfile.Visible = True
            Else
                objMain.GrpProfile.Visible = False

            End If

            If chkPrevPnl.Checked = True Then
                objMain.PanelControl1.Visible = True
            Else
                objMain.PanelControl1.Visible = False

            End If
            ' Under the SV root, a node whose second column starts with FD always hides the
            ' preview panel and disables its button, whatever was chosen above.
            If objMain.strModule = "Explorer" Then
                If objMain.trvExplorer.FocusedNode.RootNode.Tag.ToString = "SV" Then
                    If objMain.trvExplorer.FocusedNode.Item(1).ToString.Substring(0, 2) = "FD" Then
                        objMain.PanelControl1.Visible = False
                        objMain.btnPrevImg.Enabled = False
                    End If
                End If
            End If
        Catch Err As Exception
            If Show_Error Then MessageBox.Show(Err.ToString)

        End Try
    End Sub
    ''' <summary>
    ''' This function is used to set skin number in xml(Number only eg..0,1,etc)
    ''' </summary>
    Private Sub SetSkin()
        Try
            ' This is the inverse of GetSkin's table, so Coffee saves "5". A name outside the
            ' table writes nothing and keeps the previous index.
            Select Case cmbSkin.Text
                Case "Caramel"
                    editXml("Skin", "0")
                Case "Money Twins"
                    editXml("Skin", "1")
                Case "Lilian"
                    editXml("Skin", "2")
                Case "The Asphalt World"
                    editXml("Skin", "3")
                Case "iMaginary"
                    editXml("Skin", "4")
                Case "Coffee"
                    editXml("Skin", "5")
                Case "Liquid Sky"
                    editXml("Skin", "6")
                Case "London Liquid Sky"
                    editXml("Skin", "7")
                Case "Glass Oceans"
                    editXml("Skin", "8")
                Case "Stardust"
                    editXml("Skin", "9")
            End Select
        Catch Err As Exception
            If Show_Error Then MessageBox.Show(Err.ToString)

        End Try

    End Sub
    ''' <summary>
    ''' This function is used to mark the general settings as changed
    ''' </summary>
    Private Sub ChkSysStart_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkSysStart.CheckStateChanged
        ' blngen marks the general settings as changed.
        blngen = True
    End Sub

    Private Sub ChkAddins_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkAddins.CheckStateChanged

    End Sub
    ''' <summary>
    ''' This function is used to check or uncheck addins
    ''' </summary>
    Private Sub ChkAddins_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkAddins.Click
        Try
            ' The Normal.dot template in the roaming application-data folder is swapped between
            ' two saved copies: unchecking stores the current one as Normal_DVPost.dot and
            ' restores Normal_DVPre.dot, and checking stores it as Normal_DVPre.dot and restores
            ' Normal_DVPost.dot.
            Dim blnChecked As Boolean = ChkAddins.Checked
            Select Case blnChecked.ToString
                Case "False"
                    ' Each copy overwrites its target, and a copy whose source file is missing is
                    ' skipped.
                    If File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Microsoft\Templates\Normal.dot") Then
                        File.Copy(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Microsoft\Templates\Normal.dot", Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Microsoft\Templates\Normal_DVPost.dot", True)
                    End If
                    If File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Microsoft\Templates\Normal_DVPre.dot") Then
                        File.Copy(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Microsoft\Templates\Normal_DVPre.dot", Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Microsoft\Templates\Normal.dot", True)
                    End If
                Case "True"
                    If File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Microsoft\Templates\Normal.dot") Then
                        File.Copy(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Microsoft\Templates\Normal.dot", Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Microsoft\Templates\Normal_DVPre.dot", True)
                    End If
                    If File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Microsoft\Templates\Normal_DVPost.dot") Then
                        File.Copy(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Microsoft\Templates\Normal_DVPost.dot", Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Microsoft\Templates\Normal.dot", True)
                    End If
            End Select
            blngen = True

        Catch Err As Exception
            ' When a copy fails, for example because the template file is in use, message A178 is
            ' shown, the box is forced back to checked and blngen is not set.
            DevExpress.XtraEditors.XtraMessageBox.Show(Message("A178"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            ChkAddins.Checked = True
        End Try


    End Sub

#End Region

End Class
