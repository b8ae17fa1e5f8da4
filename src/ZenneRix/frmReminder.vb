' Shows a reminder for one task and lets the user snooze it, mark it done or dismiss it, recording
' each choice in the Firebird database through stored procedures. A snoozed reminder is stored as
' a separate task whose id is the original id with "TK" replaced by "RD", and marking done maps
' the id back the other way. The three button handlers reuse one command object, clearing its
' parameters before each call, and then reload dtPersonalTask through refreshPersonalTasks. Each
' handler catches its own errors: an InvalidOperationException shows message A192, and any other
' exception shows its own text.
Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraEditors

Public Class frmReminder
    Dim strTaskId As String
    Dim dtDueDate As Date
    ''' <summary>
    ''' Built when the form is constructed, against the shared connection fbcon, so fbcon must
    ''' already exist by then; every handler resets CommandText, CommandType and Parameters before
    ''' executing.
    ''' </summary>
    Dim fbcom As New FbCommand("", fbcon)

    Public Sub New(ByVal taskid As String, ByVal tasktitle As String, ByVal duedate As Date)
        strTaskId = taskid
        dtDueDate = duedate
        InitializeComponent()
        txtTask.Text = tasktitle
        ' #12:00:00 AM# is the default Date value, so a caller passing an unset due date gets both
        ' due date labels hidden.
        If duedate = #12:00:00 AM# Then
            lblDueDatePrompt.Visible = False
            lblDueDate.Visible = False
        Else
            lblDueDate.Text = duedate
        End If

        ' Shows the moment the form was created, not the stored reminder time.
        lblReminder.Text = Now

    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Try
            ' A snooze entry exactly 22 characters long takes the no-snooze path below; any other
            ' length is parsed as a snooze.
            If cmbSnooze.Text.Length <> 22 Then
                Dim snoozemeasure As String

                ' The unit is the first letter after the first space, and Val reads the leading
                ' number, so "15 Minutes" gives M and a snooze time of Now plus 15 minutes.
                snoozemeasure = cmbSnooze.Text.Substring(cmbSnooze.Text.IndexOf(" ") + 1, 1)
                Dim snoozetime As Date
                If snoozemeasure = "M" Then
                    snoozetime = Now.AddMinutes(Val(cmbSnooze.Text))
                ElseIf snoozemeasure = "H" Then
                    snoozetime = Now.AddHours(Val(cmbSnooze.Text))
                ElseIf snoozemeasure = "D" Then
                    snoozetime = Now.AddDays(Val(cmbSnooze.Text))
                ElseIf snoozemeasure = "W" Then
                    ' Weeks ignore the number and always add seven days; an unmatched unit leaves
                    ' snoozetime at the default Date.
                    snoozetime = Now.AddDays(7)
                End If

                Dim snoozetaskid As String

                ' Replace swaps every "TK" occurrence, giving the id of the reminder copy, e.g.
                ' TK12 becomes RD12.
                snoozetaskid = Replace(strTaskId, "TK", "RD")

                Dim snoozedate As Date
                Dim snoozetimeonly As String

                ' The short-date string is converted back to a Date, which drops the time part;
                ' the time is sent separately as 24-hour HH:mm.
                snoozedate = FormatDateTime(snoozetime, vbShortDate)
                snoozetimeonly = Format(snoozetime, "HH:mm")

                ' Rows.Find searches the table's primary key, so an existing reminder copy is
                ' rescheduled rather than inserted a second time.
                If dtPersonalTask.Rows.Find(snoozetaskid) Is Nothing Then

                    With fbcom
                        .CommandText = "TASKMANIPULATION"
                        .CommandType = CommandType.StoredProcedure
                        .Parameters.Clear()
                        .Parameters.Add("@command", "INSERT")
                        .Parameters.Add("@taskid", snoozetaskid)
                        .Parameters.Add("@tasktitle", txtTask.Text)
                        .Parameters.Add("@duedate", dtDueDate)
                        .Parameters.Add("@priority", "N")
                        .Parameters.Add("@reminderdate", snoozedate)
                        .Parameters.Add("@remindertime", snoozetimeonly)
                        .Parameters.Add("@recurrence", Nothing)
                        .Parameters.Add("@fileid", Nothing)
                        .Parameters.Add("@status", "C")
                        .ExecuteNonQuery()
                    End With

                Else
                    With fbcom
                        .CommandText = "UPDATESNOOZEREMINDER"
                        .CommandType = CommandType.StoredProcedure
                        .Parameters.Clear()
                        .Parameters.Add("@taskid", snoozetaskid)
                        .Parameters.Add("@reminderdate", snoozedate)
                        .Parameters.Add("@remindertime", snoozetimeonly)
                        .ExecuteNonQuery()
                    End With

                End If

            ElseIf strTaskId.Substring(0, 2) = "RD" Then
                ' Reached only when no snooze was chosen and the current task is itself a reminder
                ' copy, which is then deleted.
                With fbcom
                    .CommandText = "DELETETASK"
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.Clear()
                    .Parameters.Add("@taskid", strTaskId)
                    .Parameters.Add("@recurrence", "F")
                    .ExecuteNonQuery()
                End With

            End If

            ' Or evaluates both sides, so Substring runs even when snoozing and throws for ids
            ' shorter than two characters.
            If cmbSnooze.Text.Length <> 22 Or strTaskId.Substring(0, 2) = "RD" Then
                refreshPersonalTasks()

                ' If the task table is empty after the refresh, message A192 is shown and the form
                ' stays open.
                If dtPersonalTask.Rows.Count = 0 Then
                    XtraMessageBox.Show(Me, Message("A192"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else

                    Me.Close()

                End If

            Else
                Me.Close()

            End If


        Catch ex As Exception

            If TypeOf (ex) Is InvalidOperationException Then
                XtraMessageBox.Show(Me, Message("A192"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                XtraMessageBox.Show(Me, ex.Message, strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        End Try
    End Sub


    Private Sub cmdMarkDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMarkDone.Click
        Try
            ' Overwrites the field, so strTaskId holds the TK form from here on, even if a later
            ' step fails and the form stays open.
            strTaskId = Replace(strTaskId, "RD", "TK")

            With fbcom
                .CommandText = "SETSTATUS"
                .CommandType = CommandType.StoredProcedure
                .Parameters.Clear()
                .Parameters.Add("@taskid", strTaskId)
                .Parameters.Add("@status", "D")
                .ExecuteNonQuery()
            End With


            ' Deletes the RD reminder copy, if any, so no reminder copy remains for the finished
            ' task.
            With fbcom
                .CommandText = "DELETETASK"
                .CommandType = CommandType.StoredProcedure
                .Parameters.Clear()
                .Parameters.Add("@taskid", Replace(strTaskId, "TK", "RD"))
                .Parameters.Add("@recurrence", "F")
                .ExecuteNonQuery()
            End With

            refreshPersonalTasks()

            Me.Close()

        Catch ex As Exception

            If TypeOf (ex) Is InvalidOperationException Then
                XtraMessageBox.Show(Me, Message("A192"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                XtraMessageBox.Show(Me, ex.Message, strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        End Try
    End Sub

    Private Sub SimpleButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SimpleButton1.Click
        Try
            ' Only reminder copies are deleted; for an original TK task the form just closes and
            ' the task is left untouched. Unlike the other deletes, no @recurrence parameter is
            ' sent.
            If strTaskId.Substring(0, 2) = "RD" Then

                With fbcom
                    .CommandText = "DELETETASK"
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.Clear()
                    .Parameters.Add("@taskid", strTaskId)
                    .ExecuteNonQuery()
                End With

                refreshPersonalTasks()
            End If

            Me.Close()

        Catch ex As Exception

            If TypeOf (ex) Is InvalidOperationException Then
                XtraMessageBox.Show(Me, Message("A192"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                XtraMessageBox.Show(Me, ex.Message, strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        End Try
    End Sub

    Private Sub frmReminder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' strDPETitle is the same caption that every message box on this form uses.
        Me.Text = strDPETitle & " - Task Reminder"
        LoadApplicationIcon(Me)
    End Sub
End Class
