' Records audit settings for files and folders through Firebird stored procedures, and moves a
' file's audit events into a permanent-deletion log. Save_AuditTrail turns a dash-separated
' settings string into one stored procedure call. FindFolder and FindFile walk the rows returned
' by FILLFOLDERFILES and call Save_AuditTrail for each one. SetPermanentDel copies each of a
' file's audit events to PERMANENT_DELTRAIL and then deletes the file's auditevent and audittrail
' rows, all inside the caller's transaction. Every command uses the shared fbcon connection, and
' errors are shown in a message box only when Show_Error is set.
Imports System.data
Imports FirebirdSql.Data.Firebird
Public Class clsAudit_Trail
    Dim fbTrans As FirebirdSql.Data.Firebird.FbTransaction
    Dim Trv As String
    Public Sub Save_AuditTrail(ByVal TrailMode As Short, ByVal flag As Integer, ByVal fileid As String, ByVal strSettings As String, Optional ByVal myTran As FirebirdSql.Data.Firebird.FbTransaction = Nothing)
        Dim data() As String
        Dim cmdComm As FirebirdSql.Data.Firebird.FbCommand
        Try
            data = Split(strSettings, "-")

            cmdComm = New FirebirdSql.Data.Firebird.FbCommand
            With cmdComm
                If flag = 1 Then
                    .CommandText = "ADDAUDITTRAIL"
                Else
                    .CommandText = "ADDAUDITTRAILFOLDER"
                End If
                .CommandType = CommandType.StoredProcedure
                ' The insert is tied to the caller's transaction only when myTran is given, so it
                ' then commits or rolls back with the caller's other work.
                If Not myTran Is Nothing Then
                    .Connection = fbcon
                    .Transaction = myTran
                Else
                    .Connection = fbcon
                End If
                .Parameters.Add("@FILEFLAG", flag)
                .Parameters.Add("@FILEID", fileid)
                .Parameters.Add("@AVIEWED", data(12))
                .Parameters.Add("@AADD", data(0))
                .Parameters.Add("@ARENAME", data(8))
                .Parameters.Add("@ADELETE", data(5))
                .Parameters.Add("@PERMANENTDEL", data(6))
                .Parameters.Add("@ACOPY", data(3))
                .Parameters.Add("@AMOVE", data(4))
                .Parameters.Add("@VERSIONCHANGED", data(11))
                .Parameters.Add("@ASCANNED", data(10))
                .Parameters.Add("@CHECKEDIN", data(1))
                .Parameters.Add("@CHECKEDOUT", data(2))
                .Parameters.Add("@ARESTORED", data(9))
                .Parameters.Add("@PROFILECHANGED", data(7))
                .Parameters.Add("@subsettings", data(13))
                .Parameters.Add("@CHANGEAUDIT", data(14))
                .ExecuteNonQuery()
            End With
            cmdComm.Dispose()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' Walks depth-first. For each child row of FileFolderID (procedure mode 1) it saves a folder
    ''' trail, applies the same settings to that child's files through FindFile, then recurses into
    ''' the child. The start folder itself gets no trail here. This reader stays open while the
    ''' nested calls open their own readers on the same connection.
    ''' </summary>
    Public Sub FindFolder(ByVal FileFolderID As String, ByVal auditrail As String)
        Dim cmdComm As FirebirdSql.Data.Firebird.FbCommand

        Dim myReader As FirebirdSql.Data.Firebird.FbDataReader
        Try
            cmdComm = New FirebirdSql.Data.Firebird.FbCommand
            With cmdComm
                .CommandText = "FILLFOLDERFILES"
                .CommandType = CommandType.StoredProcedure
                .Connection = fbcon

                .Parameters.Add("@INTID", 1)
                .Parameters.Add("@FFID", FileFolderID)
            End With
            myReader = cmdComm.ExecuteReader
            While myReader.Read
                Save_AuditTrail(1, 0, myReader(0), auditrail)
                FindFile(myReader(0), auditrail)
                FindFolder(myReader(0), auditrail)
            End While
            myReader.Close()
            cmdComm.Dispose()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
            ' Covers the exception path, where the Try block's own Close and Dispose were skipped.
            If myReader IsNot Nothing AndAlso Not myReader.IsClosed Then myReader.Close()
            If cmdComm IsNot Nothing Then cmdComm.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Mode 3 of FILLFOLDERFILES lists the rows under FolderID. Each row gets a trail saved with
    ''' flag 1, which routes it through ADDAUDITTRAIL.
    ''' </summary>
    Public Sub FindFile(ByVal FolderID As String, ByVal auditrail As String)
        Dim cmdComm As FirebirdSql.Data.Firebird.FbCommand

        Dim myReader As FirebirdSql.Data.Firebird.FbDataReader
        Try
            cmdComm = New FirebirdSql.Data.Firebird.FbCommand
            With cmdComm
                .CommandText = "FILLFOLDERFILES"
                .CommandType = CommandType.StoredProcedure
                .Connection = fbcon

                .Parameters.Add("@INTID", 3)
                .Parameters.Add("@FFID", FolderID)
            End With
            myReader = cmdComm.ExecuteReader
            While myReader.Read
                Save_AuditTrail(0, 1, myReader(0), auditrail)
            End While
            myReader.Close()
            cmdComm.Dispose()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
            If myReader IsNot Nothing AndAlso Not myReader.IsClosed Then myReader.Close()
            If cmdComm IsNot Nothing Then cmdComm.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' Every statement runs in MYtrans, so the archived copies and the deletes commit or roll back
    ''' together under the caller's control.
    ''' </summary>
    Public Sub SetPermanentDel(ByVal fileid As String, ByRef MYtrans As FirebirdSql.Data.Firebird.FbTransaction, Optional ByVal RestoreFlag As Boolean = False, Optional ByRef NAMEPATH As String = "")
        Dim CMD As FirebirdSql.Data.Firebird.FbCommand
        Dim daTrailRights As FirebirdSql.Data.Firebird.FbDataAdapter = New FirebirdSql.Data.Firebird.FbDataAdapter
        Dim dsTrailRights As New DataSet
        Dim i As Integer
        Dim filename As String, allpath() As String
        Dim userfold As String

        ' Ids containing FD, matched case-insensitively, return at once with nothing changed.
        If InStr(fileid, "FD", CompareMethod.Text) > 0 Then Exit Sub

        Try
            Dim CMD1 As FirebirdSql.Data.Firebird.FbCommand
            ' The join with container supplies the filename for each archived event. An event
            ' whose fileid has no container row is not archived, but it is still removed by the
            ' delete further down.
            Dim strSQL As String = "select a.fileid,a.eventtime,a.event,c.filename from auditevent a,container c where a.fileid=c.fileid and a.fileid=@FILEID"
            CMD1 = New FirebirdSql.Data.Firebird.FbCommand(strSQL)
            CMD1.Connection = fbcon
            CMD1.Transaction = MYtrans
            CMD1.Parameters.Add("@FILEID", fileid)
            daTrailRights = New FirebirdSql.Data.Firebird.FbDataAdapter(CMD1)
            daTrailRights.Fill(dsTrailRights)
            CMD1.Dispose()
            For i = 0 To dsTrailRights.Tables(0).Rows.Count - 1
                CMD = New FirebirdSql.Data.Firebird.FbCommand
                With CMD
                    .CommandText = "PERMANENT_DELTRAIL"
                    .CommandType = CommandType.StoredProcedure
                    .Connection = fbcon
                    .Transaction = MYtrans
                    If RestoreFlag = False Then
                        Try
                            ' GetPath's result is split on >, and the second part, cut at its last
                            ' backslash, becomes the folder: a second part of a\b\c.doc gives a\b.
                            ' A missing second part or backslash throws; the error is reported and
                            ' the folder is left empty.
                            allpath = Split(GetPath(dsTrailRights.Tables(0).Rows(i).Item("fileid"), dsTrailRights.Tables(0).Rows(i).Item("filename"), 0, MYtrans), ">")
                            userfold = allpath(1)
                            userfold = userfold.Substring(0, userfold.LastIndexOf("\"))
                            filename = dsTrailRights.Tables(0).Rows(i).Item("filename")
                        Catch ex As Exception
                            If Show_Error Then
                                MessageBox.Show(ex.ToString)
                            End If
                            userfold = ""
                        Finally
                        End Try
                    ElseIf RestoreFlag = True Then
                        ' For restores the path comes from NAMEPATH instead. For example,
                        ' x\y\f.txt gives the filename \f.txt (the backslash is kept) and the
                        ' folder x\y. A NAMEPATH without a backslash makes Substring throw, and
                        ' the outer catch rethrows the error.
                        filename = NAMEPATH.Substring(NAMEPATH.LastIndexOf("\"))
                        userfold = NAMEPATH.Substring(0, NAMEPATH.LastIndexOf("\"))
                    End If

                    .Parameters.Add("@FILENAME", filename)
                    ' The folder is stored under a fixed root prefix, so an empty folder still
                    ' yields the prefix alone.
                    .Parameters.Add("@FILEPATH", "Melranex\" & userfold)
                    .Parameters.Add("@EVENTTYPE", dsTrailRights.Tables(0).Rows(i).Item("event"))
                    .Parameters.Add("@EVENTDATE", dsTrailRights.Tables(0).Rows(i).Item("eventtime"))
                    .ExecuteNonQuery()
                End With
                CMD.Dispose()
            Next

            ' The deletes run only after the copy loop, so an error while archiving any row
            ' reaches the catch before anything is deleted.
            CMD = New FirebirdSql.Data.Firebird.FbCommand("delete from auditevent where fileid=@FILEID", fbcon, MYtrans)
            CMD.Parameters.Add("@FILEID", fileid)
            CMD.ExecuteNonQuery()
            ' The file's trail settings are removed as well, so the file keeps no audit
            ' configuration.
            CMD = New FirebirdSql.Data.Firebird.FbCommand("delete from audittrail where fileid=@FILEID", fbcon, MYtrans)
            CMD.Parameters.Add("@FILEID", fileid)
            CMD.ExecuteNonQuery()
            daTrailRights.Dispose()
            CMD.Dispose()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
            ' Any failure skips the deletes, leaves MYtrans open and is passed on to the caller.
            Throw
        End Try
    End Sub
End Class
