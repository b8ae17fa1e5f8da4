' Handles licence registration at startup, archiving the document repository, switching between
' registered repositories, and previewing a selected document. Registration reads an encrypted key
' and user name from the registry, validates the key, and records in the registry whether a
' register form is pending. The hard-drive archive loads the folder and container tables from
' Firebird, then walks the on-disk Docs tree recursively, recreating it under readable folder and
' file names. A restricted folder and category data are included only after a successful
' SafeLogin. Repository menu items are rebuilt from the repository XML on each popup, and choosing
' one rewrites that XML and restarts the application.
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Imports System.Net.Dns
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Security
Imports DevExpress.Utils.Drawing
Imports CDIntfEx
Imports FirebirdSql.Data.Firebird
Imports System.Management
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Variables declaration"

#End Region

#Region "Registration"

    Public Sub SlientRegistration()
        Try
            ' An empty DVPKEY value means no key is stored, so the register form is prepared in
            ' trial mode. It also fails with an exception if the registry key itself is absent,
            ' which the Catch absorbs.
            If Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser").GetValue("DVPKEY") = "" Then
                frmReg = New frmRegister(True)
                If Not IsTrialPeriodExpired() Then
                    frmReg.lblTrialPeriod.Text = "This trial period will expire in " & leftDays & " days"
                    frmReg.lblTrialPeriod1.Text = "This trial period will expire in " & leftDays & " days"
                Else
                    ' With the trial button hidden, the Support and OK buttons are moved to fill
                    ' the row.
                    frmReg.btnTrail.Visible = False
                    frmReg.lblTrialPeriod.Text = "Your trial period has expired"
                    frmReg.lblTrialPeriod1.Text = "Your trial period has expired"
                    frmReg.btnSupport.Location = New System.Drawing.Point(310, 7)
                    frmReg.btnOk.Location = New System.Drawing.Point(392, 7)
                End If
            Else
                strEncryptedKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser").GetValue("DVPKEY")
                strDecryptedKey = Decrypt(strEncryptedKey, "<PASS_PHRASE>", "<SALT_VALUE>", "MD5", 9, "<INIT_VECTOR>", 192)
                ' When blnDecrypt is set after decryption, the stored key is handled like a
                ' missing one and the register form is prepared.
                If blnDecrypt Then
                    frmReg = New frmRegister(True)
                Else
                    ' The decrypted key is read as five consecutive 5-character groups, so it must
                    ' hold at least 25 characters. If ValidateKey rejects them, End stops the
                    ' whole application.
                    If Not ValidateKey(strDecryptedKey.Substring(0, 5), strDecryptedKey.Substring(5, 5), strDecryptedKey.Substring(10, 5), strDecryptedKey.Substring(15, 5), strDecryptedKey.Substring(20, 5)) Then
                        End
                    End If
                    blnRegister = True
                    strUserName = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser").GetValue("DVPUSER")
                    strUserName = Decrypt(strUserName, "<PASS_PHRASE>", "<SALT_VALUE>", "MD5", 9, "<INIT_VECTOR>", 192)
                End If
            End If
            ' frmReg is only non-Nothing here when a register form was prepared above. Its window
            ' handle is stored in RegHandle, and otherwise the literal string "Nothing" is stored.
            If Not frmReg Is Nothing Then
                Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser", True).SetValue("RegHandle", frmReg.Handle)
                blnRegistration = True
            Else
                Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser", True).SetValue("RegHandle", "Nothing")
            End If
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub btnActivateNow_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnActivateNow.ItemClick, miActivateMelranex.ItemClick
        Try
            blnRegIn = True
            frmReg = New frmRegister
            frmReg.lblTrialPeriod.Text = "This trial period will expire in " & leftDays & " days"
            frmReg.lblTrialPeriod1.Text = "This trial period will expire in " & leftDays & " days"
            ' The form is shown modally, then disposed and cleared so that later checks of frmReg
            ' see Nothing.
            frmReg.ShowDialog()
            frmReg.Dispose()
            frmReg = Nothing
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

