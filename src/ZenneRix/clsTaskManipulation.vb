' Handles one task, fixed at construction, by running Firebird stored procedures or opening the
' task form for it, then reloading the personal task list. Delete, priority and status changes
' reuse one command object on the shared connection fbcon. Add and edit go through OpenTask, which
' shows frmTask modally. Every method ends in RefreshDataSource on success, and errors are shown
' only when Show_Error is set.
Imports FirebirdSql.Data.Firebird
Public Class clsTaskManipulation
    Dim strTaskId As String
    Dim fbcomTask As New FbCommand
    Dim fbdapTask As New FbDataAdapter
    Dim struserORownerName As String
    ''' <summary>
    ''' Every later call acts on this id, so AddTask can be used with the default Nothing.
    ''' </summary>
    Public Sub New(Optional ByRef TaskId As String = Nothing)
        strTaskId = TaskId

    End Sub

    Public Sub AddTask()
        OpenTask(True)

    End Sub

    Public Sub EditTask(ByVal status As Char)
        OpenTask(False, status)

    End Sub
    Public Sub DeleteTask(ByVal Recurrence As Boolean)
        ' fbcomTask is shared by every call, so parameters left from an earlier call must be
        ' cleared before new ones are added.

        Try


            With fbcomTask
                .Parameters.Clear()
                .CommandText = "DELETETASK"
                .CommandType = CommandType.StoredProcedure
                .Connection = fbcon
                .Parameters.Add("@taskid", strTaskId)
                ' The Boolean is passed as a one-character text flag, so True sends "T" and False
                ' sends "F".
                If Recurrence = True Then
                    .Parameters.Add("@Recurrence", "T")

                Else
                    .Parameters.Add("@Recurrence", "F")
                End If


                .ExecuteNonQuery()
            End With
            ' Reached only if ExecuteNonQuery does not throw, so a failed delete leaves the list
            ' unrefreshed.
            RefreshDataSource()
        Catch ex As Exception
            ' The exception is swallowed here, so the caller cannot tell that the call failed.
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try

    End Sub
    Public Sub SetPriority(ByVal priority As Char)

        Try


            With fbcomTask
                .Parameters.Clear()
                .CommandText = "SETPRIORITY"
                .CommandType = CommandType.StoredProcedure
                .Connection = fbcon
                .Parameters.Add("@taskid", strTaskId)
                .Parameters.Add("@priority", priority)


                .ExecuteNonQuery()
            End With
            RefreshDataSource()
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try

    End Sub
    Public Sub setstatus(ByVal status As Char)

        Try


            With fbcomTask
                .Parameters.Clear()
                .CommandText = "SETSTATUS"
                .CommandType = CommandType.StoredProcedure
                .Connection = fbcon
                .Parameters.Add("@taskid", strTaskId)
                .Parameters.Add("@priority", status)


                .ExecuteNonQuery()
            End With
            RefreshDataSource()
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try


    End Sub
    ''' <summary>
    ''' AddTask passes no status, so a new task gets the default "C"c.
    ''' </summary>
    Public Sub OpenTask(ByVal NewTask As Boolean, Optional ByVal status As Char = "C"c)
        Try
            Dim tskfrm As New frmTask(NewTask, strTaskId, status)
            ' ShowDialog blocks until the form closes, so the refresh below sees any changes saved
            ' in it. A modal form is not disposed on close, which is why Dispose is called next.
            tskfrm.ShowDialog()
            tskfrm.Dispose()
            RefreshDataSource()
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try

    End Sub


    ''' <summary>
    ''' All methods refresh through this one point.
    ''' </summary>
    Public Sub RefreshDataSource()
        refreshPersonalTasks()
    End Sub

End Class
