' Builds the "others" preferences page at runtime, saves its burning and task settings, and
' exports the document repository. setothercontrol creates the controls whose fields
' SaveCDBurningPreferences later reads, so it must run first. The export handler chooses between a
' CD/DVD dialog and a folder export. For a folder export it fills dtFolder and dtContainer, keyed
' by folder id and file id, and sets DocFolderPath before calling ExportDocs. ExportDocs walks the
' docs tree recursively, turning ids into readable names, and sets blnExport when any folder
' fails; the handler reads it afterwards to pick the closing message.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraGrid
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraGrid.Views.Grid
Imports FirebirdSql.Data.Firebird
Imports System.IO

Partial Public Class frmPref
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Creates three group boxes in pnlPref (burning, tasks, re-indexing) and assigns the form
    ''' fields cmbDevice, cmbDvd, cmbCd, cbxVerifyDisk, chkShow, chkNoReminders, spinMark and
    ''' btnReindex. An exception is only shown when Show_Error is set, which can leave the page
    ''' partly built.
    ''' </summary>
    Private Sub setothercontrol()
        Try
            Dim grpBurn As New DevExpress.XtraEditors.GroupControl()
            grpBurn.Location = New System.Drawing.Point(8, 8)
            grpBurn.Size = New System.Drawing.Size(392, 160)
            grpBurn.Text = "CD/DVD Burning Defaults"
            pnlPref.Controls.Add(grpBurn)

            Dim lblCdDvd As New Label()
            lblCdDvd.Location = New System.Drawing.Point(12, 25)
            lblCdDvd.AutoSize = True
            lblCdDvd.Text = "Use the following settings to be used as defaults for CD/DVD burning"
            grpBurn.Controls.Add(lblCdDvd)
            Dim lblDevice As New Label()
            lblDevice.Location = New System.Drawing.Point(30, 50)
            lblDevice.AutoSize = True
            lblDevice.Text = "Select Device:"
            grpBurn.Controls.Add(lblDevice)

            Dim lblDvdSpeed As New Label()
            lblDvdSpeed.Location = New System.Drawing.Point(12, 85)
            lblDvdSpeed.AutoSize = True
            lblDvdSpeed.Text = "DVD Write Speed:"
            grpBurn.Controls.Add(lblDvdSpeed)

            Dim lblCdSpeed As New Label()
            ' lblCdSpeed.Location.X is read before it is assigned, so it is still the default 0.
            ' The label therefore lands at X 175, on the same row as the DVD label.
            lblCdSpeed.Location = New System.Drawing.Point(lblCdSpeed.Location.X + 175, lblDvdSpeed.Location.Y)
            lblCdSpeed.AutoSize = True
            lblCdSpeed.Text = "CD Write Speed:"
            grpBurn.Controls.Add(lblCdSpeed)

            cmbDevice = New DevExpress.XtraEditors.ComboBoxEdit()
            cmbDevice.Location = New System.Drawing.Point(lblDevice.Location.X + lblDevice.Width + 2, 50)
            cmbDevice.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
            ' The button list is appended to and then the button at index 1 is removed. With the
            ' editor's usual single default button, this takes out the one just added, and the
            ' same pattern repeats for each combo and the spin edit.
            cmbDevice.Properties.Buttons.RemoveAt(1)
            cmbDevice.Size = New System.Drawing.Size(216, 22)
            ' HideTextEditor stops typing, so the Text later saved is one of the listed items, or
            ' empty if nothing was picked.
            cmbDevice.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
            grpBurn.Controls.Add(cmbDevice)
            cmbDvd = New DevExpress.XtraEditors.ComboBoxEdit()
            cmbDvd.Location = New System.Drawing.Point(lblDvdSpeed.Location.X + lblDvdSpeed.Width, lblDvdSpeed.Location.Y - 3)
            cmbDvd.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
            cmbDvd.Properties.Buttons.RemoveAt(1)
            ' The speeds are stored as these exact strings, for example "4x", because
            ' SaveCDBurningPreferences saves Text rather than an index.
            cmbDvd.Properties.Items.AddRange(New Object() {"2x", "4x"})
            cmbDvd.Size = New System.Drawing.Size(60, 22)
            cmbDvd.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
            grpBurn.Controls.Add(cmbDvd)
            cmbCd = New DevExpress.XtraEditors.ComboBoxEdit()
            cmbCd.Location = New System.Drawing.Point(lblCdSpeed.Location.X + lblCdSpeed.Size.Width + 2, lblCdSpeed.Location.Y - 3)
            cmbCd.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
            cmbCd.Properties.Buttons.RemoveAt(1)
            cmbCd.Properties.Items.AddRange(New Object() {"2x", "4x", "8x", "12x", "16x", "24x", "32x", "40x", "52x"})
            cmbCd.Size = New System.Drawing.Size(60, 22)
            cmbCd.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
            grpBurn.Controls.Add(cmbCd)

            cbxVerifyDisk = New DevExpress.XtraEditors.CheckEdit()
            cbxVerifyDisk.Location = New System.Drawing.Point(12, 110)
            cbxVerifyDisk.Properties.Caption = "Verify data after burning"
            cbxVerifyDisk.Size = New System.Drawing.Size(328, 18)
            grpBurn.Controls.Add(cbxVerifyDisk)

            chkShow = New DevExpress.XtraEditors.CheckEdit()
            chkShow.Location = New System.Drawing.Point(12, 135)
            chkShow.Properties.Caption = "Start burning files to CD/DVD directly without prompting"
            chkShow.Size = New System.Drawing.Size(350, 18)
            grpBurn.Controls.Add(chkShow)


            Dim grpTasks As New DevExpress.XtraEditors.GroupControl()

            grpTasks.Size = New System.Drawing.Size(392, 70)


            ' Groups are stacked with a 5-pixel gap. Here Y is 8 + 160 + 5 = 173, and the
            ' re-indexing group below gets 173 + 70 + 5 = 248.
            grpTasks.Location = New System.Drawing.Point(8, grpBurn.Location.Y + grpBurn.Height + 5)
            grpTasks.Text = "Tasks"
            pnlPref.Controls.Add(grpTasks)

            chkNoReminders = New DevExpress.XtraEditors.CheckEdit
            chkNoReminders.Text = "Disable pop up reminders "
            chkNoReminders.Size = New System.Drawing.Size(grpTasks.Width - 30, 20)
            chkNoReminders.Location = New System.Drawing.Point(8, 46)
            grpTasks.Controls.Add(chkNoReminders)

            Dim lblAuto As New Label
            lblAuto.Location = New System.Drawing.Point(12, 28)
            lblAuto.Name = "lblAuto"
            lblAuto.Size = New System.Drawing.Size(152, 16)
            lblAuto.Text = "Automatically file tasks after"
            grpTasks.Controls.Add(lblAuto)

            spinMark = New DevExpress.XtraEditors.SpinEdit()
            ' This is the Decimal constructor that takes four Integer bit fields (low, middle,
            ' high, flags), so the value is 0. The same form gives 31 as MaxValue below.
            spinMark.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
            spinMark.Location = New System.Drawing.Point(168, 25)

            spinMark.Name = "spinMark"
            spinMark.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
            ' MaxLength 2 limits typing to two digits, which matches the 0 to 31 day range.
            spinMark.Properties.MaxLength = 2
            spinMark.Properties.IsFloatValue = False
            spinMark.Properties.MaxValue = New Decimal(New Integer() {31, 0, 0, 0})

            spinMark.Size = New System.Drawing.Size(48, 22)
            spinMark.Properties.Buttons.RemoveAt(1)


            grpTasks.Controls.Add(spinMark)
            Dim lblDone As New Label
            lblDone.Location = New System.Drawing.Point(225, 28)
            lblDone.Size = New System.Drawing.Size(104, 16)
            lblDone.Text = "days of mark done."
            grpTasks.Controls.Add(lblDone)
            Dim grpIndex As New DevExpress.XtraEditors.GroupControl()

            grpIndex.Size = New System.Drawing.Size(392, 65)


            grpIndex.Location = New System.Drawing.Point(8, grpTasks.Location.Y + grpTasks.Height + 5)
            grpIndex.Text = "Repository Re-indexing"
            pnlPref.Controls.Add(grpIndex)
            Dim lblReindex As New Label
            lblReindex.Location = New System.Drawing.Point(12, 24)
            lblReindex.Name = "lblReindex"
            lblReindex.Size = New System.Drawing.Size(299, 64)

            lblReindex.Text = "This option can be used to re-index all the documents in the repository if you experience unexpected search results"
            grpIndex.Controls.Add(lblReindex)
            btnReindex = New DevExpress.XtraEditors.SimpleButton
            btnReindex.Text = "&Re-Index"
            btnReindex.Size = New System.Drawing.Size(75, 25)
            btnReindex.Location = New System.Drawing.Point(310, 26)
            grpIndex.Controls.Add(btnReindex)
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Writes each setting to the XML store through editXml. BurningDevice is stored as
    ''' SelectedIndex, which is -1 when no device is chosen. ShowCDForm is the inverse of chkShow,
    ''' so a checked box stores "False".
    ''' </summary>
    Private Sub SaveCDBurningPreferences()

        Try
            editXml("BurningDevice", cmbDevice.SelectedIndex)
            editXml("CDWriteSpeed", cmbCd.Text)
            editXml("DVDWriteSpeed", cmbDvd.Text)
            If chkShow.Checked = True Then
                editXml("ShowCDForm", "False")

            Else
                editXml("ShowCDForm", "True")

            End If
            If cbxVerifyDisk.Checked Then
                editXml("VerifyDisk", "True")
            Else
                editXml("VerifyDisk", "False")
            End If
            ' IsFloatValue is False, so the spin value is already whole, and the conversion stores
            ' a plain number of days such as 7.
            editXml("FileTaskDuration", Convert.ToInt32(spinMark.Value))
            ' Boolean.ToString writes "True" or "False", the same spelling that VerifyDisk gets
            ' written out explicitly above.
            editXml("Donotpopupreminder", chkNoReminders.Checked.ToString())
            ' The reminder timer on the main form is switched immediately, so the change takes
            ' effect without reloading the setting.
            If Me.chkNoReminders.Checked Then
                objMain.tmrReminder.Enabled = False
            Else
                objMain.tmrReminder.Enabled = True
            End If

        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' The click handlers here only raise dirty flags, and nothing in this file clears them.
    ''' </summary>
    Private Sub chkEnhancedview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnhancedview.Click
        blngen = True
    End Sub
    Private Sub chkNoReminders_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNoReminders.Click
        blnTask = True
    End Sub
    Private Sub chkindex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkindex.Click
        blnindex = True
    End Sub
    ''' <summary>
    ''' blnindex is raised before the prompt, so it is set even when the user answers No. The row is
    ''' removed from the grid only after the stored procedure returns. If the call fails, the grid
    ''' still shows the extension.
    ''' </summary>
    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Dim cmd As FbCommand
        Try
            blnindex = True
            If XtraMessageBox.Show(Message("A37") & " Extension?", strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                cmd = New FbCommand
                With cmd
                    .CommandType = CommandType.StoredProcedure
                    .Connection = fbcon
                    .CommandText = "ADD_DEL_FILTER"
                    ' The extension and description come from grid columns 0 and 1 of the focused
                    ' row. CHKID 2 is the mode passed to ADD_DEL_FILTER for this removal.
                    .Parameters.Add("@EXT", gvFilter.GetRowCellValue(gvFilter.FocusedRowHandle, gvFilter.Columns(0)))
                    .Parameters.Add("@DESCR", gvFilter.GetRowCellValue(gvFilter.FocusedRowHandle, gvFilter.Columns(1)))
                    .Parameters.Add("@CHKID", 2)
                    .ExecuteNonQuery()
                    gvFilter.DeleteRow(gvFilter.FocusedRowHandle)
                    If gvFilter.RowCount = 0 Then btnRemove.Enabled = False
                End With
            End If
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        Finally
            ' cmd stays Nothing when the user answers No, hence the check before Dispose.
            If cmd IsNot Nothing Then cmd.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Mode 0 of rdCdDvd hands the whole job to frmExportToCD. The other mode exports to a chosen
    ''' folder. blnExport is cleared first so that only failures from this run are reported.
    ''' </summary>
    Private Sub btnExportEntireRepository_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportEntireRepository.Click
        Dim primarycolumn(1) As DataColumn
        Dim primarycolumn1(1) As DataColumn
        Dim validatepass As Boolean
        Dim blnSkipDuplicate As Boolean = True
        Dim waitdialog As DevExpress.Utils.WaitDialogForm = Nothing
        blnExport = False
        Try
            If rdCdDvd.SelectedIndex = 0 Then
                If XtraMessageBox.Show(Message("A132"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    Application.DoEvents()
                    XtraMessageBox.Show(Message("A133"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    If SafeLogin() Then
                        validatepass = True
                    Else
                        ' In CD/DVD mode, a failed SafeLogin cancels the whole export rather than
                        ' continuing without the FD00000001 content.
                        Exit Sub
                    End If
                Else
                    validatepass = False
                End If
                blnArchive = True
                Dim frm As New frmExportToCD(validatepass)
                frm.ShowDialog()
                frm.Dispose()
                blnArchive = False
            Else
                ' Traced outcomes: Yes plus a good login gives validatepass True and
                ' blnSkipDuplicate True; Yes plus a failed login gives both False, which exits
                ' below; No gives validatepass False and blnSkipDuplicate True, so the export runs
                ' without FD00000001 content.
                If XtraMessageBox.Show(Message("A132"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    Application.DoEvents()
                    XtraMessageBox.Show(Message("A133"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    If SafeLogin() Then
                        validatepass = True
                    Else
                        validatepass = False
                        blnSkipDuplicate = False
                    End If
                Else
                    validatepass = False
                    blnSkipDuplicate = True
                End If
                If blnSkipDuplicate = False And validatepass = False Then Exit Sub
                Dim intHWND As Integer
                intHWND = Me.Handle.ToInt32   'Sets the owner window

                Dim ExportPath As String = modBrowseFolder.BrowseForFolder(intHWND, strDPETitle, False, False)
                ' An empty path means the folder browser was cancelled, and nothing is done.
                If ExportPath <> "" Then
                    ' An existing Melranex folder in the target is never merged into. The export
                    ' stops before anything is written.
                    If Directory.Exists(ExportPath & "\" & "Melranex") Then
                        XtraMessageBox.Show(Message("A171"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                    Me.Cursor = Cursors.WaitCursor
                    ' ExportDocs recognises the root by comparing dirName with DocFolderPath, so
                    ' this exact string must also be the first argument passed below.
                    DocFolderPath = getXml("docslocation") & "\Docs"
                    waitdialog = New DevExpress.Utils.WaitDialogForm("", "Archive in progress..." & ControlChars.NewLine & "Please wait...", New System.Drawing.Size(250, 75), Me)
                    Application.DoEvents()
                    Dim objOptimize As New clsOptimize(DocFolderPath)
                    objOptimize.Optimize(True)

                    Dim da As New FbDataAdapter
                    Dim cmd As New FbCommand
                    dtFolder = New DataTable
                    dtContainer = New DataTable
                    cmd.CommandText = "select folderid,foldername from folderstructure"
                    cmd.Connection = fbcon
                    da.SelectCommand = cmd

                    ' The same command object is reused. Changing CommandText before the second
                    ' Fill makes the adapter run the container query.
                    da.Fill(dtFolder)
                    ' Primary keys let ExportDocs look up a folder by its directory name and a
                    ' file by its base name through Rows.Find.
                    primarycolumn(0) = dtFolder.Columns("folderid")
                    dtFolder.PrimaryKey = primarycolumn
                    cmd.CommandText = "select fileid,filename,filepath from container"
                    da.Fill(dtContainer)
                    primarycolumn1(0) = dtContainer.Columns("fileid")
                    dtContainer.PrimaryKey = primarycolumn1
                    ' blnSkipDuplicate goes into blnSafeInfo, which ExportDocs only passes down.
                    ' validatepass controls both writing SafeInfo and exporting FD00000001
                    ' content.
                    ExportDocs(DocFolderPath, blnSkipDuplicate, validatepass, validatepass, ExportPath)
                    ' blnExport stays False on success (message A225). It is True when any folder
                    ' in ExportDocs raised an exception (message A226).
                    If blnExport = False Then
                        waitdialog.Dispose()
                        XtraMessageBox.Show(Message("A225"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        waitdialog.Dispose()
                        XtraMessageBox.Show(Message("A226"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                    Me.Cursor = Cursors.Arrow
                End If
            End If
        Catch ex As Exception
            ' The wait dialog and cursor are restored here because an exception skips the normal
            ' cleanup above.
            If waitdialog IsNot Nothing Then waitdialog.Dispose()
            Me.Cursor = Cursors.Arrow
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Recursive step for one directory. It appends the folder's display name to stExport, creates
    ''' that folder, copies the files whose base name matches a container fileid under their stored
    ''' filename, recurses into subfolders, and finally removes its own segment. A directory with no
    ''' folder row is skipped along with its whole subtree, and stExport is left untouched because
    ''' nothing was appended.
    ''' </summary>
    Private Sub ExportDocs(ByVal dirName As String, ByVal blnSafeInfo As Boolean, ByVal blnWriteSafeInfo As Boolean, ByVal blnExportSafeFolder As Boolean, Optional ByVal spath As String = "")
        ' The initializer runs only once in the program's life, so this value carries over between
        ' calls and between exports. Every export starts at the root call, which resets it to
        ' spath\Melranex before anything is built on it.
        Static stExport As String = spath & "\Docs"
        Dim d As DirectoryInfo
        Dim foldRow As DataRow
        Dim i As Short
        Dim dirs As DirectoryInfo()
        Dim files As FileInfo()
        Dim filerow As DataRow
        d = New DirectoryInfo(dirName)
        Try
            If dirName <> DocFolderPath Then
                foldRow = dtFolder.Rows.Find(Path.GetFileName(dirName))
                If Not foldRow Is Nothing Then
                    stExport = stExport & "\" & foldRow("foldername")
                Else
                    Exit Sub
                End If
            Else
                stExport = spath & "\" & "Melranex"
            End If

            ' foldRow is Nothing at the root, so this block only creates subfolders. InStr returns
            ' 0 when "FD00000001" is absent. A folder whose path contains it anywhere, including
            ' nested folders, is created only when blnExportSafeFolder is set.
            If foldRow IsNot Nothing Then ' check the docs folder is present or not
                If Not InStr(dirName, "FD00000001") = 0 And blnExportSafeFolder Then
                    Directory.CreateDirectory(stExport)
                Else
                    If InStr(dirName, "FD00000001") = 0 Then
                        Directory.CreateDirectory(stExport)
                    End If
                End If
            End If
            If blnWriteSafeInfo = True Then
                ' Only the top call receives True, because recursive calls pass False, so a single
                ' SafeInfo folder is written under the export root. Each category row's catid and
                ' catname is passed to Export_SafeInfo.
                Directory.CreateDirectory(stExport & "\SafeInfo")
                Dim fbOption As New FbCommand
                fbOption = New FbCommand("select * from category", fbcon)
                Dim dr As FbDataReader = fbOption.ExecuteReader()
                Try
                    While dr.Read()
                        Export_SafeInfo(dr("catid"), dr("catname"), stExport & "\SafeInfo")
                    End While
                Finally
                    dr.Close()
                    fbOption.Dispose()
                End Try
                blnWriteSafeInfo = False
            End If

            dirs = d.GetDirectories
            files = d.GetFiles
            For i = 0 To files.Length - 1
                ' The lookup key is the text before the first dot, so "123.pdf" and "123.pdf.bak"
                ' both give "123". A name that starts with a dot gives IndexOf 0, so the whole
                ' name is used.
                If files(i).Name.IndexOf(".") > 0 Then
                    filerow = dtContainer.Rows.Find(files(i).Name.Substring(0, files(i).Name.IndexOf(".")))
                Else
                    filerow = dtContainer.Rows.Find(files(i).Name)
                End If
                If Not filerow Is Nothing Then

                    ' When the target path would exceed 250 characters, a message is shown and
                    ' copying stops for the remaining files of this folder only. Subfolders are
                    ' still processed, and blnExport is not set.
                    If (stExport & "\" & filerow("filename")).ToString.Length > 250 Then
                        XtraMessageBox.Show(Me, Message("A67"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit For
                    End If
                    ' Files whose stored path starts with FD00000001 are copied only when
                    ' blnExportSafeFolder is set, and SecureFile is then applied to the copy.
                    ' Copies overwrite, so two files with the same stored filename in one folder
                    ' leave only the later one.
                    If GetPath(filerow("fileid"), filerow("filename"), 0, Nothing).StartsWith("FD00000001") Then
                        If blnExportSafeFolder Then
                            File.Copy(files(i).FullName, stExport & "\" & filerow("filename"), True)
                            SecureFile(stExport & "\" & filerow("filename"), False, "")
                        End If
                    Else
                        File.Copy(files(i).FullName, stExport & "\" & filerow("filename"), True)
                    End If
                End If
            Next
            For i = 0 To dirs.Length - 1
                ' A subfolder named exactly FD00000001 is skipped, with everything beneath it,
                ' unless blnExportSafeFolder is set.
                If dirs(i).Name = "FD00000001" And (Not blnExportSafeFolder) Then
                    Continue For
                End If
                ' Recursive calls pass an empty spath. This is harmless because only the root
                ' call, where dirName equals DocFolderPath, uses spath.
                ExportDocs(dirs(i).FullName, blnSafeInfo, False, blnExportSafeFolder, "")
            Next
            ' This drops the last segment, undoing the append made on entry. For example,
            ' "E:\Out\Melranex\Invoices" becomes "E:\Out\Melranex".
            stExport = stExport.Substring(0, stExport.LastIndexOf("\"))
        Catch ex As Exception
            ' A failure ends processing of this folder, but the caller continues with its
            ' siblings. The segment is removed only if one was appended on entry, so the parent's
            ' path stays correct for the next sibling.
            blnExport = True
            If foldRow IsNot Nothing Then stExport = stExport.Substring(0, stExport.LastIndexOf("\"))
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the backup and restore form modally and disposes it once it closes.
    ''' </summary>
    Private Sub btnBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackup.Click
        Dim frmBack As New frmBackupRestore
        frmBack.ShowDialog()
        frmBack.Dispose()
    End Sub

    Private Sub btnforPass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnforPass.Click
    End Sub
End Class
