' Shows a window that totals the size of selected files and folders, checks that the chosen drive
' holds writable media with room for them, and then writes them to the disc on a worker thread.
' The constructor takes a DataTable with Path, Name, Size and Tag columns and a flag that picks
' how rows are read: as direct filesystem paths, or as entries whose last path segment starts with
' FD or DR, sized by the FOLDERSIZE stored procedure and burned from a temporary Burn folder. Load
' sums SelectedSize, and then a form timer polls MediaCheck and diskCheck, which enable or disable
' burning. cmdBurn_Click starts StartCdburning on a thread that marshals label and progress-bar
' updates back through Invoke, while a threading timer polls progress until the OnWriteDone and
' OnVerifyDone events finish the job and eject the disc. Closing aborts a running worker, asks
' before aborting an active burn, and deletes the temporary Burn folder.
Imports System.IO
Imports System.Threading
Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraEditors
Imports System.Drawing.Drawing2D

Public Class frmBurnToCD

    ''' <summary>
    ''' Keeps a reference to the caller's table and the mode flag; both must be set before
    ''' InitializeComponent and Load, because Load reads them immediately.
    ''' </summary>
    Public Sub New(ByVal Table As DataTable, ByVal IsLCFileFolder As Boolean)
        MyBase.New()

        dtTable = Table
        ' Sorting the DefaultView only changes the view, so the Rows collection read by Load and
        ' StartCdburning keeps its original order.
        If IsLCFileFolder = False Then
            dtTable.DefaultView.Sort = "Size"
        End If
        blnLCFileFolder = IsLCFileFolder
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Rows to burn; Load can overwrite a row's size column with the stored-procedure result.
    ''' </summary>
    Dim dtTable As DataTable
    Dim FilesBurnt As Int16
    ''' <summary>
    ''' Worker running StartCdburning; once it is non-Nothing, diskCheck stops recalculating and
    ''' FormClosing checks its state.
    ''' </summary>
    Dim thread As Threading.Thread
    ''' <summary>
    ''' Total bytes of every row, summed in Load; diskCheck turns it into blocks for the space bar,
    ''' and OnWriteDone uses it as the verify progress maximum.
    ''' </summary>
    Dim SelectedSize As Int64
    ''' <summary>
    ''' Set by Load and the media timer from diskCheck; cmdBurn_Click refuses to start unless it is
    ''' True.
    ''' </summary>
    Dim FreeSizeAvailable As Boolean
    Dim blnLCFileFolder As Boolean
    ''' <summary>
    ''' Values compared against MCDBurner.State(): idle ends the wait loop in FormClosing, and
    ''' writing or verifying decides which progress figure tmrProgress_Tick reads.
    ''' </summary>
    Const CS_IDLE As Int32 = 0
    Const CS_WRITING As Int32 = 1
    Const CS_VERIFYING As Int32 = 9
    Dim CancelProcess As Boolean = True
    ''' <summary>
    ''' Message text passed from the worker thread to DelegateLabel; it must be assigned before each
    ''' Invoke(wl), because the delegate takes no argument.
    ''' </summary>
    Private strLabelMessage As String
    Private Delegate Sub WriteLabel()
    Dim wl As New WriteLabel(AddressOf DelegateLabel)
    ''' <summary>
    ''' System.Threading.Timer callbacks run on a thread-pool thread, so tmrProgress_Tick reaches
    ''' the progress bar only through Invoke(up).
    ''' </summary>
    Private tmrProgress As System.Threading.Timer
    Private Delegate Sub InitializeProgressbar()
    Private Delegate Sub updateProgressbar()
    Dim ip As New InitializeProgressbar(AddressOf DelegateInitializeProgressbar)
    Dim up As New updateProgressbar(AddressOf DelegateUpdateProgressbar)
    ''' <summary>
    ''' Progress value handed from tmrProgress_Tick to DelegateUpdateProgressbar through this field.
    ''' </summary>
    Dim editvalue As Integer

    Private Sub frmBurnToCD_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            ' A running worker is aborted and this close is cancelled; the worker's
            ' ThreadAbortException handler posts Close again through BeginInvoke, so the form
            ' closes on that second pass.
            If thread IsNot Nothing Then
                If thread.ThreadState = Threading.ThreadState.Running Then
                    thread.Abort()
                    e.Cancel = True
                End If
                ' Any non-idle burner state blocks the close whether or not the user confirms;
                ' Exit Sub skips the temp-folder cleanup so files still on their way to the disc
                ' are not deleted.
                If MCDBurner.State() Then
                    If XtraMessageBox.Show(Me, Message("A74") & vbCrLf & Message("A75"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                        lblMessage.Text = "Cancelling burning..."
                        cmdCancel.Enabled = False
                        ' Pumps messages so the new label and disabled button repaint before
                        ' AbortOperation is called.
                        Application.DoEvents()
                        MCDBurner.AbortOperation()
                        ' Keeps the UI responsive while waiting for the drive to report idle after
                        ' the abort.
                        Do Until MCDBurner.State() = CS_IDLE
                            Application.DoEvents()
                        Loop
                        lblMessage.Text = "Burning cancelled."
                        cmdCancel.Enabled = True
                        e.Cancel = True
                    Else
                        e.Cancel = True
                    End If
                    Exit Sub
                End If
            End If
            ' The temporary Burn folder is removed only when the close actually goes ahead.
            If Directory.Exists(System.IO.Path.GetTempPath & "\Melranex\Burn") = True Then
                DeleteFolder(System.IO.Path.GetTempPath & "\Melranex\Burn")
            End If
        Catch Ex As Exception
            If Show_Error Then
                System.Windows.Forms.MessageBox.Show(Ex.ToString)
            End If
        End Try
    End Sub

    Private Sub frmBurnToCD_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadApplicationIcon(Me)
            Dim cmdfolder As New FbCommand
            Dim dtrfolder As FbDataReader
            Me.Text = strDPETitle.Trim & " - CD/DVD Burning"
            cmdBurn.Enabled = False
            lblExceedSize.Visible = False
            MCDBurner.AuthorizationName = "QuadeZa, Inc"
            MCDBurner.AuthorizationKey = "YOUR_AUTHORIZATION_KEY"
            ' Each device name is trimmed to the text after its first comma, so "x,Writer" shows
            ' as "Writer"; a name with no comma gives IndexOf -1, start 0, and is kept whole.
            For j As Int16 = 0 To MCDBurner.DeviceCount - 1
                cmbDevices.Properties.Items.Add(MCDBurner.DeviceName(j).Substring(MCDBurner.DeviceName(j).IndexOf(",") + 1))
            Next
            If MCDBurner.DeviceCount > 0 Then
                ' A saved device of -1 means none was chosen, so device 0 is used; otherwise the
                ' saved index is tried, and if the combo ends up with no selection the code falls
                ' back to device 0 and resets the saved setting.
                If getXml("BurningDevice") = -1 Then
                    MCDBurner.SelectDevice(0)
                    cmbDevices.SelectedIndex = 0
                Else
                    MCDBurner.SelectDevice(CInt(getXml("BurningDevice")))
                    cmbDevices.SelectedIndex = getXml("BurningDevice")
                    If cmbDevices.SelectedIndex = -1 Then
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
            ' One stored-procedure command is reused for every FD/DR row; its parameters are
            ' cleared before each call.
            cmdfolder.CommandText = "FOLDERSIZE"
            cmdfolder.CommandType = CommandType.StoredProcedure
            cmdfolder.Connection = fbcon
            For i As Int16 = 0 To dtTable.Rows.Count - 1
                ' Tag "b" marks a folder, whose size comes recursively from GetFolderSize; any
                ' other row is a single file measured with FileLen.
                If blnLCFileFolder Then
                    If dtTable.Rows(i)("Tag") = "b" Then
                        SelectedSize = SelectedSize + GetFolderSize(dtTable.Rows(i)("Path"))
                    Else
                        SelectedSize = SelectedSize + FileLen(dtTable.Rows(i)("Path"))
                    End If
                Else
                    ' The two characters after the last backslash select the database path: for
                    ' "...\FD00000001" the prefix is FD and the 10 characters "FD00000001" become
                    ' @flid; a segment shorter than 10 characters throws and ends Load in the
                    ' catch below.
                    If dtTable.Rows(i)("Path").Substring(dtTable.Rows(i)("Path").LastIndexOf("\") + 1, 2) = "FD" Or dtTable.Rows(i)("Path").Substring(dtTable.Rows(i)("Path").LastIndexOf("\") + 1, 2) = "DR" Then
                        cmdfolder.Parameters.Clear()
                        cmdfolder.Parameters.Add("@flid", dtTable.Rows(i)("Path").Substring(dtTable.Rows(i)("Path").LastIndexOf("\") + 1, 10))
                        cmdfolder.Parameters.Add("@size4", 0.0)
                        cmdfolder.Parameters.Add("@fdnt", 1)
                        cmdfolder.Parameters.Add("@flnt", 1)
                        dtrfolder = cmdfolder.ExecuteReader
                        Try
                            dtrfolder.Read()
                            ' Only the first result row is read; its size2 is written back into
                            ' the row and added to the total.
                            dtTable.Rows(i)("size") = dtrfolder("size2")
                            SelectedSize = SelectedSize + dtrfolder("size2")
                        Finally
                            dtrfolder.Close()
                        End Try
                    Else
                        ' Rows without an FD or DR prefix use the Size value already in the table.
                        SelectedSize = SelectedSize + dtTable.Rows(i)("Size")
                    End If
                End If
            Next
            ' Runs the same checks as the timer once, right away; when the media is not ready, the
            ' space bars are collapsed to zero width.
            If MediaCheck() Then
                If diskCheck() Then
                    FreeSizeAvailable = True
                End If
            Else
                lblUsedSpace.Width = 0
                lblSelectedSpace.Width = 0
                lblExceedSize.Width = 0
            End If

            ' When the ShowCDForm setting is false and MediaCheck has enabled cmdBurn, burning
            ' starts with no user action if the disc has room; otherwise a message is shown and
            ' the form falls back to polling.
            If getXml("ShowCDForm").ToLower = "false" And cmdBurn.Enabled Then
                If FreeSizeAvailable = True Then
                    cmdBurn.PerformClick()
                Else
                    XtraMessageBox.Show(Message("A61"))
                    tmrMediaCheck.Start()
                End If
            Else
                tmrMediaCheck.Start()
            End If
            CancelProcess = True
        Catch Ex As Exception
            If Show_Error Then
                System.Windows.Forms.MessageBox.Show(Ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Runs on the worker thread; each label change goes through Invoke(wl) so lblMessage is
    ''' touched only on the UI thread.
    ''' </summary>
    Private Sub StartCdburning()
        Try
            ' On a writable disc that already has sessions, the first session is imported so its
            ' contents stay in the new image; if the import fails, the user is warned and burning
            ' still continues.
            If MCDBurner.SessionsOnDisc() > 0 And MCDBurner.Writable Then
                strLabelMessage = "Importing previous sessions..."
                Me.Invoke(wl)
                If MCDBurner.ImportSession(0, "\") = False Then
                    XtraMessageBox.Show(Me, Message("A149"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
            ' Each row is added at the image root: folders are created and then filled recursively
            ' from their source with all files, and plain files are inserted directly.
            For Filenumber As Int16 = 0 To dtTable.Rows.Count - 1
                If blnLCFileFolder Then
                    If dtTable.Rows(Filenumber)("Tag") = "b" Then
                        MCDBurner.CreateDir("\", dtTable.Rows(Filenumber)("Name"))
                        MCDBurner.InsertDir("\" & dtTable.Rows(Filenumber)("Name"), dtTable.Rows(Filenumber)("Path"), "*.*", True, False)
                    Else
                        MCDBurner.InsertFile("\", dtTable.Rows(Filenumber)("Path"))
                    End If
                Else
                    ' In database mode the source is the temp Burn folder plus the row's Name, so
                    ' an item with that name must exist there before this runs.
                    If dtTable.Rows(Filenumber)("Path").Substring(dtTable.Rows(Filenumber)("Path").LastIndexOf("\") + 1, 2) = "FD" Or dtTable.Rows(Filenumber)("Path").Substring(dtTable.Rows(Filenumber)("Path").LastIndexOf("\") + 1, 2) = "DR" Then
                        MCDBurner.CreateDir("\", dtTable.Rows(Filenumber)("Name"))
                        MCDBurner.InsertDir("\" & dtTable.Rows(Filenumber)("Name"), System.IO.Path.GetTempPath & "\" & "Melranex\Burn\" & dtTable.Rows(Filenumber)("Name"), "*.*", True, False)
                    Else
                        MCDBurner.InsertFile("\", System.IO.Path.GetTempPath & "\" & "Melranex\Burn\" & dtTable.Rows(Filenumber)("Name"))
                    End If
                End If
            Next
            ' Prepare must run before ip, because DelegateInitializeProgressbar reads ImageSize to
            ' set the bar maximum.
            MCDBurner.Prepare()

            Me.Invoke(ip)
            ' Burn returning True only means writing started; completion arrives through
            ' OnWriteDone, while the timer polls progress immediately and then every 500 ms.
            If MCDBurner.Burn() Then
                tmrProgress = New System.Threading.Timer(AddressOf tmrProgress_Tick, Nothing, 0, 500)
                strLabelMessage = "Burning..."
                Me.Invoke(wl)
            Else
                strLabelMessage = "Burning Failed. " & MCDBurner.ErrorString
                Me.Invoke(wl)
            End If
        Catch Exp As Exception
            ' An abort requested from FormClosing lands here, and the close is posted back to the
            ' UI thread so the form retries closing once this thread ends.
            If TypeOf (Exp) Is Threading.ThreadAbortException Then
                Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
            Else
                If Show_Error Then
                    System.Windows.Forms.MessageBox.Show(Exp.ToString)
                End If
            End If
        End Try
    End Sub
    ''' <summary>
    ''' A new device clears the speed list so that SetCDSpeed, which does nothing while the list has
    ''' items, rebuilds it on the next MediaCheck.
    ''' </summary>
    Private Sub cmbDevices_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDevices.SelectedIndexChanged
        If cmbDevices.SelectedIndex > -1 Then
            MCDBurner.SelectDevice(cmbDevices.SelectedIndex)
            cmbSpeed.Properties.Items.Clear()
        End If
    End Sub

    Private Sub cmdBurn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBurn.Click
        If FreeSizeAvailable = True Then
            lblUsed.Visible = False
            lblSelected.Visible = False
            lblSize.Visible = False
            gbDiskSize.Visible = False
            cmdBurn.Enabled = False
            ' Polling stops and the options become read-only so nothing changes the device, speed
            ' or verify choice during the burn.
            tmrMediaCheck.Stop()
            cmbDevices.Properties.ReadOnly = True
            cmbSpeed.Properties.ReadOnly = True
            cbxVerifyDisk.Properties.ReadOnly = True
            ' Val reads the leading number of the speed label, reversing SetCDSpeed: "8x (1200
            ' KB/s)" gives 8 × 176.46 = 1411.68, and on a disc type above 4 it is multiplied by 8
            ' to 11293.44.
            Dim Speed As Double = Val(cmbSpeed.Text) * 176.46 * If(MCDBurner.DiscIs() > 4, 8, 1)
            MCDBurner.SetDeviceSpeed(Speed, Speed)
            thread = New Threading.Thread(AddressOf StartCdburning)
            thread.Start()
        Else
            XtraMessageBox.Show(Message("A61"))
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            Me.Close()
        Catch Ex As Exception
            If Show_Error Then
                System.Windows.Forms.MessageBox.Show(Ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Builds the speed list only when a device exists and the list is empty; it is emptied by a
    ''' device change or by any failed media check.
    ''' </summary>
    Private Sub SetCDSpeed()
        Try
            If cmbDevices.Properties.Items.Count < 1 Then
                Exit Sub
            End If
            If cmbSpeed.Properties.Items.Count > 0 Then
                Exit Sub
            End If
            Dim CurrentSpeed As Int16
            Dim SavedSpeed As Int16
            Dim Divider As Int16
            Dim SpeedLabel As String
            Dim StrPrevSpeed As String
            ' Disc types above 4 use the DVDWriteSpeed setting and a divider of 8; lower types use
            ' CDWriteSpeed and 1.
            Dim DiskType As Int16 = MCDBurner.DiscIs()
            If DiskType > 4 Then
                Divider = 8
            Else
                Divider = 1
            End If
            cmbSpeed.Properties.Items.Clear()
            ' Sets the drive to each step from 1 up to MaxWriteSpeed / 176.46 and reads back the
            ' speed it accepts, which leaves the drive at the last step; for example a read-back
            ' of 1412 gives round(8.0016) = 8, then 8 / 1 = 8, which becomes "8x (1200 KB/s)".
            For i As Int16 = 1 To MCDBurner.MaxWriteSpeed / 176.46
                MCDBurner.SetDeviceSpeed(i * 176.46, i * 176.46)
                CurrentSpeed = MCDBurner.WriteSpeed
                SpeedLabel = Math.Round(Math.Round(CurrentSpeed / 176.46) / Divider) & "x" & " (" & Math.Round(Math.Round(CurrentSpeed / 176.46) / Divider) * 150 & " KB/s)"
                ' Only a label that differs from the one just added is appended, so steps the
                ' drive clamps to the same speed appear once.
                If StrPrevSpeed <> SpeedLabel Then
                    cmbSpeed.Properties.Items.Add(SpeedLabel)
                    StrPrevSpeed = SpeedLabel
                End If
            Next
            ' With no saved speed for this kind of disc, the first and slowest listed speed is
            ' chosen.
            If (MCDBurner.DiscIs() < 5 And getXml("CDWriteSpeed") = "") Or (MCDBurner.DiscIs() > 4 And getXml("DVDWriteSpeed") = "") Then
                cmbSpeed.SelectedIndex = 0
                Exit Sub
            End If
            If MCDBurner.DiscIs() < 5 Then
                SavedSpeed = Val(getXml("CDWriteSpeed"))
            Else
                SavedSpeed = Val(getXml("DVDWriteSpeed"))
            End If
            Dim BigFlag As Boolean = True
            Dim Previous As Int16
            Dim Present As Int16
            ' Picks the entry nearest the saved speed by bracketing it between neighbours, with
            ' ties going to the lower one: for a list of 4, 8, 16 a saved 10 selects 8 (6 ≥ 2) and
            ' a saved 14 selects 16; this relies on the list rising in speed.
            If Val(cmbSpeed.Properties.Items(0)) <= SavedSpeed Then
                For i As Int16 = 0 To cmbSpeed.Properties.Items.Count - 1
                    If i <> 0 Then
                        Previous = Val(cmbSpeed.Properties.Items(i - 1))
                        Present = Val(cmbSpeed.Properties.Items(i))
                        If Present >= SavedSpeed And Previous <= SavedSpeed Then
                            If Present - SavedSpeed >= SavedSpeed - Previous Then
                                cmbSpeed.SelectedIndex = i - 1
                            Else
                                cmbSpeed.SelectedIndex = i
                            End If

                            Exit Sub
                        End If
                    End If
                Next
            Else
                ' A saved speed below the first entry selects the first entry.
                cmbSpeed.SelectedIndex = 0
                Exit Sub
            End If
            ' Reached only when no pair brackets the saved speed, meaning it is above every entry,
            ' so the fastest is chosen.
            cmbSpeed.SelectedIndex = cmbSpeed.Properties.Items.Count - 1
        Catch Ex As Exception
            If Show_Error Then
                System.Windows.Forms.MessageBox.Show(Ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes availability on each tick; diskCheck returns False once a burn thread exists or
    ''' when the disc is not writable.
    ''' </summary>
    Private Sub tmrMediaCheck_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrMediaCheck.Tick
        If MediaCheck() Then
            If diskCheck() Then
                FreeSizeAvailable = True
            Else
                FreeSizeAvailable = False
            End If
        Else
            lblUsedSpace.Width = 0
            lblUsed.Text = "Used:"
            lblSelected.Text = "Selected:"
            lblSelectedSpace.Width = 0
            lblExceedSize.Visible = False
            lblSize.Text = "Total Size:"
        End If
    End Sub
    ''' <summary>
    ''' Returns False, without touching the speed list, when there is no device or an exception
    ''' occurs; each failure branch also clears the speeds and disables Burn.
    ''' </summary>
    Private Function MediaCheck() As Boolean
        Try
            If cmbDevices.Properties.Items.Count = 0 Then
                lblMedia.Text = "Device not available"
                lblMedia.ForeColor = Color.Red
            End If
            If cmbDevices.Properties.Items.Count = 0 Then
                Exit Function
            End If
            If MCDBurner.DeviceIsBurner() Then
                If MCDBurner.TestUnitReady() Then
                    If MCDBurner.Writable = False Then
                        cmbSpeed.Properties.Items.Clear()
                        cmbSpeed.Text = ""
                        cmdBurn.Enabled = False
                        lblMedia.Text = "Media not writable"
                        lblMedia.ForeColor = Color.Red
                        Return False
                    End If
                    cmdBurn.Enabled = True
                    lblMedia.Text = "Ready to write"
                    lblMedia.ForeColor = Color.Green
                    ' Called on every successful poll, but the list is only rebuilt after it has
                    ' been cleared.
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
        Catch Ex As Exception
            If Show_Error Then
                System.Windows.Forms.MessageBox.Show(Ex.ToString)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Each block is counted as 2 KB (blocks × 2 / 1024 gives MB), and the space bar is 400 px
    ''' wide; for 333000 total blocks, 100000 used and 300 MB selected: total 650 MB, used width
    ''' 120, selected 153600 blocks with width 185, and 120 + 185 ≤ 400 returns True.
    ''' </summary>
    Private Function diskCheck() As Boolean
        Try
            If thread Is Nothing Then
                If MCDBurner.Writable() Then
                    lblSize.Text = "Total Size: " & CInt(MCDBurner.TotalBlocksOnDisc() * 2 / 1024).ToString & " MB"
                    lblUsedSpace.Width = CInt(((MCDBurner.TotalBlocksOnDisc() - MCDBurner.FreeBlocksOnDisc()) / MCDBurner.TotalBlocksOnDisc()) * 400)
                    lblUsed.Text = "Used: " & CInt((MCDBurner.TotalBlocksOnDisc() - MCDBurner.FreeBlocksOnDisc()) * 2 / 1024).ToString & " MB"
                    ' A full disc shows the exceed marker with an empty selection bar and reports
                    ' no room.
                    If lblUsedSpace.Width = 400 Then
                        lblExceedSize.Visible = True
                        lblSelectedSpace.Width = 0
                        Return False
                    End If
                    ' Ceiling counts a partial last block as a whole one.
                    Dim SelectedVal As Int32 = Math.Ceiling(SelectedSize / 2048)
                    lblSelectedSpace.Width = CInt((SelectedVal / MCDBurner.TotalBlocksOnDisc()) * 400)
                    lblSelected.Left = lblUsed.Left + lblUsed.Width + 6
                    lblSelected.Text = "Selected: " & Math.Round(SelectedVal * 2 / 1024, 2).ToString & " MB"
                    ' An overflow clips the selection bar to the space left and reports no room.
                    If lblUsedSpace.Width + lblSelectedSpace.Width > 400 Then
                        lblSelectedSpace.Width = 400 - lblUsedSpace.Width
                        lblExceedSize.Visible = True
                        Return False
                    Else
                        ' A tiny selection is kept at 1 px so it stays visible, and the bar is
                        ' placed directly after the used portion.
                        If lblSelectedSpace.Width = 0 Then
                            lblSelectedSpace.Width = 1
                        End If
                        lblSelectedSpace.Left = lblUsedSpace.Left + lblUsedSpace.Width
                        lblExceedSize.Visible = False
                        Return True
                    End If
                End If
            End If
        Catch Ex As Exception
            If Show_Error Then
                System.Windows.Forms.MessageBox.Show(Ex.ToString)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Both gradient stops are blue, so the used bar is filled with solid blue over the area being
    ''' repainted.
    ''' </summary>
    Private Sub lblUsedSpace_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim rect = e.ClipRectangle
        Using brush As LinearGradientBrush = New LinearGradientBrush(rect, Color.Blue, Color.Blue, LinearGradientMode.Horizontal)
            e.Graphics.FillRectangle(brush, rect)
        End Using
    End Sub

    ''' <summary>
    ''' The gradient is laid over the clip rectangle, so its span follows the area being repainted
    ''' rather than the whole label.
    ''' </summary>
    Private Sub lblSelectedSpace_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim rect = e.ClipRectangle
        Using brush As LinearGradientBrush = New LinearGradientBrush(rect, Color.Yellow, Color.Azure, LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(brush, rect)
        End Using
    End Sub

    Private Sub lblExceedSize_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim rect = e.ClipRectangle
        Using brush As LinearGradientBrush = New LinearGradientBrush(rect, Color.Red, Color.Azure, LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(brush, rect)
        End Using
    End Sub
    ''' <summary>
    ''' Deletes depth-first: subfolders first, then files reset to Normal so read-only ones can be
    ''' removed, then the emptied folder itself.
    ''' </summary>
    Private Sub DeleteFolder(ByVal dirName As String)
        Try
            Dim dir As New DirectoryInfo(dirName)
            Dim subs As DirectoryInfo() = dir.GetDirectories
            Dim i As Int16
            For i = 0 To subs.Length - 1
                DeleteFolder(subs(i).FullName)
            Next

            Dim files As FileInfo() = dir.GetFiles
            For i = 0 To files.Length - 1
                files(i).Attributes = FileAttributes.Normal
                System.IO.File.Delete(files(i).FullName)
            Next
            dir.Attributes = FileAttributes.Normal
            Directory.Delete(dirName)
        Catch Ex As Exception
            If Show_Error Then
                System.Windows.Forms.MessageBox.Show(Ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Fields shared across GetFolderSize's recursive calls: RootFolder marks the outermost call
    ''' and FolderSize collects the running total.
    ''' </summary>
    Dim RootFolder As String
    Dim FolderSize As Long
    Private Function GetFolderSize(ByVal FolderPath As String) As Long
        ' An empty RootFolder means this is the outermost call, so the total is reset and this
        ' path is remembered as the root.
        If RootFolder = "" Then
            FolderSize = 0
            RootFolder = FolderPath
        End If
        ' Get information for the folder and its subfolders.
        Dim dir As New DirectoryInfo(FolderPath)
        Dim dir_subfolders() As DirectoryInfo = dir.GetDirectories()
        Dim dir_files() As FileInfo = dir.GetFiles()
        Dim i As Int16
        Dim size As Long

        ' Add the sizes of files directly within this folder.
        For i = 0 To dir_files.Length - 1
            FolderSize = FolderSize + dir_files(i).Length
        Next

        ' Recursively examine subfolders.
        For i = 0 To dir_subfolders.Length - 1
            ' Nested calls add directly to FolderSize, so their return values are not needed.
            GetFolderSize(dir_subfolders(i).FullName)
        Next

        ' Return the size.
        If FolderPath = RootFolder Then
            RootFolder = ""
            Return (FolderSize)
        End If
        Return (size)
    End Function
    ''' <summary>
    ''' Invoked on the UI thread through wl and copies the shared message into the label.
    ''' </summary>
    Private Sub DelegateLabel()
        Try
            lblMessage.Text = strLabelMessage
        Catch Ex As Exception
            If Show_Error Then
                System.Windows.Forms.MessageBox.Show(Ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Runs on a thread-pool thread every 500 ms; while writing, it passes BlocksWritten on when
    ''' Math.Round(BlocksWritten / Maximum) is under 100 (5000 of 20000 rounds to 0), and while
    ''' verifying it passes VerifyProgress; other states change nothing.
    ''' </summary>
    Private Sub tmrProgress_Tick(ByVal state As Object)
        Try
            If MCDBurner.State() = CS_WRITING Then
                editvalue = MCDBurner.BlocksWritten
                If Math.Round(editvalue / pbarProgress.Properties.Maximum) < 100 Then
                    Me.Invoke(up)
                    Return
                End If
            ElseIf MCDBurner.State() = CS_VERIFYING Then
                editvalue = MCDBurner.VerifyProgress
                Me.Invoke(up)
            End If
        Catch Ex As Exception
            If Show_Error Then
                System.Windows.Forms.MessageBox.Show(Ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Change(Timeout.Infinite, 500) stops the progress timer, because a due time of
    ''' Timeout.Infinite means it never fires again.
    ''' </summary>
    Private Sub MCDBurner_OnVerifyDone(ByVal sender As Object, ByVal e As AxMCDBXLib._IMCDBControlEvents_OnVerifyDoneEvent) Handles MCDBurner.OnVerifyDone
        Try
            ' Fills the bar, sets the verify message from ErrorString, stops polling, ejects the
            ' disc and turns Cancel into a Close button, so the form is left in its finished
            ' state.
            pbarProgress.EditValue = pbarProgress.Properties.Maximum
            If e.failed Then
                If MCDBurner.ErrorString = "Aborted by user" Then
                    lblVerifyMessage.Text = "Verification aborted by user."
                Else
                    lblVerifyMessage.Text = "Verification failed."
                End If
                tmrProgress.Change(Timeout.Infinite, 500)
            Else
                lblVerifyMessage.Text = "Verification completed successfully."
            End If
            tmrProgress.Change(Timeout.Infinite, 500)
            MCDBurner.EjectMedium()
            lblMedia.Text = ""
            cmdCancel.Text = "Close"
        Catch Ex As Exception
            If Show_Error Then
                System.Windows.Forms.MessageBox.Show(Ex.ToString)
            End If
        End Try
    End Sub

    Private Sub MCDBurner_OnWriteDone(ByVal sender As Object, ByVal e As AxMCDBXLib._IMCDBControlEvents_OnWriteDoneEvent) Handles MCDBurner.OnWriteDone
        Try
            ' A failure stops polling but leaves the disc in the drive and Cancel unchanged.
            If e.failed Then
                If MCDBurner.ErrorString = "Aborted by user" Then
                    lblMessage.Text = "Burning aborted by user."
                Else
                    lblMessage.Text = "Burning failed. "
                End If
                tmrProgress.Change(Timeout.Infinite, 500)
            Else
                pbarProgress.EditValue = pbarProgress.Properties.Maximum
                lblMessage.Text = "Burning completed successfully."

                ' For verification the bar is reset to the selected size in blocks (300 MB gives
                ' 153600), and polling keeps running so the tick switches to VerifyProgress once
                ' the state becomes verifying; OnVerifyDone stops it later.
                If cbxVerifyDisk.Checked Then
                    pbarProgress.EditValue = 0
                    pbarProgress.Properties.Maximum = CInt(Math.Ceiling(SelectedSize / 2048))
                    MCDBurner.VerifyDisc(True, False)
                    lblVerifyMessage.Text = "Verifying data..."
                Else
                    ' Without verification the job ends here: polling stops, the disc is ejected
                    ' and Burn stays disabled.
                    tmrProgress.Change(Timeout.Infinite, 500)
                    MCDBurner.EjectMedium()
                    cmdBurn.Enabled = False
                    lblMedia.Text = ""
                    cmdCancel.Text = "Close"
                End If
            End If
        Catch Ex As Exception
            If Show_Error Then
                System.Windows.Forms.MessageBox.Show(Ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Runs on the UI thread after Prepare; the bar maximum becomes the prepared ImageSize, against
    ''' which BlocksWritten is then shown.
    ''' </summary>
    Private Sub DelegateInitializeProgressbar()
        Try
            pbarProgress.Visible = True
            pbarProgress.Properties.Maximum = MCDBurner.ImageSize()
            pbarProgress.EditValue = 0
        Catch Ex As Exception
            If Show_Error Then
                System.Windows.Forms.MessageBox.Show(Ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Runs on the UI thread through up and shows the value tmrProgress_Tick stored last.
    ''' </summary>
    Private Sub DelegateUpdateProgressbar()
        Try
            pbarProgress.EditValue = editvalue
        Catch Ex As Exception
            If Show_Error Then
                System.Windows.Forms.MessageBox.Show(Ex.ToString)
            End If
        End Try
    End Sub

End Class
