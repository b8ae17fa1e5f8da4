' Restores a backup set from optical media and runs the disc-by-disc flow of a media backup, as
' part of the backup and restore form. Worker-thread code passes text and numbers to the form
' through shared fields (strLabelMessage, strButtonCaption, editvalue) and then calls Invoke, so
' the parameterless helpers near the end read those fields on the form's thread. Burner events
' chain the backup: a finished erase starts MediaBackup on a new thread, a finished write either
' starts verification or calls AfterCheck, and a finished verification calls AfterCheck.
' AfterCheck either asks for the next disc and restarts the cycle or ends it, while a timer polls
' write and verify progress into the progress bar.
Imports AxMCDBXLib
Imports System.Threading
Imports System.IO
Imports System.Management
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors


Partial Public Class frmBackupRestore
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Global Declaration"
#End Region

#Region "Restoration of data"
    ''' <summary>
    ''' Reads the backup configuration on the first disc and restores the index and database when
    ''' their sources are present. It then walks every document split, asking for another disc
    ''' whenever a split folder is not found. On failure it rolls back to the safe point if one was
    ''' made and reopens the connection. On success the Finally block cleans up and marks the
    ''' restore done.
    ''' </summary>
    Private Sub MediaRestore()
        ' This is set in the Catch block or when the backup configuration file is missing, so the
        ' Finally block reports success and ejects the disc only when the restore completed.
        Dim finish_stage As Boolean
        Try
            ' Status text goes through strLabelMessage because the helper run by Invoke takes no
            ' arguments. Invoke runs that helper on the form's thread.
            strLabelMessage = "Restoring data. This may take longer time depending on the size of documents repository"
            Invoke(wl)

            cmdCancel.Text = "&Cancel"

            ' Exit Sub still runs the Finally block, so finish_stage must be True here to keep the
            ' success steps (eject, blnRestore) from running when no configuration file exists.
            If File.Exists(strRestoreSubDirectory + "\DVbackconf.dvf") = False Then
                DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A154"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                finish_stage = True
                Exit Sub
            End If

            ' With a safe point requested, CreateSafePoint runs. Otherwise an open Firebird
            ' connection is closed and every pool cleared before the index and database are
            ' restored, and the Catch block reopens it with OpenConnection on failure.
            If blnCreateSafePoint Then
                CreateSafePoint()
            Else
                If fbcon.State = ConnectionState.Open Then
                    fbcon.Close()
                    FirebirdSql.Data.Firebird.FbConnection.ClearAllPools()
                End If
            End If

            Dim fileReader As StreamReader
            fileReader = File.OpenText(strRestoreSubDirectory + "\DVbackconf.dvf")

            Dim intLastSplit As Short, ij As Byte
            Dim strBackupDate, strFilename As String
            Dim lngBackupSize As Long

            ' The file's line order is fixed: split count, file name, date, total size. The
            ' count minus one is the last loop index, so "3" gives indexes 0 to 2.
            intLastSplit = CInt(fileReader.ReadLine) - 1
            strFilename = fileReader.ReadLine
            strBackupDate = fileReader.ReadLine
            lngBackupSize = fileReader.ReadLine

            fileReader.Close()

            ' The index and database are restored only from the first disc's folder, and only when
            ' their source folder or .gbk file is there. Documents follow after both.
            If Directory.Exists(strRestoreSubDirectory + "\Idx data") Then
                RestoreIndex()
            End If

            If File.Exists(strRestoreSubDirectory + "\DVPSDB.gbk") Then
                RestoreDB()
            End If

            ' Split folders share the base path with the split number appended: with base "E:\Bak"
            ' and intLastSplit 2, the loop looks in "E:\Bak", "E:\Bak1" and "E:\Bak2".
            For ij = 0 To intLastSplit
                If ij > 0 Then
                    strRestoreSubDirectory = strRestoreSubDirectory + ij.ToString
                End If

                If (Directory.Exists(strRestoreSubDirectory)) Then
                    If (Directory.Exists(strRestoreSubDirectory + "\Docs")) Then
                        RestoreDocs(strRestoreSubDirectory + "\Docs")
                    End If

                    ' The suffix is cut off again after each split, so the next pass appends its
                    ' own number to the bare base path and not to "E:\Bak1".
                    If ij > 0 Then
                        strRestoreSubDirectory = strRestoreSubDirectory.Substring(0, strRestoreSubDirectory.Length - ij.ToString.Length)
                    End If
                Else
                    ' A missing split folder means the disc in the drive does not hold this split,
                    ' so the disc is swapped and the same split is tried again.
                    strLabelMessage = "Restore requires next disk in the backup set"
                    Invoke(wl)

                    MCDBurner.EjectMedium()

                    DevExpress.XtraEditors.XtraMessageBox.Show(Message("A157"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)

                    MCDBurner.LoadMedium()

                    ' Busy-waits with no timeout until the drive reports ready, so the restore
                    ' goes on only once a disc can be read.
                    Do
                    Loop Until MCDBurner.TestUnitReady

                    strLabelMessage = "Restoring data. This may take longer depending on the size of documents repository"
                    Invoke(wl)

                    ' Removing the suffix and stepping ij back by one makes Next return to the
                    ' same ij. For ij = 2, "E:\Bak2" is looked up again on the new disc.
                    strRestoreSubDirectory = strRestoreSubDirectory.Substring(0, strRestoreSubDirectory.Length - ij.ToString.Length)
                    ij = ij - 1
                End If
            Next

        Catch exp As Exception
            ' A thread abort or a Firebird exception, recognised by its message text, is reported
            ' as a user abort with A172. I/O errors get A201, and anything else only updates the
            ' status line.
            If TypeOf exp Is Threading.ThreadAbortException Or exp.Message = "Exception of type FirebirdSql.Data.Common.IscException was thrown." Then

                DevExpress.XtraEditors.XtraMessageBox.Show(Message("A172"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                strLabelMessage = "Restore aborted by user."
                Invoke(wl)
            ElseIf TypeOf exp Is System.IO.IOException Then
                DevExpress.XtraEditors.XtraMessageBox.Show(Message("A201"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                strLabelMessage = "Restore failed due to errors."
                Invoke(wl)
            Else
                strLabelMessage = "Restore failed due to errors."
                Invoke(wl)
            End If

            ' RestoreSafePoint undoes the partial restore only when CreateSafePoint ran at the
            ' start.
            If blnCreateSafePoint Then
                RestoreSafePoint()
            End If

            Invoke(hp)
            strButtonCaption = "&Close"
            Invoke(cbc)
            ' finish_stage True keeps the Finally block from reporting success after a failure.
            finish_stage = True

            ' Reopens the database connection, which the path without a safe point closed before
            ' restoring.
            OpenConnection()
        Finally
            ' Success path: drops the safe point, ejects the disc and sets blnRestore, which makes
            ' buttoncaption label cmdCancel "&Restart".
            If finish_stage = False Then
                If blnCreateSafePoint Then
                    DeleteSafePoint()
                End If

                strLabelMessage = "Restore completed successfully"
                Invoke(wl)
                Invoke(hp)

                MCDBurner.EjectMedium()

                blnRestore = True
                Invoke(cc)
            End If
        End Try
    End Sub
#End Region

#Region "Cancel button click event"
    ''' <summary>
    ''' "&amp;Restart" on cmdCancel together with the restore option (index 1) starts DVProf.exe
    ''' from the startup folder with argument "D" and exits the application. In any other state the
    ''' button just closes the form.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            If cmdCancel.Text = "&Restart" And rbtnBackupRestore.SelectedIndex = 1 Then
                Process.Start(IO.Path.Combine(Application.StartupPath, "DVProf.exe"), "D")
                Application.Exit()
            End If

            Me.Close()
        Catch exp As Exception
            If Show_Error Then
                MessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub
#End Region

#Region "Browse folder location"
    ''' <summary>
    ''' Shows a folder picker and accepts the folder as the backup location only if its drive is not
    ''' listed in rmDrives.
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Dim f As New FolderBrowserDialog, i As Short

        Try
            f.ShowNewFolderButton = True
            f.Description = "Select a location:"

            f.ShowDialog()

            ' Cancelling the dialog leaves SelectedPath empty, so the text box keeps its old
            ' value.
            If f.SelectedPath.Length = 0 Then
                Exit Sub
            End If

            For i = 0 To rmDrives.Count - 1
                ' The first two characters of the path, such as "D:", are compared with each
                ' rmDrives entry. A match shows A140 and A141 and leaves the location unchanged.
                If f.SelectedPath.Substring(0, 2) = rmDrives.Item(i) Then
                    DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A140") & vbNewLine & Message("A141"), strDPETitle)
                    Exit Sub
                End If
            Next

            txtBackupLocation.Text = f.SelectedPath
        Catch exp As Exception
            If Show_Error Then
                MessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub
