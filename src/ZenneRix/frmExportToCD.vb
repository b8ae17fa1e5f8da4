' Windows form that copies the document store into a temporary archive folder, splits it into
' DiskN subfolders that each fit the inserted disc, and writes them to CD or DVD through the
' MCDBurner control, one disc per DiskN folder. The Burn button checks temporary-drive space and
' disc capacity, then starts BurnMedia on a worker thread; BurnMedia prepares the data once
' through MakeData and ExportDocs, then hands the image to the burner. Completion arrives in the
' OnWriteDone and OnVerifyDone handlers, which call AfterCheck to ask for the next disc and run
' BurnMedia again until splitsBurnedOnDisk reaches splits. Worker and timer threads touch controls
' only through Me.Invoke on the small delegate fields, passing values through strLabelMessage,
' strButtonCaption and editvalue.
Imports System.IO

Public Class frmExportToCD

    Dim dtTable As DataTable
    Dim SelectedSize As Long
    Dim thread As Threading.Thread
    Dim FreeSizeAvailable As Boolean
    Dim tmpPath As String
    Dim splitName As String = "Disk"
    ''' <summary>
    ''' Number of DiskN folders created so far; it starts at 1 because the export always begins in
    ''' Disk1, and ExportDocs raises it on each split. AfterCheck compares it with
    ''' splitsBurnedOnDisk to decide whether another disc is needed.
    ''' </summary>
    Dim splits As Byte = 1
    ''' <summary>
    ''' Count of DiskN folders already written; BurnMedia burns folder Disk(splitsBurnedOnDisk + 1)
    ''' and then increments it, so the second run burns Disk2.
    ''' </summary>
    Dim splitsBurnedOnDisk As Byte
    ''' <summary>
    ''' Running byte total of the current DiskN folder during ExportDocs; reset to 0 when a new
    ''' folder starts and compared against splitSize.
    ''' </summary>
    Dim filesize As Long
    ''' <summary>
    ''' Byte budget for one DiskN folder: free bytes on the inserted disc minus a 5 MiB reserve, set
    ''' in cmdBurn_Click before the export starts.
    ''' </summary>
    Dim splitSize As Long
    Dim blnSplit As Boolean
    Dim dtFolder As DataTable
    Dim dtContainer As DataTable
    ''' <summary>
    ''' Root of the document store, built from the docslocation setting; ExportDocs treats this path
    ''' as its root call and GetFolderSize measures it for the space checks.
    ''' </summary>
    Dim DocFolderPath As String
    ''' <summary>
    ''' True while rbtnArchiveType rebuilds the device list, so cmbDevices_SelectedIndexChanged does
    ''' not select a device by combo position, which differs from the device index when only DVD
    ''' drives are listed.
    ''' </summary>
    Dim blnMediaChanged As Boolean
    ''' <summary>
    ''' Working root chosen by chkDriveSpace: the system temp path, or a bare drive letter such as
    ''' D: on another local disk with enough room.
    ''' </summary>
    Dim TmpDir As String

    ''' <summary>
    ''' Passed in through the constructor; MakeData hands it to ExportDocs both to write the
    ''' SafeInfo category export and to include the FD00000001 folder and its files.
    ''' </summary>
    Dim blnSafeInfo As Boolean
    ''' <summary>
    ''' Set by ExportDocs when one file alone exceeds splitSize; MakeData then returns False and
    ''' FormClosing takes its cleanup branch without asking.
    ''' </summary>
    Dim blnCancel As Boolean

    ''' <summary>
    ''' Values compared with MCDBurner.State for idle, writing and verifying; tmrProgress_Tick and
    ''' FormClosing branch on them.
    ''' </summary>
    Const CS_IDLE As Integer = 0
    Const CS_WRITING As Integer = 1
    Const CS_VERIFYING As Integer = 9
    ''' <summary>
    ''' Text handed from the worker thread to DelegateLabel; it must be set before each
    ''' Me.Invoke(wl), since the delegate takes no argument.
    ''' </summary>
    Dim strLabelMessage As String

    ''' <summary>
    ''' Thread-pool timer created by MakeData that polls burner progress every 500 ms; the finish,
    ''' failure and abort paths stop it with Change(Infinite, ...).
    ''' </summary>
    Dim tmrProgress As System.Threading.Timer

    Public Sub New(ByVal SafeInfo As Boolean)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        blnSafeInfo = SafeInfo
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Decides whether the form may close. A size-cancel from ExportDocs closes without asking;
    ''' otherwise an active run asks A75 first, a running worker thread is only flagged to stop, and
    ''' a burner still writing or verifying is aborted and the close is refused so the result stays
    ''' visible. Both the size-cancel path and the finished-thread path delete the temporary Archive
    ''' folder.
    ''' </summary>
    Private Sub frmExportToCD_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            If blnCancel Then
                picCDBurning.Visible = False
                lblMessage.Text = "Archive aborted due to larger file size."
                If System.IO.Directory.Exists(TmpDir & "\Melranex\Archive") Then
                    DeleteFolder(TmpDir & "\Melranex\Archive")
                End If
            Else
                ' The question is asked only while the button still reads &Cancel; once a run has
                ' ended it reads &Close and the form shuts without asking.
                If thread IsNot Nothing And cmdCancel.Text = "&Cancel" Then
                    If DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A75"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                        e.Cancel = True
                        Exit Sub
                    End If
                End If
                If thread IsNot Nothing Then
                    ' While BurnMedia is still preparing files, closing cannot stop it directly:
                    ' the global flag, together with blnArchive, makes ExportDocs throw "Archive
                    ' Cancelled" at its next check, and the close is refused so BurnMedia can
                    ' report the abort.
                    If thread.ThreadState = Threading.ThreadState.Running Then
                        blnArchiveCancelled = True
                        e.Cancel = True
                    Else
                        'MCBurner.AbortOperation aborts a CD-R write process.  Since at this stage our burning has already completed
                        'if this command is issued, it simply throws an execption.
                        If MCDBurner.State <> CS_IDLE Then  'Check if some write or verify process is ongoing
                            lblMessage.Text = "Aborting archive..."
                            cmdCancel.Enabled = False
                            MCDBurner.AbortOperation()
                            Application.DoEvents()
                            ' Keeps pumping messages so the control can process the abort and
                            ' reach the idle state before the form continues.
                            Do
                                Application.DoEvents()
                            Loop Until MCDBurner.State = CS_IDLE
                            lblMessage.Text = "Archive aborted by user."
                            cmdCancel.Enabled = True
                            ' The close is refused once so the abort message stays visible; a
                            ' second close finds the burner idle and proceeds.
                            e.Cancel = True
                        End If
                        picCDBurning.Visible = False
                        If System.IO.Directory.Exists(TmpDir & "\Melranex\Archive") Then
                            DeleteFolder(TmpDir & "\Melranex\Archive")
                        End If
                        ' Cleared so a later run is not cancelled by a leftover flag.
                        blnArchiveCancelled = False
                    End If
                End If
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Fills the device list, restores the saved device and verify choice from the XML settings,
    ''' runs a first MediaCheck and starts tmrMediaCheck, which keeps polling the drive until Burn
    ''' is pressed.
    ''' </summary>
    Private Sub frmExportToCD_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadApplicationIcon(Me)
            Dim cmd As New FirebirdSql.Data.Firebird.FbCommand
            Me.Text = strDPETitle.Trim & " - Archive"
            cmdBurn.Enabled = False
            picCDBurning.Visible = False
            ' Authorization name and key are assigned before any device query below.
            MCDBurner.AuthorizationName = "Contoso Corporation"
            MCDBurner.AuthorizationKey = "YOUR_AUTHORIZATION_KEY"

            Dim cntr As Short
            For cntr = 0 To MCDBurner.DeviceCount - 1
                ' The combo shows each device name after its first comma; a name with no comma
                ' gives IndexOf -1, so the whole name is shown. Combo positions equal device
                ' indexes here because every device is added.
                cmbDevices.Properties.Items.Add(MCDBurner.DeviceName((cntr)).Substring(MCDBurner.DeviceName((cntr)).IndexOf(",") + 1))
            Next cntr
            If MCDBurner.DeviceCount > 0 Then
                ' A saved BurningDevice of -1 means no choice was stored, so the first device is
                ' used.
                If getXml("BurningDevice") = -1 Then
                    MCDBurner.SelectDevice(0)
                    cmbDevices.SelectedIndex = 0
                Else
                    MCDBurner.SelectDevice(getXml("BurningDevice"))
                    cmbDevices.SelectedIndex = getXml("BurningDevice")
                    ' If the saved index did not select a combo entry, the first device is used
                    ' and the setting is reset to -1.
                    If cmbDevices.SelectedIndex = -1 Then
                        MCDBurner.SelectDevice(0)
                        editXml("BurningDevice", "-1")
                    End If
                End If

            End If

            ' The setting is compared case-insensitively, so True, true and TRUE all check the
            ' box.
            If getXml("VerifyDisk").ToLower = "true" Then
                cbxVerifyDisk.Checked = True
            Else
                cbxVerifyDisk.Checked = False
            End If

            MediaCheck()

            DocFolderPath = getXml("docslocation") & "\Docs"
            tmrMediaCheck.Start()


        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Checks, in order, that a device is listed, that it is a burner, that a disc is ready, that
    ''' the disc is writable and that the disc kind matches the archive type. Only a fully passing
    ''' check enables Burn, shows Ready to write in green and fills the speed list; failures show
    ''' the reason in red and return False, and tmrMediaCheck_Tick disables Burn on a False result.
    ''' An exception returns the default False.
    ''' </summary>
    Private Function MediaCheck() As Boolean
        Try
            If cmbDevices.Properties.Items.Count = 0 Then
                lblMedia.Text = "Device not available"
                lblMedia.ForeColor = Color.Red
                Exit Function
            End If
            If cmbDevices.Properties.Items.Count > 0 Then
                If MCDBurner.DeviceIsBurner = True Then
                    If MCDBurner.TestUnitReady = True Then
                        If MCDBurner.Writable = False Then
                            cmbSpeed.Properties.Items.Clear()
                            cmbSpeed.Text = ""
                            cmdBurn.Enabled = False
                            lblMedia.Text = "Media not writable"
                            lblMedia.ForeColor = Color.Red
                            Return False
                        End If
                        ' Archive type index 0 accepts only DiscIs values up to 4, which this form
                        ' treats as CD media; the other option accepts only values above 4.
                        If rbtnArchiveType.SelectedIndex = 0 Then
                            If MCDBurner.DiscIs <= 4 Then
                            Else
                                lblMedia.Text = "Media is not CD"
                                lblMedia.ForeColor = Color.Red
                                Return False
                            End If
                        Else
                            If MCDBurner.DiscIs <= 4 Then
                                lblMedia.Text = "Media is not DVD"
                                lblMedia.ForeColor = Color.Red
                                Return False
                            End If
                        End If
                        cmdBurn.Enabled = True
                        lblMedia.Text = "Ready to write"
                        lblMedia.ForeColor = Color.Green
                        ' SetCDSpeed returns at once if the speed list is already filled, so
                        ' repeated timer calls do not rebuild it; clearing cmbSpeed elsewhere
                        ' forces a rebuild.
                        SetCDSpeed()
                        Return True
                    Else
                        cmbSpeed.Properties.Items.Clear()
                        cmbSpeed.Text = ""
                        cmdBurn.Enabled = False
                        lblMedia.Text = "Media not inserted"
                        lblMedia.ForeColor = Color.Red
                        Return False
                    End If
                Else
                    cmbSpeed.Properties.Items.Clear()
                    cmbSpeed.Text = ""
                    cmdBurn.Enabled = False
                    lblMedia.Text = "Device is not a burner"
                    lblMedia.ForeColor = Color.Red
                    Return False
                End If
            Else
                cmbSpeed.Properties.Items.Clear()
                cmbSpeed.Text = ""
                cmdBurn.Enabled = False
                lblMedia.Text = "Device not available"
                lblMedia.ForeColor = Color.Red
                Return False
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Builds the speed list by stepping the drive through each multiple of 176.46 up to its
    ''' maximum write speed, reading back the speed it actually accepts and listing each distinct
    ''' result as Nx (N*150 KB/s), with DVD values divided by 8 first. It then selects the entry
    ''' nearest the saved CDWriteSpeed or DVDWriteSpeed setting.
    ''' </summary>
    Private Sub SetCDSpeed()
        Try
            If cmbDevices.Properties.Items.Count < 1 Then
                Exit Sub
            End If
            Dim fromVal As Short
            Dim toVal As Short
            Dim combineWith As Short
            Dim MaxSpeedSteps As Double
            Dim ValSet As Boolean
            Dim x As Short
            Dim CurrentSpeed As Short
            Dim StrCurrentSpeed As String
            Dim StrPrevSpeed As String
            Dim SavedSpeed As Short

            Dim i As Short
            If cmbSpeed.Properties.Items.Count > 0 Then
                Exit Sub
            End If
            i = MCDBurner.DiscIs
            If i > 4 Then
                combineWith = 8  'Return in multiples of 8x
            Else
                combineWith = 1  'Return in multiples of 1x
            End If

            cmbSpeed.Properties.Items.Clear()
            ' For example a MaxWriteSpeed of 7058 gives 7058 / 176.46 ≈ 40.0, so 40 steps are
            ' tried.
            MaxSpeedSteps = Math.Round(MCDBurner.MaxWriteSpeed() / 176.46)
            For i = 1 To MaxSpeedSteps
                MCDBurner.SetDeviceSpeed(Math.Round(i * 176.46), Math.Round(i * 176.46))
                CurrentSpeed = MCDBurner.WriteSpeed
                StrCurrentSpeed = Math.Round(Math.Round(CurrentSpeed / 176.46) / combineWith) & "x (" & Math.Round(Math.Round(CurrentSpeed / 176.46) / combineWith) * 150 & " KB/s)"
                ' Several requested steps can read back the same speed; comparing with the
                ' previous string lists each value once.
                If StrPrevSpeed <> StrCurrentSpeed Then
                    cmbSpeed.Properties.Items.Add(StrCurrentSpeed)
                    StrPrevSpeed = StrCurrentSpeed
                End If
            Next
            ' Without a saved value for the current disc kind, the first listed entry is chosen.
            If (MCDBurner.DiscIs < 5 And getXml("CDWriteSpeed") = "") Or (MCDBurner.DiscIs > 4 And getXml("DVDWriteSpeed") = "") Then
                cmbSpeed.SelectedIndex = 0
                Exit Sub
            End If
            If MCDBurner.DiscIs < 5 Then
                SavedSpeed = Val(getXml("CDWriteSpeed"))
            Else
                SavedSpeed = Val(getXml("DVDWriteSpeed"))
            End If
            ValSet = True
            ' Val reads the leading number of an entry, for example 8 from "8x (1200 KB/s)". A
            ' saved speed below the first entry selects the first; otherwise the neighbouring pair
            ' around it is found and the closer one taken, with ties going to the lower: saved 10
            ' between 8x and 16x gives 16 - 10 = 6 >= 10 - 8 = 2, so 8x is chosen.
            If Val(cmbSpeed.Properties.Items(0)) <= SavedSpeed Then
                For x = 0 To cmbSpeed.Properties.Items.Count - 1
                    If x <> 0 Then
                        fromVal = Val(cmbSpeed.Properties.Items(x - 1))
                        toVal = Val(cmbSpeed.Properties.Items(x))
                        If toVal >= SavedSpeed And fromVal <= SavedSpeed Then
                            If (toVal - SavedSpeed) >= (SavedSpeed - fromVal) Then
                                cmbSpeed.SelectedIndex = x - 1
                            Else
                                cmbSpeed.SelectedIndex = x
                            End If
                            Exit Sub
                        End If
                    End If
                Next
            Else
                cmbSpeed.SelectedIndex = 0
                Exit Sub
            End If
            ' Reached only when the saved speed is above every listed entry, so the last one is
            ' chosen.
            cmbSpeed.SelectedIndex = cmbSpeed.Properties.Items.Count - 1
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Checks there is room to stage the export, decides whether the documents must be spread over
    ''' several discs, applies the chosen speed and starts BurnMedia on a worker thread.
    ''' </summary>
    Private Sub cmdBurn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBurn.Click
        Try
            If chkDriveSpace() = False Then
                DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A214"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' Capacity is free blocks times 2048 bytes, less a 5 MiB reserve; for example 300000
            ' free blocks give 614400000 - 5242880 = 609157120 bytes.
            If GetFolderSize(DocFolderPath) > ((MCDBurner.FreeBlocksOnDisc * 2048L) - (5 * 1024 * 1024)) Then
                ' Splitting is allowed only on an empty disc: if the disc already has sessions and
                ' used blocks, an export too large for it is refused with A220.
                If MCDBurner.TotalBlocksOnDisc <> MCDBurner.FreeBlocksOnDisc And MCDBurner.SessionsOnDisc <> 0 Then
                    DevExpress.XtraEditors.XtraMessageBox.Show(Message("A220"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
                    splitSize = (MCDBurner.FreeBlocksOnDisc * 2048L) - (5 * 1024 * 1024)
                    blnSplit = True
                End If
            End If
            ' Turns the selected entry back into a device speed: 16x on CD gives Round(16 * 1 *
            ' 176.46) = 2823; on DVD the multiplier is 8.
            Dim burnSpeed As Double = Math.Round(Val(cmbSpeed.Text) * IIf(MCDBurner.DiscIs > 4, 8, 1) * 176.46)
            MCDBurner.SetDeviceSpeed(burnSpeed, burnSpeed)
            ' The verify checkbox also decides whether the disc is finalized.
            MCDBurner.FinalizeDisc = cbxVerifyDisk.Checked
            ' splitSize is set on every burn, not only when blnSplit is set, because ExportDocs
            ' always compares against it.
            splitSize = (MCDBurner.FreeBlocksOnDisc * 2048L) - (5 * 1024 * 1024)
            ' Media polling stops so MediaCheck does not query or reconfigure the drive while the
            ' burn runs.
            tmrMediaCheck.Stop()
            cmdBurn.Enabled = False
            pnlArchiveProcess.BringToFront()
            ' The hourglass is shown while files are prepared; DisplayImage swaps in the burning
            ' image once Burn starts.
            picCDBurning.Image = System.Drawing.Image.FromStream(Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(Me.[GetType], "hourglass.gif"))
            picCDBurning.Visible = True
            thread = New Threading.Thread(AddressOf BurnMedia)
            thread.Start()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the device list for the chosen archive type. The CD option lists every device, so
    ''' combo index equals device index; the DVD option lists only names containing DVD in any case
    ''' and selects the first such device by its real index, so combo and device indexes differ from
    ''' then on.
    ''' </summary>
    Private Sub rbtnArchiveType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnArchiveType.SelectedIndexChanged
        Try
            blnMediaChanged = True
            Dim i As Short
            Dim DvdDevice As Short
            Dim j As Short
            cmbDevices.Properties.Items.Clear()
            cmbSpeed.Properties.Items.Clear()
            If rbtnArchiveType.SelectedIndex = 0 Then
                For i = 0 To MCDBurner.DeviceCount - 1
                    cmbDevices.Properties.Items.Add(MCDBurner.DeviceName((i)).Substring(MCDBurner.DeviceName((i)).IndexOf(",") + 1))
                Next i
                If MCDBurner.DeviceCount > 0 Then
                    MCDBurner.SelectDevice(0)
                    cmbDevices.SelectedIndex = 0
                End If
            Else
                DvdDevice = -1
                For j = 0 To MCDBurner.DeviceCount - 1
                    If InStr(MCDBurner.DeviceName((j)), "DVD", CompareMethod.Text) > 0 Then
                        cmbDevices.Properties.Items.Add(MCDBurner.DeviceName((j)).Substring(MCDBurner.DeviceName((j)).IndexOf(",") + 1))
                        If DvdDevice = -1 Then
                            DvdDevice = j
                        End If
                    End If
                Next j
                If DvdDevice <> -1 Then
                    MCDBurner.SelectDevice(DvdDevice)
                    cmbDevices.SelectedIndex = 0
                Else
                    ' With no DVD device found, DvdDevice is still -1 here and the combo stays
                    ' empty.
                    MCDBurner.SelectDevice(DvdDevice)
                End If
            End If
            blnMediaChanged = False
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Dim lngTotalSize As Long
    Dim strSizeRootPath As String
    ''' <summary>
    ''' Recursive total of all file lengths under FolderPath. The running total lngTotalSize and the
    ''' root marker strSizeRootPath are form fields, so only one top-level call may run at a time.
    ''' Only the outermost call returns the sum; the nested calls return 0.
    ''' </summary>
    Private Function GetFolderSize(ByVal FolderPath) As Long
        Try
            Dim CurrentFolder As DirectoryInfo
            Dim directories() As DirectoryInfo
            Dim Files() As FileInfo
            ' An empty strSizeRootPath marks the start of a top-level call, which resets the total
            ' and records its own path so the same call recognises itself at the end.
            If strSizeRootPath = "" Then
                lngTotalSize = 0
                strSizeRootPath = FolderPath
            End If
            CurrentFolder = New DirectoryInfo(FolderPath)
            directories = CurrentFolder.GetDirectories
            Files = CurrentFolder.GetFiles
            Dim j As Short
            For j = 0 To Files.Length - 1
                lngTotalSize = lngTotalSize + Files(j).Length
            Next
            For j = 0 To directories.Length - 1
                ' The nested result is ignored; each nested call adds straight into lngTotalSize.
                GetFolderSize(directories(j).FullName)
            Next
            If FolderPath = strSizeRootPath Then
                strSizeRootPath = ""
                Return lngTotalSize
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Runs on a worker thread, once per disc. The first run prepares all DiskN folders through
    ''' MakeData; later runs skip that because blnDataPrepared is set. It then burns the next DiskN
    ''' folder if it fits the inserted disc, reports to the form only through Me.Invoke, and leaves
    ''' the outcome to MCDBurner_OnWriteDone1.
    ''' </summary>
    Private Sub BurnMedia()
        Try
            If MakeData() = False Then
                Exit Sub
            End If
            ' Clears any layout left from a previous disc before sessions are imported and folders
            ' inserted.
            MCDBurner.ClearAll()

            ' On a disc that already holds sessions, the existing content is imported so the new
            ' session keeps it; a return of 0 shows A149 but burning continues.
            If MCDBurner.SessionsOnDisc > 0 And MCDBurner.Writable = True Then
                strLabelMessage = "Importing previous sessions..."
                Me.Invoke(wl)
                If MCDBurner.ImportSession(0, "\") = 0 Then
                    DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A149"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

            ' When the writing program is creating a new disc, they are advised to always set input parameters JolietFS as true. 
            MCDBurner.JolietFS = True

            MCDBurner.BurnProof = True

            ' Fit is rechecked against the disc now in the drive, which matters for second and
            ' later discs.
            Dim freesize As Long = MCDBurner.FreeBlocksOnDisc * 2048L
            Dim foldersize As Long = GetFolderSize(TmpDir & "\Melranex\Archive\Disk" & splitsBurnedOnDisk + 1)
            If freesize >= foldersize Then
                Dim diskFolder As New DirectoryInfo(TmpDir & "\Melranex\Archive\Disk" & splitsBurnedOnDisk + 1)
                Dim directories() As DirectoryInfo = diskFolder.GetDirectories()

                Dim n As Short
                ' Each top-level subfolder of the DiskN folder becomes a folder at the disc root,
                ' with its content inserted beneath it.
                For n = 0 To directories.Length - 1
                    MCDBurner.CreateDir("\", directories(n).Name)
                    MCDBurner.InsertDir("\" & directories(n).Name, directories(n).FullName, "*.*", True, False)
                Next
                ' Counted before Burn so AfterCheck, reached from the write-done handler, already
                ' sees this folder as burned.
                splitsBurnedOnDisk += 1
                MCDBurner.Prepare()
                ' Called after Prepare, so the progress bar's maximum is taken from the prepared
                ' image size.
                Me.Invoke(ip)
                If MCDBurner.Burn() Then
                    Dim ti As Display = AddressOf DisplayImage
                    Me.Invoke(ti)
                    strLabelMessage = "Burning..."
                    Me.Invoke(wl)
                Else
                    strLabelMessage = "Burning Failed." & MCDBurner.ErrorString
                    Me.Invoke(wl)
                End If
            Else
                ' The inserted disc is too small for this DiskN folder. The disc is ejected and a
                ' new one requested; OK reloads it and runs BurnMedia again on this thread. Cancel
                ' repeats the request until the A153 question is answered Yes, which is also asked
                ' when the new disc is not ready within a minute.
                Do
                    strLabelMessage = ""
                    MCDBurner.EjectMedium()
                    If DevExpress.XtraEditors.XtraMessageBox.Show(Message("A164"), strDPETitle, MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = DialogResult.OK Then
                        MCDBurner.LoadMedium()
                        Application.DoEvents()
                        Dim readyBy As Date = Now.AddMinutes(1)
                        Do
                        Loop Until MCDBurner.TestUnitReady = True Or Now > readyBy
                        If MCDBurner.TestUnitReady = False Then Continue Do
                        Call BurnMedia()
                        Exit Sub
                    End If
                Loop Until DevExpress.XtraEditors.XtraMessageBox.Show(Message("A153"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes
                ' A due time of Timeout.Infinite stops the System.Threading.Timer.
                tmrProgress.Change(Threading.Timeout.Infinite, 500)
                strLabelMessage = "Archive aborted by user."
                Me.Invoke(wl)
                strButtonCaption = "&Close"
                Me.Invoke(cbc)
                Me.Invoke(hp)
                Exit Sub
            End If
        Catch ex As Exception
            ' Cancellation arrives either as a thread abort or as the "Archive Cancelled"
            ' exception that ExportDocs throws and MakeData rethrows; both set the caption to
            ' &Close and hide the image.
            If TypeOf ex Is Threading.ThreadAbortException Or ex.Message = "Archive Cancelled" Then
                strLabelMessage = "Archive aborted by user."
                Me.Invoke(wl)
                strButtonCaption = "&Close"
                Me.Invoke(cbc)
                Me.Invoke(hp)
            End If
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Polls the drive while the form waits for Burn, so inserting or swapping a disc updates the
    ''' status and the Burn button without user action.
    ''' </summary>
    Private Sub tmrMediaCheck_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrMediaCheck.Tick
        Try
            If MediaCheck() = True Then
                cmdBurn.Enabled = True
            Else
                cmdBurn.Enabled = False
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' All closing logic, including the confirmation and abort handling, lives in FormClosing.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Argument-free delegates used with Me.Invoke; data travels through form fields such as
    ''' strLabelMessage instead of parameters.
    ''' </summary>
    Private Delegate Sub WriteLabel()
    Private wl As WriteLabel = AddressOf DelegateLabel
    ''' <summary>
    ''' Set by MakeData after a complete export; later BurnMedia runs for further discs skip
    ''' preparation because of it.
    ''' </summary>
    Dim blnDataPrepared As Boolean
    Dim ip As InitializeProgressbar = AddressOf DelegateInitializeProgressbar
    ''' <summary>
    ''' Prepares the DiskN folders once. It runs the optimizer on the document store, loads folder
    ''' and file name tables keyed by id so ExportDocs can map stored names back to user names, then
    ''' exports everything under ArchivePath. Returns False when ExportDocs cancelled for an
    ''' oversize file; any other exception is shown and rethrown to BurnMedia.
    ''' </summary>
    Private Function MakeData() As Boolean
        Dim dc(1) As DataColumn
        Dim tdc(1) As DataColumn
        Try
            If blnDataPrepared = True Then
                MakeData = True
                Exit Function
            End If
            strLabelMessage = "Preparing files for archiving..."
            Me.Invoke(wl)
            Dim ArchivePath As String = TmpDir & "Melranex\Archive"
            Dim optimized As New clsOptimize(DocFolderPath)
            optimized.Optimize(True)

            Dim dAdp As New FirebirdSql.Data.Firebird.FbDataAdapter
            Dim cmd As New FirebirdSql.Data.Firebird.FbCommand

            'Get the details of the selected folder
            dtFolder = New DataTable
            dtContainer = New DataTable
            ' Both queries run on the shared fbcon connection through one adapter; changing
            ' CommandText on the same command reuses it for the second fill.
            cmd.CommandText = "select folderid,foldername from folderstructure"
            cmd.Connection = fbcon
            dAdp.SelectCommand = cmd
            dAdp.Fill(dtFolder)
            ' Primary keys are needed for Rows.Find in ExportDocs, which looks folders up by
            ' directory name and files by the part of their name before the first dot.
            dc(0) = dtFolder.Columns.Item("folderid")
            dtFolder.PrimaryKey = dc
            cmd.CommandText = "select fileid,filename,filepath from container"
            dAdp.Fill(dtContainer)
            tdc(0) = dtContainer.Columns.Item("fileid")
            dtContainer.PrimaryKey = tdc
            ExportDocs(DocFolderPath, blnSafeInfo, blnSafeInfo, ArchivePath)
            Me.Invoke(hp)
            If blnCancel Then
                MakeData = False
                Exit Function
            End If
            blnDataPrepared = True
            ' The progress timer starts with a due time of 0 and a 500 ms period and runs until a
            ' finish or abort path stops it.
            tmrProgress = New System.Threading.Timer(AddressOf tmrProgress_Tick, Nothing, 0, 500)
            MakeData = True
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Recursively copies the document store into DiskN folders, renaming stored folders and files
    ''' to their user names from dtFolder and dtContainer. DocsToExport is a Static local, so all
    ''' recursive calls share one path: each call appends its folder name on entry and trims the
    ''' last segment on exit. When the running filesize passes splitSize, the current copy is
    ''' removed, the Disk number in DocsToExport is raised and the same file is copied again into
    ''' the new folder.
    ''' </summary>
    Private Sub ExportDocs(ByVal dirName As String, ByVal blnWriteSafeInfo As Boolean, ByVal blnExportSafeFolder As Boolean, Optional ByVal spath As String = "")
        ' The initializer runs only once; the root call immediately replaces the value with spath
        ' & "\Disk1", and nested calls receive no spath.
        Static DocsToExport As String = spath & "\Docs"
        Dim dr As DataRow

        Dim di As New DirectoryInfo(dirName)
        Dim directories() As DirectoryInfo
        Dim files() As FileInfo
        Try
            ' Checked at entry, per file and per version so a close request stops the export
            ' quickly; BurnMedia matches the thrown message by its text.
            If blnArchive = True And blnArchiveCancelled = True Then
                Throw New Exception("Archive Cancelled")
            End If
            If dirName <> DocFolderPath Then
                ' Subfolders are named by folder id; one not found in dtFolder is skipped with
                ' everything under it, and since nothing was appended DocsToExport needs no
                ' trimming.
                dr = dtFolder.Rows.Find(Path.GetFileName(dirName))
                If dr IsNot Nothing Then
                    DocsToExport = DocsToExport & "\" & dr.Item("foldername")
                Else
                    Exit Sub
                End If
            Else
                DocsToExport = spath & "\Disk1"
            End If
            If dr IsNot Nothing Then
                ' The FD00000001 folder is created only when the safe folder is exported; every
                ' other known folder is always created.
                If InStr(dirName, "FD00000001") <> 0 And blnExportSafeFolder = True Then
                    Directory.CreateDirectory(DocsToExport)
                ElseIf InStr(dirName, "FD00000001") = 0 Then
                    Directory.CreateDirectory(DocsToExport)
                End If
            End If
            ' SafeInfo is written only by the root call, the only one that can receive True here;
            ' its size counts towards the first DiskN folder.
            If blnWriteSafeInfo = True Then
                Directory.CreateDirectory(DocsToExport & "\SafeInfo")
                Dim cmdCat As New FirebirdSql.Data.Firebird.FbCommand
                Dim drCat As FirebirdSql.Data.Firebird.FbDataReader
                cmdCat = New FirebirdSql.Data.Firebird.FbCommand("select * from category", fbcon)
                drCat = cmdCat.ExecuteReader
                While drCat.Read()
                    Export_SafeInfo(drCat("catid"), drCat("catname"), DocsToExport & "\SafeInfo")
                End While
                drCat.Close()
                cmdCat.Dispose()
                blnWriteSafeInfo = False
                filesize = filesize + GetFolderSize(DocsToExport & "\SafeInfo")
            End If
            directories = di.GetDirectories
            files = di.GetFiles
            Dim i As Short
            Dim j As Short
            Dim ExportedFileName As String
            For i = 0 To files.Length - 1
                If blnArchive = True And blnArchiveCancelled = True Then
                    Throw New Exception("Archive Cancelled")
                End If
                ' The file id is the name up to the first dot, or the whole name when there is
                ' none; files without a dtContainer row are not exported.
                If files(i).Name.IndexOf(".") > 0 Then
                    dr = dtContainer.Rows.Find(files(i).Name.Substring(0, files(i).Name.IndexOf(".")))
                Else
                    dr = dtContainer.Rows.Find(files(i).Name)
                End If
                If dr IsNot Nothing Then
                    ' A target path over 250 characters shows A67 and stops exporting the
                    ' remaining files of this folder; its subfolders are still processed.
                    If (DocsToExport & "\" & dr.Item("filename")).ToString.Length > 250 Then
                        DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A67"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit For
                    End If
                    ' Files whose stored path starts in FD00000001 are exported only with
                    ' blnExportSafeFolder, are passed to SecureFile after copying, and count their
                    ' exported length rather than the source length.
                    If GetPath(dr.Item("fileid"), dr.Item("filename"), 0, Nothing).StartsWith("FD00000001") Then
                        If blnExportSafeFolder = True Then
                            j = i
                            ' Copies the file and each following file whose name contains its base
                            ' name. A name with its dot at index 10, or exactly 10 characters
                            ' long, keeps the stored name; others get _V plus the number in the
                            ' five characters from index 11, so 00003 turns report.pdf into
                            ' report_V3.pdf. Setting j to -2 before the j + 1 ends the loop at -1.
                            Do
                                If blnArchive = True And blnArchiveCancelled = True Then
                                    Throw New Exception("Archive Cancelled")
                                End If
                                If j < files.Length AndAlso InStr(files(j).Name, Path.GetFileNameWithoutExtension(files(i).Name)) > 0 Then
                                    If files(j).Name.IndexOf(".") > 0 Then
                                        If files(j).Name.IndexOf(".") = 10 Then
                                            File.Copy(files(j).FullName, DocsToExport & "\" & dr.Item("filename"), True)
                                            ExportedFileName = DocsToExport & "\" & dr.Item("filename")
                                        Else
                                            File.Copy(files(j).FullName, DocsToExport & "\" & Path.GetFileNameWithoutExtension(dr.Item("filename")) & "_V" & Val(files(j).Name.Substring(11, 5)) & Path.GetExtension(dr.Item("filename")), True)
                                            ExportedFileName = DocsToExport & "\" & Path.GetFileNameWithoutExtension(dr.Item("filename")) & "_V" & Val(files(j).Name.Substring(11, 5)) & Path.GetExtension(dr.Item("filename"))
                                        End If
                                    Else
                                        If files(j).Name.Length = 10 Then
                                            File.Copy(files(j).FullName, DocsToExport & "\" & dr.Item("filename"), True)
                                            ExportedFileName = DocsToExport & "\" & dr.Item("filename")
                                        Else
                                            File.Copy(files(j).FullName, DocsToExport & "\" & dr.Item("filename") & "_V" & Val(files(j).Name.Substring(11, 5)), True)
                                            ExportedFileName = DocsToExport & "\" & dr.Item("filename") & "_V" & Val(files(j).Name.Substring(11, 5))
                                        End If
                                    End If
                                    SecureFile(ExportedFileName, False, "")
                                    filesize = filesize + FileLen(ExportedFileName)
                                    If filesize > splitSize Then
                                        ' A single file bigger than a whole disc cannot be split:
                                        ' A221 (CD) or A222 (DVD) is shown, blnCancel set and the
                                        ' form closed through Invoke, whose closing handler
                                        ' deletes the staged archive.
                                        If files(j).Length > splitSize Then
                                            If rbtnArchiveType.SelectedIndex = 0 Then
                                                DevExpress.XtraEditors.XtraMessageBox.Show(Message("A221"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                Me.blnCancel = True
                                                Me.Invoke(New MethodInvoker(AddressOf Me.Close))
                                            Else
                                                DevExpress.XtraEditors.XtraMessageBox.Show(Message("A222"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                Me.blnCancel = True
                                                Me.Invoke(New MethodInvoker(AddressOf Me.Close))
                                            End If
                                            Exit Sub
                                        End If
                                        ' The copy that overflowed is removed, read-only attribute
                                        ' included, and redone in the new DiskN folder.
                                        File.SetAttributes(ExportedFileName, FileAttributes.Normal)
                                        File.Delete(ExportedFileName)
                                        ' Each split keeps the folder path and only swaps the
                                        ' number after "Disk", so DocsToExport must begin with
                                        ' TmpDir & "Melranex\Archive\Disk" as built from ArchivePath.
                                        ' For example, with splits at 9, "...\Disk9\Invoices"
                                        ' becomes "...\Disk10\Invoices": one character is removed
                                        ' and "10" is inserted.
                                        DocsToExport = DocsToExport.Remove((TmpDir & "Melranex\Archive\Disk").Length, CStr(splits).Length)
                                        splits = splits + 1
                                        DocsToExport = DocsToExport.Insert((TmpDir & "Melranex\Archive\Disk").Length, CStr(splits))
                                        Directory.CreateDirectory(DocsToExport)
                                        filesize = 0
                                        ' When the first file of the group overflowed, i is
                                        ' stepped back so the For loop repeats it and its versions
                                        ' in the new folder; otherwise j is stepped back so only
                                        ' the overflowing version is recopied.
                                        If j = i Then
                                            i = i - 1
                                            j = -2
                                        Else
                                            j = j - 1
                                        End If
                                    End If
                                Else
                                    j = -2
                                End If
                                j = j + 1
                            Loop Until j = -1

                        End If
                    Else
                        ' Same copy, version naming and split handling as the safe-folder branch
                        ' above, without SecureFile and counting the source file length.
                        j = i
                        Do
                            If blnArchive = True And blnArchiveCancelled = True Then
                                Throw New Exception("Archive Cancelled")
                            End If
                            If j < files.Length AndAlso InStr(files(j).Name, Path.GetFileNameWithoutExtension(files(i).Name)) > 0 Then
                                If files(j).Name.IndexOf(".") > 0 Then
                                    If files(j).Name.IndexOf(".") = 10 Then
                                        File.Copy(files(j).FullName, DocsToExport & "\" & dr.Item("filename"), True)
                                        ExportedFileName = DocsToExport & "\" & dr.Item("filename")
                                    Else
                                        File.Copy(files(j).FullName, DocsToExport & "\" & Path.GetFileNameWithoutExtension(dr.Item("filename")) & "_V" & Val(files(j).Name.Substring(11, 5)) & Path.GetExtension(dr.Item("filename")), True)
                                        ExportedFileName = DocsToExport & "\" & Path.GetFileNameWithoutExtension(dr.Item("filename")) & "_V" & Val(files(j).Name.Substring(11, 5)) & Path.GetExtension(dr.Item("filename"))
                                    End If
                                Else
                                    If files(j).Name.Length = 10 Then
                                        File.Copy(files(j).FullName, DocsToExport & "\" & dr.Item("filename"), True)
                                        ExportedFileName = DocsToExport & "\" & dr.Item("filename")
                                    Else
                                        File.Copy(files(j).FullName, DocsToExport & "\" & dr.Item("filename") & "_V" & Val(files(j).Name.Substring(11, 5)), True)
                                        ExportedFileName = DocsToExport & "\" & dr.Item("filename") & "_V" & Val(files(j).Name.Substring(11, 5))
                                    End If
                                End If
                                filesize = filesize + files(j).Length
                                If filesize > splitSize Then
                                    If files(j).Length > splitSize Then
                                        If rbtnArchiveType.SelectedIndex = 0 Then
                                            DevExpress.XtraEditors.XtraMessageBox.Show(Message("A221"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            Me.blnCancel = True
                                            Me.Invoke(New MethodInvoker(AddressOf Me.Close))
                                        Else
                                            DevExpress.XtraEditors.XtraMessageBox.Show(Message("A222"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            Me.blnCancel = True
                                            Me.Invoke(New MethodInvoker(AddressOf Me.Close))
                                        End If
                                        Exit Sub
                                    End If
                                    File.SetAttributes(ExportedFileName, FileAttributes.Normal)
                                    File.Delete(ExportedFileName)
                                    DocsToExport = DocsToExport.Remove((TmpDir & "Melranex\Archive\Disk").Length, CStr(splits).Length)
                                    splits = splits + 1
                                    DocsToExport = DocsToExport.Insert((TmpDir & "Melranex\Archive\Disk").Length, CStr(splits))
                                    Directory.CreateDirectory(DocsToExport)
                                    filesize = 0
                                    If j = i Then
                                        i = i - 1
                                        j = -2
                                    Else
                                        j = j - 1
                                    End If
                                End If
                            Else
                                j = -2
                            End If
                            j = j + 1
                        Loop Until j = -1
                    End If
                End If
            Next i
            ' Stops descending once an oversize file has set blnCancel.
            For i = 0 To directories.Length - 1
                If blnCancel = True Then
                    Exit Sub
                End If
                If directories(i).Name = "FD00000001" And blnExportSafeFolder = False Then
                    Continue For
                End If
                ' Nested calls get no spath and write no SafeInfo; the safe-folder switch is
                ' passed down unchanged.
                ExportDocs(directories(i).FullName, False, blnExportSafeFolder)
            Next
            ' Removes this call's folder name so the caller continues in its own path; after the
            ' root call this leaves the archive path itself.
            DocsToExport = DocsToExport.Substring(0, DocsToExport.LastIndexOf("\"))
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Clearing the speeds makes the next MediaCheck rebuild them for the new device; the device is
    ''' switched only for user picks, not while rbtnArchiveType refills the list.
    ''' </summary>
    Private Sub cmbDevices_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDevices.SelectedIndexChanged
        cmbSpeed.Properties.Items.Clear()
        If cmbDevices.SelectedIndex > -1 And blnMediaChanged = False Then
            MCDBurner.SelectDevice(cmbDevices.SelectedIndex)
        End If
    End Sub

    ''' <summary>
    ''' Finds a drive with more free space than the document store using WMI Win32_LogicalDisk:
    ''' first the drive of the system temp path, then any other logical drive with DriveType 3,
    ''' which WMI reports for local disks. The chosen root is stored in TmpDir; False means no drive
    ''' has room, and an exception also returns False.
    ''' </summary>
    Public Function chkDriveSpace() As Boolean
        Try
            Dim oDisk As Object
            Dim tempDrive As String
            ' The first two characters, such as C:, are the device id the WMI query expects.
            tempDrive = IO.Path.GetTempPath.Substring(0, 2)
            Dim strdrives() As String = IO.Directory.GetLogicalDrives()
            oDisk = New System.Management.ManagementObject("win32_logicaldisk.deviceid=" & "'" & tempDrive & "'")
            oDisk.Get()

            Dim DriveType As String
            ' FreeSpace is an unsigned 64-bit WMI value converted to Long for the comparison; each
            ' comparison measures the document folder again.
            If CLng(CULng(oDisk("FreeSpace")).ToString) > GetFolderSize(DocFolderPath) Then
                TmpDir = IO.Path.GetTempPath
                Return True
            Else
                Dim drive As Integer
                For drive = 0 To strdrives.Length - 1
                    If strdrives(drive).Substring(0, 2) <> tempDrive Then
                        oDisk = New System.Management.ManagementObject("win32_logicaldisk.deviceid=" & "'" & strdrives(drive).Substring(0, 2) & "'")
                        oDisk.Get()
                        DriveType = oDisk("DriveType").ToString
                        If DriveType = 3 Then

                            If CLng(CULng(oDisk("FreeSpace")).ToString) > GetFolderSize(DocFolderPath) Then
                                TmpDir = strdrives(drive).Substring(0, 2)
                                Return True
                            End If
                        End If
                    End If
                Next
            End If
            Return False
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function
    ''' <summary>
    ''' Invoked from BurnMedia after Burn starts; loads the burning image from the assembly's
    ''' embedded resources.
    ''' </summary>
    Private Sub DisplayImage()
        Try
            picCDBurning.Image = System.Drawing.Image.FromStream(Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(Me.[GetType], "cd_burning.gif"))
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Runs on the UI thread through the hp delegate.
    ''' </summary>
    Private Sub HideImage()
        Try
            picCDBurning.Visible = False
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Private Delegate Sub Display()
    Private Delegate Sub HidePicture()

    ''' <summary>
    ''' Copies strLabelMessage into the label; only the value set last before the Invoke is shown.
    ''' </summary>
    Private Sub DelegateLabel()
        Try
            lblMessage.Text = strLabelMessage
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Progress value passed from the timer thread to DelegateUpdateProgressbar.
    ''' </summary>
    Dim editvalue As Integer
    ''' <summary>
    ''' Runs on a thread-pool thread every 500 ms. While writing, the bar shows blocks written
    ''' against the image size set in DelegateInitializeProgressbar; while verifying it shows
    ''' VerifyProgress; in the idle state nothing is updated.
    ''' </summary>
    Private Sub tmrProgress_Tick(ByVal state As Object)
        Try
            If MCDBurner.State = CS_WRITING Then
                editvalue = MCDBurner.BlocksWritten
                If Math.Round(editvalue / pbarProgress.Properties.Maximum) < 100 Then
                    Me.Invoke(up)
                End If
            ElseIf MCDBurner.State = CS_VERIFYING Then
                editvalue = MCDBurner.VerifyProgress
                Me.Invoke(up)
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Private Delegate Sub updateProgressbar()
    Private up As updateProgressbar = AddressOf DelegateUpdateProgressbar
    Private hp As HidePicture = AddressOf HideImage
    Private Delegate Sub InitializeProgressbar()
    ''' <summary>
    ''' Makes the bar visible and sizes it to the prepared image so written blocks map directly onto
    ''' it; BurnMedia invokes it after Prepare.
    ''' </summary>
    Private Sub DelegateInitializeProgressbar()
        Try
            pbarProgress.Visible = True
            pbarProgress.Properties.Maximum = MCDBurner.ImageSize
            pbarProgress.EditValue = 0
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Called after a successful write, or after verification when enabled. If DiskN folders remain
    ''' unburned it ejects the disc, asks for the next one (A152), waits up to a minute for it and
    ''' starts BurnMedia on a new thread; cancelling repeats the request until A153 is answered Yes,
    ''' which ends the run. When all folders are burned it stops the progress timer, deletes the
    ''' temporary Export folder, ejects the disc and reports success.
    ''' </summary>
    Private Sub AfterCheck()
        Try
            If splitsBurnedOnDisk < splits Then
                lblMessage.Text = ""
                MCDBurner.EjectMedium()
                Do
                    If DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A152"), strDPETitle, MessageBoxButtons.OKCancel, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.OK Then
                        MCDBurner.LoadMedium()
                        Application.DoEvents()
                        ' The form is disabled while the drive loads, so no click re-enters its
                        ' handlers. Without a ready disc after a minute, A153 is asked.
                        Me.Enabled = False
                        Dim readyBy As Date = Now.AddMinutes(1)
                        Do
                            Application.DoEvents()
                        Loop Until MCDBurner.TestUnitReady = True Or Now > readyBy
                        Me.Enabled = True
                        If MCDBurner.TestUnitReady = False Then Continue Do
                        ' A fresh thread is needed because a finished Thread object cannot be
                        ' started again; BurnMedia skips preparation and burns the next folder.
                        thread = New System.Threading.Thread(AddressOf BurnMedia)
                        thread.Start()
                        Exit Sub
                    End If
                Loop Until DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A153"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes
                tmrProgress.Change(Threading.Timeout.Infinite, 500)
                picCDBurning.Visible = False
                lblMessage.Text = "Archive aborted by user."
                cmdCancel.Text = "&Close"
                Exit Sub
            End If
            tmrProgress.Change(Threading.Timeout.Infinite, 500)

            If System.IO.Directory.Exists(TmpDir & "\Melranex\Export") Then
                DeleteFolder(TmpDir & "\Melranex\Export")
            End If
            cmdCancel.Text = "&Close"
            ' This local hp shadows the field of the same name and wraps the same HideImage
            ' method.
            Dim hp As Display = AddressOf HideImage
            Me.Invoke(hp)
            MCDBurner.EjectMedium()
            lblMessage.Text = "Burning completed successfully."
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Raised by the burner when VerifyDisc ends. A failure tells a user abort apart by the error
    ''' string, ejects the disc, stops the progress timer and offers Close; success fills the bar
    ''' and continues with AfterCheck.
    ''' </summary>
    Private Sub MCDBurner_OnVerifyDone(ByVal sender As System.Object, ByVal e As AxMCDBXLib._IMCDBControlEvents_OnVerifyDoneEvent) Handles MCDBurner.OnVerifyDone
        Try
            If e.failed = True Then
                If MCDBurner.ErrorString = "Aborted by user" Then
                    lblVerifyMessage.Text = "Verification aborted by user."
                Else
                    lblVerifyMessage.Text = "Verification failed."
                End If
                MCDBurner.EjectMedium()
                lblMedia.Text = ""
                cmdCancel.Text = "&Close"
                tmrProgress.Change(Threading.Timeout.Infinite, 500)
                Exit Sub
            End If
            pbarProgress.EditValue = pbarProgress.Properties.Maximum
            lblVerifyMessage.Text = "Verification completed successfully."
            AfterCheck()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Raised when writing ends. Failure ejects the disc and stops the progress timer; success
    ''' either starts verification, leaving AfterCheck to MCDBurner_OnVerifyDone, or calls
    ''' AfterCheck directly.
    ''' </summary>
    Private Sub MCDBurner_OnWriteDone1(ByVal sender As System.Object, ByVal e As AxMCDBXLib._IMCDBControlEvents_OnWriteDoneEvent) Handles MCDBurner.OnWriteDone
        Try

            If e.failed = True Then
                If MCDBurner.ErrorString = "Aborted by user" Then
                    lblMessage.Text = "Export aborted by user."
                Else
                    lblMessage.Text = "Burning failed."
                End If
                MCDBurner.EjectMedium()
                cmdCancel.Text = "&Close"
                picCDBurning.Visible = False
                tmrProgress.Change(Threading.Timeout.Infinite, 500)
                Exit Sub
            End If

            pbarProgress.EditValue = pbarProgress.Properties.Maximum

            lblMessage.Text = "Burning completed successfully."

            If cbxVerifyDisk.Checked = True Then
                pbarProgress.EditValue = 0
                MCDBurner.VerifyDisc(True, False)
                lblVerifyMessage.Text = "Verifying data..."
            Else
                AfterCheck()
            End If

        Catch ex As Exception
            If TypeOf ex Is Threading.ThreadAbortException Then
                'If the catch block is started because of an abrupt closure of the thread 
                lblMessage.Text = "Export aborted by user."
                cmdCancel.Text = "&Cancel"
                picCDBurning.Visible = False
            Else
                'Case if an true exception has occured
                picCDBurning.Visible = False
                lblMessage.Text = "Burning failed."
                cmdCancel.Text = "&Close"
                tmrProgress.Change(Threading.Timeout.Infinite, 500)
                If Show_Error Then
                    MessageBox.Show(ex.ToString)
                End If
            End If
        End Try
    End Sub
    Private Delegate Sub ChageButtonCaption()
    Private cbc As ChageButtonCaption = AddressOf DelegateChangeButtonCaption
    ''' <summary>
    ''' Caption handed from the worker thread to DelegateChangeButtonCaption through cbc;
    ''' FormClosing reads the button caption to decide whether to ask before closing.
    ''' </summary>
    Dim strButtonCaption As String
    ''' <summary>
    ''' Runs on the UI thread through the up delegate and copies editvalue into the bar.
    ''' </summary>
    Private Sub DelegateUpdateProgressbar()
        Try
            pbarProgress.EditValue = editvalue
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Private Sub DelegateChangeButtonCaption()
        Try
            cmdCancel.Text = strButtonCaption
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub


End Class
