' Rebuilds the embedded Firebird repository file by backing it up and restoring it, and lets the
' user run, skip, postpone or cancel that work. Diskcheck must run first: it sets tmpDirPath to a
' drive root with room for the backup, or sets closewin when no drive has room. StartOptmize, run
' on the ThOpt thread, renames the live file aside and backs it up into parts of up to 1 GB under
' tmpDirPath. It then restores those parts into a fresh file, reports the new size and advances
' the stored next-optimization date. The caption of btnStart acts as the form's state: a click
' starts a clsOptimize run, closes the form or aborts ThOpt.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports FirebirdSql.Data.Firebird
Imports FirebirdSql.Data.Firebird.Services

Partial Public Class frmoptimize
    Inherits DevExpress.XtraEditors.XtraForm
    ''' <summary>
    ''' Declared WithEvents so the ServiceOutput handlers below attach to whichever instance
    ''' StartOptmize assigns.
    ''' </summary>
    Friend WithEvents fbirdbackup As FirebirdSql.Data.Firebird.Services.FbBackup
    Friend WithEvents fbirdrestore As FirebirdSql.Data.Firebird.Services.FbRestore
    ''' <summary>
    ''' True only from configuring the backup until the backup phase ends; reset before the restore
    ''' starts.
    ''' </summary>
    Friend ProcBackup As Boolean = False
    ''' <summary>
    ''' Runs StartOptmize; btnStart_Click aborts it only while its state is Running.
    ''' </summary>
    Friend ThOpt As New Threading.Thread(AddressOf StartOptmize)
    ''' <summary>
    ''' Set when the measured size passes 1024 MB so the label shows GB; reset right after use.
    ''' </summary>
    Public bolGb As Boolean = False
    Dim optmDate As DateTime
    ''' <summary>
    ''' Set by Diskcheck to a drive root ending in a backslash and used as the path prefix for the
    ''' backup parts. StartOptmize's Finally clears it, so each pass needs Diskcheck to set it
    ''' again.
    ''' </summary>
    Dim tmpDirPath As String = Nothing
    ''' <summary>
    ''' Byte size of the live database file as measured by Diskcheck.
    ''' </summary>
    Dim dbsize As Double
    ''' <summary>
    ''' Set by Diskcheck when no drive has enough free space.
    ''' </summary>
    Dim closewin As Boolean
    ''' <summary>
    ''' Guards the Close branch of btnStart_Click while the Closing handler clicks the button, so
    ''' Me.Close is not called again from inside closing.
    ''' </summary>
    Dim closingNow As Boolean

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        AddHandler Me.Load, AddressOf frmoptimize_Load
    End Sub

    Private Sub frmoptimize_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Text = strDPETitle.Trim & " - Optimize Repository"
        LoadApplicationIcon(Me)
    End Sub

    Private Sub StartOptmize()

        Dim bkFile As FbBackupFile
        Dim fcsb As New FbConnectionStringBuilder
        Dim bakFileSize As Double
        Dim i As Integer
        Dim bkfname As String
        Dim colBackupFiles As New Collection
        Dim l As Integer
        Dim bkpath As String
        Dim BufferSize As Long
        Dim bkFileName As String = "_tmpdocsbk"
        Dim renamed As Boolean = False

        ' Size in bytes of the live file. It bounds the progress bar at twice the size, half for
        ' backup and half for restore, and decides how many backup parts are needed.
        bakFileSize = FileLen(Application.StartupPath & "\tab\dvpsdb.fdb")


        bkFile = New FbBackupFile(tmpDirPath & bkFileName, CInt(Math.Min(bakFileSize, Integer.MaxValue)))
        i = 0
        l = 0

        Try
            Application.DoEvents()
            pbcOpt.Properties.Maximum = CInt(Math.Min(bakFileSize * 2, Integer.MaxValue))
            ' The live file is backed up under its new name. renamed records that this run moved
            ' it, so the Catch only puts back a file this run moved.
            Rename(Application.StartupPath & "\tab\dvpsdb.fdb", Application.StartupPath & "\tab\restorepoint.111")
            renamed = True

            fcsb.Database = Application.StartupPath & "\tab\restorepoint.111"
            fcsb.UserID = "SYSDBA"
            fcsb.Password = dbPwd
            fcsb.ServerType = FbServerType.Embedded
            fcsb.Dialect = 3
            ProcBackup = True

            fbirdbackup = New FbBackup()
            fbirdbackup.ConnectionString = fcsb.ToString()
            fbirdbackup.Verbose = True
            fbirdbackup.Options = FbBackupFlags.IgnoreLimbo

            ' Each backup part holds at most 1073741824 bytes (1 GB); a smaller database uses one
            ' part of its own size.
            If bakFileSize < 1073741824 Then
                BufferSize = bakFileSize
            Else
                BufferSize = 1073741824
            End If

            ' Parts are named _tmpdocsbk.gbk, _tmpdocsbk1.gbk, _tmpdocsbk2.gbk and so on. A
            ' 2684354560-byte file leaves 1610612736, then 536870912, then -536870912 bytes,
            ' giving i = 3 parts. The test comes after the body, so even a zero-byte file gets one
            ' part; i is reused for the restore list and the cleanup.
            Do
                bkpath = tmpDirPath & bkFileName & IIf(i > 0, i, "") & ".gbk"
                colBackupFiles.Add(New FbBackupFile(bkpath, BufferSize))
                bakFileSize -= BufferSize
                i += 1
            Loop Until bakFileSize <= 0

            fbirdbackup.BackupFiles.AddRange(colBackupFiles)
            Application.DoEvents()
            fbirdbackup.Execute()
            optimizeMemory()

            ' Marks the backup half of the progress bar as done.
            pbcOpt.EditValue = pbcOpt.Properties.Maximum / 2
            ProcBackup = False
            fbirdrestore = New FbRestore

            ' Rebuilds the same part names in the same order, so the restore reads them back as
            ' one backup.
            For l = 0 To (i - 1)
                bkfname = tmpDirPath & bkFileName & IIf(l > 0, l, "") & ".gbk"
                fbirdrestore.BackupFiles.Add(New FbBackupFile(bkfname, BufferSize))
            Next

            ' Create builds a new database file at the original path with 8192-byte pages; the
            ' moved copy is deleted only after Execute returns.
            fbirdrestore.Options = FbRestoreFlags.Create
            fbirdrestore.PageSize = 8192
            fbirdrestore.Verbose = True
            fcsb.Database = Application.StartupPath & "\tab\DvpSDB.FDB"
            fbirdrestore.ConnectionString = fcsb.ToString()
            Application.DoEvents()
            fbirdrestore.Execute()
            optimizeMemory()
            IO.File.Delete(Application.StartupPath & "\tab\restorepoint.111")


            ' Converts bytes to MB, and above 1024 MB once more to GB. For example 1610612736
            ' bytes is 1536 MB, shown as 1.5 GB.
            bakFileSize = FileLen(Application.StartupPath & "\tab\dvpsdb.fdb")
            bakFileSize /= 1024
            bakFileSize /= 1024

            If bakFileSize > 1024 Then
                bolGb = True
                bakFileSize /= 1024
            End If

            ' lblrepBefore still holds the size-before text here, so it is copied into the
            ' progress label before being overwritten with the size after.
            lblprogress.Text = "Optimization completed." & vbCrLf & vbCrLf & lblrepBefore.Text

            If bolGb = True Then
                bolGb = False
                lblrepBefore.Text = "Document repository size after optimization: " & Math.Round(bakFileSize, 2).ToString() & " GB"
            Else
                lblrepBefore.Text = "Document repository size after optimization: " & Math.Round(bakFileSize, 2).ToString() & " MB"
            End If

            ' With btnSkip visible, the stored date moves forward by 1, 2 or 4 months for an
            ' Optmonth starting with 0, 1 or 2; any other first character leaves it unchanged. The
            ' local optmDate hides the field of the same name.
            If btnSkip.Visible = True Then
                Dim optmDate As DateTime = DateValue(getXml("Optdate"))
                Dim optmMonth As String = getXml("Optmonth").ToString.Substring(0, 1)

                If optmMonth = "0" Then
                    optmDate = DateAdd(DateInterval.Month, 1, optmDate)
                ElseIf optmMonth = "1" Then
                    optmDate = DateAdd(DateInterval.Month, 2, optmDate)
                ElseIf optmMonth = "2" Then
                    optmDate = DateAdd(DateInterval.Month, 4, optmDate)
                End If

                editXml("Optdate", Format(optmDate, "MM/dd/yyyy").ToString)
            End If

            ' fbcon is reopened on success and on each error path below.
            If fbcon.State = ConnectionState.Closed Then
                fbcon.Open()
            End If

        Catch ex1 As Exception
            ' Only error number 5 gets the abort message. Any other error shows its text. Either
            ' way, a live file that this run renamed gets its name back below.
            Select Case Err.Number
                Case 5
                    Windows.Forms.MessageBox.Show(Me, "Optimization aborted by user.", "Melranex", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    lblprogress.Text = vbCrLf & vbCrLf & "Optimization aborted by user"
                    btnStart.Enabled = True
                    Me.Enabled = True
                    If fbcon.State = ConnectionState.Closed Then
                          fbcon.Open()
                    End If
                Case Else
                    Windows.Forms.MessageBox.Show(Me, "Optimization failed." & vbCrLf & ex1.Message, "Melranex", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    If fbcon.State = ConnectionState.Closed Then
                        fbcon.Open()
                    End If
            End Select
            ' Only a file renamed by this run is put back; a restorepoint.111 left by an earlier run
            ' is not touched.
            Try
                ' The half-built file at the original path is deleted first, since Rename fails
                ' when the target exists.
                If renamed AndAlso IO.File.Exists(Application.StartupPath & "\tab\restorepoint.111") Then
                    If IO.File.Exists(Application.StartupPath & "\tab\dvpsdb.fdb") Then
                        IO.File.Delete(Application.StartupPath & "\tab\dvpsdb.fdb")
                    End If
                    Rename(Application.StartupPath & "\tab\restorepoint.111", Application.StartupPath & "\tab\dvpsdb.fdb")
                End If
            Catch ex2 As Exception
                If Show_Error = True Then MessageBox.Show(ex2.ToString)
            End Try
        Finally
            ' Runs whether or not the pass succeeded, deleting each part path rebuilt from i; the
            ' caption change makes the next click close the form.
            For l = 0 To (i - 1)
                bkpath = tmpDirPath & bkFileName & IIf(l > 0, l, "") & ".gbk"
                IO.File.Delete(bkpath)
            Next
            btnStart.Text = "&Close"
            tmpDirPath = Nothing
        End Try

    End Sub

    Private Sub btnStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStart.Click
        Try


            btnSkip.Enabled = False
            btnRemind.Enabled = False

            
            ' Start runs clsOptimize under a wait dialog, Close closes the form, and Cancel aborts
            ' ThOpt after the user confirms.
            If btnStart.Text = "&Start Now ..." Then

                Dim progressfrm As New WaitDialogForm("", "Optimization is in progress." + vbCrLf + "Please wait...", New System.Drawing.Size(250, 75), Me)
                Try
                    Dim optm As New clsOptimize(getXml("docslocation") & "Docs")
                    optm.Optimize(False)
                    btnStart.Text = "&Close"
                    btnStart.Enabled = False
                    ' Next date is today plus the number of months given by the first character of
                    ' Optmonth, so "3" gives three months; Val yields 0 for a non-digit, which
                    ' leaves the date at today.
                    editXml("Optdate", Format(DateAdd(DateInterval.Month, Val(getXml("Optmonth").ToString.Substring(0, 1)), Today.Date), "MM/dd/yyyy").ToString)
                Finally
                    progressfrm.Close()
                End Try
                btnStart.Enabled = True
            ElseIf btnStart.Text = "&Close" Then
                If Not closingNow Then Me.Close()
            ElseIf btnStart.Text = "&Cancel" Then
                If XtraMessageBox.Show(Message("A197") & vbCrLf & vbCrLf & Message("A198"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                    ' Abort is only tried on a running thread. The form is disabled and the button
                    ' switched to Close while StartOptmize's Catch and Finally run on that thread.
                    If ThOpt.ThreadState = Threading.ThreadState.Running Then
                        lblprogress.Text = vbCrLf & vbCrLf & "Cancelling optimization  ..."
                        pbcOpt.Visible = False
                        ThOpt.Abort()
                        btnStart.Enabled = False
                        btnStart.Text = "&Close"
                        Me.Enabled = False



                    End If
                End If
            End If

        Catch ex1 As Exception
            Select Case Err.Number
                Case 5
                    XtraMessageBox.Show(Me, Message("A196"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    pbcOpt.Visible = False
            End Select
        End Try
    End Sub

    Private Sub btnRemind_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemind.Click
        Try
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub


    Private Sub btnSkip_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSkip.Click

        Try

            ' Same next-date rule as the Start branch, then closes without optimizing.
            editXml("Optdate", Format(DateAdd(DateInterval.Month, Val(getXml("Optmonth").ToString.Substring(0, 1)), Today.Date), "MM/dd/yyyy").ToString)
            Me.Close()
        Catch ex As Exception


        End Try
    End Sub

    Private Sub frmoptimize_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        Try
            ' Clicking the Close-captioned button here reaches btnStart_Click with closingNow set,
            ' so it does not call Me.Close a second time.
            If btnStart.Text = "&Close" Then
                closingNow = True
                btnStart.PerformClick()
                closingNow = False
                Exit Sub
            End If
            If objMain Is Nothing Then
                Exit Sub
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Pumps window messages on each verbose line the backup reports, keeping the form responsive
    ''' during Execute.
    ''' </summary>
    Private Sub fbirdbackup_ServiceOutput(ByVal sender As Object, ByVal e As ServiceOutputEventArgs) Handles fbirdbackup.ServiceOutput
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Same message pumping for each verbose line of the restore.
    ''' </summary>
    Private Sub fbirdrestore_ServiceOutput(ByVal sender As Object, ByVal e As ServiceOutputEventArgs) Handles fbirdrestore.ServiceOutput
        Application.DoEvents()
    End Sub

    Private Sub frmoptimize_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Try
            ' Re-enables an owning form once this form has closed.
            If Not Me.Owner Is Nothing Then
                Me.Owner.Enabled = True
            End If
        Catch ex1 As Exception
            If Show_Error = True Then MessageBox.Show(ex1.ToString)
        End Try
    End Sub
    Public Sub Diskcheck()

        Try

            Dim strDriveType As String
            Dim WMIGet As System.Management.ManagementObject

            ' The first two characters of the startup path, such as "C:", name the drive holding
            ' the database.
            Dim curdrive As String = Application.StartupPath.Substring(0, 2)
            dbsize = FileLen(Application.StartupPath & "\tab\dvpsdb.fdb")
            Dim Drives() As String = System.IO.Directory.GetLogicalDrives()
            Dim x As Integer
            Dim blnBackupOnDbDrive As Boolean = False
            WMIGet = New System.Management.ManagementObject("win32_logicaldisk.deviceid='" + curdrive + "'")
            WMIGet.Get()
            ' More than twice the database size free keeps the backup on the database's own drive.
            ' More than once but not twice sends the search to other drives; otherwise the check
            ' stops. For a 3 GB file with 5 GB free, 5 > 3 but 5 is not > 6, so other drives are
            ' checked.
            If CLng(CULng(WMIGet("FreeSpace")).ToString()) > dbsize Then
                If CLng(CULng(WMIGet("FreeSpace")).ToString()) > (dbsize + dbsize) Then
                    tmpDirPath = curdrive & "\"
                    blnBackupOnDbDrive = True
                End If
            Else
                Windows.Forms.MessageBox.Show(Me, "Not enough disk space to perform the required operation.", "Melranex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                closewin = True
                Exit Sub
            End If
            If blnBackupOnDbDrive = False Then
                ' Takes the first other drive whose WMI DriveType is 3 (local disk) or 4 (network
                ' drive) and has more free space than the database; its root, such as "D:\",
                ' becomes tmpDirPath.
                For x = 0 To Drives.Length - 1
                    If Drives(x).Substring(0, 2) <> curdrive Then
                        WMIGet = New System.Management.ManagementObject("win32_logicaldisk.deviceid='" + Drives(x).Substring(0, 2) + "'")
                        WMIGet.Get()
                        strDriveType = WMIGet("DriveType").ToString
                        If strDriveType = 3 Or strDriveType = 4 Then
                            If CLng(CULng(WMIGet("FreeSpace")).ToString()) > dbsize Then
                                tmpDirPath = Drives(x)
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If
        

            ' tmpDirPath still Nothing means no drive qualified.
            If tmpDirPath Is Nothing Then
                Windows.Forms.MessageBox.Show(Me, "Not enough disk space to perform the required operation.", "Melranex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                closewin = True
                Exit Sub
            End If

        Catch ex1 As Exception

            If Show_Error = True Then MessageBox.Show(ex1.ToString)

        End Try
    End Sub
    ''' <summary>
    ''' Writes the part count as the first line and the file name as the second to TargetLocation,
    ''' replacing any existing file there.
    ''' </summary>
    Private Sub Writeconfig(ByVal fname As String, ByVal strNoofParts As String, ByVal TargetLocation As String)
        Try
            Dim sw As IO.StreamWriter = IO.File.CreateText(TargetLocation)
            sw.WriteLine(strNoofParts)
            sw.WriteLine(fname)

            sw.Close()

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        Finally

        End Try
    End Sub
End Class
