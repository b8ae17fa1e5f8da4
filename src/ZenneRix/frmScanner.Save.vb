' Saves the scanned output of the scanner form, either as a new version of an existing file
' (append mode) or as one or more new files built from the temporary scan images. In new-file
' mode, cmdSave_Click renames the temporary "_tmpScan" files in a temp subfolder to their final
' names, hands them to Fill_FilesInfo, and then lets clsFileFolder copy the rows of the shared
' dsfile DataSet. If that copy succeeds, the form is reset, the scan settings are stored through
' savesticky_settings and the renamed temp files are deleted; otherwise the renames are reversed
' so the user can retry. FillContainer and FillProfile add rows to the "Container" and "Profile"
' tables of dsfile. SetScanDetails_Apnd matches the scan mode to the colour depth of a file that
' is being appended to.
Imports DevExpress.XtraEditors
Imports System.Runtime.InteropServices

Partial Public Class frmScanner
    Inherits DevExpress.XtraEditors.XtraForm

#Region "byt-Local Variable"
    ''' <summary>
    ''' Handles Save in two paths, append (check-in of a new version) and new file. Every Exit Sub
    ''' inside the Try still passes through Finally, so the TWAIN source is closed and the cursor is
    ''' reset on every outcome, including a failed CheckData.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Dim iFileNo As Integer = 0
        blnfstpg = True
        Dim FullfilePath() As String
        Dim arlfname As New ArrayList
        Dim objchkck As New clsCheckinCheckout
        Dim dtFile As DataTable
        Dim drFile As DataRow
        Dim dcNewFields(4) As DataColumn
        Dim cmdtemp As FirebirdSql.Data.Firebird.FbCommand
        Dim drtemp As FirebirdSql.Data.Firebird.FbDataReader


        Dim frmchkin As New frmCheckin
        Dim vn As String
        Try

            Me.Cursor = Cursors.WaitCursor
            strFiletosave = txtFlname.Text.Trim
            If CheckData() = False Then
                Exit Sub
            End If
            ' Save stays disabled while the save runs; the branches below enable it again only
            ' where the user must retry.
            cmdSave.Enabled = False
            ' Append mode: the scan becomes a new version of the file already chosen in cmdFlName
            ' instead of a new container row.
            If blnApndflg Or chkApndToFile.Checked = True Then

                ' A one-row table describing the target file (name, storage path, ID, size),
                ' passed to Save_File as the check-in record.
                dtFile = New System.Data.DataTable

                dcNewFields(0) = New DataColumn("Name", System.Type.GetType("System.String"))
                dcNewFields(1) = New DataColumn("Path", System.Type.GetType("System.String"))
                dcNewFields(2) = New DataColumn("ID", System.Type.GetType("System.String"))
                dcNewFields(3) = New DataColumn("Size", System.Type.GetType("System.Double"))
                dtFile.Columns.AddRange(dcNewFields)

                drFile = dtFile.NewRow
                drFile("Name") = cmdFlName.Text.Trim()
                ' The file ID is the last segment of strFullParentIDPath, for example a parent
                ' path ending in "\57" gives ID "57".
                drFile("ID") = System.IO.Path.GetFileName(strFullParentIDPath)
                ' GetPath returns a ">"-separated string; only the first part is used, as the
                ' file's path.
                FullfilePath = GetPath(drFile("ID"), drFile("Name"), 0, Nothing).Split(CChar(">"))
                drFile("Path") = FullfilePath(0)

                ' The stored size of the existing file is read from the container table by file
                ' ID.
                cmdtemp = New FirebirdSql.Data.Firebird.FbCommand("select filesize from container where fileid=@fileid", fbcon)
                cmdtemp.Parameters.Add("@fileid", drFile("ID"))
                drFile("Size") = cmdtemp.ExecuteScalar
                cmdtemp.Dispose()

                ' The check-in dialog supplies the version note (strVN) and the blnVersion choice;
                ' nothing is saved unless it returns OK.
                If frmchkin.ShowDialog = Windows.Forms.DialogResult.OK Then
                    vn = frmchkin.strVN

                    Me.Cursor = Cursors.WaitCursor


                    Dim strextn As String
                    strextn = cmdFlName.Text.Trim

                    ' Takes the extension from the last dot, so "report.v2.tif" gives ".tif" and a
                    ' name with no dot gives an empty extension.
                    If InStr(strextn, ".") > 0 Then
                        strextn = strextn.Substring(strextn.LastIndexOf("."))
                    Else
                        strextn = ""
                    End If


                    objchkck.Save_File(FullfilePath(0) & strextn, cmdFlName.Text.Trim.ToString(), vn, frmchkin.blnVersion, drFile)
                    ' Re-enables whichever name control matches the mode in use.
                    If blnApndflg Or chkApndToFile.Checked = True Then

                        cmdFlName.Enabled = True
                    Else
                        txtFlname.Enabled = True

                    End If
                    cmdFlName.Text = ""
                    Me.txtdesc.Text = ""
                    Me.txtFlname.Text = ""

                    chkApndToFile.Properties.ReadOnly = False
                    grpProfile.Enabled = True
                    gdprofile.Enabled = True
                    gvprofile.Columns.Item(2).OptionsColumn.AllowEdit = True
                    cmbProfile.Enabled = True


                    ' Format indexes above 2 (JPG, BMP, PNG in the rename blocks below) are
                    ' single-page formats, so the multiple-page option is locked for them.
                    If cmbFileFormat.SelectedIndex > 2 Then
                        chkMultiplePage.Enabled = False
                    Else
                        chkMultiplePage.Enabled = True
                    End If
                    If chkMultiplePage.Checked Then
                        chkMakeNewFile.Enabled = True
                    Else
                        chkMakeNewFile.Enabled = False
                    End If


                    cmbFileFormat.Enabled = True
                    cmbFileFormat.Properties.ReadOnly = False

                    If chkscanUI.Checked = False Then
                        cmbPaperSize.Enabled = True
                        cmbQuality.Enabled = True
                    End If
                    ' Format index 0 forces the first scan mode and quality index 3 and locks the
                    ' mode selector.
                    If cmbFileFormat.SelectedIndex = 0 Then
                        cmbScanMode.SelectedIndex = 0
                        cmbQuality.SelectedIndex = 3
                        cmbScanMode.Enabled = False
                    Else
                        If chkscanUI.Checked = False Then cmbScanMode.Enabled = True
                    End If
                    cmdSave.Enabled = False
                    Me.txtdesc.Enabled = True
                    cmdsaveto.Text = ""
                    cmdsaveto.Enabled = True
                    grpOptions.Enabled = True

                    cmdFlName.Enabled = True

                    chkNewFile.Checked = True
                    blnSavedSuccess = True

                    cmdFlName.Text = ""
                    txtdesc.Text = ""
                    txtFlname.Text = ""
                    chkNewFile.Enabled = True
                    chkApndToFile.Enabled = True
                    strApndFileId = Nothing

                    ' Clears the preview and puts it back at its default position and size.
                    pbxImagePreview.Image = Nothing

                    pbxImagePreview.Refresh()
                    pbxImagePreview.Location = New Point(12, 12)
                    pbxImagePreview.Size = New Size(368, 585)


                    savesticky_settings()
                    Me.grpOptions.Enabled = True
                    cmdScan.Text = "&Scan"
                    Me.cmdScan.Enabled = True
                    Me.barbtnpagecount.Caption = "Total Page(s) 0"
                    ' Leaves append mode, so the next save follows the new-file path unless the
                    ' append checkbox is still ticked.
                    blnApndflg = False

                    Exit Sub
                Else
                    ' Dialog cancelled: nothing is reset, so the scanned pages stay in place and
                    ' Save can be pressed again.
                    cmdScan.Text = "Ca&ncel"
                    cmdSave.Enabled = True
                End If


                Exit Sub
            End If

            strFiletosave = txtFlname.Text.Trim
            ' All temporary scan files live in the Melranex subfolder of the user's temp path.
            Dim filepath As New IO.DirectoryInfo(IO.Path.GetTempPath & "Melranex")
            Dim multifile As IO.FileInfo()
            multifile = filepath.GetFiles

            ' Multiple-page scanning with "make new file" produces one numbered temp file per
            ' document, each of which needs its own unique final name.
            If chkMultiplePage.Checked Then
                If chkMakeNewFile.Checked Then
                    Dim arlFileName As New ArrayList
                    SetFileExtension()
                    Dim strchkfile As String
                    ' Builds a LIKE pattern by inserting "%" before the extension, so "scan.tif"
                    ' becomes "scan%.tif". This needs the dot that SetFileExtension adds.
                    strchkfile = strFiletosave.Insert(strFiletosave.LastIndexOf("."), "%")
                    ' Collects the lower-cased names that already match the pattern in the target
                    ' folder (strPTag). The comparison is case-insensitive because both sides are
                    ' upper-cased.
                    cmdtemp = New FirebirdSql.Data.Firebird.FbCommand("select filename from container where folderid=@folderid and upper(filename) like @filename", fbcon)
                    cmdtemp.Parameters.Add("@folderid", strPTag)
                    cmdtemp.Parameters.Add("@filename", UCase(strchkfile))
                    drtemp = cmdtemp.ExecuteReader
                    If drtemp.HasRows Then
                        While drtemp.Read
                            arlFileName.Add(drtemp(0).ToString.ToLower)
                        End While
                    End If
                    drtemp.Close()
                    cmdtemp.Dispose()
                    Select Case cmbFileFormat.SelectedIndex
                        Case 0, 1

                            For Each fname As IO.FileInfo In multifile

                                If fname.Name Like "_tmpScan*.tif" Or fname.Name Like "_tmpScan*.tiff" Then
                                    ' Skips the plain "_tmpScan.tif", whose character before the
                                    ' dot is "n", and keeps numbered files such as
                                    ' "_tmpScan3.tif".
                                    If fname.Name.Substring(fname.Name.LastIndexOf(".") - 1, 1) <> "n" Then
                                        'Rename the file here
                                        iFileNo = fname.Name.Substring("_tmpScan".Length, fname.Name.LastIndexOf(".") - "_tmpScan".Length)
                                        Chk_File_Exist(iFileNo, txtFlname.Text.Trim, arlFileName)
                                        ' The name in strFiletosave after Chk_File_Exist is added
                                        ' to the taken list, so later pages in this loop cannot
                                        ' get the same name.
                                        arlFileName.Add(strFiletosave.ToLower)
                                        ' Only files that EZTwain reports as having at least one
                                        ' page are renamed and queued for saving.
                                        If EZTwain.DIB_GetFilePageCount(IO.Path.GetTempPath & "Melranex\_tmpScan" & iFileNo.ToString & ".tif") > 0 Then
                                            Rename(IO.Path.GetTempPath() & "Melranex\_tmpScan" & iFileNo & ".tif", IO.Path.GetTempPath() & "Melranex\" & strFiletosave)
                                            arlfname.Add(strFiletosave)
                                        End If
                                    End If
                                End If

                            Next
                        Case 2
                            ' Same numbering and renaming as the TIFF case, for PDF temp files.
                            For Each fname As IO.FileInfo In multifile
                                If fname.Name Like "_tmpScan*.pdf" Or fname.Name Like "_tmpScan*.Pdf" Then
                                    If fname.Name.Substring(fname.Name.LastIndexOf(".") - 1, 1) <> "n" Then
                                        'Rename the file here
                                        iFileNo = fname.Name.Substring("_tmpScan".Length, fname.Name.LastIndexOf(".") - "_tmpScan".Length)
                                        Chk_File_Exist(iFileNo, txtFlname.Text.Trim, arlFileName)
                                        arlFileName.Add(strFiletosave.ToLower)
                                        If EZTwain.DIB_GetFilePageCount(IO.Path.GetTempPath & "Melranex\_tmpScan" & iFileNo.ToString & ".pdf") > 0 Then

                                            Rename(IO.Path.GetTempPath() & "Melranex\_tmpScan" & iFileNo & ".pdf", IO.Path.GetTempPath() & "Melranex\" & strFiletosave)

                                            arlfname.Add(strFiletosave)
                                        End If
                                    End If
                                End If
                            Next

                        Case Else
                    End Select

                Else
                    ' Multiple pages in one file: there is one unnumbered temp file, renamed to
                    ' the chosen name.
                    SetFileExtension()
                    Select Case cmbFileFormat.SelectedIndex
                        Case 0, 1
                            If IO.File.Exists(IO.Path.GetTempPath() & "Melranex\_tmpScan.tif") Then
                                Rename(IO.Path.GetTempPath() & "Melranex\_tmpScan.tif", IO.Path.GetTempPath() & "Melranex\" & strFiletosave)
                            End If

                        Case 2
                            If IO.File.Exists(IO.Path.GetTempPath() & "Melranex\_tmpScan.pdf") Then
                                Rename(IO.Path.GetTempPath() & "Melranex\_tmpScan.pdf", IO.Path.GetTempPath() & "Melranex\" & strFiletosave)
                            End If
                        Case Else
                    End Select
                    arlfname.Add(strFiletosave)
                End If
                ' Fill_FilesInfo receives the list of renamed files in the multiple-page path and
                ' Nothing in the single-page path below.
                Fill_FilesInfo(arlfname)

            ElseIf chkMultiplePage.Checked = False Then 'end multiplepage check

                SetFileExtension()
                ' Each format index has its own temp extension: 0 and 1 TIFF, 2 PDF, 3 JPG, 4 BMP,
                ' 5 PNG.
                Select Case cmbFileFormat.SelectedIndex
                    Case 0, 1
                        If IO.File.Exists(IO.Path.GetTempPath() & "Melranex\_tmpScan.tif") Then
                            Rename(IO.Path.GetTempPath() & "Melranex\_tmpScan.tif", IO.Path.GetTempPath() & "Melranex\" & strFiletosave)
                        End If

                    Case 2
                        If IO.File.Exists(IO.Path.GetTempPath() & "Melranex\_tmpScan.pdf") Then
                            Rename(IO.Path.GetTempPath() & "Melranex\_tmpScan.pdf", IO.Path.GetTempPath() & "Melranex\" & strFiletosave)
                        End If
                    Case 3
                        If IO.File.Exists(IO.Path.GetTempPath() & "Melranex\_tmpScan.jpg") Then
                            Rename(IO.Path.GetTempPath() & "Melranex\_tmpScan.jpg", IO.Path.GetTempPath() & "Melranex\" & strFiletosave)
                        End If
                    Case 4
                        If IO.File.Exists(IO.Path.GetTempPath() & "Melranex\_tmpScan.bmp") Then
                            Rename(IO.Path.GetTempPath() & "Melranex\_tmpScan.bmp", IO.Path.GetTempPath() & "Melranex\" & strFiletosave)
                        End If

                    Case 5
                        If IO.File.Exists(IO.Path.GetTempPath() & "Melranex\_tmpScan.png") Then
                            Rename(IO.Path.GetTempPath() & "Melranex\_tmpScan.png", IO.Path.GetTempPath() & "Melranex\" & strFiletosave)
                        End If
                    Case Else

                End Select
                Fill_FilesInfo(Nothing)
            End If

            ' clsFileFolder works on the rows collected in dsfile. Its blnNoScan flag decides
            ' below whether the save is treated as done or rolled back.
            ObjFileFolder = New clsFileFolder(dsfile)
            ObjFileFolder.CopyFileFolder(True)

            ' The save went through, so the form is reset and the renamed temp files are deleted
            ' because they are no longer needed.
            If ObjFileFolder.blnNoScan = False Then
                cmdFlName.Text = ""
                txtdesc.Text = ""
                txtFlname.Text = ""
                chkNewFile.Enabled = True
                chkApndToFile.Enabled = True
                cmdSave.Enabled = False
                savesticky_settings()


                pbxImagePreview.Image = Nothing
                pbxImagePreview.Refresh()
                pbxImagePreview.Location = New Point(12, 12)
                pbxImagePreview.Size = New Size(368, 585)

                'Delete Temp file if created

                If IO.File.Exists(IO.Path.GetTempPath() & "Melranex\" & strFiletosave) Then
                    Kill(IO.Path.GetTempPath() & "Melranex\" & strFiletosave)
                End If
                ' In the multiple-file path, each name in arlfname is deleted as well.
                If chkMultiplePage.Checked And chkMakeNewFile.Checked Then
                    For count As Integer = 0 To arlfname.Count - 1
                        If IO.File.Exists(IO.Path.GetTempPath & "Melranex\" & arlfname(count).ToString) Then

                            Kill(IO.Path.GetTempPath & "Melranex\" & arlfname(count).ToString)
                        End If
                    Next
                End If

            Else
                ' The save did not go through: the collected container rows are discarded and the
                ' renamed files are turned back into "_tmpScan" files, so scanning can continue.
                dsfile.Tables("Container").Rows.Clear()
                If chkMultiplePage.Checked And chkMakeNewFile.Checked Then

                    ' The shared extension comes from the first renamed file, for example
                    ' "scan_1.tif" gives "tif".
                    Dim Filext As String = arlfname(0).ToString.Substring(arlfname(0).ToString.ToLower.LastIndexOf(".") + 1)

                    Dim intIndex As Integer = 0
                    Dim tempstr As String

                    For intIndex = 0 To arlfname.Count - 1
                        ' Files are renumbered from 0 in list order, so the first becomes
                        ' "_tmpScan0.tif" and the next "_tmpScan1.tif", whatever numbers they had
                        ' before.
                        tempstr = String.Format("_tmpScan{0}", intIndex)
                        tempstr = tempstr & "." & Filext
                        Rename(IO.Path.GetTempPath() & "Melranex\" & arlfname(intIndex).ToString, IO.Path.GetTempPath() & "Melranex\" & tempstr)
                    Next
                Else
                    If IO.File.Exists(IO.Path.GetTempPath() & "Melranex\" & strFiletosave) Then

                        Select Case cmbFileFormat.SelectedIndex
                            Case 0, 1
                                ' Renames back only if a temp file with the default name does not
                                ' already exist, so an existing scan is not overwritten.
                                If Not IO.File.Exists(IO.Path.GetTempPath() & "Melranex\_tmpScan.tif") Then
                                    Rename(IO.Path.GetTempPath() & "Melranex\" & strFiletosave, IO.Path.GetTempPath() & "Melranex\_tmpScan.tif")
                                End If
                            Case 2
                                If Not IO.File.Exists(IO.Path.GetTempPath() & "Melranex\_tmpScan.pdf") Then
                                    Rename(IO.Path.GetTempPath() & "Melranex\" & strFiletosave, IO.Path.GetTempPath() & "Melranex\_tmpScan.pdf")
                                End If
                            Case 3
                                If Not IO.File.Exists(IO.Path.GetTempPath() & "Melranex\_tmpScan.jpg") Then
                                    Rename(IO.Path.GetTempPath() & "Melranex\" & strFiletosave, IO.Path.GetTempPath() & "Melranex\_tmpScan.jpg")
                                End If
                            Case 4
                                If Not IO.File.Exists(IO.Path.GetTempPath() & "Melranex\_tmpScan.bmp") Then
                                    Rename(IO.Path.GetTempPath() & "Melranex\" & strFiletosave, IO.Path.GetTempPath() & "Melranex\_tmpScan.bmp")
                                End If
                            Case 5
                                If Not IO.File.Exists(IO.Path.GetTempPath() & "Melranex\_tmpScan.png") Then
                                    Rename(IO.Path.GetTempPath() & "Melranex\" & strFiletosave, IO.Path.GetTempPath() & "Melranex\_tmpScan.png")
                                End If
                            Case Else

                        End Select

                    End If

                End If

                If blnApndflg Or chkApndToFile.Checked = True Then
                    cmdFlName.Enabled = True
                Else
                    txtFlname.Enabled = True

                End If
                ' The scan button is left as "Cancel" and Save re-enabled, so the user can retry
                ' with another name.
                cmdScan.Text = "Cancel"

                cmdSave.Enabled = True
            End If


            ' The container rows are cleared after both outcomes, so the next save starts from an
            ' empty table.
            dsfile.Tables("Container").Rows.Clear()

            Me.Cursor = Cursors.Default
            optimizeMemory()
        Catch ex As Exception
            ' Errors are shown only when Show_Error is set; otherwise they are swallowed, and
            ' Finally still runs.
            If Show_Error Then
                MsgBox(ex.ToString)
            End If
        Finally
            ' Shuts down the EZTwain source, then the source manager, then unloads it, in that
            ' order, after every save attempt.
            EnableDisableItems(0)
            Application.DoEvents()
            objchkck = Nothing
            Me.Cursor = Cursors.Default
            EZTwain.CloseSource()
            EZTwain.CloseSourceManager(Me.Handle)
            EZTwain.UnloadSourceManager()
            optimizeMemory()
        End Try
    End Sub
    ''' <summary>
    ''' Stores the current scan options through editXml so they are used again next time, then
    ''' resets the scan controls and clears the Profile rows.
    ''' </summary>
    Private Sub savesticky_settings()
        Try
            ' In append mode the scan mode and file format were set from the existing file, so
            ' they are not stored as the user's choice.
            If blnApndflg Or chkApndToFile.Checked = True Then

            Else
                editXml("scanmode", cmbScanMode.SelectedItem.ToString)
                editXml("scanfileformat", cmbFileFormat.SelectedItem.ToString)

            End If
            editXml("scanquality", cmbQuality.SelectedItem.ToString)
            editXml("scanpapersize", cmbPaperSize.SelectedItem.ToString)
            ' Brightness, threshold and contrast come from form fields, not from controls, and are
            ' stored as strings.
            editXml("scanbright", CStr(intBrightness))

            editXml("scanthreashold", CStr(intThreshold))
            editXml("scancontrast", CStr(intContrast))
            ' Boolean options are always written as the literal strings "True" or "False".
            If blnChkDuplex = True Then

                editXml("duplexscan", "True")

            Else
                editXml("duplexscan", "False")

            End If
            If blnChkDeskew = True Then

                editXml("correctcrookedpages", "True")

            Else
                editXml("correctcrookedpages", "False")

            End If
            If blnchkSkipBlnkPg = True Then
                editXml("skipblankpages", "True")
            Else
                editXml("skipblankpages", "False")
            End If
            If chkMultiplePage.Checked = True Then
                editXml("multipagefile", "True")
            Else
                editXml("multipagefile", "False")
            End If
            If chkMakeNewFile.Checked = True Then
                editXml("makenewfile", "True")
            Else
                editXml("makenewfile", "False")
            End If
            editXml("noofpages", CStr(spnNoOfPages.Value))

            ' The scanUI checkbox state is stored under the "WIA" key.
            If chkscanUI.Checked = True Then
                editXml("WIA", "True")
            Else
                editXml("WIA", "False")
            End If
            grpOptions.Enabled = True
            cmdScan.Text = "&Scan"
            Me.cmdScan.Enabled = True
            Me.barbtnpagecount.Caption = "Total Page(s) 0"
            EnableDisableItems(0)
            blnSavedSuccess = True
            ' Clears the profile property rows so values from this document are not carried into
            ' the next one.
            dsfile.Tables("Profile").Rows.Clear()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Adds one file's row to dsfile's Container table. Description, destination path
    ''' (strFullParentIDPath) and parent tag (strPTag) come from form state, and the rest from the
    ''' arguments.
    ''' </summary>
    Private Sub FillContainer(ByVal FileID As Integer, ByVal fname As String, ByVal fpath As String, ByVal filesize As Long, ByVal ParentPath As String)
        Try
            Dim dr As DataRow = dsfile.Tables("Container").NewRow
            dr(dsfile.Tables("Container").Columns("FILEID")) = FileID
            dr(dsfile.Tables("Container").Columns("FILENAME")) = fname
            dr(dsfile.Tables("Container").Columns("fileSize")) = filesize
            dr(dsfile.Tables("Container").Columns("fileDesc")) = txtdesc.Text.Trim
            dr(dsfile.Tables("Container").Columns("SFilepath")) = fpath

            dr(dsfile.Tables("Container").Columns("ParentPath")) = ParentPath.ToString.Trim
            dr(dsfile.Tables("Container").Columns("DFilePath")) = strFullParentIDPath.ToString

            dr(dsfile.Tables("Container").Columns("ParentTag")) = strPTag
            ' Each new row gets the audit flag character "T" and an empty version note.
            dr(dsfile.Tables("Container").Columns("Auditflag")) = "T"c
            dr(dsfile.Tables("Container").Columns("Versionnotes")) = ""


            ' The thumbnail is built from the file at fpath using the WT by HT size; when
            ' CreateThumbnail gives Nothing, the column holds DBNull.
            Dim ThumbnailBytes As Byte() = CreateThumbnail(fpath, WT, HT)
            If Not ThumbnailBytes Is Nothing Then
                dr(dsfile.Tables("Container").Columns("Thumbnail")) = ThumbnailBytes

            Else
                dr(dsfile.Tables("Container").Columns("Thumbnail")) = DBNull.Value
            End If
            dsfile.Tables("Container").Rows.Add(dr)

        Catch ex As Exception
            If Show_Error Then
                MsgBox(ex.ToString)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Adds one property/value pair for the current profile (strPFID) to dsfile's Profile table.
    ''' </summary>
    Private Sub FillProfile(ByVal propertyid As String, ByVal propval As String)
        Try
            Dim dr As DataRow = dsfile.Tables("Profile").NewRow()
            dr(dsfile.Tables("Profile").Columns("profileid")) = strPFID
            dr(dsfile.Tables("Profile").Columns("PropertyId")) = propertyid
            dr(dsfile.Tables("Profile").Columns("PropertyValue")) = propval
            dsfile.Tables("Profile").Rows.Add(dr)
        Catch ex As Exception
            If Show_Error Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Sets cmbScanMode from the pixel type of the file at strfladrs, so an appended scan uses the
    ''' same colour depth as that file.
    ''' </summary>
    Private Sub SetScanDetails_Apnd()
        Try
            Dim iHandle As IntPtr
            iHandle = EZTwain.DIB_LoadFromFilename(strfladrs)
            Dim iPixel As Integer
            iPixel = EZTwain.DIB_PixelType(iHandle)
            ' The handle is freed right after the pixel type is read, because only that value is
            ' needed.
            EZTwain.DIB_Free(iHandle)
            ' Black and white maps to index 0, gray to 1, and RGB or any higher pixel type to 2;
            ' any other type leaves the selection unchanged.
            If iPixel = EZTwain.TWPT_BW Then
                cmbScanMode.SelectedIndex = 0
            ElseIf iPixel = EZTwain.TWPT_GRAY Then
                cmbScanMode.SelectedIndex = 1
            ElseIf iPixel >= EZTwain.TWPT_RGB Then
                cmbScanMode.SelectedIndex = 2
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
#End Region
End Class