#End Region

#Region "Check an option to erase the CDRW Disk."
    ''' <summary>
    ''' When the disc in the drive is not writable, Next is enabled only while erasing is checked,
    ''' so such a disc can be used only by erasing it. With a writable disc, Next is left as it is.
    ''' </summary>
    Private Sub cbxEraseDisk_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxEraseDisk.CheckStateChanged
        Try

            If cbxEraseDisk.Checked = True Then
                cmbEraseType.Enabled = True
                If MCDBurner.Writable = False Then
                    cmdNext.Enabled = True
                End If
            Else
                cmbEraseType.Enabled = False
                If MCDBurner.Writable = False Then
                    cmdNext.Enabled = False
                End If
            End If
        Catch exp As Exception
            If Show_Error Then
                MessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub
#End Region

#Region "Load the folders and information of media drive, when user selects a drive from combo box."
    ''' <summary>
    ''' The combo's selected index is used directly as the burner device index, so the combo must
    ''' list devices in the burner's order. If loading fails or throws, the folder list and the
    ''' three file labels are cleared so no details from another disc remain.
    ''' </summary>
    Private Sub cmbRestoreDevice_Closed(ByVal sender As Object, ByVal e As ClosedEventArgs) Handles cmbRestoreDevice.Closed
        Try
            If cmbRestoreDevice.SelectedIndex = -1 Then
                Exit Sub
            Else
                MCDBurner.SelectDevice(cmbRestoreDevice.SelectedIndex)
                If LoadRestoreMedia() = False Then
                    cmbBackupFolder.Properties.Items.Clear()
                    lblfiledescription.Text = ""
                    lblfilename.Text = ""
                    lbldatetime.Text = ""
                End If
            End If
        Catch Exp As Exception
            ' Errors are matched on their message text: "The device is not ready." shows A156 and
            ' "Incorrect function." shows A242. Any other message shows nothing before the fields
            ' are cleared.
            Select Case Exp.Message.Trim
                Case "The device is not ready."
                    XtraMessageBox.Show(Me, Message("A156"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Case "Incorrect function."
                    XtraMessageBox.Show(Me, Message("A242"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Select

            cmbBackupFolder.Properties.Items.Clear()
            lblfiledescription.Text = ""
            lblfilename.Text = ""
            lbldatetime.Text = ""
        Finally
        End Try
    End Sub
#End Region

#Region "Load the focused device in combo box on selection of media type between CD and DVD"
    ''' <summary>
    ''' Rebuilds the backup device list for the chosen media type and selects the first listed
    ''' device in the burner. blnMediaChanged is True while the lists are being rebuilt.
    ''' </summary>
    Private Sub rbtnMediaType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnDiskType.SelectedIndexChanged
        Try
            Dim indx As Short, firstDvdIndx As Short = -1
            blnMediaChanged = True
            cmbBackupDevice.Properties.Items.Clear()
            cmbSpeed.Properties.Items.Clear()
            ' Index 0 lists every device. Otherwise only names containing "DVD" (ignoring case)
            ' are listed, so combo item 0 can be a different device index. firstDvdIndx keeps the
            ' first matching device index for SelectDevice.
            If rbtnDiskType.SelectedIndex = 0 Then
                For indx = 0 To MCDBurner.DeviceCount - 1
                    ' Each entry shows the text after the first comma of the device name. A name
                    ' without a comma gives IndexOf -1, so it is shown whole.
                    cmbBackupDevice.Properties.Items.Add(MCDBurner.DeviceName(indx).Substring(MCDBurner.DeviceName(indx).IndexOf(",") + 1))
                Next
                If MCDBurner.DeviceCount > 0 Then
                    MCDBurner.SelectDevice(0)
                    cmbBackupDevice.SelectedIndex = 0
                End If
            Else
                For indx = 0 To MCDBurner.DeviceCount - 1
                    If InStr(MCDBurner.DeviceName(indx), "DVD", CompareMethod.Text) > 0 Then
                        cmbBackupDevice.Properties.Items.Add(MCDBurner.DeviceName(indx).Substring(MCDBurner.DeviceName(indx).IndexOf(",") + 1))
                        If firstDvdIndx = -1 Then
                            firstDvdIndx = indx
                        End If
                    End If
                Next
                If firstDvdIndx <> -1 Then
                    MCDBurner.SelectDevice(firstDvdIndx)
                    cmbBackupDevice.SelectedIndex = 0
                Else
                    MCDBurner.SelectDevice(firstDvdIndx)
                End If
            End If
            blnMediaChanged = False
        Catch exp As Exception
            If Show_Error Then
                MessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub
#End Region

#Region "Method to write strLabelMessage value in lblmessage"
    ''' <summary>
    ''' Parameterless to fit the WriteLabel delegate. Callers set strLabelMessage first and then run
    ''' it through Invoke.
    ''' </summary>
    Private Sub writelable()
        Try
            lblmessage.Text = strLabelMessage
        Catch exp As Exception
            If Show_Error Then
                MessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub
#End Region

#Region "Method to hide image"
    ''' <summary>
    ''' Like the other helpers here, it takes no arguments so it fits one of the parameterless
    ''' delegate types declared below.
    ''' </summary>
    Private Sub HidePicture()
        Try
            PicStatusImage.Visible = False

        Catch exp As Exception
            If Show_Error Then
                MessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub
#End Region

#Region "Method to change caption of the button cmdCancel"
    ''' <summary>
    ''' Picks the cmdCancel caption from blnRestore: "&amp;Restart" after a successful restore,
    ''' which cmdCancel_Click turns into a restart, otherwise "&amp;Close".
    ''' </summary>
    Private Sub buttoncaption()
        Try
            If blnRestore Then
                cmdCancel.Text = "&Restart"
            Else
                cmdCancel.Text = "&Close"

            End If
        Catch exp As Exception
            If Show_Error Then
                MessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub
#End Region

#Region "Initialize progressbar"
    ''' <summary>
    ''' Sets the bar's maximum to MCDBurner.ImageSize and starts it at zero. During writing, the
    ''' tick handler feeds it MCDBurner.BlocksWritten through editvalue.
    ''' </summary>
    Private Sub DelegateInitializeProgressbar()
        Try
            pbarProgress.Visible = True
            pbarProgress.Properties.Maximum = MCDBurner.ImageSize
            pbarProgress.EditValue = 0

        Catch exp As Exception
            If Show_Error Then
                MessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub
#End Region

#Region "Update the progressbar"
    ''' <summary>
    ''' Copies editvalue, which tmrProgress_Tick sets just before calling Invoke, into the bar on
    ''' the form's thread.
    ''' </summary>
    Private Sub DelegateUpdateProgressbar()
        Try
            pbarProgress.EditValue = editvalue
        Catch exp As Exception
            If Show_Error Then
                MessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub
#End Region

#Region "Method to check the next action after completion of burning and verification."
    ''' <summary>
    ''' Runs after each disc is written, and after verification when that option is on. While
    ''' SplitsBurnOnDisk is below splits, it ejects the disc and asks for the next one. Otherwise it
    ''' removes TmpDir, ejects the disc and stops the progress timer.
    ''' </summary>
    Private Sub AfterCheck()
        Try
            If SplitsBurnOnDisk < splits Then
                MCDBurner.EjectMedium()

                lblmessage.Text = "Backup requires next disk to continue"
                Do
                    ' OK loads the disc and starts the next burn. Cancel asks A153: Yes leaves the
                    ' loop and marks the backup aborted, and No shows A152 again.
                    If (DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A152"), strDPETitle, MessageBoxButtons.OKCancel, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.OK) Then
                        MCDBurner.LoadMedium()

                        Application.DoEvents()
                        ' The form is disabled while the drive loads, so no click re-enters its
                        ' handlers. Without a ready disc after a minute, A152 is asked again.
                        Me.Enabled = False
                        ' The deadline is one minute from now, and DoEvents keeps the form
                        ' painting while it waits. If the disc is still not ready after that
                        ' minute, Continue Do goes back to the A152 prompt.
                        Dim readyBy As Date = Now.AddMinutes(1)
                        Do
                            Application.DoEvents()
                        Loop Until MCDBurner.TestUnitReady Or Now > readyBy
                        Me.Enabled = True
                        If Not MCDBurner.TestUnitReady Then Continue Do

                        If cbxEraseDisk.Checked Then
                            ' A disc counts as blank when all its blocks are free or it has no
                            ' sessions, and then the backup starts at once. Otherwise EraseMedia
                            ' runs first, and MCDBurner_OnEraseDone1 starts MediaBackup when
                            ' erasing ends.
                            If (MCDBurner.TotalBlocksOnDisc() = MCDBurner.FreeBlocksOnDisc()) Or (MCDBurner.SessionsOnDisc() = 0) Then
                                thread = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf MediaBackup))
                                thread.Start()
                            Else
                                EraseMedia()
                            End If
                        Else
                            thread = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf MediaBackup))
                            thread.Start()
                        End If
                        Exit Sub
                    Else
                        If DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A153"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            Exit Do
                        End If
                    End If

                Loop
                ' An infinite due time passed to Change stops further tmrProgress ticks.
                tmrProgress.Change(Timeout.Infinite, 500)

                lblmessage.Text = "Backup aborted by user."

                cmdCancel.Text = "&Close"

                PicStatusImage.Visible = False
            Else
                'Delete tmp folder, if exists...
                If Directory.Exists(TmpDir) Then
                    DeleteFolder(TmpDir)
                End If

                cmdCancel.Text = "&Close"

                PicStatusImage.Visible = False

                MCDBurner.EjectMedium()
                lblmessage.Text = "Burning completed successfully."

                tmrProgress.Change(Timeout.Infinite, 500)
            End If

        Catch exp As Exception
            If Show_Error Then
                MessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub
#End Region

#Region "Timer tick event to show the percentage complete at the progressbar."
    ''' <summary>
    ''' Runs as a timer callback off the form's thread. The bar is therefore changed only through
    ''' Invoke, with the value handed over in editvalue.
    ''' </summary>
    Private Sub tmrProgress_Tick(ByVal state As Object)
        Try
            If MCDBurner.State = CS_WRITING Then
                editvalue = MCDBurner.BlocksWritten
                If Math.Round(editvalue / pbarProgress.Properties.Maximum) < 100 Then
                    Invoke(up)
                End If
            ElseIf MCDBurner.State = CS_VERIFYING Then
                ' During verification, editvalue takes MCDBurner.VerifyProgress and is shown
                ' without the check used while writing.
                editvalue = MCDBurner.VerifyProgress()
                Invoke(up)
            End If
        Catch exp As Exception
            If Show_Error Then
                MessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub
#End Region

#Region "Event is called after preparing backup."
    ''' <summary>
    ''' After an erase, the next split size is the disc's free blocks times 2048 bytes, minus
    ''' 5242880 bytes. For example, 100000 free blocks give 204800000 − 5242880 = 199557120 bytes.
    ''' MediaBackup then starts on a new thread, and Cancel becomes usable again.
    ''' </summary>
    Private Sub MCDBurner_OnEraseDone1(ByVal sender As System.Object, ByVal e As AxMCDBXLib._IMCDBControlEvents_OnEraseDoneEvent) Handles MCDBurner.OnEraseDone
        Try
            splitSize = (MCDBurner.FreeBlocksOnDisc * 2048L) - 5242880L
            thread = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf MediaBackup))
            thread.Start()

            cmdCancel.Enabled = True
        Catch exp As Exception
            If TypeOf exp Is Threading.ThreadAbortException Or exp.Message = "Exception of type FirebirdSql.Data.Common.IscException was thrown." Then
                DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A150"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                lblmessage.Text = "Backup aborted by user."

                cmdCancel.Text = "&Cancel"

                PicStatusImage.Visible = False
            Else
                PicStatusImage.Visible = False
            End If
        End Try
    End Sub
#End Region

#Region "Event is called when verification is completed."
    ''' <summary>
    ''' A failed verification ejects the disc and stops the timer, ending the backup with no
    ''' next-disc prompt. Success fills the bar and hands over to AfterCheck.
    ''' </summary>
    Private Sub MCDBurner_OnVerifyDone(ByVal sender As System.Object, ByVal e As AxMCDBXLib._IMCDBControlEvents_OnVerifyDoneEvent) Handles MCDBurner.OnVerifyDone
        Try
            If e.failed Then
                PicStatusImage.Visible = False
                lblVerifyMessage.Text = "Verification Failed."
                MCDBurner.EjectMedium()
                cmdCancel.Text = "&Close"
                tmrProgress.Change(Timeout.Infinite, 500)
            Else
                pbarProgress.EditValue = pbarProgress.Properties.Maximum
                lblVerifyMessage.Text = "Verification completed successfully."

                AfterCheck()
            End If

        Catch exp As Exception
            If Show_Error Then
                MessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub
#End Region

#Region "Event is called after burning is completed."
    ''' <summary>
    ''' Write failures are told apart by the burner's error text, and "Aborted by user." is reported
    ''' as a user abort. On success with verify checked, VerifyDisc starts and AfterCheck follows
    ''' from MCDBurner_OnVerifyDone if verification passes. Without verify, AfterCheck runs here.
    ''' </summary>
    Private Sub MCDBurner_OnWriteDone1(ByVal sender As System.Object, ByVal e As AxMCDBXLib._IMCDBControlEvents_OnWriteDoneEvent) Handles MCDBurner.OnWriteDone
        Try
            If e.failed Then
                If MCDBurner.ErrorString() = "Aborted by user." Then
                    lblmessage.Text = "Backup aborted by user."
                Else
                    lblmessage.Text = "Burning Failed."
                End If

                MCDBurner.EjectMedium()
                cmdCancel.Text = "&Close"
                PicStatusImage.Visible = False
                tmrProgress.Change(Timeout.Infinite, 500)
            Else
                pbarProgress.EditValue = pbarProgress.Properties.Maximum
                lblmessage.Text = "Burning completed successfully."

                If cbxVerifyDisk.Checked Then
                    MCDBurner.VerifyDisc(True, False)
                    lblVerifyMessage.Text = "Verifying data..."
                Else
                    AfterCheck()
                End If
            End If
        Catch exp As Exception
            If TypeOf exp Is System.Threading.ThreadAbortException Then
                DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A150"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                lblmessage.Text = "Backup aborted by user."
                cmdCancel.Text = "&Cancel"
                PicStatusImage.Visible = False
            Else
                PicStatusImage.Visible = False
            End If

        Finally
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Sets cmdCancel's caption from strButtonCaption, which MediaRestore fills before calling
    ''' Invoke.
    ''' </summary>
    Private Sub DelegateChangeButtonCaption()
        Try
            cmdCancel.Text = strButtonCaption
        Catch exp As Exception
            If Show_Error Then
                MessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Deletes a folder tree depth first: subfolders, then files, then the folder itself, because
    ''' Directory.Delete without the recursive flag removes only an empty folder. Attributes are
    ''' reset to Normal first so read-only files and folders can be deleted. Errors are caught and
    ''' shown only when Show_Error is set.
    ''' </summary>
    Public Sub DeleteFolder(ByVal dirName As String)
        Try
            Dim dir As New DirectoryInfo(dirName)
            Dim sdir As DirectoryInfo() = dir.GetDirectories()
            Dim i As Short
            For i = 0 To sdir.Length - 1
                DeleteFolder(sdir(i).FullName)
            Next

            Dim sfile As FileInfo() = dir.GetFiles()
            For i = 0 To sfile.Length - 1
                sfile(i).Attributes = FileAttributes.Normal
                File.Delete(sfile(i).FullName)
            Next

            dir.Attributes = FileAttributes.Normal
            Directory.Delete(dirName)
        Catch exp As Exception
            If Show_Error Then
                MessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Disables cmdCancel, and is parameterless to fit the MakeButtonDisable delegate.
    ''' </summary>
    Private Sub DelegateMakeButtonDisable()
        Try
            cmdCancel.Enabled = False
        Catch exp As Exception
            If Show_Error Then
                MessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Parameterless delegate types for the UI helpers above. The helpers get their data from
    ''' shared fields rather than arguments, so they can be passed to Invoke.
    ''' </summary>
    Private Delegate Sub WriteLabel()
    Private Delegate Sub Picture()
    Private Delegate Sub ChangeCaption()
    Private Delegate Sub InitializeProgressbar()
    Private Delegate Sub updateProgressbar()
    Private Delegate Sub ChageButtonCaption()
    Private Delegate Sub MakeButtonDisable()
End Class