#End Region

#Region "Documents Repository"

#Region "Backup Files"

    Private Sub miArchiveCDDVD_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miArchiveCDDVD.ItemClick
        Try
            Dim blnSafeInfo As Boolean
            ' Answering Yes asks for restricted data and demands a SafeLogin; a failed login
            ' cancels the archive. Answering No archives without it.
            If XtraMessageBox.Show(Message("A132"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                Application.DoEvents()
                XtraMessageBox.Show(Message("A133"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                If SafeLogin() Then
                    blnSafeInfo = True
                Else
                    Exit Sub
                End If
            Else
                blnSafeInfo = False
            End If
            ' blnArchive stays True only while the export dialog is open.
            blnArchive = True
            Dim ExporttoCD As New frmExportToCD(blnSafeInfo)
            ExporttoCD.ShowDialog()
            ExporttoCD.Dispose()
            blnArchive = False
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub miArciveHarddrive_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miArciveHarddrive.ItemClick
        Dim blnSafeInfo As Boolean
        Dim tmpPkeyArr(1) As DataColumn
        Dim tmpArr(1) As DataColumn
        Dim blnSafeLogin As Boolean = True
        Try
            ' blnSafeInfo becomes True only for Yes plus a successful login. blnSafeLogin is False
            ' only when that login failed, and that is the single combination that aborts at the
            ' next check.
            If XtraMessageBox.Show(Message("A132"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                Application.DoEvents()
                XtraMessageBox.Show(Message("A133"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                If SafeLogin() Then
                    blnSafeInfo = True
                Else
                    blnSafeInfo = False
                    blnSafeLogin = False
                End If
            Else
                blnSafeInfo = False
                blnSafeLogin = True
            End If
            If blnSafeLogin = False And blnSafeInfo = False Then Exit Sub
            Dim intHWND As Integer = Me.Handle.ToInt32
            ' BrowseForFolder returns an empty string on cancel. A target that already contains
            ' the archive's root folder is refused so an earlier archive is not overwritten.
            Dim strFolder As String = BrowseForFolder(intHWND, strDPETitle, False, False)
            If strFolder = "" Then
                Exit Sub
            ElseIf Directory.Exists(strFolder & "\Melranex") Then
                XtraMessageBox.Show(Message("A171"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            ' DocFolderPath is also the value ExportDocs compares against to recognise its
            ' top-level call.
            DocFolderPath = getXml("docslocation") & "\Docs"
            Dim dlgWaiting As New DevExpress.Utils.WaitDialogForm("", "Archive in progress..." & vbCrLf & "Please wait...", New System.Drawing.Size(250, 75), Me)
            Application.DoEvents()
            ' The repository is optimized before its files are copied.
            Dim objoptimize As New clsOptimize(DocFolderPath)
            objoptimize.Optimize(True)

            'To load folders datatable
            Dim da As New FbDataAdapter
            Dim cmd As New FbCommand
            ' Both tables get primary keys below, so ExportDocs can map on-disk names to database
            ' rows with Rows.Find.
            dtFolder = New DataTable

            dtContainer = New DataTable

            cmd.CommandText = "select folderid,foldername from folderstructure"
            cmd.Connection = fbcon
            da.SelectCommand = cmd
            da.Fill(dtFolder)

            tmpArr(0) = dtFolder.Columns("folderid")
            dtFolder.PrimaryKey = tmpArr

            'To load files related data
            cmd.CommandText = "select fileid,filename,filepath from container"
            da.Fill(dtContainer)

            tmpPkeyArr(0) = dtContainer.Columns("fileid")
            dtContainer.PrimaryKey = tmpPkeyArr

            ' blnExport is set to True by ExportDocs when an exception is caught at any depth of
            ' the recursion; each run starts it afresh.
            blnExport = False
            ' blnSafeInfo is passed both to write the category SafeInfo export and to include the
            ' restricted folder, so both happen together or not at all.
            ExportDocs(DocFolderPath, blnSafeLogin, blnSafeInfo, blnSafeInfo, strFolder)
            If blnExport = False Then
                dlgWaiting.Dispose()
                XtraMessageBox.Show(Message("A225"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                dlgWaiting.Dispose()
                XtraMessageBox.Show(Message("A226"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Me.Cursor = System.Windows.Forms.Cursors.Arrow
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub ExportDocs(ByVal dirName As String, ByVal blnSafeInfo As Boolean, ByVal blnWriteSafeInfo As Boolean, ByVal blnExportSafeFolder As Boolean, Optional ByVal spath As String = "")
        ' Static keeps one target path shared by every recursive call and across runs. Each call
        ' appends its folder name on entry and strips it before returning, and the top-level call
        ' resets it from spath.
        Static strDocPath As String = spath & "\Docs"
        Dim conDir As New DirectoryInfo(dirName)
        Dim subDirs As DirectoryInfo()
        Dim Files As FileInfo()
        Dim drDoc As DataRow
        Dim i As Short

        Try
            ' Subfolder names are folderid keys. A folder with no matching row is skipped along
            ' with everything beneath it, because the early exit also skips the recursion.
            If (dirName <> (DocFolderPath)) Then
                drDoc = dtFolder.Rows.Find(Path.GetFileName(dirName))
                If Not drDoc Is Nothing Then
                    strDocPath = strDocPath & "\" & drDoc("foldername")
                Else
                    Exit Sub
                End If
            Else
                strDocPath = spath & "\Melranex"
            End If
            ' drDoc is Nothing on the top-level call, so no folder is created for the root here.
            ' Only matched subfolders are created.
            If Not drDoc Is Nothing Then
                ' InStr matches anywhere in the path, so the restricted folder and all its
                ' descendants are created only when blnExportSafeFolder is True.
                If InStr(dirName, "FD00000001") <> 0 And blnExportSafeFolder = True Then
                    Directory.CreateDirectory(strDocPath)
                ElseIf InStr(dirName, "FD00000001") = 0 Then
                    Directory.CreateDirectory(strDocPath)
                End If

            End If
            ' The category export runs once, into a SafeInfo folder under the archive root. Each
            ' category row is passed to Export_SafeInfo with its id and name.
            If blnWriteSafeInfo = True Then
                Directory.CreateDirectory(strDocPath & "\SafeInfo")
                Dim objCmd As New FbCommand
                objCmd = New FbCommand("select * from category", fbcon)
                Dim objDr As FbDataReader = objCmd.ExecuteReader
                While objDr.Read
                    Call Export_SafeInfo(objDr("catid"), objDr("catname"), strDocPath & "\SafeInfo")
                End While
                objDr.Close()
                objCmd.Dispose()
                blnWriteSafeInfo = False
            End If

            subDirs = conDir.GetDirectories()
            Files = conDir.GetFiles()
            For i = 0 To Files.Length - 1
                ' Stored files are named by fileid, optionally followed by an extension. The key
                ' is the text before the first dot, so "FL12.pdf" is looked up as "FL12". A name
                ' with no dot, or a leading dot, is looked up whole.
                If Files(i).Name.IndexOf(".") > 0 Then
                    drDoc = dtContainer.Rows.Find(Files(i).Name.Substring(0, Files(i).Name.IndexOf(".")))
                Else
                    drDoc = dtContainer.Rows.Find(Files(i).Name)
                End If

                If Not drDoc Is Nothing Then
                    ' When the destination path would exceed 250 characters, a message is shown
                    ' and the remaining files in this folder are skipped. Subfolders are still
                    ' processed.
                    If ((strDocPath & "\") & drDoc("filename")).ToString.Length > 250 Then
                        XtraMessageBox.Show(Me, Message("A67"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit For
                    End If
                    ' GetPath tells whether the file lives under the restricted folder. Such files
                    ' are copied only when that folder is exported, and SecureFile is then applied
                    ' to the copy.
                    If Not GetPath(drDoc("fileid"), drDoc("filename"), 0, Nothing).StartsWith("FD00000001") Then
                        File.Copy(Files(i).FullName, ((strDocPath & "\") & drDoc("filename")), True)
                    Else
                        If blnExportSafeFolder = True Then
                            File.Copy(Files(i).FullName, ((strDocPath & "\") & drDoc("filename")), True)
                            SecureFile((strDocPath & "\") & drDoc("filename"), False, "")
                        End If
                    End If
                End If
            Next
            For i = 0 To subDirs.Length - 1
                ' The restricted folder's whole subtree is skipped unless it is being exported.
                If (subDirs(i).Name = "FD00000001") And (blnExportSafeFolder = False) Then
                    GoTo NextLoop
                End If
                ' Recursive calls pass False for blnWriteSafeInfo, so the SafeInfo export runs only at
                ' the top level. spath is omitted because strDocPath already holds the current
                ' target.
                ExportDocs(subDirs(i).FullName, blnSafeInfo, False, blnExportSafeFolder)
NextLoop:
            Next
            ' Removes the segment this call appended, so the shared path points at the parent
            ' again before the next sibling folder. For example, "E:\Melranex\A\B" becomes
            ' "E:\Melranex\A". The early exit above appends nothing, so it has nothing to remove.
            strDocPath = strDocPath.Substring(0, strDocPath.LastIndexOf("\"))
        Catch ex As Exception
            ' Any failure marks the run as failed, and the caller reports it once the recursion
            ' finishes.
            blnExport = True
            If dirName <> DocFolderPath Then strDocPath = strDocPath.Substring(0, strDocPath.LastIndexOf(""))
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
#End Region

#Region "Documents Repository Creation"

    Private Sub miRepDesc_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miRepDesc.ItemClick
        Try
            ' The clicked item's Tag holds the repository location and its Name holds its row
            ' index in tbRep, both set by CreateMenu.
            Dim strInstalledPath As String = CStr(e.Item.Tag)
            If Not strInstalledPath.EndsWith("\") Then
                strInstalledPath = strInstalledPath.Trim & "\"
            End If
            If XtraMessageBox.Show(Message("A244"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                ' A location counts as a repository only if its database file, Docs folder and Idx
                ' Data folder all exist.
                If System.IO.File.Exists(strInstalledPath & "Melranex Data\Tab\DVPSDB.FDB") AndAlso System.IO.Directory.Exists(strInstalledPath & "Melranex Data\Docs") AndAlso System.IO.Directory.Exists(strInstalledPath & "Melranex Data\Idx Data") Then
                    ' Exactly one row is marked current: every row is cleared first, then the
                    ' chosen row is set.
                    For i As Short = 0 To dsRep.Tables("tbRep").Rows.Count - 1
                        dsRep.Tables("tbRep").Rows(i).Item("CURR") = 0
                    Next
                    dsRep.Tables("tbRep").Rows(CInt(e.Item.Name)).Item("CURR") = 1
                    dsRep.Tables("DVP").Rows(0).Item("docslocation") = strInstalledPath & "Melranex Data\"
                    Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser", True).SetValue("DocsLocation", strInstalledPath & "Melranex Data\")
                    ' The updated repository list and data location are saved to disk before the
                    ' helper executable is started with the "D" argument and this application
                    ' exits.
                    dsRep.WriteXml(xmlDocsRepo)
                    System.Diagnostics.Process.Start(IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "DVProf.exe"), "D")
                    Application.Exit()
                Else
                    XtraMessageBox.Show(Message("A238"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub miRepository_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles miRepository.Popup
        CreateMenu()
    End Sub

#Region "Create Menu for each registered Documents Repository"

    Private Sub CreateMenu()
        Dim i As Short
        Dim iCount As Short
        Try
            ' The menu is rebuilt from the XML on every popup, so it reflects changes made through
            ' the repository manager.
            dsRep = New DataSet
            miRepository.ItemLinks.Clear()
            dsRep.ReadXml(xmlDocsRepo)
            iCount = CType(dsRep.Tables("tbRep").Rows.Count, Short)
            For i = 0 To iCount - 1
                btnRep = New BarButtonItem
                ' The current repository is shown but disabled, since switching to it would change
                ' nothing.
                If dsRep.Tables("tbRep").Rows(i).Item("CURR") = 1 Then
                    btnRep.Enabled = False
                End If
                btnRep.Caption = dsRep.Tables("tbRep").Rows(i).Item("DESCRIPTION")
                ' Item ids start at 331, and each item's Name is its row index, which
                ' miRepDesc_ItemClick uses to find the row again.
                btnRep.Id = 331 + i
                btnRep.Name = CStr(i)
                btnRep.Tag = dsRep.Tables("tbRep").Rows(i).Item("LOCATION")
                Me.BarMain.Items.Add(btnRep)
                Me.miRepository.AddItem(btnRep)
                AddHandler btnRep.ItemClick, AddressOf miRepDesc_ItemClick
            Next
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

#End Region

    Private Sub miRepMan_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miRepMan.ItemClick
        Try
            Dim frmRepMan As New frmRepository()
            frmRepMan.ShowDialog()
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

#End Region

#End Region

#Region " Preview "

    Private Sub cmdOpenFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOPenFile.Click
        Try
            Dim hBitmap As IntPtr
            Dim objPreview As frmPreviewPdf
            Dim strPath As String
            Dim strPreviewPath As String
            Dim strFileNamenExt As String
            Dim i As Int32 = 1

            Dim strFIleNameArr As String()
            ' Preview works on exactly one selected row.
            If gvActiveView.SelectedRowsCount > 1 Or gvActiveView.SelectedRowsCount < 1 Then Exit Sub
            ' The stored path sits in column 8 on the Search tab and in column 6 on other tabs.
            If tabcMain.SelectedTabPage.Tag.ToString() <> "Search" Then
                strPath = gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns(6))
            Else
                strPath = gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns(8))
            End If
            ' Only rows whose last path segment starts with "FL", under a DV or SV root node, are
            ' previewed. Anything else falls through without a message.
            If strPath.Substring(strPath.LastIndexOf("\") + 1, 2) = "FL" Then
                If trvExplorer.FocusedNode.RootNode.Tag = "DV" Or trvExplorer.FocusedNode.RootNode.Tag = "SV" Then
                    ' GetPath returns a '>'-separated string whose first part is the file's path
                    ' relative to strMainPath, without an extension.
                    strFileNamenExt = GetPath(strPath.Substring(strPath.LastIndexOf("\") + 1), gvActiveView.GetDataRow(gvActiveView.FocusedRowHandle).Item("Name"), 0, Nothing)
                    strFIleNameArr = strFileNamenExt.Split(">"c)
                    strFileNamenExt = gvActiveView.GetDataRow(gvActiveView.FocusedRowHandle).Item("Name")
                    ' The extension comes from the display name's last dot, so "report.v2.PDF"
                    ' gives ".PDF".
                    If InStr(strFileNamenExt, ".") > 0 Then
                        strFileNamenExt = strFileNamenExt.Substring(strFileNamenExt.LastIndexOf("."))
                    Else
                        strFileNamenExt = ""
                    End If

                    If Not File.Exists(strMainPath & "\" & strFIleNameArr(0) & strFileNamenExt) Then
                        XtraMessageBox.Show(Message("A93"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    If trvExplorer.FocusedNode.RootNode.Tag = "SV" Then
                        If Not Directory.Exists(Path.GetTempPath & "Melranex") Then Directory.CreateDirectory(Path.GetTempPath & "Melranex")
                        ' Secure files are previewed from a copy in the temp Melranex folder, and
                        ' SecureFile is applied to that copy. The copy's name uses the lowercased
                        ' extension.
                        File.Copy(strMainPath & "\" & strFIleNameArr(0) & strFileNamenExt.ToLower, Path.GetTempPath & "Melranex\" & strFIleNameArr(0).Substring(strFIleNameArr(0).LastIndexOf("\") + 1) & strFileNamenExt.ToLower, True)
                        strPreviewPath = Path.GetTempPath & "Melranex\" & strFIleNameArr(0).Substring(strFIleNameArr(0).LastIndexOf("\") + 1) & strFileNamenExt.ToLower
                        SecureFile(strPreviewPath, False, "")
                    Else
                        strPreviewPath = strMainPath & "\" & strFIleNameArr(0) & strFileNamenExt
                    End If
                    ' Only PDF and TIFF files are checked for a page count. A result of -1 means
                    ' the file cannot be read, and the preview stops.
                    If strFileNamenExt.ToLower = ".pdf" Or strFileNamenExt.ToLower = ".tif" Or strFileNamenExt.ToLower = ".tiff" Then
                        i = EZTwain.DIB_GetFilePageCount(strPreviewPath)
                    Else
                        i = 1
                    End If
                    If i = -1 Then
                        XtraMessageBox.Show(Me, Message("A259"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    EZTwain.DIB_SelectPageToLoad(0)
                    hBitmap = EZTwain.DIB_LoadFromFilename(strPreviewPath)
                    ' A null bitmap counts as a failure only for PDF and TIFF. Other formats go on
                    ' to the preview even if the first page did not load.
                    If hBitmap.Equals(IntPtr.Zero) And (strFileNamenExt.ToLower = ".pdf" Or strFileNamenExt.ToLower = ".tif" Or strFileNamenExt.ToLower = ".tiff") Then
                        XtraMessageBox.Show(Me, Message("A263"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        hBitmap = IntPtr.Zero
                        Exit Sub
                    End If
                    ' The page was loaded only to see that it can be read.
                    EZTwain.DIB_Free(hBitmap)
                    ' The view is logged as an audit event, and the access date is stored using
                    ' the server's clock rather than the local one.
                    AddEvent((strPath.Substring(strPath.LastIndexOf("\") + 1)), AuditEvent.View, Nothing, False)
                    Dim cmd As New FbCommand
                    cmd.Connection = fbcon
                    cmd.CommandText = "update container set FILEACCESSEDDATE = @FILEACCESSEDDATE where FILENAME = @FILENAME AND FILEID = @FILEID"
                    cmd.Parameters.Add("@FILEACCESSEDDATE", VB.Format(GetServerDateTime(Nothing), "MM/dd/yyyy H:mm:ss"))
                    cmd.Parameters.Add("@FILENAME", CStr(gvActiveView.GetDataRow(gvActiveView.FocusedRowHandle).Item("Name")))
                    cmd.Parameters.Add("@FILEID", strPath.Substring(strPath.LastIndexOf("\") + 1))
                    cmd.ExecuteNonQuery()
                    cmd.Dispose()
                    ' The SV root previews the decoded temp copy. Search results and normal
                    ' browsing open the preview with different option flags.
                    If trvExplorer.FocusedNode.RootNode.Tag = "SV" Then
                        objPreview = New frmPreviewPdf(strPreviewPath, intNoOfPages, False, True, False)
                    ElseIf tabcMain.SelectedTabPage.Tag.ToString() = "Search" Then
                        objPreview = New frmPreviewPdf(strPreviewPath, intNoOfPages, True, False, False)
                    Else
                        objPreview = New frmPreviewPdf(strPreviewPath, intNoOfPages, False, False, False)
                    End If
                    objPreview.ShowDialog()
                    objPreview.Dispose()
                End If
            End If

        Catch ex As Exception
            If Show_Error Then MsgBox(ex.ToString)
            Exit Sub
        Finally


        End Try
    End Sub

#End Region
End Class
