Imports System.Configuration.ConfigurationManager
Imports System.Threading
Imports FirebirdSql.Data.Firebird
Imports System.Management
Imports System.IO
Imports wa_utils
Imports Lucene.Net.Index
Imports Lucene.Net.Analysis.Standard
Imports Lucene.Net.Documents
Imports Lucene.Net.Search

Partial Public Class frmBackupRestore
    Inherits DevExpress.XtraEditors.XtraForm

    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        movenexttab()
    End Sub

    Private Sub movenexttab()
        'check what index the tab control is on and then move tabs accordingly

        Try

            Select Case tcBackupRestore.SelectedTabPageIndex
                Case 0
                    'this means it was on the first tab 

                    'check if the radio group is set to backup
                    If rbtnBackupRestore.SelectedIndex = 0 Then
                        'increment to the next tab
                        tcBackupRestore.SelectedTabPageIndex = 1

                        'setting focus 
                        txtFileName.Focus()

                        'suggesting the backup file name

                        If txtFileName.Text.Length = 0 Then
                            ' "/" and ":" cannot appear in Windows file or folder names, so the
                            ' date and time are rewritten with "-" and "." before becoming the
                            ' backup folder name. Any other separator a culture's short date uses
                            ' passes through unchanged.
                            txtFileName.Text = "Melranex Backup " & Replace(FormatDateTime(Today, DateFormat.ShortDate), "/", "-") & " " & Replace(Format(Now, "hh:mm tt"), ":", ".")
                        End If

                        If txtBackupLocation.Text.Length = 0 Then txtBackupLocation.Text = BackupLocation

                        'triming the txtFilename
                        txtFileName.Text = txtFileName.Text.Trim

                        Application.DoEvents()


                        cmdNext.Text = "&Start"

                        ' Polling starts only for CD/DVD backup.
                        If rbtnBackupType.SelectedIndex = 1 Then tmrMediaCheck.Enabled = True
                    Else

                        'increment to the next tab depending on the option
                        '--------------------------------------------------

                        tcBackupRestore.SelectedTabPageIndex = 2

                        'setting values for restore screen
                        '----------------------------------

                        'setting the default folder to restore the backup from, checking if dvbackconf.dvf file is available and reading the backup properties
                        If txtRestorePath.Text.Length = 0 Then
                            ' This wizard reads DVbackconf.dvf by line: 1 restore type ("1" means
                            ' single disk), 2 backup name, 3 date, 4 required bytes (read by
                            ' restoreCheck), 5 backup version. Reordering the file breaks both
                            ' readers.
                            If File.Exists(RestoreLocation & "\DVbackconf.dvf") = True Then
                                txtRestorePath.Text = RestoreLocation

                                Dim SR As System.IO.StreamReader = System.IO.File.OpenText(txtRestorePath.Text & "\DVbackconf.dvf")
                                Dim str(4) As String, strDate As String

                                str(0) = SR.ReadLine()
                                str(1) = SR.ReadLine()
                                strDate = SR.ReadLine()

                                If InStr(strDate, "M", CompareMethod.Text) = 0 Then
                                    Dim dat As DateTime = New Date(CInt(strDate.Substring(6, 4)), CInt(strDate.Substring(0, 2)), CInt(strDate.Substring(3, 2)), CInt(strDate.Substring(11, 2)), CInt(strDate.Substring(14, 2)), 0)
                                    strDate = dat.ToString
                                    ' Drops the last three characters of the culture-formatted
                                    ' date text.
                                    strDate = strDate.Substring(0, strDate.Length - 3)
                                    str(2) = strDate
                                Else
                                    str(2) = strDate
                                End If

                                str(3) = SR.ReadLine()
                                ' strBackupVersion is only set here, when the path box was empty
                                ' and the file was found. If it is still Nothing later, the
                                ' restore is blocked with A256.
                                strBackupVersion = SR.ReadLine()
                                SR.Close()

                                lblfiledescription1.Text = "Restore Type: " & IIf(str(0) = "1", "Single disk restore", "Multiple disk restore")
                                lblfilename1.Text = "Backup Name: " & str(1)
                                lbldatetime1.Text = "Backup Date: " & str(2)
                            End If
                        End If

                        cmdNext.Text = "&Start"
                        ' Restore defaults to the local option each time this tab is entered.
                        rbtnRestoreType.SelectedIndex = 0
                    End If
                Case 1
                    Try
                        ' The Lucene index at strIdxPath is opened without recreating it (create
                        ' is False) and optimized before the backup. Any failure, such as no index
                        ' existing yet, is ignored so the backup still starts.
                        Dim wrtIndexWriter As New IndexWriter(strIdxPath, New StandardAnalyzer, False)
                        wrtIndexWriter.Optimize()
                        wrtIndexWriter.Close()
                    Catch ex As Exception
                    End Try

                    'means backup setup is complete and backup can be potentially started
                    '--------------------------------------------------------------------
                    'gathering all the backup properties


                    'checking if everything is OK
                    '----------------------------
                    If CheckData() = False Then
                        Exit Sub
                    End If

                    'reading all backup properties and creating variables
                    '----------------------------------------------------
                    'assuming that the media is inserted and checked by previous functions , now checking what type of media
                    tmrMediaCheck.Stop()

                    ' Control text is copied into fields on the UI thread before the worker thread
                    ' starts.
                    strBackupSubDirectory = txtBackupLocation.Text
                    strFileName = txtFileName.Text

                    'starting the phase 1
                    '--------------------

                    If rbtnBackupType.SelectedIndex = 0 Then
                        'this means that the backup type is local so move onto the backup screens
                        '------------------------------------------------------------------------

                        'checking for the drive space and creating the temp directory logic code
                        If chkDriveSpace(True) = True Then
                            editXml("BackupLocation", txtBackupLocation.Text)
                            ' RestoreLocation is saved as location\name, the backup's own folder.
                            ' This is the level where the restore tab looks for DVbackconf.dvf.
                            editXml("RestoreLocation", txtBackupLocation.Text & "\" & txtFileName.Text)

                            tcBackupRestore.SelectedTabPageIndex = 4
                            Application.DoEvents()

                            ' Status image index: 3 local backup, 1 media backup, 4 local restore,
                            ' 2 media restore.
                            PicStatusImage.Image = customImage(3)
                            Application.DoEvents()

                            ' The work runs on a separate thread. Any control update from it must
                            ' go through Me.Invoke, as MediaBackup does.
                            thread = New Thread(AddressOf LocalBackup)
                            thread.Start()
                        Else
                            DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A159"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    Else
                        'this means that the backup type is cd or dvd
                        '--------------------------------------------

                        If chkDriveSpace(False) = True Then

                            'check if the erase function is checked
                            'code to check if current backup size is greater than free media size and show start info
                            '------------------------------------------------------------------------------------------
                            Application.DoEvents()

                            'check if there is enough space in the media for the backup
                            'also if the media aint empty
                            '----------------------------------------------------------
                            If cbxEraseDisk.Checked = False Then
                                ' Usable disc space is free blocks times 2048 bytes, less
                                ' 5,242,880 bytes (5 MiB) held back. For example, 100,000 free
                                ' blocks give 204,800,000 - 5,242,880 = 199,557,120 bytes. The
                                ' backup is refused only when it is larger than that and the disc
                                ' already holds data, meaning total and free blocks differ and a
                                ' session exists. On a blank disc it goes ahead.
                                If backupsize() > (MCDBurner.FreeBlocksOnDisc * 2048L - 5242880L) AndAlso _
                                    ((MCDBurner.TotalBlocksOnDisc <> MCDBurner.FreeBlocksOnDisc) And (MCDBurner.SessionsOnDisc <> 0)) Then
                                    DevExpress.XtraEditors.XtraMessageBox.Show(Message("A164"), strDPETitle)
                                    Exit Sub
                                Else
                                    ' splitSize becomes the usable byte count of this disc, even
                                    ' when the backup is larger. When the erase box is ticked this
                                    ' block is skipped and splitSize keeps its earlier value.
                                    splitSize = MCDBurner.FreeBlocksOnDisc * 2048L - 5242880L
                                End If
                            End If

                            'setting the display and moving to tab 4

                            PicStatusImage.Image = customImage(1)
                            PicStatusImage.Visible = True
                            Application.DoEvents()
                            tcBackupRestore.SelectedTabPageIndex = 4

                            strFileName = txtFileName.Text
                            thread = New Thread(AddressOf MediaBackup)
                            thread.Start()
                        Else
                            DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A160"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    End If
                Case 2
                    'means the restore tab is active
                    '--------------------------------
                    Application.DoEvents()
                    'first checking the restore option whether local restore or restore from media
                    If rbtnRestoreType.SelectedIndex = 0 Then
                        ' this means its going to be local restore

                        'checking if txtrestorepath has any text or not
                        If txtRestorePath.Text.Trim = "" Then
                            DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A161"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If

                        'checking the dvbackupconf.dvf file and version
                        If strBackupVersion Is Nothing Then
                            DevExpress.XtraEditors.XtraMessageBox.Show(Message("A256"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Exit Sub
                        Else
                            ' Any version other than exactly "2.0" needs the user's Yes to
                            ' continue.
                            If strBackupVersion <> "2.0" Then
                            If DevExpress.XtraEditors.XtraMessageBox.Show(Message("A269"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                                        Exit Sub
                            End If
                            End If
                        End If


                        ' Result 1 still proceeds, with blnCreateSafePoint False; only 2 stops the
                        ' restore.
                        If restoreCheck(True) = 2 Then
                            DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A162"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If

                        'prompting the message before the restore is done
                        If DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A240"), strDPETitle, _
                            MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Cancel Then Exit Sub

                        strRestoreSubDirectory = txtRestorePath.Text
                        editXml("RestoreLocation", txtRestorePath.Text)
                        'all the conditions to check if everything is ok to start have been checked
                        PicStatusImage.Image = customImage(4)
                        EnableNavigation(False)

                        'changing the tab to bacukpprogress
                        tcBackupRestore.SelectedTabPageIndex = 4
                        thread = New Thread(AddressOf LocalRestore)

                        thread.Start()
                    ElseIf rbtnBackupRestore.SelectedIndex = 1 Then
                        If cmbRestoreDevice.SelectedIndex = -1 Then
                            DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A163"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                        If cmbBackupFolder.SelectedIndex = -1 Then
                            DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A161"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If

                        'checking the dvbackupconf.dvf file and version
                        If strBackupVersion Is Nothing Then
                            DevExpress.XtraEditors.XtraMessageBox.Show(Message("A256"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Exit Sub
                        Else
                            If strBackupVersion <> "2.0" Then
                            If DevExpress.XtraEditors.XtraMessageBox.Show(Message("A269"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                                        Exit Sub
                            End If
                            End If
                        End If

                        If restoreCheck(False) = 2 Then
                            DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A162"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If

                        'prompting the message before the restore is done
                        If DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A240"), strDPETitle, _
                            MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Cancel Then Exit Sub

                        PicStatusImage.Image = customImage(2)
                        tcBackupRestore.SelectedTabPageIndex = 4
                        ' The source folder is the device's first three characters, used as the
                        ' drive root, plus "\" and the chosen backup folder.
                        strRestoreSubDirectory = Me.cmbRestoreDevice.Text.Substring(0, 3).Trim & "\" & cmbBackupFolder.Text

                        thread = New Thread(AddressOf MediaRestore)
                        thread.Start()
                    End If
            End Select

            'checking if finishing tabs has been reached
            If tcBackupRestore.SelectedTabPageIndex > 4 Or tcBackupRestore.SelectedTabPageIndex = 3 Then
                cmdNext.Enabled = False
            Else
                cmdNext.Enabled = True
            End If
            If tcBackupRestore.SelectedTabPageIndex = 0 Or tcBackupRestore.SelectedTabPageIndex = 3 Then
                cmdBack.Enabled = False
            Else
                cmdBack.Enabled = True
            End If
            If rbtnBackupRestore.SelectedIndex = 0 And tcBackupRestore.SelectedTabPageIndex = 3 Then cmdNext.Enabled = False

        Catch ex As Exception
        Finally

        End Try

    End Sub

    Private Function CheckData() As Boolean

        'checks if values are correctly entered and works on what screen
        'returns True is everything is fine else false

        Try
            Dim sPath As String
            ' The result stays False until every check for the current tab passes. Tabs other than
            ' 1 always return False, and an exception also leaves False.
            CheckData = False

            Select Case tcBackupRestore.SelectedTabPageIndex

                Case 1
                    If Trim(txtFileName.Text) = "" Then
                        DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A142"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Function
                    End If

                    'check if the backup type is local or media type
                    If rbtnBackupType.SelectedIndex = 0 Then
                        If Trim(txtBackupLocation.Text) = "" Then
                            DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A143"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)

                            Exit Function
                        End If

                        ' The backup becomes a folder named after txtFileName under the
                        ' destination. An existing folder of that name is refused rather than
                        ' written into.
                        sPath = txtBackupLocation.Text & "\" & txtFileName.Text
                        If Directory.Exists(sPath) = True Then
                            DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A144"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Function
                        End If
                    Else
                        'checks if backup destination is availble

                        If cmbBackupDevice.Properties.Items.Count = 0 Then
                            DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A145"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Function
                        End If

                        If Me.MCDBurner.TestUnitReady = False Then
                            DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A146"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Function
                        End If

                        'checking if the backup with same file name already exists at the backup location

                        sPath = cmbBackupDevice.Text.Substring(0, 3).Trim & txtFileName.Text
                        If Directory.Exists(sPath) = True Then
                            DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A144"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Function
                        End If

                    End If

                Case Else
                    Exit Function

            End Select

            CheckData = True
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function


    ''' <summary>
    ''' Returns False on any exception as well as on lack of space. Local backups set no TmpDir;
    ''' media backups need it set here before MediaBackup runs.
    ''' </summary>
    Function chkDriveSpace(ByVal LocalBackup As Boolean) As Boolean

        'checks if drive has enough space to conduct the backup
        'sets a temp directory on a drive that has enough space for the backup

        Try
            'checking if the backup destination is a network path and then assuming it has a lot of space 
            '-------------------------------------------------------------------------------------------

            If LocalBackup Then
                ' UNC paths such as "\\server\share" skip the free-space check and are treated as
                ' having room.
                If txtBackupLocation.Text.StartsWith("\\") Then
                    'the code has properly not returned anything for vista's default share folder and shared drive at present , so lets just assume it has a lot of space

                    chkDriveSpace = True
                    Exit Function
                Else
                    ' The first two characters are used as the WMI device id, for example "D:"
                    ' from "D:\Backups". A path without a drive letter makes Get throw, and the
                    ' function returns False.
                    Dim sDriveName As String = txtBackupLocation.Text.Substring(0, 2)

                    'setting the managementobject to read the drive properties
                    Dim driveinfo As New ManagementObject("win32_logicaldisk.deviceid='" & sDriveName & "'")
                    driveinfo.Get()

                    'checking if the backup size is less than the freespace on the drive
                    If CLng(CULng(driveinfo("FreeSpace")).ToString()) > backupsize() Then
                        chkDriveSpace = True
                        Exit Function
                    Else
                        chkDriveSpace = False
                        Exit Function
                    End If
                End If
            Else

                ' CD/DVD backups are staged on local disk first. The temp folder's drive is tried,
                ' then every other drive.
                Dim sDriveName As String = IO.Path.GetTempPath.Substring(0, 2)

                'getting the logical volumes on the sytem
                Dim sPartitions() As String = Directory.GetLogicalDrives()

                'getting the temp drive properties
                Dim driveinfo As New ManagementObject("win32_logicaldisk.deviceid='" & sDriveName & "'")
                driveinfo.Get()

                'checking if the backup size is less than the freespace on the drive
                If CLng(CULng(driveinfo("FreeSpace")).ToString()) > backupsize() Then
                    'defining a temp folder to write the backup

                    TmpDir = System.IO.Path.GetTempPath & Rnd()
                    chkDriveSpace = True
                    Exit Function
                Else

                    'used once again as this function called for CD backup

                    'checking the logical volumes on the computer if they are used for the backup
                    '----------------------------------------------------------------------------
                    For i As Integer = 0 To sPartitions.Length - 1
                        If sPartitions(i).Substring(0, 2) <> sDriveName Then
                            ' Only drives WMI reports as DriveType 3 (local disk) with more free
                            ' space than the backup qualify. The first in GetLogicalDrives order
                            ' wins, and TmpDir goes at its root.
                            driveinfo = New ManagementObject("win32_logicaldisk.deviceid='" & sPartitions(i).Substring(0, 2) & "'")

                            'getting the drive properties
                            driveinfo.Get()

                            'getting the drive type of the partition . Ref: http://msdn.microsoft.com/library/en-us/wmisdk/wmi/win32_logicaldisk.asp
                            Dim sdriveType As String = driveinfo("DriveType").ToString

                            'checking if the drive is a local disk
                            If sdriveType = 3 Then
                                'again code for checking the backup size less than the freespace on the drive

                                If CLng(CULng(driveinfo("FreeSpace")).ToString()) > backupsize() Then
                                    TmpDir = sPartitions(i).Substring(0, 2) & "\" & Rnd()
                                    chkDriveSpace = True
                                    Exit Function
                                End If
                            End If
                        End If
                    Next
                    ' No drive had room, and the caller then shows A160.
                    chkDriveSpace = False
                End If
            End If

        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function

    Private Sub MediaBackup()

        'backup to CD and media happens on a temp location on the system

        Try
            ' Media backups are written first into a staging folder under TmpDir, replacing the
            ' destination captured from txtBackupLocation. chkDriveSpace(False) must have set
            ' TmpDir already; if it is still empty, this becomes just "\Melranex\Temp".
            strBackupSubDirectory = TmpDir & "\Melranex\Temp"

            BurnMedia()

        Catch ex As Exception

            ' Matching is on exact message text. A thread abort, or a Firebird IscException
            ' carrying the default message, is reported as a user abort. An error must carry the
            ' literal message "File Size Exception" to reach the next branch. If either string
            ' changes, the error falls to the generic branch.
            If TypeOf (ex) Is System.Threading.ThreadAbortException Or ex.Message = "Exception of type FirebirdSql.Data.Common.IscException was thrown." Then
                DevExpress.XtraEditors.XtraMessageBox.Show(Message("A150"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                strLabelMessage = "Backup aborted by user."
                ' This runs on the worker thread, so label, button and image updates go through
                ' Me.Invoke with the wl, cbc and hp delegates.
                Me.Invoke(wl)

                strButtonCaption = "&Close"
                Me.Invoke(cbc)

                Me.Invoke(hp)
            ElseIf ex.Message = "File Size Exception" Then
                Me.Invoke(hp)

                strLabelMessage = "Backup failed due to file size greater than the total storage capacity of the media"
                Me.Invoke(wl)
            Else
                Me.Invoke(hp)

            End If

            ' Every failure path removes TmpDir, the random-named folder chosen by chkDriveSpace,
            ' together with the staging folder inside it.
            If Directory.Exists(TmpDir) Then DeleteFolder(TmpDir)
        End Try

    End Sub

    ''' <summary>
    ''' There is no exception handling here, so a missing DVbackconf.dvf or a non-numeric size line
    ''' throws to the caller. Space is measured on the drive of strMainPath, not on the backup
    ''' source.
    ''' </summary>
    Function restoreCheck(ByVal LocalRestore As Boolean) As Short

        'checks the free space required to go ahead with the restore operation

        Dim str(4) As String, sDriveName As String, Reader As System.IO.StreamReader

        sDriveName = strMainPath.Substring(0, 2)
        If LocalRestore = True Then
            Reader = System.IO.File.OpenText(txtRestorePath.Text & "\DVbackconf.dvf")
        Else
            Dim sBackupFolder As String = Me.cmbRestoreDevice.Text.Substring(0, 3).Trim & cmbBackupFolder.Text & "\"

            Reader = System.IO.File.OpenText(sBackupFolder & "\DVbackconf.dvf")
        End If

        str(0) = Reader.ReadLine()
        str(1) = Reader.ReadLine()
        str(2) = Reader.ReadLine()
        str(3) = Reader.ReadLine()
        Reader.Close()

        Dim driveinfo As New ManagementObject("win32_logicaldisk.deviceid='" & sDriveName & "'")
        driveinfo.Get()

        'checking if the driver has enough free space to run the restore
        If CLng(CULng(driveinfo("FreeSpace")).ToString()) > CDbl(str(3)) Then
            blnCreateSafePoint = True
            Return 0
        Else
            'adding the size of the documents folder to the free space available
            If CLng(CULng(driveinfo("FreeSpace")).ToString()) + GetFolderSize(getXml("docslocation")) > CDbl(str(3)) Then
                blnCreateSafePoint = False
                Return 1
            Else
                Return 2
            End If
        End If

    End Function

#Region "Navigation Commands"

    Private Sub cmdBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBack.Click
        MoveBackTab()
    End Sub

    Private Sub MoveBackTab()

        'moves the screens back to previous tab
        Select Case tcBackupRestore.SelectedTabPageIndex
            Case 1
                cmdNext.Text = "&Next"
                tcBackupRestore.SelectedTabPageIndex = 0

                ' Leaving backup setup stops media polling. Next is re-enabled because the timer
                ' may have disabled it.
                tmrMediaCheck.Enabled = False
                cmdNext.Enabled = True
            Case 2
                tcBackupRestore.SelectedTabPageIndex = 0
                cmdNext.Text = "&Next"

                ' Returning from the restore tab keeps Restore selected on the first tab.
                rbtnBackupRestore.SelectedIndex = 1

            Case Else
                Exit Sub

        End Select

        If tcBackupRestore.SelectedTabPageIndex = 0 Then
            cmdBack.Enabled = False
        Else
            cmdBack.Enabled = True
        End If

        If tcBackupRestore.SelectedTabPageIndex > 4 Then
            cmdNext.Enabled = False
        Else
            cmdNext.Enabled = True
        End If
    End Sub
#End Region

#Region "Media Validation"

    ''' <summary>
    ''' Index 0 is local backup and 1 is CD/DVD. Only the media option polls the drive, and the
    ''' timer then sets Next's state.
    ''' </summary>
    Private Sub rbtnBackupType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnBackupType.SelectedIndexChanged
        If rbtnBackupType.SelectedIndex = 0 Then
            pnlLocalBackup.Visible = True
            pnlCDBackup.Visible = False

            cmdNext.Text = "&Start"
            cmdNext.Enabled = True

            tmrMediaCheck.Enabled = False
        Else
            pnlCDBackup.Visible = True
            pnlLocalBackup.Visible = False

            cmdNext.Text = "&Start"
            tmrMediaCheck.Enabled = True
        End If

    End Sub


    Private Sub tmrMediaCheck_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrMediaCheck.Tick
        ' Next is also allowed for a disc MediaCheck rejected. This needs a burner, a ready unit,
        ' erasing ticked and the label reading exactly "Media not writable". It depends on the
        ' literal label text set in MediaCheck.
        If MediaCheck() = True Then cmdNext.Enabled = True Else If Me.MCDBurner.DeviceCount > 0 Then If MCDBurner.TestUnitReady And lblMedia.Text = "Media not writable" And cbxEraseDisk.Checked = True Then cmdNext.Enabled = True Else cmdNext.Enabled = False Else cmdNext.Enabled = False
    End Sub


    Private Function MediaCheck() As Boolean
        'checks the media inserted for being valid for the backup 
        Try
            'checks if device selected is burner
            If cmbBackupDevice.Properties.Items.Count = 0 Then
                Me.lblMedia.Text = "Device not available"
                Me.lblMedia.ForeColor = Color.Red
            End If

            ' Returns False unless a writable disc of the selected type is found. An empty device
            ' list, no burner, no media or an exception all give False.
            If cmbBackupDevice.Properties.Items.Count <> 0 Then
                If MCDBurner.DeviceIsBurner = True Then
                    'checks if media is inserted
                    If MCDBurner.TestUnitReady = True Then
                        'checks if media is writable
                        If MCDBurner.Writable = False Then
                            If rbtnDiskType.SelectedIndex = 0 Then
                                ' DiscIs values up to 4 are treated as CD and above 4 as DVD. A
                                ' type mismatch with rbtnDiskType is reported before any
                                ' writability status, and the same test repeats in the branches
                                ' below.
                                If MCDBurner.DiscIs > 4 Then
                                    Me.lblMedia.Text = "Media is not CD"
                                    Me.lblMedia.ForeColor = Color.Red
                                    MediaCheck = False
                                    Exit Function
                                End If
                            Else
                                If MCDBurner.DiscIs <= 4 Then
                                    Me.lblMedia.Text = "Media is not DVD"
                                    Me.lblMedia.ForeColor = Color.Red
                                    MediaCheck = False
                                    Exit Function
                                End If
                            End If

                            ' tmrMediaCheck_Tick compares against this exact text, so change both
                            ' together. MediaCheck still returns False on this path, even for
                            ' erasable media.
                            Me.lblMedia.Text = "Media not writable"
                            Me.lblMedia.ForeColor = Color.Red
                            'disk not writable set burn speed
                            SetBurnSpeed()
                            'checks if media is erasable 
                            If MCDBurner.Erasable Then
                                'any media type other than CDR is erasable
                                'enabling erase disk option

                                Me.cbxEraseDisk.Enabled = True
                            Else
                                ' Clearing the erase box on non-erasable media also stops
                                ' tmrMediaCheck_Tick from enabling Next through its erase path.
                                Me.cbxEraseDisk.Checked = False
                                Me.cbxEraseDisk.Enabled = False
                                Me.cmbEraseType.Enabled = False
                            End If
                        Else
                            'what is displayed when the media is writable

                            If MCDBurner.Erasable Then
                                If rbtnDiskType.SelectedIndex = 0 Then
                                    If MCDBurner.DiscIs > 4 Then
                                        Me.lblMedia.Text = "Media is not CD"
                                        Me.lblMedia.ForeColor = Color.Red
                                        MediaCheck = False
                                        Exit Function
                                    End If
                                Else
                                    If MCDBurner.DiscIs <= 4 Then
                                        Me.lblMedia.Text = "Media is not DVD"
                                        Me.lblMedia.ForeColor = Color.Red
                                        MediaCheck = False
                                        Exit Function
                                    End If
                                End If


                                Me.lblMedia.Text = "Ready to write"
                                Me.lblMedia.ForeColor = Color.Green

                                SetBurnSpeed()
                                'disk is writable set burn speed
                                'enabling the erase disk options
                                Me.cbxEraseDisk.Enabled = True
                                'setting the media detected to true
                                MediaCheck = True
                            Else
                                If rbtnDiskType.SelectedIndex = 0 Then
                                    If MCDBurner.DiscIs > 4 Then
                                        Me.lblMedia.Text = "Media is not CD"
                                        Me.lblMedia.ForeColor = Color.Red
                                        MediaCheck = False
                                        Exit Function
                                    End If
                                Else
                                    If MCDBurner.DiscIs <= 4 Then
                                        Me.lblMedia.Text = "Media is not DVD"
                                        Me.lblMedia.ForeColor = Color.Red
                                        MediaCheck = False
                                        Exit Function
                                    End If
                                End If


                                Me.lblMedia.Text = "Ready to write"
                                Me.lblMedia.ForeColor = Color.Green
                                SetBurnSpeed()
                                'disk is writable set burn speed
                                'disabling the erase disk options here
                                Me.cbxEraseDisk.Checked = False

                                Me.cbxEraseDisk.Enabled = False

                                Me.cmbEraseType.Enabled = False
                                'setting the media detected to true
                                MediaCheck = True
                            End If
                        End If
                    Else
                        'media not inserted into device
                        Me.cmbSpeed.Properties.Items.Clear()
                        Me.cmbSpeed.Text = ""
                        Me.lblMedia.Text = "Media not inserted"
                        Me.lblMedia.ForeColor = Color.Red
                        Me.cbxEraseDisk.Enabled = True
                        MediaCheck = False
                    End If
                Else
                    'not a burner device
                    Me.cmbSpeed.Properties.Items.Clear()
                    Me.cmbSpeed.Text = ""
                    Me.lblMedia.Text = "Device is not a burner"
                    Me.lblMedia.ForeColor = Color.Red
                    'erase disk option disabled
                    Me.cbxEraseDisk.Enabled = False
                    'setting the media detected to false
                    MediaCheck = False
                End If
            End If

        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function

#End Region

End Class
