' Builds and restores backups of the current repository. The repository is the documents folder,
' the "Idx Data" index folder and the Firebird database under "Tab", all beside each other in the
' parent of strMainPath. For a backup, LocalBackup runs BackUpDocs, BackUpIndex and BackUpDB in
' that order, each writing into strBackupSubDirectory\strFileName. Several of these add to a
' shared filesize counter, which BackUpDocs compares with splitSize in CD/DVD mode to start a new
' numbered folder. For a restore, CreateSafePoint renames the live folders with a trailing "1",
' RestoreDocs unzips into fresh folders, and DeleteSafePoint removes the renamed copies once all
' three fresh folders exist.
Imports DevelopDotNet.Compression
Imports System.IO
Imports System.Threading
Imports System.Management
Imports DevExpress.XtraEditors

Partial Public Class frmBackupRestore
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Fills cmbSpeed with the distinct write speeds the selected drive accepts, then selects the
    ''' entry closest to the saved CD or DVD speed setting. Any error is shown only when Show_Error
    ''' is set.
    ''' </summary>
    Private Sub SetBurnSpeed()
        Dim writeSpeed As Short, discType As Short, speedDivisor As Short
        Dim blnMSR As Boolean
        Dim i As Short, j As Short
        Dim probeCount As Double, savedSpeed As Short, speedLabel As String, prevLabel As String
        Dim prevSpeed As Short, curSpeed As Short
        Try
            If cmbBackupDevice.Properties.Items.Count < 1 Then Exit Sub
            ' An already filled list is left as it is, so repeated calls keep the user's choice.
            If cmbSpeed.Properties.Items.Count > 0 Then Exit Sub

            discType = MCDBurner.DiscIs
            ' Disc types above 4 are read from the DVDWriteSpeed setting further down. The divisor
            ' of 8 scales their labels so DVD speeds and CD speeds read on the same "Nx" scale.
            If discType > 4 Then
                speedDivisor = 8
            Else
                speedDivisor = 1
            End If

            cmbSpeed.Properties.Items.Clear()
            ' For example, MaxWriteSpeed 8470 gives probeCount = Round(8470 / 176.46) = 48 probe steps.
            probeCount = Math.Round(MCDBurner.MaxWriteSpeed / 176.46)

            For i = 1 To probeCount

                ' Each probe asks for the next multiple of 176.46 and reads back the speed the
                ' drive actually took. This is why several probes can yield the same label.
                MCDBurner.SetDeviceSpeed(i * 176.46, i * 176.46)
                writeSpeed = MCDBurner.WriteSpeed
                ' For example, writeSpeed 1411.68 with speedDivisor 1 gives "8x (1200 KB/s)". With
                ' speedDivisor 8, writeSpeed 11293.44 gives the same label.
                speedLabel = Math.Round(Math.Round(writeSpeed / 176.46) / speedDivisor) & "x (" & (Math.Round(Math.Round(writeSpeed / 176.46) / speedDivisor) * 150) & " KB/s)"
                ' Only a label that differs from the previous one is added, so runs of equal
                ' speeds collapse to a single entry. prevLabel starts as Nothing, which compares
                ' unequal to any text, so the first label is always kept.
                If prevLabel <> speedLabel Then
                    cmbSpeed.Properties.Items.Add(speedLabel)
                    prevLabel = speedLabel
                End If
            Next
            ' When no speed has been saved for the current disc kind, the first (slowest) entry is
            ' chosen.
            If (MCDBurner.DiscIs < 5 And getXml("CDWriteSpeed") = "") Or (MCDBurner.DiscIs > 4 And getXml("DVDWriteSpeed") = "") Then
                cmbSpeed.SelectedIndex = 0
                Exit Sub
            End If
            If MCDBurner.DiscIs < 5 Then
                savedSpeed = Val(getXml("CDWriteSpeed"))
            Else
                savedSpeed = Val(getXml("DVDWriteSpeed"))
            End If
            blnMSR = True
            ' Val reads only the leading number of a label, e.g. "8x (1200 KB/s)" gives 8. A saved
            ' speed below the first entry selects index 0.
            If Val(cmbSpeed.Properties.Items.Item(0)) <= savedSpeed Then
                For j = 0 To cmbSpeed.Properties.Items.Count - 1
                    If j <> 0 Then
                        prevSpeed = Val(cmbSpeed.Properties.Items.Item(j - 1))
                        curSpeed = Val(cmbSpeed.Properties.Items.Item(j))
                        ' This finds the adjacent pair that brackets the saved speed and picks the
                        ' nearer one, with ties going to the lower. With entries 4, 8, 16 and a
                        ' saved 12, the gaps are 4 and 4, so 8 is chosen. A saved 13 gives gaps 3
                        ' and 5, so 16 is chosen.
                        If curSpeed >= savedSpeed And prevSpeed <= savedSpeed Then
                            If (curSpeed - savedSpeed) >= (savedSpeed - prevSpeed) Then
                                cmbSpeed.SelectedIndex = j - 1
                                Exit Sub
                            Else
                                cmbSpeed.SelectedIndex = j
                                Exit Sub
                            End If
                        End If
                    End If
                Next
            Else
                cmbSpeed.SelectedIndex = 0
                Exit Sub
            End If

            ' This is reached only when the saved speed is above every entry, so the fastest entry
            ' is selected.
            cmbSpeed.SelectedIndex = cmbSpeed.Properties.Items.Count - 1

        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Closing is refused while work is in progress. A running worker thread is aborted and the
    ''' close cancelled. A busy burn in CD/DVD mode is aborted and waited for, then the close is
    ''' cancelled too.
    ''' </summary>
    Private Sub frmBackupRestore_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If Not thread Is Nothing Then
                If thread.ThreadState = System.Threading.ThreadState.Running Then
                    thread.Abort()
                    e.Cancel = True
                Else
                    ' SelectedIndex 1 of rbtnBackupType is the CD/DVD mode throughout this file.
                    If MCDBurner.State <> CS_IDLE And rbtnBackupType.SelectedIndex = 1 Then
                        XtraMessageBox.Show(Me, Message("A150"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        lblmessage.Text = "Aborting backup..."
                        ' Cancel is disabled during the wait so it cannot start a second abort.
                        cmdCancel.Enabled = False
                        Application.DoEvents()
                        MCDBurner.AbortOperation()
                        ' This waits on the UI thread, pumping messages, until the burner reports
                        ' state 0.
                        Do Until MCDBurner.State = CS_IDLE
                            Application.DoEvents()
                        Loop
                        lblmessage.Text = "Backup aborted by user"
                        cmdCancel.Enabled = True
                        e.Cancel = True
                    End If
                    ' The temporary staging folder is removed whenever no worker thread is
                    ' running, whether or not the close went ahead.
                    If Directory.Exists(TmpDir) Then
                        DeleteFolder(TmpDir)
                    End If
                End If
            End If

        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Sets up the form: lists the burner devices, restores the saved device and verify options,
    ''' and runs both option handlers by hand so the description and restore panels match the
    ''' initial selections.
    ''' </summary>
    Private Sub frmBackupRestore_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadApplicationIcon(Me)
            cmdBack.Enabled = False
            cmbEraseType.Enabled = False
            cmdCancel.Text = "&Cancel"
            LoadCustomCursors()
            MCDBurner.AuthorizationName = "Sample Licensee Ltd"
            MCDBurner.AuthorizationKey = "YOUR-MCDBURNER-AUTHORIZATION-KEY"
            Try
                For i As Short = 0 To MCDBurner.DeviceCount - 1
                    ' Only the text after the first comma of each device name is shown. For
                    ' example, "1,E: DRIVE" becomes "E: DRIVE", and its first two characters,
                    ' "E:", go to rmDrives.
                    cmbBackupDevice.Properties.Items.Add(MCDBurner.DeviceName(i).Substring(MCDBurner.DeviceName(i).IndexOf(",") + 1))
                    cmbRestoreDevice.Properties.Items.Add(MCDBurner.DeviceName(i).Substring(MCDBurner.DeviceName(i).IndexOf(",") + 1))
                    rmDrives.Add(MCDBurner.DeviceName(i).Substring(MCDBurner.DeviceName(i).IndexOf(",") + 1).Substring(0, 2))
                Next
            Catch ex As Exception

            End Try
            If MCDBurner.DeviceCount > 0 Then
                ' A saved BurningDevice of -1 means no choice was stored, so device 0 is used.
                If CDbl(getXml("BurningDevice")) = -1 Then
                    MCDBurner.SelectDevice(0)
                    cmbBackupDevice.SelectedIndex = 0
                Else
                    MCDBurner.SelectDevice(CInt(getXml("BurningDevice")))
                    cmbBackupDevice.SelectedIndex = getXml("BurningDevice")
                    ' If the stored index does not exist in the list, the combo stays at -1.
                    ' Device 0 is then selected and the setting is reset to -1.
                    If cmbBackupDevice.SelectedIndex = -1 Then
                        MCDBurner.SelectDevice(0)
                        editXml("BurningDevice", "-1")
                    End If
                End If
            End If
            If getXml("VerifyDisk").ToLower = "true" Then
                cbxVerifyDisk.Checked = True
            Else
                cbxVerifyDisk.Checked = False
            End If
            rbtnBackupRestore_SelectedIndexChanged(Me, New System.EventArgs)
            rbtnRestore_SelectedIndexChanged(Me, New System.EventArgs)
            pnlCDBackup.Visible = False
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    Dim strSizeRootPath As String
    Dim lngTotalSize As Long
    Private Function GetFolderSize(ByVal FolderPath As String) As Long

        ' strSizeRootPath and lngTotalSize hold the state across the recursion: the first call resets the total and
        ' records its root, and only that outermost call returns lngTotalSize. Nested calls return 0 and
        ' their result is ignored.
        If strSizeRootPath = "" Then
            lngTotalSize = 0
            strSizeRootPath = FolderPath
        End If
        Dim di As New IO.DirectoryInfo(FolderPath)
        Dim aryDi() As IO.DirectoryInfo = di.GetDirectories
        Dim aryFi() As IO.FileInfo = di.GetFiles
        Dim fic As Short
        For fic = 0 To aryFi.Length - 1
            lngTotalSize = lngTotalSize + aryFi(fic).Length
        Next
        For fic = 0 To aryDi.Length - 1
            GetFolderSize(aryDi(fic).FullName) 'loop through all subfolders
        Next
        If FolderPath = strSizeRootPath Then
            strSizeRootPath = ""
            Return lngTotalSize
        End If
    End Function
    ''' <summary>
    ''' Recursively zips every file under dirName into its own "&lt;name&gt;.zip". It recreates the
    ''' folder structure relative to the parent of strMainPath inside
    ''' strBackupSubDirectory\strFileName. FileMode.CreateNew makes an already existing zip raise an
    ''' error, and every error is passed to the caller.
    ''' </summary>
    Private Sub BackUpDocs(ByVal dirName As String)
        Try
            Dim zip As ZipArchive
            Dim di As New IO.DirectoryInfo(dirName)
            Dim aryDi() As IO.DirectoryInfo
            Dim aryFi() As IO.FileInfo
            Dim fic As Short

            ' The relative part keeps everything after the folder that holds strMainPath, e.g.
            ' strMainPath "C:\Data\Docs" and dirName "C:\Data\Docs\A" give "Docs\A".
            Directory.CreateDirectory(strBackupSubDirectory & "\" & strFileName & "\" & dirName.Remove(0, Path.GetDirectoryName(strMainPath).Length + 1))
            aryDi = di.GetDirectories
            aryFi = di.GetFiles
            For fic = 0 To aryFi.Length - 1
                zip = New ZipArchive(strBackupSubDirectory & "\" & strFileName & "\" & dirName.Remove(0, Path.GetDirectoryName(strMainPath).Length + 1) & "\" & aryFi(fic).Name & ".zip", FileMode.CreateNew)
                zip.Add(aryFi(fic).FullName, False)
                zip.Close()
                ' In CD/DVD mode the running filesize counts compressed zip sizes against
                ' splitSize, the capacity of one disc part.
                If rbtnBackupType.SelectedIndex = 1 Then
                    ' In CD/DVD mode the size is read from TmpDir\Melranex\Temp, so
                    ' strBackupSubDirectory must point there for this path to match the zip just
                    ' written.
                    filesize += FileLen(TmpDir & "\Melranex\Temp\" & strFileName & "\" & dirName.Remove(0, Path.GetDirectoryName(strMainPath).Length + 1) & "\" & aryFi(fic).Name & ".zip") 'Add the totalsize to filesize variable
                    If filesize > splitSize Then
                        ' A single zip larger than a whole part can never fit, so the backup stops
                        ' with a message that depends on the chosen disk type.
                        If FileLen(TmpDir & "\Melranex\Temp\" & strFileName & "\" & dirName.Remove(0, Path.GetDirectoryName(strMainPath).Length + 1) & "\" & aryFi(fic).Name & ".zip") > splitSize Then
                            If rbtnDiskType.SelectedIndex = 0 Then
                                XtraMessageBox.Show(Message("A229"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Throw New Exception("File Size Exception")
                            Else
                                XtraMessageBox.Show(Message("A230"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Throw New Exception("File Size Exception")
                            End If
                        End If
                        ' The zip that overflowed is removed and the part name changes. "Backup"
                        ' becomes "Backup1" when splits reaches 2, and later parts replace the
                        ' last character, so "Backup1" becomes "Backup2".
                        File.Delete(TmpDir & "\Melranex\Temp\" & strFileName & "\" & dirName.Remove(0, Path.GetDirectoryName(strMainPath).Length + 1) & "\" & aryFi(fic).Name & ".zip")
                        splits += 1
                        If splits > 2 Then
                            strFileName = strFileName.Substring(0, strFileName.Length - 1) & CStr(splits - 1)
                        Else
                            strFileName = strFileName & CStr((splits - 1))
                        End If
                        Directory.CreateDirectory(TmpDir & "\Melranex\Temp\" & strFileName & "\" & dirName.Remove(0, Path.GetDirectoryName(strMainPath).Length + 1))
                        filesize = 0
                        ' Stepping fic back makes the loop zip the same file again, this time into
                        ' the new part folder.
                        fic -= 1
                    End If
                End If
            Next
            For fic = 0 To aryDi.Length - 1
                BackUpDocs(aryDi(fic).FullName) 'loop through all subfolders
            Next
        Catch Ex As Exception
            Throw Ex
        End Try
    End Sub
    ''' <summary>
    ''' Writes the Firebird backup DVPSDB.gbk into the backup folder. For non-UNC targets, the drive
    ''' type is read through WMI.
    ''' </summary>
    Private Sub BackUpDB()
        Dim Disk As ManagementObject
        Dim svc As New FirebirdSql.Data.Firebird.Services.FbBackup ' Create Backup object
        Try
            If rbtnBackupType.SelectedIndex = 1 Then
                Directory.CreateDirectory(strBackupSubDirectory.Trim & "\" & strFileName.Trim)
            End If
            ' For a UNC path no drive letter exists, so Disk stays unset. The OrElse below never
            ' reads it in that case.
            If Not strBackupSubDirectory.StartsWith("\\") Then
                Dim DriveLetter As String = strBackupSubDirectory.Substring(0, 2) 'Get the drive letter
                Disk = New ManagementObject("win32_logicaldisk.deviceid='" & DriveLetter & "'") 'Retrieve the drive information
                Disk.Get()
            End If
            With svc
                .ConnectionString = "Local Server=" & Environment.MachineName & ";Database=" & Path.GetDirectoryName(strMainPath) & "\Tab\DVPSDB.FDB;User=SYSDBA;Password=" & dbPwd
                .Verbose = True
                .Options = FirebirdSql.Data.Firebird.Services.FbBackupFlags.IgnoreLimbo ' Options for backup
                ' In Win32_LogicalDisk, DriveType 4 is a network drive. For network or UNC
                ' targets, the backup is written to the local temp folder first and then copied.
                If strBackupSubDirectory.StartsWith("\\") OrElse Disk("DriveType").ToString = 4 Then
                    ' The length is capped at Integer.MaxValue so CInt does not overflow for
                    ' database files larger than that.
                    svc.BackupFiles.Add(New FirebirdSql.Data.Firebird.Services.FbBackupFile(Path.GetTempPath & "DVPSDB.gbk", CInt(Math.Min(FileLen(Path.GetDirectoryName(strMainPath) & "\Tab\DVPSDB.FDB"), CLng(Integer.MaxValue))))) ' Database file
                    svc.Execute()
                    File.Copy(Path.GetTempPath & "DVPSDB.gbk", strBackupSubDirectory.Trim & "\" & strFileName.Trim & "\DVPSDB.gbk")
                    Application.DoEvents() 'Cooling down a bit
                    Try
                        ' Failure to remove the temporary copy is ignored, since the backup itself
                        ' has already been copied.
                        File.Delete(Path.GetTempPath & "DVPSDB.gbk")
                    Catch ex As Exception

                    End Try
                Else
                    svc.BackupFiles.Add(New FirebirdSql.Data.Firebird.Services.FbBackupFile(strBackupSubDirectory.Trim & "\" & strFileName.Trim & "\DVPSDB.gbk", CInt(Math.Min(FileLen(Path.GetDirectoryName(strMainPath) & "\Tab\DVPSDB.FDB"), CLng(Integer.MaxValue))))) ' Database file
                    svc.Execute()
                    ' Only the direct-write branch adds the .gbk size to filesize.
                    filesize += FileLen(strBackupSubDirectory.Trim & "\" & strFileName.Trim & "\DVPSDB.gbk") 'Add the totalsize to filesize variable
                End If
            End With
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Zips each file directly inside "Idx Data" into the backup's "Idx data" folder. Subfolders
    ''' are not visited. Unlike BackUpDocs, this adds the uncompressed file length to filesize and
    ''' never splits.
    ''' </summary>
    Private Sub BackUpIndex()
        Try
            Dim di As New IO.DirectoryInfo(Path.GetDirectoryName(strMainPath) + "\Idx Data")
            Dim aryFi() As IO.FileInfo
            Dim zip As ZipArchive

            Directory.CreateDirectory(strBackupSubDirectory & "\" & strFileName & "\Idx data")
            aryFi = di.GetFiles
            For fic As Short = 0 To aryFi.Length - 1
                zip = New ZipArchive(strBackupSubDirectory & "\" & strFileName & "\Idx data\" & aryFi(fic).Name & ".zip", FileMode.CreateNew)
                zip.Add(aryFi(fic).FullName)
                zip.Close()
                filesize += aryFi(fic).Length 'Add the totalsize to filesize variable
            Next
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Runs the disk backup away from the UI thread. Status text is passed through strLabelMessage
    ''' and shown by invoking the wl delegate. A failure deletes the partly written folder.
    ''' </summary>
    Private Sub LocalBackup()
        Try

            strLabelMessage = "Backing up data. This may take longer time depending on the size of documents repository"
            Me.Invoke(wl)
            Directory.CreateDirectory(txtBackupLocation.Text + "\" + txtFileName.Text)
            If Directory.Exists(strMainPath) Then
                BackUpDocs(strMainPath)
            End If
            ' The index folder and the database are both optional. Each step runs only if its
            ' folder exists beside the documents folder.
            If Directory.Exists(Path.GetDirectoryName(strMainPath) + "\Idx Data") Then
                BackUpIndex()
            End If
            If Directory.Exists(Path.GetDirectoryName(strMainPath) & "\Tab") Then
                BackUpDB()
            End If
            Writeconfig() 'write config file
            strLabelMessage = "Backup completed successfully"
            Me.Invoke(wl)
        Catch ex As Exception
            ' A thread abort, or the Firebird error raised when the server stops, is reported as a
            ' user abort. Anything else is reported as a failure.
            If TypeOf ex Is ThreadAbortException Or ex.Message = "Exception of type FirebirdSql.Data.Common.IscException was thrown." Then 'Thread is terminated by user or Firebird database server shutdown by Firebird server process
                XtraMessageBox.Show(Message("A150"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                strLabelMessage = "Backup aborted by user"
                Me.Invoke(wl)
            Else
                strLabelMessage = "Backup failed due to errors "
                Me.Invoke(wl)
            End If
            If Directory.Exists(txtBackupLocation.Text + "\" + txtFileName.Text) Then DeleteFolder(txtBackupLocation.Text + "\" + txtFileName.Text)
        Finally
            ' The finally block hides the status image and resets the cancel button on the UI
            ' thread. It invokes the hp and cc delegates when called from another thread.
            If PicStatusImage.InvokeRequired Then
                Me.Invoke(hp)
            Else
                PicStatusImage.Visible = False
            End If

            If cmdCancel.InvokeRequired Then
                Me.Invoke(cc)
            Else
                buttoncaption()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Loads the images named in ImageFileName from resources embedded beside this form's type into
    ''' customImage. A missing resource leaves its slot as it was, and any error is ignored.
    ''' </summary>
    Friend Sub LoadCustomCursors()
        Dim AssemblyName As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name.ToString()
        Dim resStream As Stream = Nothing
        Dim executingAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Try
            Dim i As Integer
            For i = 0 To ImageFileName.Length - 1
                resStream = executingAssembly.GetManifestResourceStream(Me.GetType, ImageFileName(i))
                If Not (resStream Is Nothing) Then
                    customImage(i) = Image.FromStream(resStream)
                End If
            Next
            If Not (resStream Is Nothing) Then
                resStream.Close()
            End If
        Catch Ex As Exception

        End Try
    End Sub
    Private Sub rbtnBackupRestore_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnBackupRestore.SelectedIndexChanged
        ' Index 0 means backup, with image slot 0. Any other index means restore, with image slot
        ' 5.
        If rbtnBackupRestore.SelectedIndex = 0 Then
            lblDescription.Text = "Backup 'Current Repository' to local or network location, supported CD/DVD media and other removable drives" & vbCrLf & vbCrLf & "NOTE: This wizard will backup only the current repository. If you want to backup any other repositories that you might have made, make that particular repository as current using the ‘Repository Manager’ form in Tools>>Options and then run this backup wizard again."
            picmainstat.Image = customImage(0)
            Application.DoEvents()
        Else
            lblDescription.Text = "Restore documents repository from a previous backup" & vbCrLf & vbCrLf & "NOTE: Using this feature will overwrite all current files and information with the files and information in the backup you choose to restore. If you want to save any files or information that you added after the chosen backup, cancel this restore process and export the current repository by using the archive feature from the file menu."
            picmainstat.Image = customImage(5)
            Application.DoEvents()
        End If
    End Sub
    Private Sub rbtnRestore_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnRestoreType.SelectedIndexChanged
        ' Restore type 0 shows the local restore panel. Any other value shows the CD/DVD restore
        ' panel.
        If rbtnRestoreType.SelectedIndex = 0 Then
            pnlCDDVDRestore.Visible = False
            Application.DoEvents()
            pnlLocalRestore.BringToFront()
            pnlLocalRestore.Visible = True
        Else
            pnlLocalRestore.Visible = False
            Application.DoEvents()
            pnlCDDVDRestore.BringToFront()
            pnlCDDVDRestore.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Moves the live repository aside before a restore by renaming Docs, Idx Data and Tab with a
    ''' trailing "1". Errors are passed to the caller.
    ''' </summary>
    Private Sub CreateSafePoint()
        Try
            'Close the DB connection
            If fbcon.State = ConnectionState.Open Then
                ' Pooled connections are cleared as well, so no connection still holds the
                ' database file when Tab is moved.
                fbcon.Close()
                FirebirdSql.Data.Firebird.FbConnection.ClearAllPools()
            End If
            If Directory.Exists(Path.GetDirectoryName(strMainPath) & "\Docs") Then Rename(Path.GetDirectoryName(strMainPath) & "\Docs", Path.GetDirectoryName(strMainPath) & "\Docs1")
            If Directory.Exists(Path.GetDirectoryName(strMainPath) & "\Idx Data") Then Rename(Path.GetDirectoryName(strMainPath) & "\Idx Data", Path.GetDirectoryName(strMainPath) & "\Idx Data1")
            If Directory.Exists(Path.GetDirectoryName(strMainPath) & "\Tab") Then Directory.Move(Path.GetDirectoryName(strMainPath) & "\Tab", Path.GetDirectoryName(strMainPath) & "\Tab1")
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Public Sub DeleteSafePoint()
        Try
            ' The renamed copies are removed only when all three folders have been recreated by
            ' the restore. Otherwise they remain for recovery.
            If Not (Directory.Exists(Path.GetDirectoryName(strMainPath) & "\Docs") And Directory.Exists(Path.GetDirectoryName(strMainPath) & "\Idx Data") And Directory.Exists(Path.GetDirectoryName(strMainPath) & "\Tab")) Then Exit Sub
            If Directory.Exists(Path.GetDirectoryName(strMainPath) & "\Docs1") Then DeleteFolder(Path.GetDirectoryName(strMainPath) & "\Docs1")
            If Directory.Exists(Path.GetDirectoryName(strMainPath) & "\Idx Data1") Then DeleteFolder(Path.GetDirectoryName(strMainPath) & "\Idx Data1")
            If Directory.Exists(Path.GetDirectoryName(strMainPath) & "\Tab1") Then DeleteFolder(Path.GetDirectoryName(strMainPath) & "\Tab1")
        Catch ex As Exception
            If TypeOf ex Is ThreadAbortException Then 'Thread is terminated by user
                XtraMessageBox.Show(Me, Message("A150"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                lblmessage.Text = "Backup aborted by user"
            Else
                lblmessage.Text = "Backup failed due to errors "
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Recursively extracts every zip under dirName into the matching folder beneath the parent of
    ''' strMainPath. The folder is the part of dirName after strRestoreSubDirectory. For example,
    ''' "E:\Backup1\" with "E:\Backup1\Docs\A" gives "Docs\A".
    ''' </summary>
    Private Sub RestoreDocs(ByVal dirName As String)
        Try
            Dim di As New IO.DirectoryInfo(dirName)
            Dim aryDi() As IO.DirectoryInfo
            Dim aryFi() As IO.FileInfo
            Dim fic As Short
            Dim zip As ZipArchive

            Directory.CreateDirectory(Path.GetDirectoryName(strMainPath) & "\" & dirName.Remove(0, strRestoreSubDirectory.Length))
            aryDi = di.GetDirectories
            aryFi = di.GetFiles
            For fic = 0 To aryFi.Length - 1
                Try
                    zip = New ZipArchive(aryFi(fic).FullName, FileMode.Open, FileAccess.Read)
                    zip.ExtractTo(Path.GetDirectoryName(strMainPath) & "\" & (dirName.Remove(0, strRestoreSubDirectory.Length)))
                    zip.Close()
                Catch ex As Exception
                    ' A file that fails to open or extract is skipped. Only a thread abort is
                    ' raised again, so cancelling still ends the restore.
                    If TypeOf ex Is ThreadAbortException Then Throw ex
                End Try
            Next
            For fic = 0 To aryDi.Length - 1
                RestoreDocs(aryDi(fic).FullName) 'loop through all subfolders
            Next
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
End Class
