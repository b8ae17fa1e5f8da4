' Keeps the fileversion table of the Firebird database in step with stored file versions through
' the shared connection fbcon. addVersion asks GetMaxVersion for the next version number of a
' file, builds a 15-character version id from the file id and that number, and inserts the row
' through the NewFileVersion stored procedure, leaving the id in MaxVerNo. MoveVersion copies or
' repoints an existing version row, and the other methods read or delete single rows. Every method
' replaces the one fbCmd field, so calls on one instance must not overlap.
Imports FirebirdSql.Data.Firebird
Public Class clsFileVersion
    Public Enum CutCopy
        Copy = 1
        Cut = 2

    End Enum
    Dim fbCmd As FbCommand


    ''' <summary>
    ''' Holds the version id composed by the last successful addVersion call; a failed insert leaves
    ''' the previous value in place.
    ''' </summary>
    Public MaxVerNo As String
    Public Sub addVersion(ByVal fileid As String, ByVal filepath As String, ByVal filesize As Integer, _
                          ByVal Fdate As System.DateTime, ByVal Vnote As String, Optional ByVal myTran As FbTransaction = Nothing, Optional SetAsCurr As Boolean = False)
        Dim intMax As Integer
        ' Only the first 10 characters identify the file, which matches the 10-character prefix
        ' that GetMaxVersion compares.
        If fileid.Length > 10 Then fileid = fileid.Substring(0, 10)
        If myTran Is Nothing Then
            intMax = GetMaxVersion(fileid)
        Else
            intMax = GetMaxVersion(fileid, myTran)
        End If
        ' Pads to 15 characters minus the digit count of the version, then appends the version, so
        ' a 10-character file id always yields 15 characters. Example: FL00000012 with version 3
        ' pads to FL000000120000 and becomes FL0000001200003; version 12 pads to 13 characters and
        ' ends in 12.
        fileid = fileid.PadRight(15 - intMax.ToString.Length, "0")
        fileid = fileid & intMax
        Try
            fbCmd = New FbCommand
            With fbCmd
                .CommandType = CommandType.StoredProcedure
                .CommandText = "NewFileVersion"
                .Connection = fbcon
                If myTran IsNot Nothing Then
                    .Transaction = myTran
                End If
                .Parameters.Add("@fileid", fileid)
                .Parameters.Add("@verno", intMax)
                .Parameters.Add("@filepath", filepath)
                .Parameters.Add("@filesize", filesize)
                ' The date is sent as invariant-culture month/day/year text, so regional settings
                ' do not change what is stored.
                .Parameters.Add("@filecreatedate", Fdate.ToString("MM/dd/yyyy H:mm:ss", System.Globalization.CultureInfo.InvariantCulture))
                .Parameters.Add("@vernote", Vnote)
                .ExecuteNonQuery()
            End With
            MaxVerNo = fileid
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub
    Public Sub SetAsCurrentVersion(ByVal fileid As String, ByVal version As Integer)
        Try
            fbCmd = New FbCommand("delete from fileversion where fileid =@fileid and version =@version", fbcon)
            fbCmd.Parameters.Add("@fileid", fileid)
            fbCmd.Parameters.Add("@version", version)
            fbCmd.ExecuteNonQuery()
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Matches the first 15 characters of fileid, so a full version id is expected; no row converts
    ''' to 0, and any error also returns 0.
    ''' </summary>
    Public Function Getversion(ByVal fileid As String) As Integer
        fbCmd = New FbCommand("select version from fileversion where substring(fileid from 1 for 15) = @fileid", fbcon)
        fbCmd.Parameters.Add("@fileid", fileid)
        Try
            Return fbCmd.ExecuteScalar
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Returns one more than the highest version among rows whose first 10 characters match. With
    ''' no rows, MAX yields null, the cast to Int16 throws, the empty Catch swallows it and Finally
    ''' still adds 1, so a new file starts at 1; a highest version of 4 gives 5.
    ''' </summary>
    Private Function GetMaxVersion(ByVal fileid As String, Optional ByVal mytran As FbTransaction = Nothing) As Integer
        Dim i As Int16
        Try
            If mytran Is Nothing Then
                fbCmd = New FbCommand("select MAX(version) from fileversion where substring(fileid from 1 for 10) = @fileid", fbcon)
            Else
                fbCmd = New FbCommand("select MAX(version) from fileversion where substring(fileid from 1 for 10) = @fileid", fbcon, mytran)
            End If
            fbCmd.Parameters.Add("@fileid", fileid)
            i = fbCmd.ExecuteScalar
        Catch ex As Exception

        Finally
            i += 1
        End Try
        Return i

    End Function
    ''' <summary>
    ''' Only the version and size of the last row read are kept, and with no rows both stay 0. Copy
    ''' inserts a row under NewFileId with that version and the new path; Cut repoints every
    ''' OldFileid row and sets its creation date to today at midnight.
    ''' </summary>
    Public Sub MoveVersion(ByVal OldFileid As String, ByVal flag As CutCopy, ByVal filepath As String, Optional ByVal NewFileId As String = Nothing)
        Try
            Dim strsql As String = "select version,filesize from fileversion where fileid= @fileid"
            fbCmd = New FbCommand(strsql, fbcon)
            fbCmd.Parameters.Add("@fileid", OldFileid)
            Dim dr As FbDataReader = fbCmd.ExecuteReader
            Dim versionno As Int16
            Dim filesize As Integer
            While dr.Read
                versionno = dr("version")
                filesize = dr("filesize")
            End While
            dr.Close()
            If flag = CutCopy.Copy Then
                fbCmd = New FbCommand
                With fbCmd
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "NewFileVersion"
                    .Connection = fbcon
                    .Parameters.Add("@fileid", NewFileId)
                    .Parameters.Add("@verno", versionno)
                    .Parameters.Add("@filepath", filepath)
                    .Parameters.Add("@filesize", filesize)
                    .ExecuteNonQuery()
                End With
            ElseIf flag = CutCopy.Cut Then
                strsql = "update fileversion set filepath=@filepath,filecreatedate= cast('today' AS timestamp) where fileid= @fileid"
                fbCmd = New FbCommand(strsql, fbcon)
                fbCmd.Parameters.Add("@filepath", filepath)
                fbCmd.Parameters.Add("@fileid", OldFileid)
                fbCmd.ExecuteNonQuery()
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    Public Sub MoveFile(ByVal SourceId As String, ByVal DestId As String, ByVal flag As CutCopy, ByVal Overwrite As Boolean)
        If flag = CutCopy.Copy Then
            If Overwrite Then
            ElseIf Overwrite = False Then

            End If

        ElseIf flag = CutCopy.Cut Then
            If Overwrite Then

            Else

            End If

        End If
    End Sub
End Class
