' Restores a backup into the folders beside strMainPath and burns a prepared backup to optical
' media, with the pickers that feed both paths. LocalRestore drives a restore: it creates a safe
' point or closes the database connection, unpacks documents and index zip files, then rebuilds
' the Firebird database from DVPSDB.gbk, rolling back with RestoreSafePoint on failure. BurnMedia
' prepares the backup once through PrepareBackUp, imports earlier sessions and writes one backup
' part per disc, asking for new media or erasing through EraseMedia when needed. Status text
' passes through the shared strLabelMessage field and Invoke calls on delegates, so the form can
' be updated from a thread other than its own. The DVbackconf.dvf file written by Writeconfig is
' read back by both restore pickers, line by line in the same order.
Option Strict Off
Option Explicit On
Imports System.Configuration.Install
Imports System.IO
Imports Microsoft.VisualBasic
Imports System.Threading
Imports System.Runtime.InteropServices
Imports DevExpress.XtraEditors
Imports DevExpress.XtraReports
Imports DevExpress.XtraReports.UI
Imports FirebirdSql.Data.Firebird
Imports System.Data
Imports System.ServiceProcess
Imports System.Management
Imports Microsoft.Win32
Imports DevelopDotNet.Compression
Imports System.Data.Sql
Imports System.Runtime.Remoting.Contexts
Partial Public Class frmBackupRestore
    Inherits DevExpress.XtraEditors.XtraForm

    'Container for pictures (used in the code for indicating current status)
    'Initialize delegates here

    Public Sub RestoreSafePoint()
        Try

            ' A live folder counts as replaceable only when its copy with a trailing 1 also
            ' exists; it is deleted first so the rename that follows has a free target name.
            If Directory.Exists(System.IO.Path.GetDirectoryName(strMainPath) & "\Docs") And Directory.Exists(System.IO.Path.GetDirectoryName(strMainPath) & "\Docs1") Then

                DeleteFolder(System.IO.Path.GetDirectoryName(strMainPath) & "\Docs")

            End If
            If Directory.Exists(System.IO.Path.GetDirectoryName(strMainPath) & "\Idx Data") And Directory.Exists(System.IO.Path.GetDirectoryName(strMainPath) & "\Idx Data1") Then
                DeleteFolder(System.IO.Path.GetDirectoryName(strMainPath) & "\Idx Data")
            End If
            If Directory.Exists(System.IO.Path.GetDirectoryName(strMainPath) & "\Tab") And Directory.Exists(System.IO.Path.GetDirectoryName(strMainPath) & "\Tab1") Then
                DeleteFolder(System.IO.Path.GetDirectoryName(strMainPath) & "\Tab")
            End If

            ' Each rename runs only when its copy exists, so a folder with no safe point copy is
            ' left exactly as the restore left it.
            If Directory.Exists(System.IO.Path.GetDirectoryName(strMainPath) & "\Docs1") Then

                Rename(System.IO.Path.GetDirectoryName(strMainPath) & "\Docs1", System.IO.Path.GetDirectoryName(strMainPath) & "\Docs")
            End If

            If Directory.Exists(System.IO.Path.GetDirectoryName(strMainPath) & "\Idx Data1") Then

                Rename(System.IO.Path.GetDirectoryName(strMainPath) & "\Idx Data1", System.IO.Path.GetDirectoryName(strMainPath) & "\Idx Data")

            End If
            If Directory.Exists(System.IO.Path.GetDirectoryName(strMainPath) & "\Tab1") Then

                ' Directory.Move gives the same result as Rename here: the copy takes the plain
                ' folder name.
                System.IO.Directory.Move(System.IO.Path.GetDirectoryName(strMainPath) & "\Tab1", System.IO.Path.GetDirectoryName(strMainPath) & "\Tab")

            End If

        Catch ex As Exception
            ' A thread abort shows a warning; any other error only sets the label, and the
            ' exception goes no further than this handler.
            If TypeOf ex Is System.Threading.ThreadAbortException Then
                XtraMessageBox.Show(Me, Message("A150"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Me.lblmessage.Text = "Backup aborted by user"

            Else
                Me.lblmessage.Text = "Backup failed due to errors "

            End If
        End Try
    End Sub


    ''' <summary>
    ''' Turns the Next and Back buttons on or off together.
    ''' </summary>
    Private Sub EnableNavigation(ByVal blnEnabled As Boolean)
        Me.cmdNext.Enabled = blnEnabled
        Me.cmdBack.Enabled = blnEnabled
    End Sub

    Private Sub LocalRestore()
        Dim blnException As Boolean
        ' The Try ends with Exit Sub, so the success steps live in the Finally block, guarded by
        ' blnException.
        Try


            strLabelMessage = "Restoring data. This may take longer time depending on the size of documents repository"
            Me.Invoke(wl)

            ' With a safe point, CreateSafePoint is called instead; otherwise the open connection
            ' is closed and every pool cleared so no pooled connection keeps the database open
            ' while RestoreDB replaces it.
            If blnCreateSafePoint Then
                CreateSafePoint()
            Else
                If fbcon.State = ConnectionState.Open Then
                    fbcon.Close()
                    FbConnection.ClearAllPools()
                End If

            End If

            ' Documents and index are restored only if the backup holds them; the database restore
            ' at the end runs in every case.
            If Directory.Exists(strRestoreSubDirectory & "\Docs") = True Then

                RestoreDocs(strRestoreSubDirectory & "\Docs")

            End If

            If Directory.Exists(strRestoreSubDirectory & "\Idx data") Then

                RestoreIndex()
            End If
            RestoreDB()
            Exit Sub
        Catch ex As Exception
            ' Firebird errors are recognised by their message text and reported the same way as a
            ' thread abort.
            If TypeOf ex Is System.Threading.ThreadAbortException Or ex.Message = "Exception of type FirebirdSql.Data.Common.IscException was thrown." Then
                XtraMessageBox.Show(Message("A172"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                strLabelMessage = "Restore aborted by user."
                Me.Invoke(wl)
            ElseIf TypeOf ex Is System.IO.IOException And ex.Message.IndexOf("access") >= 0 Or ex.Message.IndexOf("Access") >= 0 Then
                XtraMessageBox.Show(Message("A201"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                strLabelMessage = "Restore failed due to errors."
                Me.Invoke(wl)
            ElseIf TypeOf ex Is System.IO.IOException And ex.Message.IndexOf("network") >= 0 Or ex.Message.IndexOf("Network") >= 0 Then
                strLabelMessage = "Network not available"
                Me.Invoke(wl)

            Else
                strLabelMessage = "Restore failed due to errors."
                Me.Invoke(wl)
            End If

            ' After any failure the safe point is put back, the form is reset to a Close button,
            ' and the connection is reopened on the restored folders.
            If blnCreateSafePoint Then
                RestoreSafePoint()
            End If
            Me.Invoke(hp)
            strButtonCaption = "&Close"
            Me.Invoke(cbc)
            ' Tells the Finally block to skip the success steps.
            blnException = True
            OpenConnection()
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        Finally
            ' Runs after both the Exit Sub and a handled error; only on success is the safe point
            ' deleted and blnRestore set.
            If blnException = False Then
                If blnCreateSafePoint Then
                    DeleteSafePoint()
                End If
                strLabelMessage = "Restore completed successfully"
                Me.Invoke(wl)
                Me.Invoke(hp)
                blnRestore = True
                Me.Invoke(cc)
            End If

        End Try
    End Sub
    Private Sub RestoreDB()
        Dim fbr As FirebirdSql.Data.Firebird.Services.FbRestore
        Try


            ' The Tab folder must exist before the restore writes DVPSDB.FDB into it.
            Directory.CreateDirectory(System.IO.Path.GetDirectoryName(strMainPath) & "\Tab")

            fbr = New Firebirdsql.Data.Firebird.Services.FbRestore
            ' Replace together with Create lets the restore overwrite an existing database file or
            ' create a new one.
            fbr.Options = Firebirdsql.Data.Firebird.Services.FbRestoreFlags.Replace Or FirebirdSql.Data.Firebird.Services.FbRestoreFlags.Create

            fbr.PageSize = 8192

            Dim objDisk As ManagementObject
            Dim strDrvLetter As String
            ' For a drive path the first two characters, for example "E:" from "E:\Backup", pick
            ' the logical disk through WMI.
            If Not strRestoreSubDirectory.StartsWith("\\") Then

                strDrvLetter = strRestoreSubDirectory.Substring(0, 2)
                objDisk = New ManagementObject("win32_logicaldisk.deviceid=" & "'" & strDrvLetter & "'")

                objDisk.Get()
            End If

            ' UNC paths and WMI drive type 4 (network drive) are copied to the temp folder first
            ' and restored from that copy.
            If strRestoreSubDirectory.StartsWith("\\") OrElse objDisk("DriveType").ToString = 4 Then
                System.IO.File.Copy(strRestoreSubDirectory.Trim & "\DVPSDB.gbk", System.IO.Path.GetTempPath & "\DVPSDB.gbk", True)
                ' The file length is capped before CInt, so a 3 GB file is passed as 2147483647
                ' instead of overflowing.
                fbr.BackupFiles.Add(New FirebirdSql.Data.Firebird.Services.FbBackupFile(System.IO.Path.GetTempPath & "\DVPSDB.gbk", CInt(Math.Min(FileLen(System.IO.Path.GetTempPath & "\DVPSDB.gbk"), CLng(Integer.MaxValue)))))

            Else
                fbr.BackupFiles.Add(New FirebirdSql.Data.Firebird.Services.FbBackupFile(strRestoreSubDirectory.Trim & "\DVPSDB.gbk", CInt(Math.Min(FileLen(strRestoreSubDirectory & "\DVPSDB.gbk"), CLng(Integer.MaxValue)))))
            End If
            fbr.Verbose = True
            ' Targets Tab\DVPSDB.FDB beside strMainPath on the local server named by the machine
            ' name, as SYSDBA with dbPwd.
            fbr.ConnectionString = "Local Server=" & Environment.MachineName & ";Database=" & System.IO.Path.GetDirectoryName(strMainPath) & "\Tab\DVPSDB.FDB;User=SYSDBA;Password=" & dbPwd
            fbr.Execute()
            ' Removing the temp copy is best effort; any failure here, including when no copy was
            ' made, is ignored.
            Try
                Application.DoEvents()
                File.Delete(System.IO.Path.GetTempPath & "\DVPSDB.gbk")
            Catch ex2 As Exception

            End Try

        Catch ex As Exception

            ' Sends the error on to LocalRestore, which picks the message and rolls back; Throw ex
            ' restarts the stack trace here.
            Throw ex
        End Try
    End Sub
    Private Sub cmdRestorePath_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRestorePath.Click
        Dim fd As New FolderBrowserDialog
        Try
            fd.ShowNewFolderButton = False
            fd.Description = "Select a backup folder:"
            fd.ShowDialog()
            ' SelectedPath is empty when the dialog is cancelled, and with Option Strict Off a
            ' length of zero reads as False.
            If fd.SelectedPath.Length Then
                Dim iC As Short
                For iC = 0 To rmDrives.Count - 1
                    ' The drive part, such as "F:", is compared with each entry of rmDrives; a
                    ' match shows a message and rejects the folder.
                    If fd.SelectedPath.Substring(0, 2) = rmDrives(iC) Then
                        XtraMessageBox.Show(Me, Message("A140") & vbNewLine & Message("A141"), strDPETitle)
                        Exit Sub
                    End If
                Next

                If File.Exists(fd.SelectedPath & "\DVbackconf.dvf") Then
                    Dim sColl(4) As String
                    Dim strLine As String

                    Me.txtRestorePath.Text = fd.SelectedPath
                    Dim strStream As StreamReader

                    ' Lines are read in the order Writeconfig writes them: split count, name,
                    ' date, size, version.
                    strStream = File.OpenText(txtRestorePath.Text & "\DVbackconf.dvf")
                    'Possible for all entries to write values on separate lines
                    sColl(0) = strStream.ReadLine

                    sColl(1) = strStream.ReadLine
                    strLine = strStream.ReadLine

                    ' The text test matches "M" in either case, so a date with an AM or PM marker
                    ' is shown as written; otherwise it is parsed by position as MM/dd/yyyy HH:mm
                    ' and the last three characters of the culture-formatted result are dropped.
                    If InStr(strLine, "M", CompareMethod.Text) = 0 Then
                        Dim dt As DateTime
                        dt = New DateTime(strLine.Substring(6, 4), strLine.Substring(0, 2), strLine.Substring(3, 2), strLine.Substring(11, 2), strLine.Substring(14, 2), 0)
                        Dim dtx As DateTime
                        dtx = New DateTime
                        dtx = dt
                        strLine = dtx.ToString
                        sColl(2) = strLine.Substring(0, strLine.Length - 3)

                    Else
                        sColl(2) = strLine

                    End If
                    sColl(3) = strStream.ReadLine
                    ' Kept in a field so the backup version is available after this handler ends.
                    strBackupVersion = strStream.ReadLine
                    strStream.Close()


                    ' A split count of "1" is shown as a single file restore; any other value as
                    ' multiple.
                    Me.lblfiledescription1.Text = "Restore Type: " & IIf(sColl(0) = "1", "Single file restore", "Multiple file restore")
                    Me.lblfilename1.Text = "Backup Name:  " & sColl(1)
                    Me.lbldatetime1.Text = "Backup Date:  " & sColl(2)


                Else
                    MessageBox.Show("The selected folder does not contain Melranex backup files." & Chr(13) & "Please select a folder you specified while taking a Melranex backup.", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If

            End If

        Catch ex As Exception

        Finally
            ' Runs whether or not reading failed; errors above are swallowed silently.
            fd.Dispose()
        End Try

    End Sub

    Private Sub Writeconfig()
        Try

            'Create config file that contains all configuration information and save in backup path
            If splits > 1 Then
                ' With several splits the trailing part number is cut from the name: for splits =
                ' 12, (12 - 1).ToString.Length = 2, so "Backup11" becomes "Backup".
                strFileName = strFileName.Substring(0, strFileName.Length - (splits - 1).ToString.Length)

            End If
            Dim strBackupFile As StreamWriter

            ' The config goes inside the backup folder named by the trimmed strFileName;
            ' File.CreateText overwrites any earlier file.
            strBackupFile = File.CreateText(strBackupSubDirectory & "\" & strFileName & "\DVbackconf.dvf")

            strBackupFile.WriteLine(splits)
            strBackupFile.WriteLine(strFileName)
            ' The time carries an AM or PM marker, which is what the readers' test for "M"
            ' detects.
            strBackupFile.WriteLine(Format(Now, "MM/dd/yyyy hh:mm tt"))
            strBackupFile.WriteLine(backupsize)
            ' A missing registry key makes OpenSubKey return Nothing, so the GetValue call throws
            ' and the error reaches the caller.
            strBackupFile.WriteLine(Registry.LocalMachine.OpenSubKey("SOFTWARE\Melranex\DVSingleUser").GetValue("Version"))
            strBackupFile.Close()


        Catch ex As Exception
            Throw ex
        Finally

        End Try

    End Sub
    ''' <summary>
    ''' Totals the sizes, as GetFolderSize measures them, of strMainPath and of the Idx Data and Tab
    ''' folders beside it.
    ''' </summary>
    Private Function backupsize() As Long
        Try
            Dim lngSize As Long = GetFolderSize(strMainPath)
            lngSize += GetFolderSize(System.IO.Path.GetDirectoryName(strMainPath) & "\Idx Data")
            lngSize += GetFolderSize(System.IO.Path.GetDirectoryName(strMainPath) & "\Tab")
            backupsize = lngSize

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Private Sub RestoreIndex()
        Try
            ' Every file in the backup's Idx data folder is opened as a zip archive and extracted
            ' into Idx Data beside strMainPath.
            Dim dirI As New IO.DirectoryInfo(strRestoreSubDirectory & "\Idx data")
            IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(strMainPath) & "\Idx Data")
            Dim aryFI As System.IO.FileInfo() = dirI.GetFiles()

            Dim iC As Short

            ' A Short counter limits the loop to 32767 files before it overflows.
            For iC = 0 To aryFI.Length - 1
                Try
                    Dim myZip As New ZipArchive(aryFI(iC).FullName, IO.FileMode.Open, IO.FileAccess.Read)
                    myZip.ExtractTo(System.IO.Path.GetDirectoryName(strMainPath) & "\Idx Data")
                    myZip.Close()

                Catch ex As Exception
                    ' Only thread aborts and IO errors stop the restore; any other failure skips
                    ' just that file.
                    If (TypeOf ex Is System.Threading.ThreadAbortException) Or (TypeOf ex Is System.IO.IOException) Then Throw ex

                End Try
            Next
        Catch ex As Exception
            Throw ex

        End Try
    End Sub

    Private Sub cmbBackupDevice_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbBackupDevice.SelectedIndexChanged

        ' The speed list is cleared on every change, while the device is selected only when
        ' blnMediaChanged is not set.
        cmbSpeed.Properties.Items.Clear()
        If cmbBackupDevice.SelectedIndex >= 0 And Not blnMediaChanged Then
            MCDBurner.SelectDevice(cmbBackupDevice.SelectedIndex)

        End If
    End Sub
    Private Sub BurnMedia()
        Try
            cmdCancel.Text = "&Cancel"
            If cbxEraseDisk.Checked = True Then
                ' A used disc with sessions is erased and this call ends; a blank one sets the
                ' split size from its free space.
                If MCDBurner.TotalBlocksOnDisc <> MCDBurner.FreeBlocksOnDisc And MCDBurner.SessionsOnDisc <> 0 Then
                    EraseMedia()
                    Exit Sub

                Else
                    ' Free blocks of 2048 bytes less a 5 MB margin: 100000 blocks give 204800000 -
                    ' 5242880 = 199557120 bytes.
                    splitSize = (MCDBurner.FreeBlocksOnDisc * 2048L) - (5 * 1024 * 1024)
                End If
            End If
            ' PrepareBackUp does its work only on the first call, so a recursive call after a disc
            ' swap reuses the prepared files.
            PrepareBackUp()
            Application.DoEvents()

            ' ImportSession returning -1 leaves the loop; any other result shows a message, clears
            ' the compilation and tries again.
            Do
                MCDBurner.ClearAll()
                If MCDBurner.SessionsOnDisc > 0 And MCDBurner.Writable = True Then
                    Dim intImport As Integer = MCDBurner.ImportSession(0, "\")
                    strLabelMessage = "Importing previous sessions..."
                    If intImport = -1 Then
                        Exit Do
                    Else
                        XtraMessageBox.Show(Me, Message("A149"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    Exit Do
                End If
            Loop
            Dim strBackupDirectory As String
            strBackupDirectory = IIf(strFileName.EndsWith("\"), strFileName.Substring(0, strFileName.Length - 1), strFileName)
            Dim lngFreeSpace As Long

            MCDBurner.BurnProof = True

            lngFreeSpace = MCDBurner.FreeBlocksOnDisc * 2048L

            strLabelMessage = "Adding files to compilation..."
            Me.Invoke(wl)


            ' Speed is the chosen value times 8 when DiscIs exceeds 4, else times 1, times 176.46
            ' and rounded: "4" with factor 1 gives 706.
            Dim burnSpeed As Double = Math.Round(Val(cmbSpeed.Text) * IIf(MCDBurner.DiscIs > 4, 8, 1) * 176.46)
            MCDBurner.SetDeviceSpeed(burnSpeed, burnSpeed)

            ' From the second disc on the part number is set on the name: with 1, "Backup" becomes
            ' "Backup1"; with 2, "Backup1" becomes "Backup2".
            If SplitsBurnOnDisk > 0 Then

                If SplitsBurnOnDisk > 1 Then
                    strFileName = strFileName.Substring(0, strFileName.Length - SplitsBurnOnDisk.ToString.Length()) & SplitsBurnOnDisk
                Else
                    strFileName = strFileName & SplitsBurnOnDisk
                End If

            End If
            Dim lngPartSize As Long
            lngPartSize = GetFolderSize(strBackupSubDirectory & "\" & strFileName)
            ' The part is burned only if the whole folder fits in the free space; otherwise the
            ' user is asked for another disc.
            If lngFreeSpace >= lngPartSize Then
                MCDBurner.CreateDir("\", strFileName)
                MCDBurner.InsertDir("\" & strFileName, strBackupSubDirectory & "\" & strFileName, "*.*", True, False)

                ' The counter moves on before burning, so the next call names the following part.
                SplitsBurnOnDisk += 1
                MCDBurner.Prepare()
                Me.Invoke(ip)
                Dim b As Boolean
                b = MCDBurner.Burn()
                strLabelMessage = "Burning backup to media..."
                Me.Invoke(wl)
            Else
                Do
                    PicStatusImage.Image = customImage(6)
                    strLabelMessage = ""

                    MCDBurner.EjectMedium()
                    If XtraMessageBox.Show(Me, Message("A164"), strDPETitle, MessageBoxButtons.OKCancel, Windows.Forms.MessageBoxIcon.Information) = Windows.Forms.DialogResult.OK Then
                        MCDBurner.LoadMedium()
                        Application.DoEvents()
                        ' Busy-waits until the unit reports ready after loading.
                        Do

                        Loop Until MCDBurner.TestUnitReady
                        PicStatusImage.Image = customImage(1)
                        If Me.cbxEraseDisk.Checked = True Then
                            ' A blank disc or one with no sessions is burned directly; any other
                            ' is erased first.
                            If MCDBurner.TotalBlocksOnDisc = MCDBurner.FreeBlocksOnDisc Or MCDBurner.SessionsOnDisc = 0 Then
                                BurnMedia()
                                Exit Sub

                            Else

                                EraseMedia()
                                Exit Sub
                            End If

                        Else
                            BurnMedia()
                            Exit Sub

                        End If
                    Else
                        ' Cancel asks for confirmation; only Yes leaves the loop and aborts, No
                        ' asks for a disc again.
                        If XtraMessageBox.Show(Me, Message("A153"), strDPETitle, MessageBoxButtons.YesNo, Windows.Forms.MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            Exit Do
                        End If
                    End If
                Loop


                ' An infinite due time stops the progress timer from firing again.
                tmrProgress.Change(Timeout.Infinite, 500)
                strLabelMessage = "Backup aborted by user."
                Me.Invoke(wl)
                strButtonCaption = "&Close"
                Me.Invoke(cbc)
                Me.Invoke(hp)
                Me.Close()
            End If

        Catch ex As Exception
            Throw ex

        Finally
        End Try

    End Sub
    Private Function PrepareBackUp() As Boolean
        ' Static keeps the flag for the life of this form instance, so the database, index,
        ' documents and config are prepared once and later calls return True at once.
        Static PrepareDisc As Boolean
        Try
            If PrepareDisc = True Then Return True
            strLabelMessage = "Preparing data for backup..."
            Me.Invoke(wl)
            BackUpDB()
            BackUpIndex()
            BackUpDocs(strMainPath)
            Writeconfig()
            PrepareDisc = True
            ' The progress timer is created only after preparation succeeds and fires at once,
            ' then every 500 ms.
            tmrProgress = New Threading.Timer(AddressOf tmrProgress_Tick, Nothing, 0, 500)
            Return True
        Catch ex As Exception
            Throw ex

        End Try
    End Function

    'Here we are complementing (forcibly) the formatting media 
    Private Sub EraseMedia()

        Try

            ' A disc that cannot be erased but still has free space is ejected and the user asked
            ' for another; one with no free space ends the loop without erasing.
            Do
                If (MCDBurner.Erasable) Then
                    Me.Invoke(mbd)
                Else
                    If MCDBurner.FreeBlocksOnDisc <> 0 Then
                        MCDBurner.EjectMedium()
                        XtraMessageBox.Show(Me, Message("A151"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Continue Do
                    Else
                        Exit Do
                    End If
                End If

                ' An already blank disc needs no erase; otherwise the selected erase type chooses
                ' EraseDisc(True) for index 0 or EraseDisc(False) for index 1, and the method
                ' returns once the erase is started.
                If MCDBurner.FreeBlocksOnDisc = MCDBurner.TotalBlocksOnDisc Then
                    Exit Do
                Else
                    If cmbEraseType.SelectedIndex = 0 Then
                        MCDBurner.EraseDisc(True)
                    End If
                    If cmbEraseType.SelectedIndex = 1 Then
                        MCDBurner.EraseDisc(False)
                    End If
                    strLabelMessage = "Erasing medium"
                    Me.Invoke(wl)
                    Exit Sub

                End If
            Loop
        Catch ex As Exception
            Throw ex
        Finally

        End Try
    End Sub

    Private Sub cmbBackupFolder_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBackupFolder.SelectedValueChanged
        Dim sFilename As String
        ' The path is the trimmed first three characters of the device text plus the folder, so
        ' "E:\" and "Backup" give "E:\Backup\DVbackconf.dvf".
        sFilename = Me.cmbRestoreDevice.Text.Substring(0, 3).Trim & Me.cmbBackupFolder.Text & "\DVbackconf.dvf"

        Try

            If Not File.Exists(sFilename) Then
                XtraMessageBox.Show(Me, Message("A154"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim strStream As StreamReader
            Dim strLine As String
            strStream = File.OpenText(sFilename)
            Dim sColl(4) As String
            sColl(0) = strStream.ReadLine

            sColl(1) = strStream.ReadLine
            sColl(2) = strStream.ReadLine()
            sColl(3) = strStream.ReadLine
            strBackupVersion = strStream.ReadLine
            strStream.Close()
            Me.lblfiledescription.Text = "Restore Type: " & IIf(sColl(0) = "1", "Single disk restore", "Multiple disk restore")
            Me.lblfilename.Text = "Backup Name: " & sColl(1)
            strLine = sColl(2)
            ' The same date handling as the folder picker above; any error leaves the labels as
            ' they were.
            If InStr(strLine, "M", CompareMethod.Text) = 0 Then
                Dim dt As DateTime
                dt = New DateTime(strLine.Substring(6, 4), strLine.Substring(0, 2), strLine.Substring(3, 2), strLine.Substring(11, 2), strLine.Substring(14, 2), 0)
                Dim dtx As DateTime
                dtx = New DateTime
                dtx = dt
                strLine = dtx.ToString
                strLine = strLine.Substring(0, strLine.Length - 3)
            End If
            Me.lbldatetime.Text = " Backup Date: " & strLine
        Catch ex As Exception

        End Try


    End Sub


    Private Function LoadRestoreMedia() As Boolean

        Dim strDrive As String
        strDrive = Me.cmbRestoreDevice.Text.Substring(0, 3).Trim
        ' These calls come before the Try, so an unreadable drive throws to the caller instead of
        ' returning False.
        Dim objDirInfo = New IO.DirectoryInfo(strDrive)
        Dim objDirs() As DirectoryInfo = objDirInfo.GetDirectories
        Dim objDir As DirectoryInfo

        Try
            LoadRestoreMedia = False
            Me.cmbBackupFolder.Enabled = False
            Me.cmbBackupFolder.Properties.Items.Clear()
            For Each objDir In objDirs


                ' Only top-level folders holding a config file are offered, by folder name alone.
                If File.Exists(objDir.FullName & "\DVbackconf.dvf") Then
                    Me.cmbBackupFolder.Properties.Items.Add(objDir.Name)

                End If

            Next
            ' With no matching folder the list stays disabled and the function returns False.
            If cmbBackupFolder.Properties.Items.Count = 0 Then
                XtraMessageBox.Show(Me, Message("A155"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function
            Else
                Me.cmbBackupFolder.Enabled = True
            End If
            LoadRestoreMedia = True

        Catch ex As Exception
        End Try

    End Function
End Class
