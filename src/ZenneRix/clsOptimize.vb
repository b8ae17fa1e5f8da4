' Cleans up a document store that keeps files under a file-server folder and records them in a
' Firebird database. Optimize first optimizes the Lucene index, then deletes folderstructure rows
' whose header does not start with DR or FD, and then scans the folder tree, deleting files that
' no database row references and subfolders that are empty. In its default mode it then rebuilds
' the database by backup and restore. The restore moves the Tab folder to Tab1 as a safe point,
' restores into a fresh Tab, and moves Tab1 back if anything fails. During an archive, blnArchive
' and blnArchiveCancelled make the scans throw, and that exception reaches the caller, while other
' scan errors are swallowed.
Imports System.IO
Imports FirebirdSql.Data.Firebird
Imports FirebirdSql.Data.Firebird.Services
Imports Lucene.Net.Index
Imports Lucene.Net.Analysis.Standard

Public Class clsOptimize
    ''' <summary>
    ''' Shared with DeleteFileVersion; Optimize sets it to Nothing after committing so its Catch
    ''' never rolls back a committed transaction.
    ''' </summary>
    Dim fbTransOptimize As FirebirdSql.Data.Firebird.FbTransaction
    ''' <summary>
    ''' Always ends in a backslash, so relative paths can be appended directly, e.g. "D:\Files"
    ''' becomes "D:\Files\".
    ''' </summary>
    Dim FileServerLocPath As String

    Public Sub New(ByVal Path As String)
        FileServerLocPath = Path + "\"
    End Sub
    ''' <summary>
    ''' Returns True only when blnMode is False and every step succeeds; with blnMode True it skips
    ''' the rebuild and returns the default False.
    ''' </summary>
    Public Function Optimize(Optional ByVal blnMode As Boolean = False) As Boolean
        Dim fbcmd As FbCommand

        ' Index errors are swallowed so that a missing or locked index does not stop the file
        ' cleanup; the False argument opens the existing index instead of creating a new one.
        Try
            Dim writer As New IndexWriter(strIdxPath, New StandardAnalyzer(), False)
            Try
                writer.Optimize()
            Finally
                writer.Close()
            End Try
        Catch ex As Exception
        End Try

        ' Returns before any database change when the root folder is missing.
        If Directory.Exists(FileServerLocPath) = False Then
            Return False
        End If

        Dim dsOptimise As New DataSet
        Try
            ' The delete is committed in its own transaction before the file scan, so it persists
            ' even if a later step fails.
            fbTransOptimize = fbcon.BeginTransaction()
            fbcmd = New FbCommand("Delete from folderstructure where substring(folderheader from 1 for 2)<>'DR' " & _
                                  "and substring(folderheader from 1 for 2) <>'FD'", fbcon, fbTransOptimize)
            fbcmd.ExecuteNonQuery()
            fbcmd.Dispose()
            fbTransOptimize.Commit()
            fbTransOptimize = Nothing
            ' The first pass deletes unreferenced files; the second pass removes top-level
            ' subfolders it left empty and rescans the others.
            OptimizeFolder(FileServerLocPath)
            OptimizeEmptyFolder(FileServerLocPath)
            If blnMode = False Then
                ' The backup must finish before restore, which reads the .gbk file it writes.
                BackUpDB()
                restore()
                Return True
            End If
        Catch ex As Exception
            Optimize = False
            If Show_Error Then MessageBox.Show(ex.ToString)
            ' A cancelled archive rethrows to the caller; otherwise, the rollback only happens if
            ' the delete failed before its commit.
            If blnArchive And blnArchiveCancelled Then
                Throw ex
            Else
                If fbTransOptimize IsNot Nothing Then fbTransOptimize.Rollback()
                If fbcmd IsNot Nothing Then fbcmd.Dispose()
                If fbTransOptimize IsNot Nothing Then fbTransOptimize.Dispose()
            End If
        Finally
            dsOptimise.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Backs up the database file in the Tab folder next to strMainPath to DVPSDB.gbk in a Melranex
    ''' folder under the temp path, through the local server's service.
    ''' </summary>
    Private Sub BackUpDB()
        Dim fbbackupsvc As New FbBackup
        Try

            ' The backup service writes into this folder, so it has to exist first.
            If Directory.Exists(Path.GetTempPath() & "Melranex") = False Then
                Directory.CreateDirectory(Path.GetTempPath() & "Melranex")
            End If
            fbbackupsvc.ConnectionString = ("Local Server=" & Environment.MachineName & _
                                            ";Database=" & Path.GetDirectoryName(strMainPath) & "\Tab\" & _
                                            "DVPSDB.FDB;User=SYSDBA;Password=" & dbPwd)
            fbbackupsvc.Verbose = True
            ' IgnoreLimbo lets the backup proceed past transactions left in limbo.
            fbbackupsvc.Options = FbBackupFlags.IgnoreLimbo
            ' The length is capped at Integer.MaxValue so CInt does not overflow for database files
            ' larger than that.
            fbbackupsvc.BackupFiles.Add(New FbBackupFile(Path.GetTempPath() & "Melranex\" & "DVPSDB.gbk", CInt(Math.Min(FileLen(Path.GetDirectoryName(strMainPath) & "\Tab\DVPSDB.FDB"), CLng(Integer.MaxValue)))))
            fbbackupsvc.Execute()
        Catch ex As Exception
            ' Rethrown so that Optimize skips the restore and reports the failure.
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' The connection is closed and the pools are cleared so the server releases the database file
    ''' before Tab is moved. Tab1 is deleted only after a successful restore.
    ''' </summary>
    Private Sub restore()
        Try

            CloseConnection()
            FbConnection.ClearAllPools()

            CreateSafePoint()
            RestoreDB()
            DeleteSafePoint()

            OpenConnection()

        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
            ' On an IOException, a warning is shown before Tab1 is moved back.
            If TypeOf ex Is IOException Then
                DevExpress.XtraEditors.XtraMessageBox.Show(objMain, Message("A211"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            ' On any failure, the old Tab is put back and the connection is reopened before the
            ' exception goes on to Optimize.
            RestoreSafePoint()
            OpenConnection()
            Throw ex
        End Try
    End Sub
    Private Sub RestoreSafePoint()
        Try
            ' Tab is deleted only when Tab1 exists, so that if the safe point was never made, the
            ' current database is kept.
            If Directory.Exists(Path.GetDirectoryName(strMainPath) & "\Tab") And Directory.Exists(Path.GetDirectoryName(strMainPath) & "\Tab1") Then
                Directory.Delete(Path.GetDirectoryName(strMainPath) & "\Tab", True)
            End If
            If Directory.Exists(Path.GetDirectoryName(strMainPath) & "\Tab1") = True Then
                Directory.Move(Path.GetDirectoryName(strMainPath) & "\Tab1", Path.GetDirectoryName(strMainPath) & "\Tab")
            End If
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Errors are only shown, so a leftover Tab1 cannot fail a successful restore; the next
    ''' CreateSafePoint deletes it before moving.
    ''' </summary>
    Private Sub DeleteSafePoint()
        Try
            If Directory.Exists(Path.GetDirectoryName(strMainPath) & "\Tab1") = True Then
                Directory.Delete(Path.GetDirectoryName(strMainPath) & "\Tab1", True)
            End If
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    Private Sub RestoreDB()
        Try
            Directory.CreateDirectory(Path.GetDirectoryName(strMainPath) & "\Tab")

            Dim fbrestoresvc As New FbRestore
            ' Create makes a new database file; pages are 8192 bytes.
            fbrestoresvc.Options = FbRestoreFlags.Create
            fbrestoresvc.PageSize = 8192
            ' The backup length is capped the same way as in BackUpDB so CInt cannot overflow.
            fbrestoresvc.BackupFiles.Add(New FbBackupFile(Path.GetTempPath() & "Melranex\" & "DVPSDB.gbk", CInt(Math.Min(FileLen(Path.GetTempPath() & "Melranex\" & "DVPSDB.gbk"), CLng(Integer.MaxValue)))))
            fbrestoresvc.Verbose = True
            fbrestoresvc.ConnectionString = "Local Server=" & Environment.MachineName & _
            ";Database=" & Path.GetDirectoryName(strMainPath) & "\Tab\DVPSDB.FDB;User=SYSDBA;Password=" & dbPwd
            fbrestoresvc.Execute()
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
            Throw ex
        End Try

    End Sub

    Private Sub CreateSafePoint()
        Try

            ' A stale Tab1 is removed first because Directory.Move fails when the destination
            ' exists.
            If Directory.Exists(Path.GetDirectoryName(strMainPath) & "\Tab1") = True Then
                Directory.Delete(Path.GetDirectoryName(strMainPath) & "\Tab1", True)
            End If
            If Directory.Exists(Path.GetDirectoryName(strMainPath) & "\Tab") = True Then
                Directory.Move(Path.GetDirectoryName(strMainPath) & "\Tab", Path.GetDirectoryName(strMainPath) & "\Tab1")
            End If

        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
            ' Rethrown so restore does not restore over a Tab that was never moved; restore's
            ' Catch then runs RestoreSafePoint.
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Looks only at immediate subfolders. One that OptimizeFolder emptied on the first pass is
    ''' deleted here, but a longer chain of emptied nested folders can take more runs to remove.
    ''' </summary>
    Private Sub OptimizeEmptyFolder(ByVal Path As String)
        Dim d As DirectoryInfo
        Dim arrFolder, arrSubFolder, arrFile, arrSubFile As String()
        Dim I As Integer
        Try
            arrFolder = Directory.GetDirectories(Path)
            For Each strFolder As String In arrFolder
                If blnArchive And blnArchiveCancelled = True Then
                    Throw New Exception("Archive Cancelled")
                End If
                d = New DirectoryInfo(strFolder)
                arrSubFile = Directory.GetFiles(strFolder)
                arrSubFolder = Directory.GetDirectories(strFolder)
                If arrSubFile.Length = 0 And arrSubFolder.Length = 0 Then
                    d.Delete()
                Else
                    OptimizeFolder(strFolder)
                End If
            Next
        Catch ex As Exception
            ' Only cancellation leaves this method; any other error ends the scan silently.
            If blnArchive And blnArchiveCancelled = True Then
                Throw ex
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Tries to open the file with a read lock; if that fails, for example because another process
    ''' holds the file, it returns False and the caller skips the delete.
    ''' </summary>
    Private Function CheckOpen(ByVal path As String) As Boolean
        Try
            Dim intFileNumber As Integer = FreeFile()

            FileOpen(FreeFile(), path, OpenMode.Random, OpenAccess.Read, OpenShare.LockRead)

            FileClose(intFileNumber)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes files that no database row references, then recurses into subfolders. The name
    ''' without its extension picks the check: 10 characters checks container and recyclebin, 15
    ''' checks fileversion, and any other length is deleted if it can be opened.
    ''' </summary>
    Private Sub OptimizeFolder(ByVal Path As String)
        Dim d As DirectoryInfo
        Dim arrFolder, arrSubFolder, arrFile, arrSubFile As String()
        Dim strFolder, strFile, strFileExtension, StrFileID As String
        Dim FileInfo As FileInfo
        Dim intFileCount As Int16

        Dim I As Integer

        Try
            arrFile = Directory.GetFiles(Path)
            For Each strFile In arrFile
                If blnArchive And blnArchiveCancelled = True Then
                    Throw New Exception("Archive Cancelled")
                End If
                FileInfo = New FileInfo(strFile)
                StrFileID = FileInfo.Name
                ' LastIndexOf strips only the last extension, e.g. "ABCDEFGHIJ.pdf" gives
                ' "ABCDEFGHIJ" (10 characters), and "a.b.c" gives "a.b"; a name without a dot is
                ' kept whole.
                If InStr(StrFileID, ".", CompareMethod.Text) > 0 Then
                    StrFileID = StrFileID.Substring(0, StrFileID.LastIndexOf("."))
                End If

                If StrFileID.Length = 10 Then
                    Dim fbcmd As New FbCommand("select count(*) from container where fileid=@fileid", _
                                               fbcon)
                    fbcmd.Parameters.Add("@fileid", StrFileID)
                    If fbcmd.ExecuteScalar Is DBNull.Value = False Then
                        intFileCount = CShort(fbcmd.ExecuteScalar)
                        fbcmd.Dispose()
                        ' A 10-character file is deleted only when it is in neither container nor
                        ' the recycle bin.
                        If intFileCount = 0 Then
                            fbcmd = New FbCommand("select count(*) from recyclebin where file_folderid=@fileid", _
                                                   fbcon)
                            fbcmd.Parameters.Add("@fileid", StrFileID)
                            intFileCount = CShort(fbcmd.ExecuteScalar)
                            fbcmd.Dispose()
                            If intFileCount = 0 Then
                                ' Clearing the read-only attribute lets the delete succeed, and
                                ' DoEvents keeps the UI responsive during long scans.
                                File.SetAttributes(strFile, FileAttributes.Normal)
                                Application.DoEvents()
                                If CheckOpen(strFile) Then FileInfo.Delete()
                            End If
                        End If
                    End If
                Else
                    If StrFileID.Length = 15 Then
                        Dim fbcmd As New FbCommand("select count(*) from fileversion where fileid=@fileid", fbcon)
                        fbcmd.Parameters.Add("@fileid", StrFileID)
                        If fbcmd.ExecuteScalar Is DBNull.Value = False Then
                            intFileCount = CShort(fbcmd.ExecuteScalar)
                            If intFileCount = 0 Then
                                File.SetAttributes(strFile, FileAttributes.Normal)
                                Application.DoEvents()
                                If CheckOpen(strFile) Then FileInfo.Delete()
                            End If
                            fbcmd.Dispose()
                        End If
                    Else
                        ' Files whose name has neither length are deleted without any database
                        ' check.
                        If CheckOpen(strFile) Then FileInfo.Delete()
                    End If

                End If

            Next
            ' Subfolders are handled after the files; empty ones are deleted and the others are
            ' scanned recursively.
            arrFolder = Directory.GetDirectories(Path)
            For Each strFolder In arrFolder
                If blnArchive And blnArchiveCancelled Then
                    Throw New Exception("Archive Cancelled")
                End If

                d = New DirectoryInfo(strFolder)
                arrSubFile = Directory.GetFiles(strFolder)
                arrSubFolder = Directory.GetDirectories(strFolder)
                If arrSubFile.Length = 0 And arrSubFolder.Length = 0 Then
                    d.Delete()
                Else
                    OptimizeFolder(strFolder)
                End If

            Next
        Catch ex As Exception
            ' Only cancellation is rethrown; any other error ends the scan of this folder and its
            ' remaining subfolders.
            If blnArchive And blnArchiveCancelled Then
                Throw ex
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Deletes every version file whose fileid starts with the given 10-character ID, then deletes
    ''' those fileversion rows, inside fbTransOptimize.
    ''' </summary>
    Private Sub DeleteFileVersion(ByVal FileID As String, ByVal StrFileExtension As String)
        Dim dsVersion As New DataSet
        Dim da As FbDataAdapter
        Dim fbcmdDelVersion As FbCommand
        Dim strFilePath As String
        Try

            Dim fbcmdSelVersion As New FbCommand("select fileid, filepath from FileVersion where substring(fileid from 1 for 10)=@fileid")
            fbcmdSelVersion.Parameters.Add("@fileid", FileID)
            fbcmdSelVersion.Connection = fbcon
            fbcmdSelVersion.Transaction = fbTransOptimize
            da = New FbDataAdapter(fbcmdSelVersion)
            dsVersion.Tables.Clear()
            da.Fill(dsVersion, "Version")
            For I As Int16 = 0 To CShort(dsVersion.Tables("Version").Rows.Count - 1)

                ' If filepath contains a backslash, only the part before the last one is used as
                ' the folder; e.g. "A\B\x" gives root & "A\B\" & fileid & extension. Without one,
                ' the whole filepath is used as the folder.
                If dsVersion.Tables("Version").Rows(I)("filepath").ToString.LastIndexOf("\") = -1 Then
                    strFilePath = FileServerLocPath & dsVersion.Tables("Version").Rows(I)("filepath").ToString & "\" & _
                        dsVersion.Tables("Version").Rows(I)("fileid") & StrFileExtension
                Else
                    strFilePath = FileServerLocPath & dsVersion.Tables("Version").Rows(I)("filepath").ToString.Substring(0, _
                    dsVersion.Tables("Version").Rows(I)("filepath").ToString.LastIndexOf("\")) & "\" & _
                    dsVersion.Tables("Version").Rows(I)("fileid") & StrFileExtension
                End If

                If File.Exists(strFilePath) = True Then
                    File.SetAttributes(strFilePath, FileAttributes.Normal)
                    Application.DoEvents()
                    File.Delete(strFilePath)
                End If
            Next
            ' Runs after the files are gone, so the rows are removed only once each existing file
            ' has been deleted.
            fbcmdDelVersion = New FbCommand("delete from fileversion where substring(fileid from 1 for 10)=@fileid", fbcon, fbTransOptimize)
            fbcmdDelVersion.Parameters.Add("@fileid", FileID)
            fbcmdDelVersion.ExecuteNonQuery()

        Catch ex As Exception
            Throw ex
        Finally
            fbcmdDelVersion.Dispose()
        End Try
    End Sub

End Class
