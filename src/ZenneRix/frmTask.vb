' Shows a dialog for creating, editing or viewing a task, saved to a Firebird database through
' stored procedures. The constructors set the mode and the starting layout. Load fills the
' controls from TASKREADER and makes them read-only according to the status, and Save turns the
' controls back into TASKMANIPULATION parameters. Attached documents live in two parallel lists:
' lbDocuments shows the names with icons, and the documents ArrayList holds the matching id
' strings at the same index. Remove, Save and open all depend on those two lists staying aligned,
' and double-clicking a document opens the stored file and records the access.
Imports System.IO
Imports DevExpress.XtraEditors
Imports FirebirdSql.Data.Firebird
Public Class frmTask
    Inherits DevExpress.XtraEditors.XtraForm
    ''' <summary>
    ''' Chooses INSERT or UPDATE in Save, decides whether Load reads a task row, and decides whether
    ''' Closed closes the shared reader.
    ''' </summary>
    Dim blnNewTask As Boolean
    ''' <summary>
    ''' Passed in when editing; for a new task it stays Nothing until Save assigns the next id from
    ''' GetMaxNo.
    ''' </summary>
    Dim strTaskId As String
    Dim strUserOROwnerName As String
    ''' <summary>
    ''' Shared reader: Load uses it for the task row and open reuses it for file info, so only one
    ''' of them can hold it open at a time.
    ''' </summary>
    Dim fbredTask As FirebirdSql.Data.Firebird.FbDataReader
    Dim dsetTask As New DataSet
    Dim fbdaTask As New FbDataAdapter
    ''' <summary>
    ''' Reused for every query in this form, so each use resets CommandText and clears Parameters
    ''' before adding its own.
    ''' </summary>
    Dim fbcomTask As New FbCommand
    Dim strQuery As String
    Dim TaskMember As New ArrayList
    Dim TaskMemberId As New Collection
    Dim MemberName As New ArrayList
    Dim userid As New ArrayList
    Dim username As New ArrayList
    Dim i As Int16

    ''' <summary>
    ''' Holds the id string for each entry of lbDocuments.Items at the same index; AddDocs,
    ''' cmdRemove_Click and cmdRemoveAll_Click change both lists together.
    ''' </summary>
    Dim documents As New ArrayList
    ''' <summary>
    ''' Filled during Load with the first part of each resolved document text, next to the entries
    ''' added to documents.
    ''' </summary>
    Dim RoutedDocuments As New ArrayList
    Dim chUserNoteFlag As Char = "N"c
    Dim chOwnerNoteFlag As Char = "N"c
    Dim chNewTaskFlag As Char = "N"c
    'these variables are for listing the image in listview with respect to their extensions
    Dim HitPoint As New Point
    Dim folImagelist As New ImageList
    ''' <summary>
    ''' Starting value for nidx; while it is -1, AddDocs and filliconitem look up or create an icon,
    ''' and they reset nidx to it afterwards.
    ''' </summary>
    Dim idx As Int16 = -1
    'with the help of this variable we are verifying whether an icon for the extension is already there or not
    Dim nidx As Int32 = -1
    ' the help of this we are adding the image in imagelist of the treeview.
    Dim objmyimg As New clsGetIcon
    ''' <summary>
    ''' 'C' leaves the form editable, 'D' locks everything except cbxDone and Save, and 'F' locks
    ''' everything and disables Save.
    ''' </summary>
    Dim chStatus As Char
    ''' <summary>
    ''' A new task hides cbxDone, so the documents row and the buttons sit 27 pixels higher than in
    ''' edit mode (258/285 against 312), and the form is 346 high instead of 373. The documents
    ''' group starts hidden and appears only through cbxDocuments_CheckedChanged.
    ''' </summary>
    Public Sub New(ByVal NewTask As Boolean, Optional ByVal TaskId As String = Nothing, Optional ByVal status As Char = "C"c)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        blnNewTask = NewTask
        strTaskId = TaskId
        InitializeComponent()
        gbxDocuments.Visible = False
        If blnNewTask = True Then
            cbxDone.Visible = False
            cbxDocuments.Top = 258
            gbxDocuments.Top = 285
            cmdSave.Top = 285
            cmdCancel.Top = 285
            Me.Height = 346
        Else
            cmdSave.Top = 312
            cmdCancel.Top = 312
            Me.Height = 373
        End If
        chStatus = status

        ' cmdSave_Click has no Handles clause, so this line is what connects it to the Save
        ' button.
        AddHandler cmdSave.Click, AddressOf cmdSave_Click
    End Sub
    ''' <summary>
    ''' Opens a new task with documents already attached. DocumentsId is a comma-separated list of
    ''' file ids, so "A,B" runs two lookups. Checking cbxDocuments first fires its CheckedChanged
    ''' handler, which shows the documents group and enlarges the form.
    ''' </summary>
    Public Sub New(ByVal DocumentsId As String)
        Me.New(True, Nothing, "C"c)
        cbxDocuments.Checked = True
        Dim objdeldir As New clsDeleteFileFolders("")
        Dim ArrDocID() As String
        Dim strDocName As String
        ArrDocID = DocumentsId.Split(",")
        For i As Byte = 0 To ArrDocID.Length - 1
            fbcomTask.CommandText = "select filename from container where fileid=@fileid"
            fbcomTask.Parameters.Clear()
            fbcomTask.Parameters.Add("@fileid", ArrDocID(i))
            fbcomTask.Connection = fbcon
            ' The scalar filename and the id go to GetPath, and its text is split at the first
            ' ">": the part after it is shown under "Melranex\" and the part before it is stored
            ' in documents.
            strDocName = GetPath(ArrDocID(i), fbcomTask.ExecuteScalar, 0, Nothing)
            AddDocs("Melranex\" & strDocName.Substring(strDocName.IndexOf(">") + 1), strDocName.Substring(0, strDocName.IndexOf(">")))
        Next
    End Sub

    ''' <summary>
    ''' Turning the reminder on fills both pickers with the current date and time; turning it off
    ''' empties them. Save reads the checkbox, not the pickers, to decide whether to send nulls.
    ''' </summary>
    Private Sub cbxReminder_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxReminder.CheckedChanged
        If cbxReminder.Checked = True Then
            Me.pnlReminder.Enabled = True
            dtpReminderDate.EditValue = Now
            dtpReminderTime.EditValue = Now
        Else
            Me.pnlReminder.Enabled = False
            dtpReminderDate.EditValue = Nothing
            dtpReminderTime.EditValue = Nothing
        End If
    End Sub

    Private Sub cbxRepeatTask_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxRepeatTask.CheckedChanged
        If cbxRepeatTask.Checked = True Then
            rbtnTaskRecurrence.Enabled = True
        Else
            rbtnTaskRecurrence.Enabled = False
        End If
    End Sub

    Private Sub frmTask_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            LoadApplicationIcon(Me)
            folImagelist = objMain.imgFolder
            ' With fewer than 14 images, fileListcoll gets one entry plus one per image after the
            ' first. For example, 10 images add 10 entries, and an empty image list still adds
            ' one.
            If folImagelist.Images.Count < 14 Then
                fileListcoll.Add("", Nothing, Nothing, Nothing)
                For i As Integer = 0 To folImagelist.Images.Count - 2
                    fileListcoll.Add("", Nothing, Nothing, Nothing)
                Next
            End If
            If chStatus = "C"c Then
                If blnNewTask = True Then
                    Me.Text = strDPETitle.Trim & " - New Task"
                Else
                    Me.Text = strDPETitle.Trim & " - Edit Task"
                End If
            ElseIf chStatus = "D"c Then
                txtTaskTitle.Properties.ReadOnly = True
                dtpDueDate.Properties.ReadOnly = True
                rbtnPriority.Properties.ReadOnly = True
                cbxReminder.Properties.ReadOnly = True
                dtpReminderDate.Properties.ReadOnly = True
                dtpReminderTime.Properties.ReadOnly = True
                cbxRepeatTask.Properties.ReadOnly = True
                rbtnTaskRecurrence.Properties.ReadOnly = True
                cbxDocuments.Properties.ReadOnly = True
                cmdAdd.Enabled = False
                cmdRemove.Enabled = False
                cmdRemoveAll.Enabled = False
                Me.Text = strDPETitle.Trim & " - Done Task"
            ElseIf chStatus = "F"c Then
                txtTaskTitle.Properties.ReadOnly = True
                dtpDueDate.Properties.ReadOnly = True
                rbtnPriority.Properties.ReadOnly = True
                cbxReminder.Properties.ReadOnly = True
                dtpReminderDate.Properties.ReadOnly = True
                dtpReminderTime.Properties.ReadOnly = True
                cbxRepeatTask.Properties.ReadOnly = True
                rbtnTaskRecurrence.Properties.ReadOnly = True
                cbxDone.Properties.ReadOnly = True
                cbxDocuments.Properties.ReadOnly = True
                cmdAdd.Enabled = False
                cmdRemove.Enabled = False
                cmdRemoveAll.Enabled = False
                cmdSave.Enabled = False
                cmdCancel.Text = "Close"
                Me.Text = strDPETitle.Trim & " - Filed Task"
            End If
            ' The image list is the main form's imgFolder, so icons added here are shared with it.
            lbDocuments.ImageList = folImagelist
            If blnNewTask = True Then
                dtpDueDate.EditValue = Now
                rbtnPriority.SelectedIndex = 1
            Else
                ' The reader is advanced to the first row only. If no row matches, reading a field
                ' throws and the Catch below handles it.
                With fbcomTaskManager
                    .CommandText = "TASKREADER"
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.Clear()
                    .Parameters.Add("@taskid", strTaskId.Trim)
                    fbredTask = .ExecuteReader
                    fbredTask.Read()
                End With

                txtTaskTitle.Text = fbredTask("tasktitle")
                txtTaskTitle.DeselectAll()
                If fbredTask("duedate") Is DBNull.Value Then
                    dtpDueDate.EditValue = Nothing
                Else
                    dtpDueDate.EditValue = fbredTask("duedate")
                End If

                ' 'H' maps to index 0 and any other value to index 1, matching Save, which writes
                ' "H" for index 0 and "N" otherwise.
                If fbredTask("priority") = "H" Then
                    rbtnPriority.SelectedIndex = 0
                Else
                    rbtnPriority.SelectedIndex = 1
                End If

                ' fileid holds the comma-separated id list that Save writes, such as "A,B" for two
                ' documents.
                If Not fbredTask("fileid") Is DBNull.Value Then
                    cbxDocuments.Checked = True
                    Dim ArrDocID() As String
                    Dim strDocName As String
                    Dim blnError As Boolean
                    ArrDocID = fbredTask("fileid").ToString.Split(",")
                    For i As Byte = 0 To ArrDocID.Length - 1
                        fbcomTask.CommandText = "select filename from container where fileid=@fileid"
                        fbcomTask.Parameters.Clear()
                        fbcomTask.Parameters.Add("@fileid", ArrDocID(i))
                        fbcomTask.Connection = fbcon
                        strDocName = GetPath(ArrDocID(i), fbcomTask.ExecuteScalar, 0, Nothing)
                        ' "False>False" marks a document GetPath could not resolve. It is skipped,
                        ' and a single message is shown after the loop however many failed.
                        If strDocName <> "False>False" Then
                            ' GetPath returns text split at its first ">". The part before it goes
                            ' into documents, and the part after is shown under "Melranex\". A
                            ' result without ">" makes Substring throw.
                            AddDocs("Melranex\" & strDocName.Substring(strDocName.IndexOf(">") + 1), strDocName.Substring(0, strDocName.IndexOf(">")))
                            RoutedDocuments.Add(strDocName.Substring(0, strDocName.IndexOf(">")))
                        Else
                            blnError = True
                        End If
                    Next
                    If blnError Then
                        XtraMessageBox.Show(Message("A185"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If

                If fbredTask("reminderdate") Is DBNull.Value Then
                    cbxReminder.Checked = False
                Else
                    cbxReminder.Checked = True
                    dtpReminderDate.EditValue = fbredTask("reminderdate")
                    ' Format with "hh:mm tt" contains an "M" only through the AM/PM designator,
                    ' because the minutes are digits. When a designator is present the stored time
                    ' text is converted with CDate; otherwise the raw value is assigned.
                    If InStr(Format(Now, "hh:mm tt"), "M", CompareMethod.Text) <= 0 Then
                        dtpReminderTime.EditValue = fbredTask("remindertime")
                    Else
                        dtpReminderTime.EditValue = CDate(fbredTask("remindertime"))
                    End If
                End If
                If fbredTask("recurrence") Is DBNull.Value Then
                    cbxRepeatTask.Checked = False
                Else
                    cbxRepeatTask.Checked = True
                    ' The letters D, W, M and Y map to indexes 0 to 3, the same order as the
                    ' "DWMY" string that Save indexes into. Any other value leaves the selection
                    ' unchanged.
                    Select Case fbredTask("recurrence").ToString
                        Case "D"
                            rbtnTaskRecurrence.SelectedIndex = 0
                        Case "W"
                            rbtnTaskRecurrence.SelectedIndex = 1
                        Case "M"
                            rbtnTaskRecurrence.SelectedIndex = 2
                        Case "Y"
                            rbtnTaskRecurrence.SelectedIndex = 3
                    End Select
                End If
                If fbredTask("status") = "D" Then
                    cbxDone.Checked = True
                End If
                ' The task row is fully read here; the Closed handler also closes the reader in
                ' edit mode.
                fbredTask.Close()
            End If
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Builds a list item for a file, with the icon index found or created the same way as in
    ''' AddDocs and the file id in Tag. An extension is taken only when the name contains "&gt;";
    ''' otherwise the shared "Norvatro" key is used.
    ''' </summary>
    Private Sub filliconitem(ByVal filename As String, ByVal fileid As String)

        Dim withicon As New ListViewItem(filename)
        Dim ext As String 'this variable help to fetch thee ext from file name
        If (InStr(filename, ">") > 0) Then  '-------- We are changing it as folder name include "." is affecting the icon assigneing
            ext = filename.Substring(filename.LastIndexOf("."))
        Else
            ext = "Norvatro"
        End If
        If idx = -1 Then
            nidx = IconArray.IndexOf(ext)
            If nidx = -1 Then
                folImagelist.Images.Add(objmyimg.GetDefaultIcon(ext, IconType.select_file, True))
                ' Each new icon is also added to the main form's icon combo with the same index it
                ' has in the image list.
                objMain.iconCombo.Items.AddRange(New Object() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", folImagelist.Images.Count - 1, (folImagelist.Images.Count - 1))})
                IconArray.Add(ext)
                nidx = IconArray.IndexOf(ext)
            End If
        End If
        withicon.ImageIndex = nidx
        nidx = idx
        withicon.Tag = fileid
    End Sub
    ''' <summary>
    ''' Saves the task through TASKMANIPULATION: a new task gets the next TK id, an existing one is
    ''' updated. Linked documents are stored as a comma-separated list of their file ids.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            If txtTaskTitle.Text.Trim = "" Then
                txtTaskTitle.Focus()
                Exit Sub
            End If
            Dim strFileIds As String = ""
            If cbxDocuments.Checked Then
                For Each strDoc As String In documents
                    ' Mid is 1-based and LastIndexOf is 0-based, so +2 starts just after the last
                    ' "\" and takes up to 10 characters. For "ab\0123456789", LastIndexOf gives 2,
                    ' so Mid starts at 4 and returns "0123456789". Each id is prefixed with a
                    ' comma, and the leading one is removed when the parameter is built.
                    strFileIds &= "," & Mid(strDoc, strDoc.LastIndexOf("\") + 2, 10)
                Next
            End If
            ' Only a new task gets a fresh id; an edit keeps the id passed to the constructor.
            If blnNewTask Then strTaskId = GetMaxNo("TASKID", "TASKS", "TK", 10, Nothing)
            With fbcomTask
                .CommandText = "TASKMANIPULATION"
                .CommandType = CommandType.StoredProcedure
                .Connection = fbcon
                .Parameters.Clear()
                .Parameters.Add("@command", IIf(blnNewTask, "INSERT", "UPDATE"))
                .Parameters.Add("@taskid", strTaskId.Trim)
                .Parameters.Add("@tasktitle", txtTaskTitle.Text.Trim)
                .Parameters.Add("@duedate", IIf(dtpDueDate.EditValue Is Nothing, DBNull.Value, dtpDueDate.EditValue))
                .Parameters.Add("@priority", IIf(rbtnPriority.SelectedIndex = 0, "H", "N"))
                .Parameters.Add("@reminderdate", IIf(cbxReminder.Checked, dtpReminderDate.EditValue, DBNull.Value))
                ' The time is always sent as 24-hour "HH:mm", whatever the picker displays.
                .Parameters.Add("@remindertime", IIf(cbxReminder.Checked, Format(dtpReminderTime.EditValue, "HH:mm"), DBNull.Value))
                ' The selected index picks one letter: index 2 gives Mid("DWMY", 3, 1) = "M". With
                ' no option selected (-1), or repeat unchecked, null is sent.
                .Parameters.Add("@recurrence", IIf(cbxRepeatTask.Checked And rbtnTaskRecurrence.SelectedIndex >= 0, Mid("DWMY", rbtnTaskRecurrence.SelectedIndex + 1, 1), DBNull.Value))
                .Parameters.Add("@fileid", IIf(strFileIds = "", DBNull.Value, Mid(strFileIds, 2)))
                .Parameters.Add("@status", IIf(cbxDone.Checked, "D", "C"))
                .ExecuteNonQuery()
            End With
            ' Setting DialogResult closes a modally shown form and reports OK to the caller. On an
            ' exception the form stays open.
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only edit mode opened the task reader in Load, so only then is it closed here.
    ''' </summary>
    Private Sub frmTask_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        If blnNewTask = False Then
            fbredTask.Close()
        End If
    End Sub

    ''' <summary>
    ''' Checking shows the documents group, moves both buttons down 147 pixels and grows the form by
    ''' the same amount; unchecking reverses it. Because the offsets are relative, the state changes
    ''' must alternate for the layout to return to its start.
    ''' </summary>
    Private Sub cbxDocuments_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxDocuments.CheckedChanged
        Dim add As Int16
        If blnNewTask = True Then
            add = 147
        Else
            add = 147
        End If

        If cbxDocuments.Checked = True Then
            cmdSave.Top += add
            cmdCancel.Top += add
            Me.Height += add
            gbxDocuments.Visible = True
        Else
            cmdSave.Top -= add
            cmdCancel.Top -= add
            Me.Height -= add
            gbxDocuments.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Opens the vault picker in file mode. The chosen id is treated as a duplicate whether it is
    ''' stored with or without its first character, and a duplicate shows a message instead of being
    ''' added.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Try
            Dim openvaultfil As New frmOpenVault(True)
            openvaultfil.blnfile = True
            openvaultfil.blnopsafe = True
            openvaultfil.btnOk.Text = "Add"
            If openvaultfil.ShowDialog = Windows.Forms.DialogResult.OK Then
                If documents.Contains(openvaultfil.strfolid.Substring(1)) Or documents.Contains(openvaultfil.strfolid) Then
                    XtraMessageBox.Show(Message("A174"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    AddDocs(openvaultfil.strnamepath, openvaultfil.strfolid)
                End If
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Adds a document to the list box with an icon chosen by the text after the last "." in its
    ''' display name, or by the shared "Norvatro" key. IconArray and the image list grow together,
    ''' so an extension's position in IconArray is its image index. The id goes into documents at
    ''' the position of the new list item.
    ''' </summary>
    Private Sub AddDocs(ByVal Filename As String, ByVal folderId As String)
        Dim ext As String                   ' Gives the extension 
        If (InStr(Filename, ".") > 0) Then
            ext = Filename.Substring(Filename.LastIndexOf("."))
        Else
            ext = "Norvatro" 'Provide a common name for all the unknown extensions
        End If
        If idx = -1 Then
            nidx = IconArray.IndexOf(ext)
            If nidx = -1 Then
                folImagelist.Images.Add(objmyimg.GetDefaultIcon(ext, IconType.select_file, True)) ' Adds the unique icon to the ImageList onject
                objMain.iconCombo.Items.AddRange(New Object() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", folImagelist.Images.Count - 1, (folImagelist.Images.Count - 1))})
                IconArray.Add(ext)      ' ArrayList to hold all the unique icons
                nidx = IconArray.IndexOf(ext)
            End If
        End If
        lbDocuments.Items.Add(Filename, nidx)
        nidx = idx
        documents.Add(folderId)
    End Sub
    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        If lbDocuments.SelectedItem IsNot Nothing Then
            ' documents is trimmed first while SelectedIndex still points at the chosen item,
            ' since removing the list item first would change the selection.
            documents.RemoveAt(lbDocuments.SelectedIndex)
            lbDocuments.Items.RemoveAt(lbDocuments.SelectedIndex)
        End If
    End Sub

    ''' <summary>
    ''' Both lists are cleared together, keeping them aligned for a later Add.
    ''' </summary>
    Private Sub cmdRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoveAll.Click
        lbDocuments.Items.Clear()
        documents.Clear()
    End Sub

    Private Sub lbDocuments_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbDocuments.DoubleClick
        open()

    End Sub
    ''' <summary>
    ''' For each selected document, fetches its name and size through GET_FILE_INFO, using the text
    ''' after the last "\" of its documents entry as the file id. The file on disk is found as
    ''' strMainPath, "\", the documents entry and the extension of the stored filename. It is marked
    ''' read-only and opened, and the access is then logged unless the file is checked out.
    ''' </summary>
    Private Sub open()
        Try
            Dim DT As New DataTable
            Dim ext As String
            DT.Columns.Add("Name")
            DT.Columns.Add("path")
            DT.Columns.Add("size")
            Dim arr(2) As Object
            Dim I As Int16

            For I = 0 To lbDocuments.SelectedIndices.Count - 1
                fbcomTask.CommandText = "GET_FILE_INFO"
                fbcomTask.CommandType = CommandType.StoredProcedure
                fbcomTask.Connection = fbcon
                fbcomTask.Parameters.Clear()
                fbcomTask.Parameters.Add("@fileid", documents(lbDocuments.SelectedIndices(I)).ToString.Substring(documents(lbDocuments.SelectedIndices(I)).ToString.LastIndexOf("\") + 1))
                fbredTask = fbcomTask.ExecuteReader
                fbredTask.Read()

                arr(0) = fbredTask("filename")
                arr(1) = documents(lbDocuments.SelectedIndices(I))
                arr(2) = fbredTask("filesize")
                DT.Rows.Add(arr)
                If InStr(fbredTask("filename"), ".") <> 0 Then
                    ext = (fbredTask("filename")).ToString.Substring((fbredTask("filename")).ToString.LastIndexOf("."))
                Else
                    ext = ""
                End If

                ' A missing file shows a message and stops the whole loop, after closing the
                ' reader.
                If Not File.Exists(strMainPath & "\" & documents(lbDocuments.SelectedIndex) & ext) Then
                    XtraMessageBox.Show(Message("A93"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    fbredTask.Close()
                    Exit Sub
                End If
                If InStr(ext, ".") > 0 Then
                    File.SetAttributes(strMainPath & "\" & documents(lbDocuments.SelectedIndex) & ext, FileAttributes.ReadOnly)
                    Try
                        Process.Start(strMainPath & "\" & documents(lbDocuments.SelectedIndex) & ext)

                    Catch excep As Exception
                        ' On these two errors the Windows "Open with" dialog is shown instead;
                        ' other errors are ignored.
                        If excep.Message = "No application is associated with the specified file for this operation" OrElse excep.Message = "Access denied" Then
                            Shell("rundll32.exe shell32.dll,OpenAs_RunDLL " & strMainPath & "\" & documents(lbDocuments.SelectedIndex) & ext, AppWinStyle.NormalFocus, True)
                        End If
                    End Try
                Else
                    ' A file without an extension goes straight to the "Open with" dialog.
                    File.SetAttributes(strMainPath & "\" & documents(lbDocuments.SelectedIndex) & ext, FileAttributes.ReadOnly)
                    Shell("rundll32.exe shell32.dll,OpenAs_RunDLL " & strMainPath & "\" & documents(lbDocuments.SelectedIndex) & ext, AppWinStyle.NormalFocus, True)
                End If

                Dim objEx As New clsExplorer
                ' Check if the file is checked out by someone else.
                If objEx.CheckoutFileCheck(documents(lbDocuments.SelectedIndex).ToString.Substring(documents(lbDocuments.SelectedIndex).ToString.LastIndexOf("\") + 1, 10)) = False Then
                    ' The 10 characters after the last "\" form the file id used for the checkout
                    ' check, the audit event and the update below.
                    AddEvent(documents(lbDocuments.SelectedIndex).ToString.Substring(documents(lbDocuments.SelectedIndex).ToString.LastIndexOf("\") + 1, 10), AuditEvent.FileOpened, Nothing, False)
                    Dim fbfil1 As New FbCommand
                    fbfil1.Connection = fbcon
                    ' The access time comes from the server clock and is written into the SQL text
                    ' as "MM/dd/yyyy H:mm:ss", while the filename and id are passed as parameters.
                    fbfil1.CommandText = "update container set FILEACCESSEDDATE = '" & Format(GetServerDateTime(Nothing), "MM/dd/yyyy H:mm:ss") & "' where FILENAME = @filename AND " & "FILEID = @fileid"
                    fbfil1.Parameters.Add("@filename", fbredTask("filename"))
                    fbfil1.Parameters.Add("@fileid", documents(lbDocuments.SelectedIndex).ToString.Substring(documents(lbDocuments.SelectedIndex).ToString.LastIndexOf("\") + 1, 10))
                    fbfil1.ExecuteNonQuery()
                    fbfil1.Dispose()

                End If
                objEx = Nothing
            Next I
            ' Closes the reader left open by the last loop pass.
            fbredTask.Close()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub txtTaskTitle_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTaskTitle.KeyPress
        ' Enter and line feed save the task instead of adding a line break to the title.
        If Asc(e.KeyChar) = Keys.Enter Or Asc(e.KeyChar) = Keys.LineFeed Then
            e.Handled = True
            ' PerformClick runs cmdSave_Click through the handler added in the constructor,
            ' including the empty-title check.
            cmdSave.PerformClick()
        End If
    End Sub
End Class
