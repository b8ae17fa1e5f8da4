' Shows audit-trail events in a DevExpress grid in one of two modes chosen by the constructor.
' Given a file id (mode 0), the load handler calls fillGrid, which queries that file's events and
' puts the file name in the title. Without one (mode 1), the load handler only builds empty
' columns. The Show Trail button then runs fillGrid, which appends existing-file, recycle-bin and
' permanently-deleted events into one shared table through three fill methods that must run in
' that order. An optional date range from the two pickers filters all three queries, and the purge
' button deletes older events and then refreshes the grid.
Imports FirebirdSql.Data.Firebird

Public Class frmEventViewer
    Inherits DevExpress.XtraEditors.XtraForm
    Dim strFileID As String
    ''' <summary>
    ''' 0 shows one file's events and 1 shows the combined trail; the load handler and fillGrid
    ''' branch on it, and btnShowTrail_Click switches it to 1.
    ''' </summary>
    Dim mode As Short = 0
    Dim fbCmd As FbCommand
    ''' <summary>
    ''' Recreated on each mode 1 load; all three fill methods append to its "Container" table, so it
    ''' must exist before Fill_Container runs.
    ''' </summary>
    Dim dsEvent As DataSet
    Dim fbAdp As New FbDataAdapter
    Dim sqlStr As String
    ''' <summary>
    ''' Scratch text shared by Fill_Container and Fill_recyclebin while building each row's
    ''' location; it is overwritten row by row.
    ''' </summary>
    Dim path As String
    ''' <summary>
    ''' Gates every error message box in the form; when True, the full exception text, stack trace
    ''' included, is shown.
    ''' </summary>
    Dim Show_Error As Boolean = True

    ''' <summary>
    ''' Opens the form in mode 1 with no file id.
    ''' </summary>
    Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        mode = 1
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Opens the form in mode 0 for the given file; the id is stored before the load handler needs
    ''' it.
    ''' </summary>
    Sub New(ByVal fileid As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        strFileID = fileid
        mode = 0
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Resets the date pickers with the range filter off, then either builds empty columns (mode 1)
    ''' or loads the single file's events (mode 0). Exceptions are caught and shown rather than
    ''' closing the form.
    ''' </summary>
    Private Sub frmEventViewer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MainModule.LoadApplicationIcon(Me)
        Try
            pnAdminView.Location = New System.Drawing.Point(8, 8)
            Me.Text = strDPETitle.Trim + " - Event Viewer"
            'Set from and to initial days and disable individual date fields.
            chkFrom.Checked = False
            dtpTrailFrom.Enabled = False
            dtpTrailto.Enabled = False
            ' Both pickers start at today, so ticking chkFrom without changing them limits the
            ' trail to today's events.
            dtpTrailFrom.EditValue = Date.Now
            dtpTrailto.EditValue = Date.Now
            If mode = 1 Then
                Me.StartPosition = FormStartPosition.CenterScreen
                ' No query runs yet in mode 1; the grid only gets headings until Show Trail is
                ' clicked.
                Grid_Setup()
                btnPrint.Enabled = False
                gvAuditEvents.OptionsCustomization.AllowFilter = False
            Else
                btnPrint.Enabled = False
                fillGrid()
            
            Me.StartPosition = FormStartPosition.CenterScreen
            ' Centres the form horizontally on the primary screen; for example, a 1920-pixel
            ' screen and a 422-pixel form give (1920 - 422) / 2 = 749.
            Me.Left = (Screen.PrimaryScreen.Bounds.Width - Width) / 2
            Me.Top = (Screen.PrimaryScreen.Bounds.Height - Height) / 2
            End If
        Catch exp As Exception
            If Show_Error = True Then
                MessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Builds a five-column empty table whose headings match the mode 1 layout, so the grid shows
    ''' headings before any data; the Status column is then hidden.
    ''' </summary>
    Private Sub Grid_Setup()
        Try
            Dim dt As New DataTable
            Dim i As Integer
            Dim dc As DataColumn
            ' New String(4) gives upper bound 4, which is five elements, matching the five initial
            ' values.
            Dim aryFields As String() = New String(4) {"Status", "File Name", "Date & Time", "Event", "Original Location"}
            For i = 0 To aryFields.Length - 1
                dc = dt.Columns.Add(aryFields(i))
            Next

            gdAuditEvents.DataSource = dt
            gvAuditEvents.Columns(0).VisibleIndex = -1
            gvAuditEvents.Columns(1).Width = 40
            gvAuditEvents.Columns(2).Width = 30
            gvAuditEvents.Columns(3).Width = 30
            gvAuditEvents.Columns(4).Width = 50

        Catch exp As Exception
            If Show_Error = True Then
                MessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Loads the grid for the current mode. Mode 0 runs one parameterised query for a single file.
    ''' Mode 1 merges three queries into one table. Both branches set captions and widths by column
    ''' index, so the query column order must not change.
    ''' </summary>
    Private Sub fillGrid()
        Try
            gvAuditEvents.OptionsCustomization.AllowFilter = True
            If mode = 0 Then
                ' Only the single-file layout, with the admin panel hidden, is shrunk and has its
                ' OK button moved.
                If pnAdminView.Visible = False Then
                    Me.Height = 475
                    gdAuditEvents.Width = 400
                    gdAuditEvents.Height = 380
                    Me.Width = 422
                    Me.Height = 454
                    btnPrint.Left = PanelControl1.Left + 25
                    gdAuditEvents.Location = New System.Drawing.Point(9, 8)
                    ' Centres btnOk vertically under the grid; for example, grid bottom 8 + 380 =
                    ' 388 and form height 454 give fdiff 33, and a 23-pixel button gives (33 - 23)
                    ' / 2 = 5, so top is 393.
                    Dim ptop As Single = (gdAuditEvents.Top + gdAuditEvents.Height)
                    Dim ht As Single = Me.Height
                    Dim fdiff As Single = (ht - ptop) / 2
                    Dim fdiff2 As Single = (fdiff - btnOk.Height) / 2
                    Dim top As Single = ptop + fdiff2
                    btnOk.Location = New System.Drawing.Point(335, top)
                End If
                ' Event codes missing from the CASE, such as 1 or 2, have no ELSE and come back
                ' null, which shows as empty cells. Rows come only for the bound file id, newest
                ' first.
                sqlStr = "select c.filename,e.eventtime ,case e.event when '0' then 'Created'when '3' then 'Checked In'when '4' then 'Checked Out'when '5' then 'Copied'when '6' then 'Moved'when '7' then 'Moved to Recycle Bin'when '8' then 'Permanently Deleted'when '9' then 'Profile Changed'when '10' then 'Renamed'when '11' then 'Restored from Recycle Bin'when '12' then 'Routed'when '13' then 'Create(Scanned)'when '14' then 'Version Changed' when '15' then 'Viewed'when '16' then 'Change AuditTrail'when '17' then 'Overwritten'end Event from auditevent e,container c where c.fileid = e.fileid and e.fileid= @fileid order by e.eventtime desc"

                fbAdp = New FirebirdSql.Data.Firebird.FbDataAdapter(sqlStr, fbcon)
                fbAdp.SelectCommand.Parameters.Add("@fileid", strFileID)
                dsEvent = New DataSet
                dsEvent.Clear()
                ' The result columns are filename, eventtime and Event at indexes 0 to 2, and the
                ' index-based settings below rely on that order.
                fbAdp.Fill(dsEvent, "General")
                gdAuditEvents.DataSource = dsEvent.Tables(0)
                gvAuditEvents.Columns(0).OptionsColumn.ReadOnly = True
                gvAuditEvents.Columns(1).DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
                ' "g" shows a short date plus a short time.
                gvAuditEvents.Columns(1).DisplayFormat.FormatString = "g"
                gvAuditEvents.Columns(1).VisibleIndex = 1
                gvAuditEvents.Columns(2).VisibleIndex = 2
                gvAuditEvents.Columns(0).Caption = "File Name"
                gvAuditEvents.Columns(1).Caption = "Date & Time"
                gvAuditEvents.Columns(2).Caption = "Event"

                gvAuditEvents.Columns(0).VisibleIndex = -1
                gvAuditEvents.Columns(1).Width = 60
                gvAuditEvents.Columns(2).Width = 140
                ' Every row belongs to the same file, so the first row's file name titles the
                ' form; with no rows the title is blank.
                If dsEvent.Tables(0).Rows.Count > 0 Then
                    Me.Text = " Event log - " & dsEvent.Tables(0).Rows(0).Item(0)
                Else
                    Me.Text = " "
                End If

                btnPrint.Enabled = False
            ElseIf mode = 1 Then
                ' Clearing the columns drops the layout from Grid_Setup or an earlier run, so the
                ' grid builds fresh columns from the bound table.
                gvAuditEvents.Columns.Clear()
                dsEvent = New DataSet
                ' The order matters: Fill_recyclebin reads the row count Fill_Container left to
                ' know where its own rows begin. All three append to the same "Container" table.
                Fill_Container()
                Fill_recyclebin()
                Fill_PermanentDel()
                gdAuditEvents.DataSource = dsEvent.Tables("Container")
                ' Each query's ORDER BY orders only its own block of appended rows, so sorting the
                ' eventtime column here orders the merged rows newest first.
                gvAuditEvents.Columns(2).SortOrder = DevExpress.Data.ColumnSortOrder.Descending
                gvAuditEvents.Columns(0).VisibleIndex = -1
                gvAuditEvents.Columns(2).DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
                gvAuditEvents.Columns(2).DisplayFormat.FormatString = "g"
                gvAuditEvents.Columns(2).Caption = "Date & Time"
                gvAuditEvents.Columns(3).Caption = "Event"
                gvAuditEvents.Columns(4).Caption = "Original Location"
                gvAuditEvents.Columns(1).Caption = "File Name"
                gvAuditEvents.Columns(1).Width = 40
                gvAuditEvents.Columns(2).Width = 30
                gvAuditEvents.Columns(3).Width = 30
                gvAuditEvents.Columns(4).Width = 50
                ' Column 5 is drawerid, which is used only during the fill and is hidden when
                ' present.
                If gvAuditEvents.Columns.Count > 5 Then
                    gvAuditEvents.Columns(5).VisibleIndex = -1
                End If
                ' Print is enabled only when the view has rows.
                If gvAuditEvents.RowCount <= 0 Then
                    btnPrint.Enabled = False
                Else
                    btnPrint.Enabled = True
                End If
                optimizeMemory()
            End If
        Catch exp As Exception
            If Show_Error = True Then
                MessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Appends events for files in the container table, then rewrites column 4 from the file id
    ''' into a readable location. GetPath is called once per distinct file id, and later rows for
    ''' the same id reuse that result.
    ''' </summary>
    Private Sub Fill_Container()
        Try
            Dim aryTemp As Array
            'get drawer path
            Dim intI As Integer
            Dim intPathIndex As Integer
            Try
                ' Status is 'C' only for file id '0' and is otherwise 'Existing files'. FilePath
                ' and drawerid both carry the file id here, and FilePath is replaced in the loop
                ' below.
                sqlStr = "select case c.fileid when '0' then 'C' else 'Existing files' end Status,c.filename,e.eventtime ,case e.event when '0' then 'Created'when '3' then 'Checked In'when '4' then 'Checked Out'when '5' then 'Copied'when '6' then 'Moved'when '7' then 'Moved to Recycle Bin'when '8' then 'Permanently Deleted'when '9' then 'Profile Changed'when '10' then 'Renamed'when '11' then 'Restored from Recycle Bin'when '12' then 'Routed'when '13' then 'Create(Scanned)'when '14' then 'Version Changed' when '15' then 'Viewed'when '16' then 'Change AuditTrail'when '17' then 'Overwritten'end Event,e.fileid as FilePath,c.fileid drawerid from auditevent e,container c where (c.fileid = e.fileid)"
                
                If chkFrom.Checked = True Then
                    ' The date condition is added before ORDER BY so the clause order stays valid.
                    sqlStr += " and (e.eventtime between @trailfrom and @trailto)"
                End If
                sqlStr += " Order by e.eventtime desc"
               
                fbAdp = New FirebirdSql.Data.Firebird.FbDataAdapter(sqlStr, fbcon)
                If chkFrom.Checked = True Then
                    ' The From bound drops the time of day; for example, a From value of the 3rd
                    ' at 14:20 becomes the 3rd at 00:00.
                    fbAdp.SelectCommand.Parameters.Add("@trailfrom", CDate(dtpTrailFrom.EditValue).Date)
                    ' Uses the last instant of the To date. For example, a To date of the 5th
                    ' gives the 5th at 23:59:59.9999, so BETWEEN covers that whole day.
                    fbAdp.SelectCommand.Parameters.Add("@trailto", dtpTrailto.DateTime.Date.AddDays(1).AddTicks(-1000))
                End If
                fbAdp.Fill(dsEvent, "Container")

                Dim aryFileIDs As New ArrayList()
                Dim aryRowIndex As New ArrayList()
                For intI = 0 To dsEvent.Tables("Container").Rows.Count - 1
                    ' aryFileIDs holds each file id seen so far, and aryRowIndex holds the matching
                    ' first row index at the same position. The two lists must stay in step.
                    intPathIndex = aryFileIDs.IndexOf(dsEvent.Tables("Container").Rows(intI).Item("Filepath"))
                    If intPathIndex = -1 Then
                        ' GetPath's result is split on ">". Part 0 must begin with a ten-character
                        ' drawer id, and part 1 holds a path whose last segment is dropped below.
                        aryTemp = Split(MainModule.GetPath(dsEvent.Tables("Container").Rows(intI).Item("Filepath"), dsEvent.Tables("Container").Rows(intI).Item("filename"), 0), ">")
                        path = aryTemp(1)
                        aryFileIDs.Add(dsEvent.Tables("Container").Rows(intI).Item("Filepath"))
                        aryRowIndex.Add(intI)
                        ' Cuts the last backslash segment, so "X\Y\doc.pdf" becomes "X\Y". With no
                        ' backslash, LastIndexOf gives -1 and Substring throws, which the inner
                        ' Catch shows.
                        path = path.Substring(0, path.LastIndexOf("\"))

                        ' Only the first ten characters are compared with the fixed drawer id to
                        ' choose which of the two prefixes is added.
                        If (aryTemp(0).ToString.Substring(0, 10) = "FD00000001") Then
                            dsEvent.Tables("Container").Rows(intI).Item(4) = "Safevault\" + path
                        Else
                            dsEvent.Tables("Container").Rows(intI).Item(4) = "Melranex\" + path
                        End If
                    Else
                        ' Column 4 of the first matching row has already been rewritten, so this
                        ' copies the finished location rather than the raw file id.
                        dsEvent.Tables("Container").Rows(intI).Item(4) = dsEvent.Tables("Container").Rows(CInt(aryRowIndex(intPathIndex))).Item("Filepath")
                    End If
                Next
            Catch exp As Exception
                If Show_Error = True Then
                    MessageBox.Show(exp.ToString)
                End If
            End Try

        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Appends events for files in the recycle bin (folderflag '0'), then prefixes each new row's
    ''' namepath with a location based on its own drawerid column.
    ''' </summary>
    Private Sub Fill_recyclebin()

        ' Captured before the fill so the loop below touches only rows this method adds. This
        ' relies on Fill_Container having already created the table.
        Dim RowIndex As Integer = dsEvent.Tables("Container").Rows.Count
        Try
            Dim i As Integer
            Try
                sqlStr = "select case r.file_folderid when '0' then 'R' " & _
                         "else 'Files in Recyclebin' end Status,r.filefoldername as filename," & _
                         "e.eventtime ,case e.event when '0' then 'Created'when '3' then 'Checked In'" & _
                         "when '4' then 'Checked Out'when '5' then 'Copied'when '6' then 'Moved'" & _
                         "when '7' then 'Moved to Recycle Bin'when '8' then 'Permanently Deleted'" & _
                         "when '9' then 'Profile Changed'when '10' then 'Renamed'" & _
                         "when '11' then 'Restored from Recycle Bin'when '12' then 'Routed'when '13'" & _
                         " then 'Create(Scanned)'when '14' then 'Version Changed' when '15' then 'Viewed'" & _
                         "when '16' then 'Change AuditTrail'when '17' then 'Overwritten'end Event," & _
                         "r.namepath as Filepath,r.drawerid from auditevent e,recyclebin r where " & _
                         "(r.file_folderid = e.fileid and r.folderflag='0')"
                If chkFrom.Checked = True Then
                    sqlStr += " and (e.eventtime between @trailfrom and @trailto)"
                End If
                sqlStr += " Order by e.eventtime desc"
                fbAdp = New FirebirdSql.Data.Firebird.FbDataAdapter(sqlStr, fbcon)
                If chkFrom.Checked = True Then
                    fbAdp.SelectCommand.Parameters.Add("@trailfrom", CDate(dtpTrailFrom.EditValue).Date)
                    fbAdp.SelectCommand.Parameters.Add("@trailto", dtpTrailto.DateTime.Date.AddDays(1).AddTicks(-1000))
                End If
                fbAdp.Fill(dsEvent, "Container")


                ' i is an Integer, so this loop covers every row of the combined table.
                For i = RowIndex To dsEvent.Tables("Container").Rows.Count - 1
                    ' Filepath here is the recycle bin's namepath, so no GetPath call is needed;
                    ' the last segment is cut as in Fill_Container.
                    path = dsEvent.Tables("Container").Rows(i).Item("Filepath")
                    path = path.Substring(0, path.LastIndexOf("\"))

                    ' Compares the whole drawerid value, unlike Fill_Container, which compares a
                    ' ten-character prefix.
                    If dsEvent.Tables("Container").Rows(i).Item("drawerid") = "FD00000001" Then
                        dsEvent.Tables("Container").Rows(i).Item(4) = "Safevault\" + path
                    Else
                        dsEvent.Tables("Container").Rows(i).Item(4) = "Melranex\" + path
                    End If

                Next
            Catch exp As Exception
                If Show_Error = True Then
                    MessageBox.Show(exp.ToString)
                End If
            End Try

        Finally
        End Try

    End Sub
    ''' <summary>
    ''' Appends events from the permanent-deletion trail, which carries its own file name and path,
    ''' so no join is needed. Its drawerid column repeats the file name.
    ''' </summary>
    Private Sub Fill_PermanentDel()
        Try
            Try
                ' All three queries return the same six column names in the same order, so each
                ' Fill appends to the one "Container" table. Filepath is shown here as stored,
                ' without the Safevault or Melranex prefix.
                sqlStr = "select case filename when '0' then 'D' else 'Deleted files' end Status,e.filename as filename,e.eventtime ,case e.event when '0' then 'Created'when '3' then 'Checked In'when '4' then 'Checked Out'when '5' then 'Copied'when '6' then 'Moved'when '7' then 'Moved to Recycle Bin'when '8' then 'Permanently Deleted'when '9' then 'Profile Changed'when '10' then 'Renamed'when '11' then 'Restored from Recycle Bin'when '12' then 'Routed'when '13' then 'Create(Scanned)'when '14' then 'Version Changed' when '15' then 'Viewed'when '16' then 'Change AuditTrail'when '17' then 'Overwritten'end Event,e.Filepath,e.filename as drawerid from Permanentdeltrail e"
                If chkFrom.Checked = True Then
                    ' This query has no other WHERE clause, so the date condition starts one
                    ' instead of adding AND.
                    sqlStr += " where (e.eventtime between @trailfrom and @trailto)"
                End If
                sqlStr += " Order by e.eventtime desc"

                fbAdp = New FirebirdSql.Data.Firebird.FbDataAdapter(sqlStr, fbcon)
                If chkFrom.Checked = True Then
                    fbAdp.SelectCommand.Parameters.Add("@trailfrom", CDate(dtpTrailFrom.EditValue).Date)
                    fbAdp.SelectCommand.Parameters.Add("@trailto", dtpTrailto.DateTime.Date.AddDays(1).AddTicks(-1000))
                End If
                fbAdp.Fill(dsEvent, "Container")


            Catch exp As Exception
                If Show_Error = True Then
                    MessageBox.Show(exp.ToString)
                End If
            End Try

        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Only enables or disables the pickers; each query reads chkFrom.Checked again when it runs.
    ''' </summary>
    Private Sub chkFrom_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFrom.CheckedChanged
        Try
            If chkFrom.Checked = True Then
                dtpTrailFrom.Enabled = True
                dtpTrailto.Enabled = True
            Else
                dtpTrailFrom.Enabled = False
                dtpTrailto.Enabled = False
            End If
        Catch exp As Exception
            If Show_Error = True Then
                MessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Switches to mode 1 and reloads the merged trail. Both pickers must hold a value even when
    ''' the date filter is off.
    ''' </summary>
    Private Sub btnShowTrail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowTrail.Click
        Try
            mode = 1
            If dtpTrailFrom.EditValue Is Nothing Then
                DevExpress.XtraEditors.XtraMessageBox.Show("Please select a valid From date!", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If dtpTrailto.EditValue Is Nothing Then
                DevExpress.XtraEditors.XtraMessageBox.Show("Please select a valid To date!", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            fillGrid()
        Catch exp As Exception
            If Show_Error = True Then
                MessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub

    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        ' Printing of the current grid view is handed to MainModule.Grid_Print.
        MainModule.Grid_Print(gvAuditEvents, gdAuditEvents, True)
    End Sub

    ''' <summary>
    ''' Shows the purge controls only while chkPurge is ticked.
    ''' </summary>
    Private Sub chkPurge_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPurge.CheckedChanged
        If chkPurge.Checked = True Then
            grpPurge.Visible = True
        Else
            grpPurge.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' After confirmation, deletes rows dated before midnight at the start of the purge date from
    ''' both auditevent and permanentdeltrail. For example, a purge date of the 10th removes events
    ''' up to the end of the 9th and keeps the 10th.
    ''' </summary>
    Private Sub cmdPurge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPurge.Click
        Try
            If Trim(dtpPurgeDate.Text) <> "" AndAlso IsDate(dtpPurgeDate.DateTime) Then
                If DevExpress.XtraEditors.XtraMessageBox.Show("Are you sure you want to continue?", MainModule.strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    Dim fbCmd As New FirebirdSql.Data.Firebird.FbCommand
                    Try
                    fbCmd.Connection = fbcon
                    fbCmd.CommandText = "delete from auditevent where auditevent.eventtime < @purgedate"
                    fbCmd.Parameters.Add("@purgedate", dtpPurgeDate.DateTime.Date)
                    fbCmd.ExecuteNonQuery()
                    fbCmd.CommandText = "delete from permanentdeltrail where eventtime < @purgedate"
                    ' The @purgedate parameter added above stays on the command, so the second
                    ' delete uses the same cutoff.
                    fbCmd.ExecuteNonQuery()
                    DevExpress.XtraEditors.XtraMessageBox.Show("Audit log events older than " & dtpPurgeDate.DateTime & " purged successfully.", MainModule.strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Finally
                        ' Runs even if a delete fails; that exception then reaches the outer
                        ' Catch, and the refresh below is skipped.
                        fbCmd.Dispose()
                    End Try
                    ' The refresh reuses the Show Trail handler, so the form switches to mode 1
                    ' even if it was opened for one file.
                    btnShowTrail_Click(sender, e)
                End If
            Else
                DevExpress.XtraEditors.XtraMessageBox.Show("Enter purge date to performe requested operation", MainModule.strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                dtpPurgeDate.Focus()
            End If
        Catch exp As Exception
            If Show_Error = True Then
                MessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub
End Class
