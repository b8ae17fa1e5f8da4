' Moves document-store files and folders into a Firebird recycle-bin table, brings them back, and
' removes them for good, keeping the live tables, version rows and files under strMainPath in
' step. Deleting copies each item's row into recyclebin through INSERTRECYCLEBIN, recursing
' through FindFile and FindFolder for a folder's content, and then deletes the live rows.
' Restoring reverses this with RESTOREFILEFOLDER, or merges into a same-named live item through
' UPDATEFILEFOLDER when the user agrees in frmCopy; PermanentDelete and DeleteDrawer purge bin
' rows with their profiles, versions and disk files. All methods share the one fbTrans field:
' Connection, DeleteFileFolder, DeleteDrawer, PermanentDelete and RestoreFileFolder commit or roll
' it back, while the other methods only run commands in it and never commit. A finished
' FbTransaction cannot carry more commands, so Connection must begin a new one before the same
' instance runs another operation.
Option Strict Off
Option Explicit On

Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors
''' <summary>
''' Relies on members declared outside this class: the shared fbcon connection, the Show_Error
''' switch, objMain, strMainPath as the root folder on disk, strMsg as the answer from frmCopy,
''' strDPETitle, Message, GetPath, GetParentFolder, AddEvent, CheckOpen and myDataset.
''' </summary>
Public Class clsDeleteFileFolders
	''' <summary>
	''' The only transaction in the class; every command is bound to it, so one operation's bin
	''' inserts, live deletes and audit events succeed or fail together.
	''' </summary>
	Private fbTrans As FbTransaction
    Dim Trv1 As String
    ''' <summary>
    ''' Set True when the item, or a child found during recursion, is no longer in its live table;
    ''' nothing in this class sets it back to False, so it stays True for the rest of the instance's
    ''' life.
    ''' </summary>
    Public ExistMessage As Boolean = False
	''' <summary>
	''' Folder IDs removed by a folder delete, joined with "@" and built newest first with a
	''' trailing "@"; DeleteFileFolder later splits it to close the matching tabs.
	''' </summary>
	Private DeletedID As String
	''' <summary>
	''' The constructor begins fbTrans at once, so a new instance can run commands without a
	''' separate call to Connection.
	''' </summary>
	Sub New(Optional ByVal Trv As String = "")
		MyBase.New()
		Trv1 = Trv
		Connection()
	End Sub
	''' <summary>
	''' True begins fbTrans on the shared fbcon, and every command in this class runs inside it.
	''' False ends fbTrans (rolling back what is left uncommitted), then resets routecount and
	''' replacedparent on every recycle-bin row in a transaction of its own, clearing the markers a
	''' restore sets, and commits it.
	''' </summary>
	Public Sub Connection(Optional ByVal blnOpenClose As Boolean = True)
		Try
			If blnOpenClose Then
				' Opens a new transaction without touching the old one, so a call with True after
				' a commit or rollback is what readies the instance for its next operation.
				fbTrans = fbcon.BeginTransaction
			Else
				' fbTrans must already hold a transaction here; the reset below needs a fresh one
				' because the old one is discarded.
				fbTrans.Dispose()
				fbTrans = fbcon.BeginTransaction
				Dim fbcmd As FbCommand = New FbCommand
				With fbcmd
					.CommandType = CommandType.Text
					.Transaction = fbTrans
					.Connection = fbcon
					.CommandText = "update recyclebin set routecount=0,replacedparent=''"
					.ExecuteNonQuery()
					.Dispose()
				End With
                ' The reset is committed on its own, apart from any delete or restore work.
                fbTrans.Commit()
                ' After this the field holds a disposed transaction, so Connection(True) has to
                ' run before any other method issues commands.
                fbTrans.Dispose()
            End If


        Catch ex As Exception
            ' Errors are shown only when Show_Error is set; otherwise they are swallowed and the
            ' caller gets no sign that the call failed.
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub
    ''' <summary>
    ''' Returns the FOLDERHEADER of the given folder, that is the ID of the folder or drawer
    ''' directly above it.
    ''' </summary>
    Public Function GetDrawerID(ByVal strFolID As String) As String
        Try
            Dim fbcmd As New FbCommand
            fbcmd.Connection = fbcon
            fbcmd.Transaction = fbTrans
            fbcmd.CommandText = "SELECT FOLDERHEADER FROM FOLDERSTRUCTURE WHERE FOLDERID =@FOLDERID"
            fbcmd.Parameters.Add("@FOLDERID", strFolID)
            ' ExecuteScalar gives Nothing when no folder row matches, and the result is then
            ' Nothing; the error path leaves the default Nothing as well.
            GetDrawerID = fbcmd.ExecuteScalar
            fbcmd.Dispose()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Function
    ''' <summary>
    ''' Sends one file (FileFolderFlag 0) or one folder with all its content (any other flag) to the
    ''' recycle bin and commits the work in fbTrans. DrID and ParentID are stored on the bin row as
    ''' given; intFSIZE is only used for files.
    ''' </summary>
    Public Sub DeleteFileFolder(ByVal FileFolderID As String, ByVal FileFolderName As String, ByVal FileFolderFlag As Short, ByVal ParentID As String, ByVal DrID As String, Optional ByVal intFSIZE As String = "0")
        Dim fbqry As FbCommand
        Dim fbcmd As FbCommand
        Dim fbdrdr As FbDataReader
        Try
            ' Cleared first so tabs closed by an earlier call are not closed again; a file delete
            ' leaves it Nothing and closes no tab.
            DeletedID = Nothing
            If FileFolderFlag = 0 Then
                ' The file has to be in container; if it has gone, nothing has been written yet,
                ' so the commit only ends the transaction and ExistMessage tells the caller.
                If IsDulplicateID(FileFolderID, "FileID", "container") Then
                    Dim strPAth() As String
                    Dim strRecyclePAth As String
                    fbqry = New FbCommand
                    With fbqry
                        .CommandText = "INSERTRECYCLEBIN"
                        .CommandType = CommandType.StoredProcedure
                        .Transaction = fbTrans
                        .Connection = fbcon
                        .Parameters.Add("@DRAWERID", DrID)
                        .Parameters.Add("@PARENTID", ParentID)
                        .Parameters.Add("@FILE_FOLDERID", FileFolderID)
                        ' FILEFLAG "0" marks the row the user picked, and FindFile and FindFolder
                        ' write "1" for rows added beneath it. Restore relies on this: a "0" row
                        ' goes back under PARENTID, while a "1" row goes under its replaced
                        ' parent. FOLDERFLAG "0" marks a file.
                        .Parameters.Add("@FILEFLAG", "0")
                        .Parameters.Add("@FOLDERFLAG", "0")
                        ' GetPath's result is split at ">", and element 0 feeds IDPATH (the
                        ' backslash-joined ID chain) while element 1 feeds NAMEPATH (the matching
                        ' chain of names).
                        strPAth = Split(GetPath(FileFolderID, FileFolderName, 0, fbTrans), ">")
                        .Parameters.Add("@IDPATH", strPAth(0).ToString)
                        strRecyclePAth = strPAth(0).ToString
                        .Parameters.Add("@NAMEPATH", strPAth(1).ToString)
                        .Parameters.Add("@FILESIZE", intFSIZE)
                        ' The descriptive procedure parameters come from the live container row,
                        ' so the bin row keeps the file's name, flags, dates, version note and
                        ' thumbnail for a later restore.
                        fbcmd = New FbCommand("select FILENAME,AUDITFLAG,FILEDESC,FILECREATEDDATE,FILEMODIFIEDDATE,FILEACCESSEDDATE,VERSIONFLAG,VERSIONNOTE,THUMBNAIL from container where fileid=@FILEID", fbcon, fbTrans)
                        fbcmd.Parameters.Add("@FILEID", FileFolderID)
                        fbdrdr = fbcmd.ExecuteReader
                        While fbdrdr.Read
                            .Parameters.Add("@FILEFOLDERNAME", fbdrdr.Item("FILENAME"))
                            .Parameters.Add("@AUDITFLAG", fbdrdr.Item("AUDITFLAG"))
                            .Parameters.Add("@FDESC", fbdrdr.Item("FILEDESC"))
                            .Parameters.Add("@CREATEDDATE", fbdrdr.Item("FILECREATEDDATE"))
                            .Parameters.Add("@MODIFIEDDATE", fbdrdr.Item("FILEMODIFIEDDATE"))
                            .Parameters.Add("@ACCESSEDDATE", fbdrdr.Item("FILEACCESSEDDATE"))
                            .Parameters.Add("@VERSIONFLAG", fbdrdr.Item("VERSIONFLAG"))
                            .Parameters.Add("@VERSIONNOTE", fbdrdr.Item("VERSIONNOTE"))
                            .Parameters.Add("@THUMBNAIL", fbdrdr.Item("THUMBNAIL"))
                        End While
                        ' The reader and its command are released before the procedure runs on the
                        ' same connection and transaction.
                        fbdrdr.Close()
                        fbcmd.Dispose()
                        .ExecuteNonQuery()

                        Dim obj As New clsAudit_Trail
                        ' The Delete audit event is written in the same transaction, before the
                        ' container row disappears.
                        AddEvent(FileFolderID, AuditEvent.Delete, fbTrans, False)
                        obj = Nothing

                        ' The file-server index is updated only when the focused explorer node's
                        ' root is tagged "DV". The indexed name is the last ID-path segment plus
                        ' the name's extension: IDPATH "DR01\FD01\FL00000001" with name
                        ' "report.pdf" indexes "FL00000001.pdf" in strMainPath\DR01\FD01.
                        If objMain.trvExplorer.FocusedNode.RootNode.Tag = "DV" Then
                            Dim fs As New clsFileServer
                            ' InStr returns a position, and with Option Strict Off any nonzero
                            ' position counts as True, so a name with a dot anywhere takes the
                            ' extension branch.
                            If InStr(FileFolderName.ToString, ".") Then
                                fs.CreateIndexing(strMainPath & "\" & System.IO.Path.GetDirectoryName(strPAth(0)), strPAth(0).ToString.Substring(strPAth(0).LastIndexOf("\") + 1) & FileFolderName.Substring(FileFolderName.LastIndexOf(".")), False)
                            Else
                                fs.CreateIndexing(strMainPath & "\" & System.IO.Path.GetDirectoryName(strPAth(0)), strPAth(0).ToString.Substring(strPAth(0).LastIndexOf("\") + 1), False)
                            End If
                            fs = Nothing
                        End If
                        ' The live row is removed only after its bin copy and audit event exist,
                        ' so a failure before the commit loses neither.
                        fbqry = New FbCommand("delete from container where fileid=@FILEID", fbcon, fbTrans)
                        fbqry.Parameters.Add("@FILEID", FileFolderID)
                        fbqry.ExecuteNonQuery()
                    End With
                    fbqry.Dispose()
                    ' Ends the transaction for a file delete; the same instance needs
                    ' Connection(True) before its next operation.
                    fbTrans.Commit()

                Else
                    ' The folder has gone from folderstructure; the commit only closes the
                    ' untouched transaction.
                    fbTrans.Commit()
                    ExistMessage = True
                    Exit Sub
                End If
            Else
                ' Folder branch: the folder gets its own bin row, then its files and subfolders
                ' are binned recursively, then its live row is deleted.
                If IsDulplicateID(FileFolderID, "FolderID", "folderstructure") Then
                    Dim strPAth() As String
                    Dim FldID As String = FileFolderID
                    fbqry = New FbCommand
                    With fbqry
                        .CommandText = "INSERTRECYCLEBIN"
                        .CommandType = CommandType.StoredProcedure
                        .Transaction = fbTrans
                        .Connection = fbcon
                        .Parameters.Add("@DRAWERID", DrID)
                        .Parameters.Add("@PARENTID", ParentID)
                        .Parameters.Add("@FILE_FOLDERID", FileFolderID)
                        ' The top folder also gets FILEFLAG "0", while FOLDERFLAG "1" marks it as
                        ' a folder; folders carry an empty FILESIZE.
                        .Parameters.Add("@FILEFLAG", "0")
                        .Parameters.Add("@FOLDERFLAG", "1")
                        ' Flag 1 asks GetPath for a folder path, giving the same "idpath>namepath"
                        ' pair as for files.
                        strPAth = Split(GetPath(FileFolderID, FileFolderName, 1, fbTrans), ">")
                        .Parameters.Add("@IDPATH", strPAth(0))
                        .Parameters.Add("@NAMEPATH", strPAth(1))
                        strPAth = Nothing
                        .Parameters.Add("@FILESIZE", "")
                        fbcmd = New FbCommand("select FOLDERNAME,FOLDERDESC,FOLDERCREATEDATE,FOLDERMODIFIEDDATE,FOLDERACCESSEDDATE,AUDITFLAG,VERSIONFLAG from FOLDERSTRUCTURE where FOLDERID=@FOLDERID", fbcon, fbTrans)
                        fbcmd.Parameters.Add("@FOLDERID", FileFolderID)
                        fbdrdr = fbcmd.ExecuteReader
                        While fbdrdr.Read
                            .Parameters.Add("@FILEFOLDERNAME", fbdrdr.Item("FOLDERNAME"))
                            .Parameters.Add("@AUDITFLAG", fbdrdr.Item("AUDITFLAG"))
                            .Parameters.Add("@FDESC", fbdrdr.Item("FOLDERDESC"))
                            .Parameters.Add("@CREATEDDATE", fbdrdr.Item("FOLDERCREATEDATE"))
                            .Parameters.Add("@MODIFIEDDATE", fbdrdr.Item("FOLDERMODIFIEDDATE"))
                            .Parameters.Add("@ACCESSEDDATE", fbdrdr.Item("FOLDERACCESSEDDATE"))
                            .Parameters.Add("@VERSIONFLAG", fbdrdr.Item("VERSIONFLAG"))
                            ' Folders have no version note or thumbnail, so fixed empty values
                            ' fill those procedure parameters.
                            .Parameters.Add("@VERSIONNOTE", "")
                            .Parameters.Add("@THUMBNAIL", DBNull.Value)
                        End While
                        fbdrdr.Close()
                        fbcmd.Dispose()
                        .ExecuteNonQuery()
                    End With
                    fbqry.Dispose()
                    'recursive is used
                    FindFile(FileFolderID, DrID)
                    ' Direct files go first, then FindFolder walks each subfolder depth-first,
                    ' deleting each subfolder row after its content. Both helpers rethrow errors,
                    ' so the Catch below rolls back the whole tree.
                    FindFolder(FileFolderID, DrID)

                    ' The top folder row goes last, after every row beneath it has been binned and
                    ' deleted.
                    fbqry = New FbCommand("delete from folderstructure where folderid=@FOLDERID", fbcon, fbTrans)
                    fbqry.Parameters.Add("@FOLDERID", FileFolderID)
                    fbqry.ExecuteNonQuery()
                    fbTrans.Commit()
                    ' Prepends the top folder ID. With subfolders C1 then C2 binned, DeletedID
                    ' runs "C1@", "C2@C1@", and here becomes "F@C2@C1@"; a folder with no
                    ' subfolders gives "F@".
                    DeletedID = FileFolderID & "@" & DeletedID

                Else
                    fbTrans.Commit()
                    ExistMessage = True
                    Exit Sub
                End If
            End If

            'Close tab
            If Not IsNothing(DeletedID) Then
                ' Drops the trailing "@", so "F@C2@C1@" splits into F, C2 and C1, and each of
                ' these tabs is closed.
                DeletedID = DeletedID.Substring(0, DeletedID.Length - 1)
                Dim strArray() As String = Split(DeletedID, "@")
                Dim i As Short
                For i = 0 To strArray.Length - 1
                    ' Closes the tab keyed by each removed folder ID, so no view stays open on a
                    ' folder that is now in the bin.
                    objMain.CloseTab(strArray(i))
                Next
            End If

        Catch ex As Exception
            ' Any error before the commit undoes the bin inserts, audit events and deletions of
            ' this call together.
            fbTrans.Rollback()
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        Finally
        End Try

    End Sub
    ''' <summary>
    ''' Permanently removes a cabinet (an ID starting "DR") or one folder, together with the bin
    ''' rows stored under it, their profiles and versions, the drawer row and the files on disk. The
    ''' database work is committed only if the file-server delete reports success.
    ''' </summary>
    Public Sub DeleteDrawer(ByVal drID As String)
        Dim fbcmd As FbCommand
        Dim strFolID As String
        Dim strID As String
        Dim strFolName As String
        Try
            ' The first two characters choose the mode, so the ID must be at least two characters
            ' long.
            If drID.Substring(0, 2) = "DR" Then 'delete cabinet
                strID = drID

                ' When several top folders sit under the cabinet, the loop keeps only the last row
                ' read, and that one folder drives the bin lookup, the trail entry and the disk
                ' delete.
                fbcmd = New FbCommand("select folderid,foldername from folderstructure where folderheader=@DRID", fbcon, fbTrans)
                fbcmd.Parameters.Add("@DRID", drID)
                Dim fbdr As FbDataReader = fbcmd.ExecuteReader
                While fbdr.Read
                    strFolID = fbdr.Item("folderid")
                    strFolName = fbdr.Item("foldername")
                End While
                fbdr.Close()

                ' Counts bin rows whose drawerid is the top folder's ID, since later deletes purge
                ' exactly those rows.
                fbcmd = New FbCommand("select count(*) from recyclebin where drawerid=@DRAWERID", fbcon, fbTrans)
                fbcmd.Parameters.Add("@DRAWERID", strFolID)
                Dim shtCo As Short = fbcmd.ExecuteScalar
                fbcmd.Dispose()
                ' When the bin still holds items from here, the user must confirm. Answering No
                ' returns with fbTrans still open, neither committed nor rolled back.
                If shtCo > 0 Then
                    If XtraMessageBox.Show(Message("A88") & vbCrLf & Message("A89") & vbCrLf & Message("A37") & " cabinet?", strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                        Exit Sub
                    End If
                End If

                ' Removes every folder row headed directly by the cabinet ID.
                fbcmd = New FbCommand("delete from folderstructure where folderheader=@DRID", fbcon, fbTrans)
                fbcmd.Parameters.Add("@DRID", drID)
                fbcmd.ExecuteNonQuery()
                ' Profile rows of the top folder go together with its folder row.
                DeleteFolderProfile(strFolID)
            Else 'delete folder

                ' Folder mode: drID is a folder ID, used both as the folder key and as the
                ' drawerid for the bin rows.
                fbcmd = New FbCommand("select foldername from folderstructure where folderid=@DRID", fbcon, fbTrans)
                fbcmd.Parameters.Add("@DRID", drID)
                strFolName = fbcmd.ExecuteScalar
                fbcmd = New FbCommand("select count(*) from recyclebin where drawerid=@DRID", fbcon, fbTrans)
                fbcmd.Parameters.Add("@DRID", drID)
                Dim shtCo As Short = fbcmd.ExecuteScalar
                fbcmd.Dispose()
                If shtCo > 0 Then
                    If XtraMessageBox.Show(Message("A88") & vbCrLf & Message("A89") & vbCrLf & Message("A37") & " cabinet?", strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                        Exit Sub
                    End If
                End If
                ' The folder's parent becomes strID, which later picks the drawer row to delete
                ' and the tab to close.
                fbcmd = New FbCommand("select folderheader from folderstructure where folderid=@DRID", fbcon, fbTrans)
                fbcmd.Parameters.Add("@DRID", drID)
                strID = fbcmd.ExecuteScalar

                'Delete all folders under this folder
                fbcmd = New FbCommand("delete from folderstructure where folderid=@DRID", fbcon, fbTrans)
                ' Removes the folder's own row, keyed by folderid = drID.
                fbcmd.Parameters.Add("@DRID", drID)
                fbcmd.ExecuteNonQuery()
                DeleteFolderProfile(drID)
                strFolID = drID

            End If
            ' The trail records the name with " (Cabinet) " appended, in both modes.
            strFolName = strFolName & " (Cabinet) "
            ' The server time is formatted as MM/dd/yyyy H:mm:ss and placed in the SQL as a
            ' literal, while the name goes in as a parameter; event code 8 is a fixed value.
            Dim strSQL As String = "Insert into permanentdeltrail (eventtime,event,filename,filepath) Values ('" & Format(GetServerDateTime(fbTrans), "MM/dd/yyyy H:mm:ss") & "','8',@FILENAME ,'Melranex')"
            fbcmd = New FbCommand(strSQL, fbcon, fbTrans)
            fbcmd.Parameters.Add("@FILENAME", strFolName)
            fbcmd.ExecuteNonQuery()
            ' Audit history of the removed folder is dropped along with it.
            fbcmd = New FbCommand("delete from audittrail where fileid=@FOLID", fbcon, fbTrans)
            fbcmd.Parameters.Add("@FOLID", strFolID)
            fbcmd.ExecuteNonQuery()

            ' Delete files/folders
            Dim dsRes As New DataSet
            'Getting all deleted items in particular drawerid
            Dim fbcmdGetfiles As New FbCommand("select * from recyclebin where drawerid=@FOLID")
            ' Loads every bin row stored under the folder, so its profile and version data can be
            ' removed before the rows themselves.
            fbcmdGetfiles.Parameters.Add("@FOLID", strFolID)
            With fbcmdGetfiles
                .Connection = fbcon
                .Transaction = fbTrans
            End With
            Dim daGetfiles As New FbDataAdapter(fbcmdGetfiles)
            daGetfiles.Fill(dsRes, "ProfileRight")

            ' Uses folderflag "0" for files: a file loses its profile and its version files, while
            ' a folder loses only its profile.
            For intRow As Integer = 0 To dsRes.Tables(0).Rows.Count - 1
                'Delete files/folders property data
                If dsRes.Tables(0).Rows(intRow).Item("folderflag") = "0" Then 'file
                    DeleteFileProfile(dsRes.Tables(0).Rows(intRow).Item("file_folderid"))
                    ' The extension runs from the last dot in NAMEPATH: "Docs\report.v2.pdf" gives
                    ' ".pdf", and a path without any dot gives "".
                    Dim strFilePath As String = dsRes.Tables(0).Rows(intRow).Item("namepath")
                    Dim strExtension As String
                    If InStr(strFilePath, ".", CompareMethod.Text) > 0 Then
                        strExtension = strFilePath.Substring(strFilePath.LastIndexOf("."))
                    Else
                        strExtension = ""
                    End If
                    ' Version files on disk are named by version ID plus this extension, so the
                    ' same extension has to be passed to DeleteFileVersion.
                    DeleteFileVersion(dsRes.Tables(0).Rows(intRow).Item("file_folderid"), strExtension)
                Else
                    DeleteFolderProfile(dsRes.Tables(0).Rows(intRow).Item("file_folderid"))
                End If
            Next

            daGetfiles.Dispose()
            fbcmdGetfiles.Dispose()
            dsRes.Dispose()

            ' Bin rows go only after their profile and version data have been removed.
            fbcmd = New FbCommand("delete from recyclebin where drawerid=@FOLID", fbcon, fbTrans)
            fbcmd.Parameters.Add("@FOLID", strFolID)
            fbcmd.ExecuteNonQuery()

            ' In cabinet mode strID is the drID passed in; in folder mode it is the folder's
            ' parent.
            fbcmd = New FbCommand("delete from drawer where drawerid=@DRAWERID", fbcon, fbTrans)
            fbcmd.Parameters.Add("@DRAWERID", strID)
            fbcmd.ExecuteNonQuery()

            'Process actual file in filesystem directory
            Dim fs As New clsFileServer()
            ' Only the file-server result decides between commit and rollback, so the database
            ' changes stand only when the disk delete of strFolID succeeded.
            If fs.DoAction(clsFileServer.Action.Delete, strFolID, "", Nothing) Then
                fbTrans.Commit()
            Else
                fbTrans.Rollback()
            End If

            ' Runs after either outcome, closing the tab and refreshing the bin icon with the
            ' now-finished fbTrans.
            objMain.CloseTab(strID)
            objMain.SetRecyclebinIcon(fbTrans)

        Catch ex As Exception
            ' Errors anywhere above undo all database changes of this call.
            fbTrans.Rollback()
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        Finally
            fbcmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Counts folders headed by the folder that sits directly under FolderID, so the result is True
    ''' only when that child folder has subfolders of its own. The inner select must yield at most
    ''' one row, or Firebird raises an error and the error path returns False.
    ''' </summary>
    Public Function HasChild(ByVal FolderID As String) As Boolean
        Try
            ' Example: FolderID D1 holds folder F1 with two subfolders, so the count is 2 and the
            ' result is True; if F1 holds only files, the result is False.
            Dim Cm As FbCommand = New FbCommand("select count(*) from folderstructure where folderheader=(select folderid from folderstructure where folderheader=@FOLDERID)", fbcon, fbTrans)
            Cm.Parameters.Add("@FOLDERID", FolderID)
            Dim shtCount As Short = Cm.ExecuteScalar
            Cm.Dispose()
            If shtCount > 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Function

    ''' <summary>
    ''' True only when the file's checkoutflg equals 1. A missing row makes ExecuteScalar give
    ''' Nothing, which converts to 0 and so to False, and an error also returns False.
    ''' </summary>
    Public Function IsRoute_Checkout(ByVal FileID As String) As Boolean
        Try
            Dim fbcmd As FbCommand = New FbCommand("select checkoutflg from container where fileid=@FILEID", fbcon, fbTrans)
            fbcmd.Parameters.Add("@FILEID", FileID)
            Dim shtCheckoutFlg As Short = fbcmd.ExecuteScalar
            If shtCheckoutFlg = 1 Then
                IsRoute_Checkout = True
            Else
                IsRoute_Checkout = False
            End If
            fbcmd.Dispose()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Function

    ''' <summary>
    ''' Permanently deletes selected bin rows (intAll 0) or every row in the grid (any other value)
    ''' along with everything stored beneath them. All database work is committed once at the end.
    ''' </summary>
    Public Sub PermanentDelete(ByRef gViewRecyclebin As GridView, ByVal intAll As Short)
        Dim dsRes As New DataSet()
        Dim fs As New clsFileServer
        Dim daGetfiles As FbDataAdapter
        Try
            Dim intarrRows() As Integer
            ' GetSelectedRows returns row handles, and the all-rows branch converts visible
            ' indexes to handles with GetRowHandle, so both branches feed the same lookup.
            If intAll = 0 Then
                intarrRows = gViewRecyclebin.GetSelectedRows()
            Else
                ReDim intarrRows(gViewRecyclebin.RowCount - 1)
                For intLoop As Short = 0 To gViewRecyclebin.RowCount - 1
                    intarrRows(intLoop) = gViewRecyclebin.GetRowHandle(intLoop)
                Next
            End If

            Dim strFolderID As String
            For intFol As Short = 0 To intarrRows.Length - 1
                strFolderID = gViewRecyclebin.GetRowCellValue(intarrRows(intFol), gViewRecyclebin.Columns("IDPATH"))  'IDPath
                ' A trailing "%" turns IDPATH into a prefix pattern, so "DR01\FD02%" matches the
                ' row itself and every row whose ID chain starts with it.
                Dim strPath As String = strFolderID & "%"
                ' Ordering by folderflag desc handles folder rows ("1") before file rows ("0").
                Dim fbcmdGetfiles As New FbCommand("select * from recyclebin where idpath like @IDPATH order by folderflag desc")
                fbcmdGetfiles.Parameters.Add("@IDPATH", strPath)
                With fbcmdGetfiles
                    .Connection = fbcon
                    .Transaction = fbTrans
                End With

                daGetfiles = New FbDataAdapter(fbcmdGetfiles)
                ' The table is cleared before each fill so one selected row's rows are not mixed
                ' with the previous one's.
                dsRes.Tables.Clear()
                daGetfiles.Fill(dsRes, "Restore")
                'Delete file/folder 
                For intRow As Short = 0 To dsRes.Tables("Restore").Rows.Count - 1
                    strFolderID = dsRes.Tables("Restore").Rows(intRow).Item("namepath")
                    '============Check read only begin=========================================
                    If dsRes.Tables("Restore").Rows(intRow).Item("FOLDERFLAG") = "1" Then
                        ' blockfolder 'Y' is written by DefineFileCheckout when a restore could
                        ' not proceed, and Connection(False) does not clear it.
                        Dim blnReadOnly As Boolean = False
                        Try
                            Dim strSQLQuery As String = "select blockfolder from recyclebin WHERE file_folderid=@FILE_FOLDERID"
                            Dim fbcmd As New FbCommand(strSQLQuery, fbcon, fbTrans)
                            fbcmd.Parameters.Add("@FILE_FOLDERID", dsRes.Tables("Restore").Rows(intRow).Item("file_folderid"))
                            Dim drdr As FbDataReader = fbcmd.ExecuteReader
                            While drdr.Read
                                If drdr.Item(0) = "Y" Then
                                    blnReadOnly = True
                                End If
                            End While
                            drdr.Close()
                            fbcmd.Dispose()
                        Catch ex As Exception
                            If Show_Error Then
                                MessageBox.Show(ex.ToString)
                            End If

                        End Try
                        ' A blocked folder loses only its bin row; its disk folder, profile and
                        ' audit rows are left in place.
                        If blnReadOnly Then 'delete folder
                            DeleteRestoreRecord(dsRes.Tables("Restore").Rows(intRow).Item("file_folderid"))
                            Continue For
                        Else 'folder not blocked
                            ' Unblocked folders are removed on disk by ID path, with no extension,
                            ' before their bin, profile and audit rows go.
                            fs.DoAction(clsFileServer.Action.Delete, dsRes.Tables("Restore").Rows(intRow).Item("idpath"), "", Nothing)
                            DeleteRestoreRecord(dsRes.Tables("Restore").Rows(intRow).Item("file_folderid"))
                            DeleteFolderProfile(dsRes.Tables("Restore").Rows(intRow).Item("file_folderid"))
                            Dim fbq As New FbCommand("delete from audittrail where fileid=@FILEID", fbcon, fbTrans)
                            fbq.Parameters.Add("@FILEID", dsRes.Tables("Restore").Rows(intRow).Item("file_folderid"))
                            fbq.ExecuteNonQuery()
                            fbq.Dispose()
                            Continue For
                        End If
                    End If

                    '============Check read only end=========================================
                    Dim strFileExtension As String
                    ' The file's disk name is its ID path plus the extension taken from the last
                    ' dot of NAMEPATH, as in DeleteDrawer.
                    Dim strFilePath As String = dsRes.Tables("Restore").Rows(intRow).Item("namepath")
                    'Get File Extension
                    If InStr(strFilePath, ".", CompareMethod.Text) > 0 Then
                        strFileExtension = strFilePath.Substring(strFilePath.LastIndexOf("."))
                    Else
                        strFileExtension = ""
                    End If


                    'Process Permenent delete in File System
                    fs.DoAction(clsFileServer.Action.Delete, dsRes.Tables("Restore").Rows(intRow).Item("idpath") & strFileExtension, "", Nothing)
                    ' The PermanentDelete event is logged while the item's bin row still exists,
                    ' before the record and profile deletions that follow.
                    AddEvent(dsRes.Tables("Restore").Rows(intRow).Item("file_folderid"), AuditEvent.PermanentDelete, fbTrans, False)

                    'Delete Record from Recyclebin
                    DeleteRestoreRecord(dsRes.Tables("Restore").Rows(intRow).Item("file_folderid"))
                    'delete file profile
                    DeleteFileProfile(dsRes.Tables("Restore").Rows(intRow).Item("file_folderid"))
                    'Delete file version
                    DeleteFileVersion(dsRes.Tables("Restore").Rows(intRow).Item("file_folderid"), strFileExtension)

                Next
            Next

            ' One commit covers every selected row. A rollback undoes only database work, because
            ' files already deleted by DoAction stay deleted.
            fbTrans.Commit()
        Catch ex As Exception
            fbTrans.Rollback()
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        Finally
            ' daGetfiles stays Nothing when the loop never runs, hence the check.
            If daGetfiles IsNot Nothing Then daGetfiles.Dispose()
            dsRes.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' For files (FileFolder 0) this clears the audit-trail and profile rows kept under the bin
    ''' item's ID and records a permanent-delete entry with its name path; other values do nothing.
    ''' Errors are rethrown so the restore's rollback covers them.
    ''' </summary>
    Private Sub UpdateFileFolderReference(ByVal id As String, ByVal FileFolder As Short, ByVal namePath As String)
        Dim fbcmd As FbCommand
        Dim obj As New clsAudit_Trail
        Try
            If FileFolder = 0 Then
                fbcmd = New FbCommand("Delete from audittrail where FILEID=@FILEID", fbcon, fbTrans)
                fbcmd.Parameters.Add("@FILEID", id)
                fbcmd.ExecuteNonQuery()
                fbcmd = New FbCommand("Delete from fileprofile where FILEID=@FILEID", fbcon, fbTrans)
                fbcmd.Parameters.Add("@FILEID", id)
                fbcmd.ExecuteNonQuery()
                ' Runs in the same transaction, after both deletes.
                obj.SetPermanentDel(id, fbTrans, True, namePath)
            End If

        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

            Throw
        Finally
            fbcmd.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Restores the rows selected in the recycle-bin grid. For each row, missing ancestor folders
    ''' come back first. Then the item and every row under its IDPATH are restored, folders before
    ''' files. Name conflicts are settled through frmCopy. An item that cannot be restored gets
    ''' routecount=1 and stays in the bin. All database work runs in fbTrans, is committed once at
    ''' the end (or when a conflict is cancelled), and is rolled back on an error.
    ''' </summary>
    Public Sub RestoreFileFolder(ByRef gViewRecyclebin As GridView)
        ' Each selected row runs in three steps: recreate missing ancestors, restore or merge the
        ' row and everything under it, then purge the bin rows that were handled. The restore
        ' commits at the end or when the user cancels.
        Try
            Dim blnCheckoutExist As Boolean = False
            Dim blnReadOnly As Boolean = False
            Dim blnCheckout As Boolean = False
            ' blnMsgAll is set by a Yes answer on a folder conflict and cleared after each
            ' selected row; it keeps that Yes in force for the rest of that row's items.
            Dim blnMsgAll As Boolean = False
            ' blnMsgAll2 is set by Yes All on a folder conflict and never cleared in this method,
            ' so later selected rows keep skipping the strMsg reset in the folder branch.
            Dim blnMsgAll2 As Boolean = False
            Dim blnCheckByOther As Boolean = False
            Dim strCurPath As String
            Dim strExistID As String
            Dim strParentPath As String
            Dim strOldPath As String
            Dim strExistPath As String
            Dim strOldPathw As String
            Dim strRestoredPath As String
            Dim strPath As String
            Dim strReplacedPath As String
            Dim strFileExtension As String
            ' Chain of live folder IDs that restored folders map to, joined with "\"; it is
            ' written into replacedparent of their children and cleared after each selected row.
            Dim strExistPath2 As String
            Dim dtFileRow As DataRow
            Dim dsFileTable As New DataSet()
            Dim fbcmd As FbCommand

            Dim intarrRows() As Integer = gViewRecyclebin.GetSelectedRows()
            If intarrRows.Length = 1 Then
                strCurPath = gViewRecyclebin.GetRowCellValue(intarrRows(0), gViewRecyclebin.Columns("IDPATH")).ToString
            End If

            For intLoop As Short = 0 To intarrRows.Length - 1

                ' IDPATH of the selected row; its prefix pattern later selects the row and its
                ' descendants.
                strCurPath = gViewRecyclebin.GetRowCellValue(intarrRows(intLoop), gViewRecyclebin.Columns("IDPATH")) 'idpath
                Dim strCurNamePath As String = gViewRecyclebin.GetRowCellValue(intarrRows(intLoop), gViewRecyclebin.Columns("NAMEPATH"))
                ' Drops the item's own ID: "DR01\FD01\FD02\FL00000001" gives "DR01\FD01\FD02",
                ' split into DR01, FD01 and FD02.
                strPath = strCurPath.Substring(0, strCurPath.LastIndexOf("\"))
                Dim arrPath() As String = Split(strPath, "\")
                ' NAMEPATH is split the same way, so arrNamePath(i) is the name of the folder
                ' whose ID is arrPath(i).
                Dim arrNamePath() As String = Split(strCurNamePath.Substring(0, strCurNamePath.LastIndexOf("\")), "\")

                Dim i As Short
                Dim fb As FbCommand
                Dim fbreader As FbDataReader
                ' Walks the ancestors from the nearest parent upward, stopping before index 0, the
                ' drawer. A binned missing ancestor is rebuilt from its bin row, an unbinned
                ' missing one is created bare, and the first ancestor already live ends the walk.
                For i = arrPath.Length - 1 To 1 Step -1
                    Dim blnExistFolderID As Boolean
                    fb = New FbCommand
                    With fb
                        .CommandText = "select * from recyclebin where file_folderid=@FOLDERID"
                        .CommandType = CommandType.Text
                        .Transaction = fbTrans
                        .Connection = fbcon
                        .Parameters.Add("@FOLDERID", arrPath(i))
                    End With
                    ' At most one bin row is expected per ID; each row read triggers the
                    ' live-table check below.
                    fbreader = fb.ExecuteReader
                    blnExistFolderID = False
                    While fbreader.Read
                        fb = New FbCommand
                        With fb
                            .CommandText = "select folderid from folderstructure where folderid=@FOLDERID"
                            .CommandType = CommandType.Text
                            .Transaction = fbTrans
                            .Connection = fbcon
                            .Parameters.Add("@FOLDERID", arrPath(i))
                        End With
                        ' The ancestor is rebuilt from its bin row only when folderstructure lacks
                        ' it; a binned folder that is already live is treated like any other
                        ' existing ancestor.
                        If fb.ExecuteScalar Is Nothing Then
                            Dim fbfl As FbCommand = New FbCommand
                            With fbfl
                                .CommandText = "RESTOREFILEFOLDER"
                                .CommandType = CommandType.StoredProcedure
                                .Transaction = fbTrans
                                .Connection = fbcon
                                ' INTID 1 restores a folder and INTID 2 a file, as in the later
                                ' RESTOREFILEFOLDER calls.
                                .Parameters.Add("@INTID", 1)
                                .Parameters.Add("@FID", fbreader.Item("FILE_FOLDERID"))
                                .Parameters.Add("@FHEAD", fbreader.Item("PARENTID"))
                                .Parameters.Add("@FNAME", fbreader.Item("FILEFOLDERNAME"))
                                .Parameters.Add("@FDESC", fbreader.Item("FDESC"))
                                .Parameters.Add("@FCDATE", fbreader.Item("CREATEDDATE"))
                                .Parameters.Add("@FMDATE", fbreader.Item("MODIFIEDDATE"))
                                .Parameters.Add("@FADATE", fbreader.Item("ACCESSEDDATE"))
                                .Parameters.Add("@AUDITFLAG", fbreader.Item("AUDITFLAG"))
                                .Parameters.Add("@FILESIZE", "")
                                .Parameters.Add("@VERSIONFLAG", fbreader.Item("VERSIONFLAG"))
                                .Parameters.Add("@VERSIONNOTE", "")
                                .Parameters.Add("@THUMBNAIL", fbreader.Item("THUMBNAIL"))
                                .ExecuteNonQuery()
                                .Dispose()
                                blnExistFolderID = True
                            End With
                        End If
                    End While

                    ' A missing ancestor with no bin row is created with NEWFOLDER: default flags,
                    ' no description, the name taken from the name path and the next-higher ID as
                    ' its parent.
                    If blnExistFolderID = False Then
                        fbcmd = New FbCommand("select FOLDERID from folderstructure where folderid=@FOLDERID", fbcon, fbTrans)
                        fbcmd.Parameters.Add("@FOLDERID", arrPath(i))
                        If fbcmd.ExecuteScalar Is Nothing Then
                            Dim fbfl As FbCommand = New FbCommand
                            With fbfl
                                .CommandText = "NEWFOLDER"
                                .CommandType = CommandType.StoredProcedure
                                .Transaction = fbTrans
                                .Connection = fbcon
                                .Parameters.Clear()
                                .CommandType = CommandType.StoredProcedure
                                .Parameters.Add("@PRF", 2)
                                .Parameters.Add("@SEC", 2)
                                .Parameters.Add("@INTID", 1)
                                .Parameters.Add("@FID", arrPath(i))
                                .Parameters.Add("@FHEAD", arrPath(i - 1))
                                ' Name and ID come from the same depth of the two split paths, so
                                ' both paths must have the same number of segments.
                                .Parameters.Add("@FNAME", arrNamePath(i))
                                .Parameters.Add("@FDELFLG", "0")
                                .Parameters.Add("@FDESC", "")
                                .Parameters.Add("@AUDITFLAG", "F")
                                .Parameters.Add("@VERSIONFLAG", "F")
                                .ExecuteNonQuery()
                                .Dispose()
                            End With

                        Else
                            ' An existing ancestor means all higher ones exist too, so the walk
                            ' stops; the reader and commands are released here because Exit For
                            ' skips the release at the end of the loop body.
                            fbreader.Close() : fb.Dispose() : fbcmd.Dispose()
                            Exit For
                        End If
                        fbcmd.Dispose()
                    End If
                    fbreader.Close()
                    fb.Dispose()
                Next

                arrPath = Nothing
                arrNamePath = Nothing

                ' The prefix pattern selects the chosen row and every bin row stored under it.
                strPath = strCurPath & "%"
                ' Folders ("1") come before files ("0"), and shorter ID paths before longer ones,
                ' so each parent is back or merged before anything inside it is processed.
                fbcmd = New FbCommand("select distinct(IDPATH),DRAWERID,PARENTID,FILE_FOLDERID,FILEFLAG,FOLDERFLAG,DELETEDDATE,NAMEPATH,FILESIZE,FILEFOLDERNAME,OWNERID,AUDITFLAG,FDESC,CREATEDDATE,MODIFIEDDATE,ACCESSEDDATE,ROUTECOUNT,VERSIONFLAG,REPLACEDPARENT,VERSIONNOTE,THUMBNAIL from recyclebin where idpath like @IDPATH order by folderflag desc,strlen(idpath)")
                fbcmd.Parameters.Add("@IDPATH", strPath)

                With fbcmd
                    .Connection = fbcon
                    .Transaction = fbTrans
                End With
                Dim AdRest As New FbDataAdapter(fbcmd)
                Dim objds As New DataSet
                AdRest.Fill(objds, "Restore")
                fbcmd.Dispose()
                ' Reset before each selected row's items, which makes the missing-file branch
                ' below show its message or set blnReadOnly every time.
                blnCheckoutExist = False

                For intRow As Short = 0 To objds.Tables("Restore").Rows.Count - 1
                    Dim strNamePath As String
                    Dim objFile As clsFileServer
                    Dim strExtension As String
                    ' File rows: restore in place, overwrite a same-named live file, or mark the
                    ' row to stay in the bin.
                    If objds.Tables("Restore").Rows(intRow).Item("FOLDERFLAG") = "0" Then
                        'get file extension is files to be restore
                        If InStr(objds.Tables("Restore").Rows(intRow).Item("namePath").ToString, ".") > 0 Then 'is file
                            ' Extension from the last dot of NAMEPATH; the disk file is named by
                            ' ID path plus this extension.
                            strFileExtension = objds.Tables("Restore").Rows(intRow).Item("namePath").ToString.Substring(objds.Tables("Restore").Rows(intRow).Item("namePath").ToString.LastIndexOf("."))
                        Else
                            strFileExtension = ""
                        End If

                        'check whether previous path exist or not
                        If Not System.IO.File.Exists(strMainPath & "\" & objds.Tables("Restore").Rows(intRow).Item("IDPath") & strFileExtension) Then
                            ' The file is missing from its old disk path, so it cannot come back.
                            ' A picked row (FILEFLAG "0") shows a message at once, a child only
                            ' sets blnReadOnly for the summary shown at the end, and either way
                            ' the row is marked to stay in the bin.
                            If blnCheckoutExist = False Then
                                If objds.Tables("Restore").Rows(intRow).Item("FILEFLAG") = "0" Then
                                    XtraMessageBox.Show(Message("A93"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                                Else
                                    blnReadOnly = True
                                End If
                            End If
                            ' routecount=1 keeps the row out of the purge that ends this selected
                            ' row; a child row also marks every ID on its path as blocked.
                            DefineFileCheckout(objds.Tables("Restore").Rows(intRow).Item("file_folderid"), objds.Tables("Restore").Rows(intRow).Item("IDPATH"), objds.Tables("Restore").Rows(intRow).Item("FILEFLAG"))

                        Else 'existing path present
                            'get existing folderid ExistID
                            strExistID = GetExistID(IIf(objds.Tables("Restore").Rows(intRow).Item("FILEFLAG") = "0", objds.Tables("Restore").Rows(intRow).Item("parentid"), GetReplacedID(objds.Tables("Restore").Rows(intRow).Item("file_folderid"))), objds.Tables("Restore").Rows(intRow).Item("FILEFOLDERNAME"), 0)
                            ' A fresh Container row carrying the bin metadata; clsFileServer reads
                            ' it through dtFileRow when it moves or indexes the file.
                            dsFileTable = myDataset()
                            dtFileRow = dsFileTable.Tables("Container").NewRow
                            dtFileRow.Item(dsFileTable.Tables("Container").Columns("fileid")) = objds.Tables("Restore").Rows(intRow).Item("FILE_FOLDERID")
                            dtFileRow.Item(dsFileTable.Tables("Container").Columns("filename")) = objds.Tables("Restore").Rows(intRow).Item("FILEFOLDERNAME")
                            dtFileRow.Item(dsFileTable.Tables("Container").Columns("fileDesc")) = objds.Tables("Restore").Rows(intRow).Item("FDESC")
                            dtFileRow.Item(dsFileTable.Tables("Container").Columns("fileSize")) = objds.Tables("Restore").Rows(intRow).Item("FILESIZE")
                            dtFileRow.Item(dsFileTable.Tables("Container").Columns("versionNotes")) = ""
                            dtFileRow.Item(dsFileTable.Tables("Container").Columns("CREATEDDATE")) = objds.Tables("Restore").Rows(intRow).Item("CREATEDDATE")
                            dtFileRow.Item(dsFileTable.Tables("Container").Columns("MODIFIEDDATE")) = objds.Tables("Restore").Rows(intRow).Item("MODIFIEDDATE")
                            dtFileRow.Item(dsFileTable.Tables("Container").Columns("ACCESSEDDATE")) = objds.Tables("Restore").Rows(intRow).Item("ACCESSEDDATE")
                            objFile = New clsFileServer
                            'Check for duplicate file name in existing folder id FileID
                            If IsDulplicateFileName(IIf(objds.Tables("Restore").Rows(intRow).Item("FILEFLAG") = "0", objds.Tables("Restore").Rows(intRow).Item("PARENTID"), GetReplacedID(objds.Tables("Restore").Rows(intRow).Item("file_folderid"))), objds.Tables("Restore").Rows(intRow).Item("FILEFOLDERNAME")) Then 'dupliane exist

                                ' strMsg is shared; frmCopy is shown only when no earlier answer
                                ' is still in force, and the answer is read from strMsg once the
                                ' dialog closes.
                                If strMsg = "" Then
                                    Dim frm As New frmCopy(objds.Tables("Restore").Rows(intRow).Item("file_folderid"), 0, 0, CType(objds.Tables("Restore").Rows(intRow).Item("FILESIZE"), Double), fbTrans, "")
                                    frm.ShowDialog() : frm.Dispose()
                                End If
                                ' "Yes" and "Yes All" overwrite the existing file, and "No" leaves
                                ' this row alone. Any other value ends the whole restore at once,
                                ' committing the work already done.
                                Select Case strMsg
                                    Case "Yes"
                                        'replaced on overwrite within existing folder id FileID
                                        strNamePath = objds.Tables("Restore").Rows(intRow).Item("namepath")
                                        If InStr(strNamePath, ".", CompareMethod.Text) > 0 Then ' is file
                                            strExtension = strNamePath.Substring(strNamePath.LastIndexOf("."))
                                        Else 'is folder
                                            strExtension = ""
                                        End If

                                        ' A checked-out target is not overwritten; the bin row is
                                        ' marked and counted for the closing message.
                                        If IsRoute_Checkout(strExistID) Then
                                            blnCheckout = True
                                            DefineFileCheckout(objds.Tables("Restore").Rows(intRow).Item("file_folderid"), objds.Tables("Restore").Rows(intRow).Item("IDPATH"), objds.Tables("Restore").Rows(intRow).Item("FILEFLAG"))
                                        Else
                                            If objds.Tables("Restore").Rows(intRow).Item("FILEFLAG") = "0" Then
                                                ' Picked rows: with idpath "DR01\FD01\FL00000009",
                                                ' live ID "FL00000004" and ".pdf", strOldPath is
                                                ' "DR01\FD01\FL00000004", strOldPathw
                                                ' "DR01\FD01\FL00000009.pdf" and strExistPath
                                                ' "DR01\FD01\FL00000004.pdf".
                                                strOldPath = objds.Tables("Restore").Rows(intRow).Item("idpath").ToString.Substring(0, objds.Tables("Restore").Rows(intRow).Item("idpath").ToString.LastIndexOf("\") + 1) & strExistID
                                                strOldPathw = objds.Tables("Restore").Rows(intRow).Item("idpath").ToString & strExtension

                                                strExistPath = strOldPath & strExtension
                                            Else
                                                ' Child rows swap the tail of the parent path for
                                                ' the full replacedparent chain: parent "DR01\FD05"
                                                ' with chain "FD07" gives "DR01\FD07\" plus the live
                                                ' ID. The cut is by character count, so the chain
                                                ' has to be as long as the tail it stands for.
                                                strReplacedPath = GetReplacedID(objds.Tables("Restore").Rows(intRow).Item("file_folderid"), True)
                                                strParentPath = objds.Tables("Restore").Rows(intRow).Item("idpath").ToString.Substring(0, objds.Tables("Restore").Rows(intRow).Item("idpath").ToString.LastIndexOf("\"))
                                                strExistPath = strParentPath.Substring(0, strParentPath.Length - strReplacedPath.Length) & strReplacedPath & "\" & strExistID

                                                strOldPathw = objds.Tables("Restore").Rows(intRow).Item("idpath").ToString & strExtension

                                                strExistPath = strExistPath & strExtension
                                            End If

                                            ' If either the target or the bin file is open on
                                            ' disk, nothing is overwritten; the row is marked and
                                            ' counted for the closing message.
                                            If CheckOpen(strMainPath & "\" & strExistPath) = False OrElse CheckOpen(strMainPath & "\" & strOldPathw) = False Then
                                                blnCheckByOther = True
                                                DefineFileCheckout(objds.Tables("Restore").Rows(intRow).Item("file_folderid"), objds.Tables("Restore").Rows(intRow).Item("IDPATH"), objds.Tables("Restore").Rows(intRow).Item("FILEFLAG"))
                                            Else

                                                If objds.Tables("Restore").Rows(intRow).Item("FILEFLAG") = "0" Then
                                                    ' Mode 2 overwrites a file. Here the bin ID goes in
                                                    ' the EXISTFID slot and the live ID in FID, while
                                                    ' the folder merge calls pass them the other way
                                                    ' round.
                                                    OverwriteFileFolder(2, objds.Tables("Restore").Rows(intRow).Item("FILE_FOLDERID"), strExistID, objds.Tables("Restore").Rows(intRow).Item("PARENTID"), objds.Tables("Restore").Rows(intRow).Item("AUDITFLAG"), objds.Tables("Restore").Rows(intRow).Item("VERSIONFLAG"), objds.Tables("Restore").Rows(intRow).Item("FDESC"), objds.Tables("Restore").Rows(intRow).Item("FILEFLAG"), objds.Tables("Restore").Rows(intRow).Item("FILESIZE"), IIf(IsDBNull(objds.Tables("Restore").Rows(intRow).Item("VERSIONNOTE")), "", objds.Tables("Restore").Rows(intRow).Item("VERSIONNOTE")))
                                                    ' After the overwrite, the bin item's own audit and
                                                    ' profile rows are cleared and a permanent-delete
                                                    ' entry is recorded.
                                                    UpdateFileFolderReference(objds.Tables("Restore").Rows(intRow).Item("file_folderid"), 0, objds.Tables("Restore").Rows(intRow).Item("namepath"))
                                                Else
                                                    strReplacedPath = GetReplacedID(objds.Tables("Restore").Rows(intRow).Item("file_folderid"))
                                                    OverwriteFileFolder(2, objds.Tables("Restore").Rows(intRow).Item("FILE_FOLDERID"), strExistID, strReplacedPath, objds.Tables("Restore").Rows(intRow).Item("AUDITFLAG"), objds.Tables("Restore").Rows(intRow).Item("VERSIONFLAG"), objds.Tables("Restore").Rows(intRow).Item("FDESC"), objds.Tables("Restore").Rows(intRow).Item("FILEFLAG"), objds.Tables("Restore").Rows(intRow).Item("FILESIZE"), IIf(IsDBNull(objds.Tables("Restore").Rows(intRow).Item("VERSIONNOTE")), "", objds.Tables("Restore").Rows(intRow).Item("VERSIONNOTE")))
                                                    UpdateFileFolderReference(objds.Tables("Restore").Rows(intRow).Item("file_folderid"), 0, objds.Tables("Restore").Rows(intRow).Item("namepath"))
                                                End If

                                                'File Move and Overwrite begins here
                                                If objds.Tables("Restore").Rows(intRow).Item("FILEFLAG") = "0" Then
                                                    ' The live file is deleted on disk first, and the
                                                    ' bin file then takes over its path.
                                                    objFile = New clsFileServer
                                                    'Delete existing file (exist file)
                                                    objFile.DoAction(clsFileServer.Action.Delete, strOldPath & strExtension, "", Nothing)
                                                    'Copy & Delete route file to existing file path
                                                    If strOldPathw <> strExistPath Then 'If previous path or replaced path not match
                                                        ' Moves the bin file onto the live file's disk name;
                                                        ' MoveFileVersion then drops the target's versions
                                                        ' and renames the bin file's versions to the live
                                                        ' ID.
                                                        objFile = New clsFileServer
                                                        objFile.dtFileRow = dtFileRow
                                                        objFile.DoAction(clsFileServer.Action.Cut, strOldPathw, strExistPath, Nothing)
                                                        MoveFileVersion(objds.Tables("Restore").Rows(intRow).Item("file_folderid").ToString, strOldPath, strExtension)

                                                    Else 'previous path and existing path are same
                                                        ' Same path on both sides: no move is needed, only
                                                        ' re-indexing.
                                                        objFile.dtFileRow = dtFileRow
                                                        If InStr(objds.Tables("Restore").Rows(intRow).Item("FILEFOLDERNAME").ToString, ".") <> 0 Then
                                                            ' The indexed name is the selected row's last ID
                                                            ' plus the extension of this row's name.
                                                            objFile.CreateIndexing(strMainPath & "\" & System.IO.Path.GetDirectoryName(objds.Tables("Restore").Rows(intRow).Item("IDPATH").ToString), strCurPath.Substring(strCurPath.LastIndexOf("\") + 1) & objds.Tables("Restore").Rows(intRow).Item("FILEFOLDERNAME").ToString.Substring(objds.Tables("Restore").Rows(intRow).Item("FILEFOLDERNAME").ToString.LastIndexOf(".")), True)
                                                        Else
                                                            objFile.CreateIndexing(strMainPath & "\" & System.IO.Path.GetDirectoryName(strExistPath), strCurPath.Substring(strCurPath.LastIndexOf("\") + 1), True)
                                                        End If
                                                    End If
                                                Else
                                                    If strOldPathw <> strExistPath Then
                                                        'File Move and Overwrite begins here
                                                        objFile.dtFileRow = dtFileRow
                                                        objFile.DoAction(clsFileServer.Action.Cut, strOldPathw, strExistPath, Nothing)
                                                        MoveFileVersion(objds.Tables("Restore").Rows(intRow).Item("file_folderid").ToString, strParentPath.Substring(0, strParentPath.Length - strReplacedPath.Length) & strReplacedPath & "\" & strExistID, strExtension)
                                                    Else 'previous path and existing path are same
                                                        objFile.dtFileRow = dtFileRow
                                                        If InStr(objds.Tables("Restore").Rows(intRow).Item("FILEFOLDERNAME").ToString, ".") <> 0 Then
                                                            objFile.CreateIndexing(strMainPath & "\" & System.IO.Path.GetDirectoryName(strExistPath), strCurPath.Substring(strCurPath.LastIndexOf("\") + 1) & objds.Tables("Restore").Rows(intRow).Item("FILEFOLDERNAME").ToString.Substring(objds.Tables("Restore").Rows(intRow).Item("FILEFOLDERNAME").ToString.LastIndexOf(".")), True)
                                                        Else
                                                            objFile.CreateIndexing(strMainPath & "\" & System.IO.Path.GetDirectoryName(strExistPath), strCurPath.Substring(strCurPath.LastIndexOf("\") + 1), True)
                                                        End If
                                                    End If
                                                End If
                                                'audit entry
                                                AddEvent(objds.Tables("Restore").Rows(intRow).Item("FILE_FOLDERID"), AuditEvent.Restore, fbTrans, False)
                                                ' A Yes on a file covers only that file, so strMsg
                                                ' is cleared and the next conflict asks again,
                                                ' unless a folder Yes (blnMsgAll) is in force for
                                                ' this selected row.
                                                If blnMsgAll = False Then
                                                    strMsg = ""
                                                End If
                                            End If
                                        End If

                                    ' Same steps as Yes, but strMsg keeps "Yes All", so later file
                                    ' conflicts overwrite without a dialog; this method never
                                    ' clears that value, so it also carries into later selected
                                    ' rows.
                                    Case "Yes All"
                                        'replaced on overwrite within existing folder id FileID
                                        strNamePath = objds.Tables("Restore").Rows(intRow).Item("namepath")
                                        If InStr(strNamePath, ".", CompareMethod.Text) > 0 Then ' is file
                                            strExtension = strNamePath.Substring(strNamePath.LastIndexOf("."))
                                        Else 'is folder
                                            strExtension = ""
                                        End If

                                        ' Checkout and open-file checks still apply under Yes All;
                                        ' such rows are marked instead of overwritten.
                                        If IsRoute_Checkout(strExistID) Then
                                            blnCheckout = True
                                            DefineFileCheckout(objds.Tables("Restore").Rows(intRow).Item("file_folderid"), objds.Tables("Restore").Rows(intRow).Item("IDPATH"), objds.Tables("Restore").Rows(intRow).Item("FILEFLAG"))
                                        Else
                                            If objds.Tables("Restore").Rows(intRow).Item("FILEFLAG") = "0" Then
                                                strOldPath = objds.Tables("Restore").Rows(intRow).Item("idpath").ToString.Substring(0, objds.Tables("Restore").Rows(intRow).Item("idpath").ToString.LastIndexOf("\") + 1) & strExistID
                                                strOldPathw = objds.Tables("Restore").Rows(intRow).Item("idpath").ToString & strExtension

                                                strExistPath = strOldPath & strExtension
                                            Else
                                                strReplacedPath = GetReplacedID(objds.Tables("Restore").Rows(intRow).Item("file_folderid"), True)
                                                strParentPath = objds.Tables("Restore").Rows(intRow).Item("idpath").ToString.Substring(0, objds.Tables("Restore").Rows(intRow).Item("idpath").ToString.LastIndexOf("\"))
                                                strExistPath = strParentPath.Substring(0, strParentPath.Length - strReplacedPath.Length) & strReplacedPath & "\" & strExistID

                                                strOldPathw = objds.Tables("Restore").Rows(intRow).Item("idpath").ToString & strExtension

                                                strExistPath = strExistPath & strExtension
                                            End If

                                            'Previous path not exist,rename not possible
                                            If CheckOpen(strMainPath & "\" & strExistPath) = False OrElse CheckOpen(strMainPath & "\" & strOldPathw) = False Then
                                                ' The row is marked and left in the bin, and the
                                                ' closing message reports files in use.
                                                blnCheckByOther = True
                                                DefineFileCheckout(objds.Tables("Restore").Rows(intRow).Item("file_folderid"), objds.Tables("Restore").Rows(intRow).Item("IDPATH"), objds.Tables("Restore").Rows(intRow).Item("FILEFLAG"))
                                            Else

                                                If objds.Tables("Restore").Rows(intRow).Item("FILEFLAG") = "0" Then
                                                    OverwriteFileFolder(2, objds.Tables("Restore").Rows(intRow).Item("FILE_FOLDERID"), strExistID, objds.Tables("Restore").Rows(intRow).Item("PARENTID"), objds.Tables("Restore").Rows(intRow).Item("AUDITFLAG"), objds.Tables("Restore").Rows(intRow).Item("VERSIONFLAG"), objds.Tables("Restore").Rows(intRow).Item("FDESC"), objds.Tables("Restore").Rows(intRow).Item("FILEFLAG"), objds.Tables("Restore").Rows(intRow).Item("FILESIZE"), IIf(IsDBNull(objds.Tables("Restore").Rows(intRow).Item("VERSIONNOTE")), "", objds.Tables("Restore").Rows(intRow).Item("VERSIONNOTE")))
                                                    UpdateFileFolderReference(objds.Tables("Restore").Rows(intRow).Item("file_folderid"), 0, objds.Tables("Restore").Rows(intRow).Item("namepath"))
                                                Else
                                                    strReplacedPath = GetReplacedID(objds.Tables("Restore").Rows(intRow).Item("file_folderid"))
                                                    OverwriteFileFolder(2, objds.Tables("Restore").Rows(intRow).Item("FILE_FOLDERID"), strExistID, strReplacedPath, objds.Tables("Restore").Rows(intRow).Item("AUDITFLAG"), objds.Tables("Restore").Rows(intRow).Item("VERSIONFLAG"), objds.Tables("Restore").Rows(intRow).Item("FDESC"), objds.Tables("Restore").Rows(intRow).Item("FILEFLAG"), objds.Tables("Restore").Rows(intRow).Item("FILESIZE"), IIf(IsDBNull(objds.Tables("Restore").Rows(intRow).Item("VERSIONNOTE")), "", objds.Tables("Restore").Rows(intRow).Item("VERSIONNOTE")))
                                                    UpdateFileFolderReference(objds.Tables("Restore").Rows(intRow).Item("file_folderid"), 0, objds.Tables("Restore").Rows(intRow).Item("namepath"))
                                                End If


                                                'File Move and Overwrite begins here
                                                If objds.Tables("Restore").Rows(intRow).Item("FILEFLAG") = "0" Then
                                                    'Delete existing file (exist file)
                                                    objFile.DoAction(clsFileServer.Action.Delete, strOldPath & strExtension, "", Nothing)
                                                    'Copy & Delete route file to existing file path
                                                    If strOldPathw <> strExistPath Then 'If previous path or replaced path not match
                                                        objFile.dtFileRow = dtFileRow
                                                        objFile.DoAction(clsFileServer.Action.Cut, strOldPathw, strExistPath, Nothing)
                                                        MoveFileVersion(objds.Tables("Restore").Rows(intRow).Item("file_folderid").ToString, strOldPath, strExtension)
                                                    Else 'previous path and existing path are same
                                                        objFile.dtFileRow = dtFileRow
                                                        If InStr(objds.Tables("Restore").Rows(intRow).Item("FILEFOLDERNAME").ToString, ".") <> 0 Then
                                                            objFile.CreateIndexing(strMainPath & "\" & System.IO.Path.GetDirectoryName(objds.Tables("Restore").Rows(intRow).Item("IDPATH").ToString), strCurPath.Substring(strCurPath.LastIndexOf("\") + 1) & objds.Tables("Restore").Rows(intRow).Item("FILEFOLDERNAME").ToString.Substring(objds.Tables("Restore").Rows(intRow).Item("FILEFOLDERNAME").ToString.LastIndexOf(".")), True)
                                                        Else
                                                            objFile.CreateIndexing(strMainPath & "\" & System.IO.Path.GetDirectoryName(objds.Tables("Restore").Rows(intRow).Item("IDPATH").ToString), strCurPath.Substring(strCurPath.LastIndexOf("\") + 1), True)
                                                        End If
                                                    End If
                                                Else
                                                    If strOldPathw <> strExistPath Then
                                                        'File Move and Overwrite begins here
                                                        objFile.dtFileRow = dtFileRow
                                                        objFile.DoAction(clsFileServer.Action.Cut, strOldPathw, strExistPath, Nothing)
                                                        MoveFileVersion(objds.Tables("Restore").Rows(intRow).Item("file_folderid").ToString, strParentPath.Substring(0, strParentPath.Length - strReplacedPath.Length) & strReplacedPath & "\" & strExistID, strExtension)
                                                    Else 'previous path and existing path are same
                                                        objFile.dtFileRow = dtFileRow
                                                        If InStr(objds.Tables("Restore").Rows(intRow).Item("FILEFOLDERNAME").ToString, ".") <> 0 Then
                                                            objFile.CreateIndexing(strMainPath & "\" & System.IO.Path.GetDirectoryName(strExistPath), strCurPath.Substring(strCurPath.LastIndexOf("\") + 1) & objds.Tables("Restore").Rows(intRow).Item("FILEFOLDERNAME").ToString.Substring(objds.Tables("Restore").Rows(intRow).Item("FILEFOLDERNAME").ToString.LastIndexOf(".")), True)
                                                        Else
                                                            objFile.CreateIndexing(strMainPath & "\" & System.IO.Path.GetDirectoryName(strExistPath), strCurPath.Substring(strCurPath.LastIndexOf("\") + 1), True)
                                                        End If
                                                    End If
                                                End If

                                                'audit entry
                                                AddEvent(objds.Tables("Restore").Rows(intRow).Item("FILE_FOLDERID"), AuditEvent.Restore, fbTrans, False)

                                            End If
                                        End If

                                    ' No leaves this row untouched; when No is still the answer
                                    ' once the selected row is done, none of its bin rows are
                                    ' purged.
                                    Case "No"
                                    ' Any other answer, such as closing the dialog, ends the whole
                                    ' restore: work done so far is committed and the remaining
                                    ' rows are skipped.
                                    Case Else
                                        ' Cleared so the next restore starts by asking.
                                        strMsg = ""
                                        fbTrans.Commit()
                                        AdRest.Dispose() : objds.Dispose() : Exit Sub
                                End Select
                            Else 'no duplicate
                                'replaced on overwrite within existing folder id FileID
                                strNamePath = objds.Tables("Restore").Rows(intRow).Item("namepath")
                                ' No same-named live file: the row is restored, under PARENTID for
                                ' picked rows and under the replaced parent for children.
                                If InStr(strNamePath, ".", CompareMethod.Text) > 0 Then ' is file
                                    strExtension = strNamePath.Substring(strNamePath.LastIndexOf("."))
                                Else 'is folder
                                    strExtension = ""
                                End If
                                'if file previous path or replaced path exist check person checkout that file
                                strReplacedPath = GetReplacedID(objds.Tables("Restore").Rows(intRow).Item("file_folderid"), True)
                                ' The parent ID path of the bin row; its tail may be swapped for
                                ' the replacedparent chain below.
                                strParentPath = objds.Tables("Restore").Rows(intRow).Item("idpath").ToString.Substring(0, objds.Tables("Restore").Rows(intRow).Item("idpath").ToString.LastIndexOf("\"))
                                '============================================================
                                If strParentPath.Length - strReplacedPath.Length >= 0 Then
                                    ' GetExistID found nothing here, so strExistID is Nothing and
                                    ' adds nothing. Parent "DR01\FD05" with chain "FD07" gives
                                    ' "DR01\FD07\", and the file ID and extension are appended
                                    ' next.
                                    strExistPath = strParentPath.Substring(0, strParentPath.Length - strReplacedPath.Length) & strReplacedPath & "\" & strExistID
                                Else
                                    ' A chain longer than the parent path cannot be swapped in, so
                                    ' the parent path is used unchanged.
                                    strExistPath = strParentPath & "\" & strExistID
                                End If
                                ' Disk path of the file as stored in the bin.
                                strOldPathw = objds.Tables("Restore").Rows(intRow).Item("idpath").ToString & strExtension
                                ' Appends the row's own ID and extension, giving the disk path the
                                ' file should have after the restore.
                                strExistPath = strExistPath & objds.Tables("Restore").Rows(intRow).Item("idpath").ToString.Substring(objds.Tables("Restore").Rows(intRow).Item("idpath").ToString.LastIndexOf("\") + 1) & strExtension
                                '====================================================

                                'check whether file is open at fileserver
                                If IsRoute_Checkout(strExistID) Then
                                    ' A checked-out file with that ID blocks the restore; the row
                                    ' stays in the bin.
                                    blnCheckout = True
                                    DefineFileCheckout(objds.Tables("Restore").Rows(intRow).Item("file_folderid"), objds.Tables("Restore").Rows(intRow).Item("IDPATH"), objds.Tables("Restore").Rows(intRow).Item("FILEFLAG"))
                                ElseIf CheckOpen(strMainPath & "\" & strOldPathw) = False Then
                                    ' Only the bin copy's disk path is tested for being open here,
                                    ' since no live file is replaced.
                                    blnCheckByOther = True
                                    DefineFileCheckout(objds.Tables("Restore").Rows(intRow).Item("file_folderid"), objds.Tables("Restore").Rows(intRow).Item("IDPATH"), objds.Tables("Restore").Rows(intRow).Item("FILEFLAG"))
                                Else

                                    ' Restores the file row with RESTOREFILEFOLDER in mode 2, the
                                    ' file mode.
                                    fbcmd = New FbCommand
                                    With fbcmd
                                        .CommandText = "RESTOREFILEFOLDER"
                                        .CommandType = CommandType.StoredProcedure
                                        .Transaction = fbTrans
                                        .Connection = fbcon
                                        ' INTID 2 selects the file restore; the folder restores
                                        ' pass 1.
                                        .Parameters.Add("@INTID", 2)
                                        .Parameters.Add("@FID", objds.Tables("Restore").Rows(intRow).Item("FILE_FOLDERID"))
                                        ' Picked rows go back under their stored parent, and
                                        ' children under the last ID of replacedparent.
                                        If objds.Tables("Restore").Rows(intRow).Item("FILEFLAG") = "0" Then
                                            .Parameters.Add("@FHEAD", objds.Tables("Restore").Rows(intRow).Item("PARENTID"))
                                            strRestoredPath = strCurPath
                                        Else
                                            .Parameters.Add("@FHEAD", GetReplacedID(objds.Tables("Restore").Rows(intRow).Item("file_folderid")))
                                            strRestoredPath = GetReplacedID(objds.Tables("Restore").Rows(intRow).Item("file_folderid"), True)
                                        End If
                                        .Parameters.Add("@FNAME", objds.Tables("Restore").Rows(intRow).Item("FILEFOLDERNAME"))
                                        .Parameters.Add("@FDESC", objds.Tables("Restore").Rows(intRow).Item("FDESC"))
                                        .Parameters.Add("@FCDATE", objds.Tables("Restore").Rows(intRow).Item("CREATEDDATE"))
                                        .Parameters.Add("@FMDATE", objds.Tables("Restore").Rows(intRow).Item("MODIFIEDDATE"))
                                        .Parameters.Add("@FADATE", objds.Tables("Restore").Rows(intRow).Item("ACCESSEDDATE"))
                                        .Parameters.Add("@AUDITFLAG", objds.Tables("Restore").Rows(intRow).Item("AUDITFLAG"))
                                        .Parameters.Add("@FILESIZE", objds.Tables("Restore").Rows(intRow).Item("FILESIZE"))
                                        .Parameters.Add("@VERSIONFLAG", objds.Tables("Restore").Rows(intRow).Item("VERSIONFLAG"))
                                        .Parameters.Add("@VERSIONNOTE", objds.Tables("Restore").Rows(intRow).Item("VERSIONNOTE"))
                                        .Parameters.Add("@THUMBNAIL", objds.Tables("Restore").Rows(intRow).Item("THUMBNAIL"))
                                        .ExecuteNonQuery()
                                        ' Only IDs starting "FL" fill dtFileRow with fresh
                                        ' metadata for the file server.
                                        If objds.Tables("Restore").Rows(intRow).Item("FILE_FOLDERID").ToString.Substring(0, 2) = "FL" Then
                                            dsFileTable = myDataset()
                                            dtFileRow = dsFileTable.Tables("Container").NewRow
                                            dtFileRow.Item(dsFileTable.Tables("Container").Columns("fileid")) = objds.Tables("Restore").Rows(intRow).Item("FILE_FOLDERID")
                                            dtFileRow.Item(dsFileTable.Tables("Container").Columns("filename")) = objds.Tables("Restore").Rows(intRow).Item("FILEFOLDERNAME")
                                            dtFileRow.Item(dsFileTable.Tables("Container").Columns("fileDesc")) = objds.Tables("Restore").Rows(intRow).Item("FDESC")
                                            dtFileRow.Item(dsFileTable.Tables("Container").Columns("fileSize")) = objds.Tables("Restore").Rows(intRow).Item("FILESIZE")
                                            dtFileRow.Item(dsFileTable.Tables("Container").Columns("versionNotes")) = ""
                                            dtFileRow.Item(dsFileTable.Tables("Container").Columns("CREATEDDATE")) = objds.Tables("Restore").Rows(intRow).Item("CREATEDDATE")
                                            dtFileRow.Item(dsFileTable.Tables("Container").Columns("MODIFIEDDATE")) = objds.Tables("Restore").Rows(intRow).Item("MODIFIEDDATE")
                                            dtFileRow.Item(dsFileTable.Tables("Container").Columns("ACCESSEDDATE")) = objds.Tables("Restore").Rows(intRow).Item("ACCESSEDDATE")
                                        End If

                                        'get file extension
                                        strNamePath = objds.Tables("Restore").Rows(intRow).Item("namepath")
                                        If InStr(strNamePath, ".", CompareMethod.Text) > 0 Then ' is file
                                            strExtension = strNamePath.Substring(strNamePath.LastIndexOf("."))
                                        Else 'is folder
                                            strExtension = ""
                                        End If

                                        'audit entry
                                        AddEvent(objds.Tables("Restore").Rows(intRow).Item("FILE_FOLDERID"), AuditEvent.Restore, fbTrans, False)

                                        ' Disposes the restore command once the row is restored
                                        ' and the event is logged.
                                        .Dispose()
                                        objFile = New clsFileServer

                                        ' Children may belong in a merged folder, so they are
                                        ' moved on disk when the target path differs; picked rows
                                        ' stay where they were and are only re-indexed.
                                        If objds.Tables("Restore").Rows(intRow).Item("FILEFLAG") = "1" Then
                                            If strOldPathw <> strExistPath Then
                                                objFile.dtFileRow = dtFileRow
                                                objFile.DoAction(clsFileServer.Action.Cut, strOldPathw, strExistPath, Nothing)
                                            Else
                                                objFile.dtFileRow = dtFileRow
                                                If InStr(objds.Tables("Restore").Rows(intRow).Item("FILEFOLDERNAME").ToString, ".") <> 0 Then
                                                    ' IDs hold no backslash, so the text after the last
                                                    ' "\" is the whole file ID, followed by the
                                                    ' extension of the name.
                                                    objFile.CreateIndexing(strMainPath & "\" & System.IO.Path.GetDirectoryName(strExistPath), objds.Tables("Restore").Rows(intRow).Item("FILE_FOLDERID").ToString.Substring(objds.Tables("Restore").Rows(intRow).Item("FILE_FOLDERID").ToString.LastIndexOf("\") + 1) & objds.Tables("Restore").Rows(intRow).Item("FILEFOLDERNAME").ToString.Substring(objds.Tables("Restore").Rows(intRow).Item("FILEFOLDERNAME").ToString.LastIndexOf(".")), True)
                                                Else
                                                    objFile.CreateIndexing(strMainPath & "\" & System.IO.Path.GetDirectoryName(strExistPath), objds.Tables("Restore").Rows(intRow).Item("FILE_FOLDERID").ToString.Substring(objds.Tables("Restore").Rows(intRow).Item("FILE_FOLDERID").ToString.LastIndexOf("\") + 1), True)
                                                End If
                                            End If
                                        Else
                                            ' Picked rows are re-indexed in the directory of their
                                            ' stored ID path.
                                            objFile.dtFileRow = dtFileRow
                                            If InStr(objds.Tables("Restore").Rows(intRow).Item("FILEFOLDERNAME").ToString, ".") <> 0 Then
                                                objFile.CreateIndexing(strMainPath & "\" & System.IO.Path.GetDirectoryName(objds.Tables("Restore").Rows(intRow).Item("IDPath")), objds.Tables("Restore").Rows(intRow).Item("FILE_FOLDERID").ToString.Substring(objds.Tables("Restore").Rows(intRow).Item("FILE_FOLDERID").ToString.LastIndexOf("\") + 1) & objds.Tables("Restore").Rows(intRow).Item("FILEFOLDERNAME").ToString.Substring(objds.Tables("Restore").Rows(intRow).Item("FILEFOLDERNAME").ToString.LastIndexOf(".")), True)
                                            Else
                                                objFile.CreateIndexing(strMainPath & "\" & System.IO.Path.GetDirectoryName(objds.Tables("Restore").Rows(intRow).Item("IDPath")), objds.Tables("Restore").Rows(intRow).Item("FILE_FOLDERID").ToString.Substring(objds.Tables("Restore").Rows(intRow).Item("FILE_FOLDERID").ToString.LastIndexOf("\") + 1), True)
                                            End If
                                        End If
                                    End With   'end restore by original path if path not created

                                End If

                            End If

                        End If
                        ' The file-server object is dropped so the next row creates its own.
                        objFile = Nothing

                    Else

                        ' Folder rows: the previous answer is cleared unless a folder-level Yes or
                        ' Yes All is in force, so each new folder conflict asks again.
                        If blnMsgAll = False And blnMsgAll2 = False Then
                            strMsg = ""
                        End If
                        ' Live folder with the same name, ignoring case, in the target: PARENTID
                        ' for a picked row, and the replaced parent for children.
                        strExistID = GetExistID(IIf(objds.Tables("Restore").Rows(intRow).Item("FILEFLAG") = "0", objds.Tables("Restore").Rows(intRow).Item("parentid"), GetReplacedID(objds.Tables("Restore").Rows(intRow).Item("file_folderid"))), objds.Tables("Restore").Rows(intRow).Item("FILEFOLDERNAME"), 1)
                        ' A folder whose ID is already live is not restored again; it is mapped
                        ' onto the same-named live folder, whose ID is added to the chain.
                        If IsDulplicateID(objds.Tables("Restore").Rows(intRow).Item("FILE_FOLDERID"), "folderid", "folderstructure ") = False Then
                            ' A different live folder already has this name in the target, so the
                            ' user chooses between merging and skipping.
                            If IsDulplicateFolderName(IIf(objds.Tables("Restore").Rows(intRow).Item("FILEFLAG") = "0", objds.Tables("Restore").Rows(intRow).Item("PARENTID"), GetReplacedID(objds.Tables("Restore").Rows(intRow).Item("file_folderid"))), objds.Tables("Restore").Rows(intRow).Item("FILEFOLDERNAME")) Then  'same name folder exist
                                'Exist same name folder
                                If strMsg = "" Then
                                    ' Flag 1 opens the conflict dialog for a folder, with no file
                                    ' size.
                                    Dim objfrmcopy As New frmCopy(objds.Tables("Restore").Rows(intRow).Item("file_folderid"), 1, 0, 0, fbTrans, "")
                                    objfrmcopy.ShowDialog() : objfrmcopy.Dispose()
                                End If
                                Select Case strMsg
                                    Case "Yes"
                                        ' The chain grows by the live folder merged into: merging
                                        ' into FD07 gives "FD07", and a later new folder FD06
                                        ' makes it "FD07\FD06".
                                        If strExistPath2 = "" Then
                                            strExistPath2 = strExistID
                                        Else
                                            strExistPath2 = strExistPath2 & "\" & strExistID
                                        End If

                                        ' Every bin row whose parent is this folder gets the chain
                                        ' as its replacedparent, so its content follows into the
                                        ' merged folder.
                                        FileReplacedOn(objds.Tables("Restore").Rows(intRow).Item("FILE_FOLDERID"), strExistPath2)

                                        'if parent node selected
                                        If objds.Tables("Restore").Rows(intRow).Item("FILEFLAG") = "0" Then
                                            ' Mode 1 merges a folder: the live ID goes in EXISTFID
                                            ' and the bin ID in FID, the reverse of the file
                                            ' calls.
                                            OverwriteFileFolder(1, strExistID, objds.Tables("Restore").Rows(intRow).Item("file_folderid"), objds.Tables("Restore").Rows(intRow).Item("PARENTID"), objds.Tables("Restore").Rows(intRow).Item("AUDITFLAG"), objds.Tables("Restore").Rows(intRow).Item("VERSIONFLAG"), objds.Tables("Restore").Rows(intRow).Item("FDESC"), objds.Tables("Restore").Rows(intRow).Item("FILEFLAG"))
                                        Else
                                            strReplacedPath = GetReplacedID(objds.Tables("Restore").Rows(intRow).Item("file_folderid"))
                                            OverwriteFileFolder(1, strExistID, objds.Tables("Restore").Rows(intRow).Item("file_folderid"), strReplacedPath, objds.Tables("Restore").Rows(intRow).Item("AUDITFLAG"), objds.Tables("Restore").Rows(intRow).Item("VERSIONFLAG"), objds.Tables("Restore").Rows(intRow).Item("FDESC"), objds.Tables("Restore").Rows(intRow).Item("FILEFLAG"))
                                        End If

                                        ' A folder Yes stays in force for the rest of this
                                        ' selected row, so its content overwrites without further
                                        ' dialogs until the flags are reset after the row.
                                        blnMsgAll = True
                                        strMsg = "Yes"
                                    Case "Yes All"
                                        If strExistPath2 = "" Then
                                            strExistPath2 = strExistID
                                        Else
                                            strExistPath2 = strExistPath2 & "\" & strExistID
                                        End If

                                        FileReplacedOn(objds.Tables("Restore").Rows(intRow).Item("FILE_FOLDERID"), strExistPath2)

                                        'if parent node selected
                                        If objds.Tables("Restore").Rows(intRow).Item("FILEFLAG") = "0" Then
                                            OverwriteFileFolder(1, strExistID, objds.Tables("Restore").Rows(intRow).Item("file_folderid"), objds.Tables("Restore").Rows(intRow).Item("PARENTID"), objds.Tables("Restore").Rows(intRow).Item("AUDITFLAG"), objds.Tables("Restore").Rows(intRow).Item("VERSIONFLAG"), objds.Tables("Restore").Rows(intRow).Item("FDESC"), objds.Tables("Restore").Rows(intRow).Item("FILEFLAG"))
                                        Else
                                            strReplacedPath = GetReplacedID(objds.Tables("Restore").Rows(intRow).Item("file_folderid"))
                                            OverwriteFileFolder(1, strExistID, objds.Tables("Restore").Rows(intRow).Item("file_folderid"), strReplacedPath, objds.Tables("Restore").Rows(intRow).Item("AUDITFLAG"), objds.Tables("Restore").Rows(intRow).Item("VERSIONFLAG"), objds.Tables("Restore").Rows(intRow).Item("FDESC"), objds.Tables("Restore").Rows(intRow).Item("FILEFLAG"))
                                        End If
                                        ' strMsg keeps "Yes All", and blnMsgAll2 keeps the folder
                                        ' branch from clearing it for the rest of the restore.
                                        blnMsgAll2 = True
                                    ' No leaves the folder and the content under it in the bin, as
                                    ' long as No is still the answer when the row's purge check
                                    ' runs.
                                    Case "No"
                                    ' Cancel commits work done so far and ends the restore.
                                    Case Else
                                        strMsg = "" : fbTrans.Commit() : AdRest.Dispose() : objds.Dispose() : Exit Sub
                                End Select

                            Else 'no dulipalte

                                ' No conflict: the folder is rebuilt from its bin row under its
                                ' target.
                                fbcmd = New FbCommand
                                With fbcmd
                                    .CommandText = "RESTOREFILEFOLDER"
                                    .CommandType = CommandType.StoredProcedure
                                    .Transaction = fbTrans
                                    .Connection = fbcon
                                    ' INTID 1 restores a folder; size, version note and thumbnail
                                    ' are not carried for folders.
                                    .Parameters.Add("@INTID", 1)
                                    .Parameters.Add("@FID", objds.Tables("Restore").Rows(intRow).Item("FILE_FOLDERID"))
                                    If objds.Tables("Restore").Rows(intRow).Item("FILEFLAG") = "0" Then
                                        .Parameters.Add("@FHEAD", objds.Tables("Restore").Rows(intRow).Item("PARENTID"))
                                    Else
                                        .Parameters.Add("@FHEAD", GetReplacedID(objds.Tables("Restore").Rows(intRow).Item("file_folderid")))
                                    End If
                                    .Parameters.Add("@FNAME", objds.Tables("Restore").Rows(intRow).Item("FILEFOLDERNAME"))
                                    .Parameters.Add("@FDESC", objds.Tables("Restore").Rows(intRow).Item("FDESC"))
                                    .Parameters.Add("@FCDATE", objds.Tables("Restore").Rows(intRow).Item("CREATEDDATE"))
                                    .Parameters.Add("@FMDATE", objds.Tables("Restore").Rows(intRow).Item("MODIFIEDDATE"))
                                    .Parameters.Add("@FADATE", objds.Tables("Restore").Rows(intRow).Item("ACCESSEDDATE"))
                                    .Parameters.Add("@AUDITFLAG", objds.Tables("Restore").Rows(intRow).Item("AUDITFLAG"))
                                    .Parameters.Add("@FILESIZE", "")
                                    .Parameters.Add("@VERSIONFLAG", objds.Tables("Restore").Rows(intRow).Item("VERSIONFLAG"))
                                    .Parameters.Add("@VERSIONNOTE", "")
                                    .Parameters.Add("@THUMBNAIL", DBNull.Value)
                                    .ExecuteNonQuery()
                                    .Dispose()
                                End With

                                ' A newly restored folder maps to itself, so its own ID joins the
                                ' chain.
                                If strExistPath2 = "" Then
                                    strExistPath2 = objds.Tables("Restore").Rows(intRow).Item("FILE_FOLDERID")
                                Else
                                    strExistPath2 = strExistPath2 & "\" & objds.Tables("Restore").Rows(intRow).Item("FILE_FOLDERID")
                                End If

                                ' Its children in the bin now point at this folder through
                                ' replacedparent.
                                FileReplacedOn(objds.Tables("Restore").Rows(intRow).Item("FILE_FOLDERID"), strExistPath2)
                            End If
                        Else  'if folder with same id exist
                            ' The ID is already live, so the chain takes the same-named live
                            ' folder's ID and its children are redirected there.
                            If strExistPath2 = "" Then
                                strExistPath2 = strExistID
                            Else
                                strExistPath2 = strExistPath2 & "\" & strExistID
                            End If
                            FileReplacedOn(objds.Tables("Restore").Rows(intRow).Item("FILE_FOLDERID"), strExistPath2)
                        End If

                    End If
                Next

                ' Purges the bin rows under the selected row except those marked with
                ' routecount=1; strPath still holds the selected row's prefix pattern.
                If strMsg <> "No" Then DeleteRestoreRecord(strPath, 1)
                ' Yes and No are cleared after each selected row; Yes All and cancel answers are
                ' not cleared here.
                If strMsg = "Yes" Or strMsg = "No" Then strMsg = ""
                ' The chain and the folder Yes flag apply to one selected row only.
                strExistPath2 = ""
                blnMsgAll = False

            Next


            ' Summary messages appear once, after all rows have been handled.
            If blnCheckout Then XtraMessageBox.Show(Message("A165"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk) 'If checkout true then display not able to restore file/folder
            If blnCheckByOther Then XtraMessageBox.Show(Message("A189"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            If blnReadOnly Then XtraMessageBox.Show(objMain, Message("A180"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk) 'If reandonly true then display not able to restore file/folder

            ' One commit covers every restored row; the routecount marks stay until
            ' Connection(False) resets them.
            fbTrans.Commit()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
            ' Database changes are undone, but files already moved or re-indexed on disk are not.
            fbTrans.Rollback()
        End Try
    End Sub

    ''' <summary>
    ''' flg 0 deletes the single bin row whose file_folderid equals Path. flg 1 treats Path as a
    ''' LIKE pattern and deletes the matching rows that still have routecount 0. Other values do
    ''' nothing, and errors are shown but not rethrown.
    ''' </summary>
    Private Sub DeleteRestoreRecord(ByVal Path As String, Optional ByVal flg As Short = 0)
        Try
            Dim fbcmd As New FbCommand
            If flg = 0 Then
                With fbcmd
                    .CommandType = CommandType.Text
                    .Transaction = fbTrans
                    .Connection = fbcon
                    .CommandText = "delete from recyclebin where file_folderid= @PATH"
                    .Parameters.Add("@PATH", Path)
                    .ExecuteNonQuery()
                    .Dispose()
                End With
            ElseIf flg = 1 Then
                With fbcmd
                    .CommandType = CommandType.Text
                    .Transaction = fbTrans
                    .Connection = fbcon
                    ' routecount=0 spares rows that DefineFileCheckout marked during this restore,
                    ' so they stay in the bin.
                    .CommandText = "delete from recyclebin where idpath like @PATH and routecount=0"
                    .Parameters.Add("@PATH", Path)
                    .ExecuteNonQuery()
                    .Dispose()
                End With
            End If

        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Writes UpdateID as replacedparent on every bin row whose parentid is SrcID, so children of a
    ''' restored or merged folder know which live folder chain to go into.
    ''' </summary>
    Private Sub FileReplacedOn(ByVal SrcID As String, ByVal UpdateID As String, Optional ByVal prntID As String = "")
        Try
            Dim fbcmd As New FbCommand
            With fbcmd
                .CommandType = CommandType.Text
                .Transaction = fbTrans
                .Connection = fbcon
                .CommandText = "update  recyclebin set replacedparent=@UPDATEID where parentid= @SRCID"
                .Parameters.Add("@UPDATEID", UpdateID)
                .Parameters.Add("@SRCID", SrcID)
                .ExecuteNonQuery()
                .Dispose()
            End With

        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub
    ''' <summary>
    ''' Marks a bin row with routecount=1, which the restore's final purge skips. For a child row
    ''' (FileMode 1), every ID on its IDPATH is also marked and given blockfolder='Y', which
    ''' PermanentDelete reads.
    ''' </summary>
    Private Sub DefineFileCheckout(ByVal FileID As String, ByVal IDPath As String, ByVal FileMode As Short)
        Dim fbcmd As New FbCommand
        Dim strQuery As String = "@P0,"

        Try
            ' @P0 is always the item ID, and in FileMode 1 the path IDs follow as @P1, @P2 and so
            ' on.
            fbcmd.Parameters.Add("@P0", FileID)
            ' FileID FL9 with IDPath "DR01\FD05\FL9" builds "@P0,@P1,@P2,@P3," for FL9, DR01, FD05
            ' and FL9, so the item itself appears twice in the IN list.
            If FileMode = 1 Then
                Dim strarrPath() As String = Split(IDPath, "\")
                Dim i As Short
                For i = 0 To strarrPath.Length - 1
                    strQuery = strQuery & "@P" & (i + 1) & ","
                    fbcmd.Parameters.Add("@P" & (i + 1), strarrPath(i))
                Next
            End If
            ' Drops the trailing comma; with FileMode 0 the list is just "@P0".
            strQuery = strQuery.Substring(0, Len(strQuery) - 1)
            With fbcmd
                .CommandType = CommandType.Text
                .Transaction = fbTrans
                .Connection = fbcon
                If FileMode = 1 Then
                    ' Only the IDs are parameters; the placeholder list is built from counters,
                    ' not from the data.
                    .CommandText = "update recyclebin set routecount=1,blockfolder='Y' where file_folderid in(" & strQuery & ")"
                    .ExecuteNonQuery()
                Else
                    .CommandText = "update recyclebin set routecount=1 where file_folderid= @P0"
                    .ExecuteNonQuery()
                End If
                .Dispose()
            End With

        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Sets restorewrite='Y' on the bin row of SrcID inside fbTrans; errors are shown but not
    ''' rethrown.
    ''' </summary>
    Private Sub SetFlag4Write(ByVal SrcID As String)
        Try
            Dim fbcmd As New FbCommand
            With fbcmd
                .CommandType = CommandType.Text
                .Transaction = fbTrans
                .Connection = fbcon
                .CommandText = "update  recyclebin set restorewrite='Y' where file_folderid= @SRCID"
                .Parameters.Add("@SRCID", SrcID)
                .ExecuteNonQuery()
                .Dispose()
            End With

        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub
    ''' <summary>
    ''' Finds a destination by name alone: for a file, the folderid of a container row with that
    ''' exact filename, and for a folder, the header of a folder with that name. When several rows
    ''' match, ExecuteScalar returns the first one.
    ''' </summary>
    Public Function GetDestID(ByVal FileFolderName As String, ByVal FileFolderFlag As Short) As String
        Try
            Dim fbcmd As New FbCommand
            fbcmd.Connection = fbcon
            ' This command is given the connection but no transaction.
            If FileFolderFlag = 0 Then
                fbcmd.CommandText = "select folderid from container where filename=@NAME"
                fbcmd.Parameters.Add("@NAME", FileFolderName)
                GetDestID = fbcmd.ExecuteScalar
                fbcmd.Dispose()
            Else
                fbcmd.CommandText = "select folderheader from folderstructure where foldername=@NAME"
                fbcmd.Parameters.Add("@NAME", FileFolderName)
                GetDestID = fbcmd.ExecuteScalar
                fbcmd.Dispose()
            End If

        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Returns the ID of the live file (flag 0) or folder (other flags) under ID whose name matches
    ''' strName ignoring case, or Nothing when there is none.
    ''' </summary>
    Private Function GetExistID(ByVal ID As String, ByVal strName As String, ByVal flgFileFolder As Short) As String
        Dim fbcmd As FbCommand
        Try
            If flgFileFolder = 0 Then 'file
                ' Both sides are upper-cased, so "Report.PDF" and "report.pdf" count as the same
                ' name.
                fbcmd = New FbCommand("select fileid from container where folderid=@ID and upper(filename)=@NAME", fbcon, fbTrans)
            Else 'folder
                fbcmd = New FbCommand("select folderid from folderstructure where folderheader=@ID and upper(foldername)=@NAME", fbcon, fbTrans)
            End If
            fbcmd.Parameters.Add("@ID", ID)
            fbcmd.Parameters.Add("@NAME", strName.ToUpper)
            GetExistID = fbcmd.ExecuteScalar
            fbcmd.Dispose()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        Finally
            fbcmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Reads replacedparent of a bin row. A missing row returns Nothing, a null column returns "",
    ''' Full returns the whole chain, and otherwise only the last ID is returned.
    ''' </summary>
    Private Function GetReplacedID(ByVal ID As String, Optional ByVal Full As Boolean = False) As String
        Dim fbcmd As FbCommand
        Try
            fbcmd = New FbCommand("select replacedparent from RECYCLEBIN where file_folderid=@ID", fbcon, fbTrans)
            fbcmd.Parameters.Add("@ID", ID)
            ' The scalar query runs again for each test and for the value it returns.
            If fbcmd.ExecuteScalar Is Nothing Then
            ElseIf IsDBNull(fbcmd.ExecuteScalar) Then
                GetReplacedID = ""
            ElseIf Full = True Then
                GetReplacedID = fbcmd.ExecuteScalar
            Else
                Dim strID As String
                strID = fbcmd.ExecuteScalar
                ' "FD07\FD06" gives "FD06"; a chain without "\" gives LastIndexOf -1, so the
                ' substring starts at 0 and the whole value comes back.
                GetReplacedID = strID.Substring(strID.LastIndexOf("\") + 1)
            End If
            fbcmd.Dispose()

        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        Finally
            fbcmd.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Like GetExistID but returns the matching name. FLG 1 looks among bin rows under the parent
    ''' instead of the live tables.
    ''' </summary>
    Private Function GetExistName(ByVal ID As String, ByVal strName As String, ByVal flgFileFolder As Short, Optional ByVal FLG As Short = 0) As String
        Dim fbcmd As FbCommand
        Try
            If flgFileFolder = 0 Then 'file
                ' FLG 0 checks the live tables for a clash.
                If FLG = 0 Then
                    fbcmd = New FbCommand("select filename from container where folderid=@ID and upper(filename)=@NAME", fbcon, fbTrans)
                Else
                    'when check duplicate in comparision box
                    fbcmd = New FbCommand("select filefoldername from recyclebin where parentid=@ID and upper(filefoldername)=@NAME", fbcon, fbTrans)
                End If

            Else 'folder
                If FLG = 0 Then
                    fbcmd = New FbCommand("select foldername from folderstructure where folderheader=@ID and upper(foldername)=@NAME", fbcon, fbTrans)
                Else
                    'when check duplicate in comparision box
                    fbcmd = New FbCommand("select filefoldername from recyclebin where parentid=@ID and upper(filefoldername)=@NAME", fbcon, fbTrans)
                End If
            End If
            fbcmd.Parameters.Add("@ID", ID)
            fbcmd.Parameters.Add("@NAME", strName.ToUpper)
            GetExistName = fbcmd.ExecuteScalar
            fbcmd.Dispose()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        Finally
            fbcmd.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' True when any row of tbName has the column FileFolderID equal to strID. Table and column
    ''' names are joined into the SQL text, and in this class callers pass only fixed names. On
    ''' error the result is False.
    ''' </summary>
    Private Function IsDulplicateID(ByVal strID As String, ByVal FileFolderID As String, ByVal tbName As String) As Boolean
        Dim fbcmd As FbCommand
        Dim shtcount As Short
        Try
            ' Only the ID is a parameter; tbName and the column name become part of the statement.
            fbcmd = New FbCommand("select count(*) from " & tbName & " where  " & FileFolderID & "=@ID", fbcon, fbTrans)
            fbcmd.Parameters.Add("@ID", strID)
            shtcount = fbcmd.ExecuteScalar
            fbcmd.Dispose()
            If shtcount > 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        Finally
            fbcmd.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Counts live folders under the parent with the same name, ignoring case; Res stays False when
    ''' the query fails.
    ''' </summary>
    Private Function IsDulplicateFolderName(ByVal strParentid As String, ByVal strFolderNm As String) As Boolean
        Dim fbcmd As FbCommand
        Dim shtcount As Short
        Dim Res As Boolean = False
        Try
            ' Case is ignored on both sides, matching GetExistID, so a conflict is found when
            ' GetExistID would find an ID.
            fbcmd = New FbCommand("select count(*) from folderstructure where folderheader=@PARENTID and upper(foldername)=@NAME", fbcon, fbTrans)
            fbcmd.Parameters.Add("@PARENTID", strParentid)
            fbcmd.Parameters.Add("@NAME", strFolderNm.ToUpper)
            shtcount = fbcmd.ExecuteScalar
            If shtcount > 0 Then
                Res = True
            Else
                Res = False
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        Finally
            fbcmd.Dispose()
        End Try
        Return Res
    End Function

    ''' <summary>
    ''' Same check for files in container; Res stays False when the query fails.
    ''' </summary>
    Private Function IsDulplicateFileName(ByVal strParentid As String, ByVal strFileNm As String, Optional ByVal flg As Short = 0) As Boolean
        Dim fbcmd As FbCommand
        Dim shtcount As Short
        Dim Res As Boolean = False
        Try
            fbcmd = New FbCommand("select count(*) from container where folderid=@PARENTID and upper(filename)=@NAME", fbcon, fbTrans)
            fbcmd.Parameters.Add("@PARENTID", strParentid)
            fbcmd.Parameters.Add("@NAME", strFileNm.ToUpper)
            shtcount = fbcmd.ExecuteScalar
            If shtcount > 0 Then
                Res = True
            Else
                Res = False
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        Finally
            fbcmd.Dispose()
        End Try
        Return Res
    End Function
    ''' <summary>
    ''' Bins every subfolder that FILLFOLDERFILES lists for FolderID (INTID 1, or 2 with
    ''' blnParentNode), depth-first. Each subfolder gets its bin row, then its files and its own
    ''' subfolders, then its live row is deleted and its ID is prepended to DeletedID.
    ''' </summary>
    Public Sub FindFolder(ByVal FolderID As String, ByVal DrID As String, Optional ByVal blnParentNode As Boolean = False)
        Dim fbcmd As FbCommand
        Dim drdr As FbDataReader
        Try
            ' A folder no longer in folderstructure is skipped with ExistMessage set.
            If IsDulplicateID(FolderID, "FolderID", "folderstructure") Then
                Dim fbqry As New FbCommand
                With fbqry
                    .CommandText = "FILLFOLDERFILES"
                    .CommandType = CommandType.StoredProcedure
                    .Transaction = fbTrans
                    .Connection = fbcon
                    ' Only the INTID value differs between the two modes; column 0 is the
                    ' subfolder ID and FFNAME its name.
                    If blnParentNode Then
                        .Parameters.Add("@INTID", 2)
                    Else
                        .Parameters.Add("@INTID", 1)
                    End If
                    .Parameters.Add("@FFID", FolderID)
                End With
                ' The reader stays open while the recursion runs, so each level holds its own open
                ' reader until its loop ends.
                drdr = fbqry.ExecuteReader
                While drdr.Read

                    Dim fbqryins As New FbCommand
                    With fbqryins
                        .CommandText = "INSERTRECYCLEBIN"
                        .CommandType = CommandType.StoredProcedure
                        .Transaction = fbTrans
                        .Connection = fbcon
                        .Parameters.Add("@DRAWERID", DrID)
                        ' Children store the parent returned by GetParentFolder, not the DrID or
                        ' ParentID of the picked row.
                        .Parameters.Add("@PARENTID", GetParentFolder(drdr.Item(0), 1, fbTrans))
                        .Parameters.Add("@FILE_FOLDERID", drdr.Item(0))
                        .Parameters.Add("@FILEFLAG", "1")
                        .Parameters.Add("@FOLDERFLAG", "1")
                        Dim strPAth() As String = Split(GetPath(drdr.Item(0), drdr.Item("FFNAME"), 1, fbTrans), ">")
                        .Parameters.Add("@IDPATH", strPAth(0))
                        .Parameters.Add("@NAMEPATH", strPAth(1))
                        strPAth = Nothing
                        .Parameters.Add("@FILESIZE", "")
                        fbcmd = New FbCommand("select FOLDERNAME,FOLDERDESC,FOLDERCREATEDATE,FOLDERMODIFIEDDATE,FOLDERACCESSEDDATE,VERSIONFLAG,AUDITFLAG from FOLDERSTRUCTURE where FOLDERID=@FOLDERID", fbcon, fbTrans)
                        fbcmd.Parameters.Add("@FOLDERID", drdr.Item(0))
                        Dim fbdrdr As FbDataReader = fbcmd.ExecuteReader
                        While fbdrdr.Read
                            .Parameters.Add("@FILEFOLDERNAME", fbdrdr.Item("FOLDERNAME"))
                            .Parameters.Add("@AUDITFLAG", fbdrdr.Item("AUDITFLAG"))
                            .Parameters.Add("@FDESC", fbdrdr.Item("FOLDERDESC"))
                            .Parameters.Add("@CREATEDDATE", fbdrdr.Item("FOLDERCREATEDATE"))
                            .Parameters.Add("@MODIFIEDDATE", fbdrdr.Item("FOLDERMODIFIEDDATE"))
                            .Parameters.Add("@ACCESSEDDATE", fbdrdr.Item("FOLDERACCESSEDDATE"))
                            .Parameters.Add("@VERSIONFLAG", fbdrdr.Item("VERSIONFLAG"))
                            .Parameters.Add("@VERSIONNOTE", "")
                            .Parameters.Add("@THUMBNAIL", DBNull.Value)
                        End While
                        fbdrdr.Close()
                        fbcmd.Dispose()
                        .ExecuteNonQuery()
                    End With

                    FindFile(drdr.Item(0), DrID)

                    ' Recursion reaches each deeper level before this subfolder's row is deleted,
                    ' so the innermost folders go first.
                    FindFolder(drdr.Item(0), DrID)

                    ' The subfolder's live row goes after all its content is in the bin.
                    fbqryins = New FbCommand("delete from folderstructure where folderid=@FOLDERID", fbcon, fbTrans)
                    fbqryins.Parameters.Add("@FOLDERID", drdr.Item(0))
                    fbqryins.ExecuteNonQuery()

                    fbqryins.Dispose()
                    ' Prepends this ID, building "C2@C1@" for subfolders C1 then C2;
                    ' DeleteFileFolder later adds the top folder and splits the list.
                    DeletedID = drdr.Item(0) & "@" & DeletedID
                End While
                fbqry.Dispose()

            Else
                ExistMessage = True
            End If
            ' Exit Sub inside Try still runs Finally, so the reader is closed.
            Exit Sub
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
            ' Rethrown after display so DeleteFileFolder rolls back the whole tree.
            Throw
        Finally
            If drdr IsNot Nothing Then drdr.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Moves every file that FILLFOLDERFILES lists for FolderID (INTID 3, or 4 with blnParentNode)
    ''' into the recycle bin with FILEFLAG "1" and FOLDERFLAG "0". It then logs a Delete audit event
    ''' and deletes the container row. Column 0 is the file ID, and FFNAME and FSIZE give name and
    ''' size. A file no longer in container only sets ExistMessage.
    ''' </summary>
    Private Sub FindFile(ByVal FolderID As String, ByVal DrID As String, Optional ByVal blnParentNode As Boolean = False)
        Dim fbqry As FbCommand
        Dim drdr As FbDataReader
        Dim blnRowRead As Boolean = False
        Try

            ' INTID 3 or 4 lists the files of the folder; the paired values 1 and 2 list
            ' subfolders in FindFolder.
            fbqry = New FbCommand
            With fbqry
                .CommandText = "FILLFOLDERFILES"
                .CommandType = CommandType.StoredProcedure
                .Transaction = fbTrans
                .Connection = fbcon
                If blnParentNode Then
                    .Parameters.Add("@INTID", 4)
                Else
                    .Parameters.Add("@INTID", 3)
                End If
                .Parameters.Add("@FFID", FolderID)
            End With
            drdr = fbqry.ExecuteReader
            Dim fbcmd As FbCommand
            While drdr.Read
                blnRowRead = True
                If blnRowRead Then
                    ' Each listed file must still be in container; one that has gone only sets
                    ' ExistMessage and the loop goes on.
                    If IsDulplicateID(drdr.Item(0), "FileID", "container") Then
                        Dim strPath() As String
                        fbcmd = New FbCommand
                        With fbcmd

                            .CommandText = "INSERTRECYCLEBIN"
                            .CommandType = CommandType.StoredProcedure
                            .Transaction = fbTrans
                            .Connection = fbcon
                            .Parameters.Add("@DRAWERID", DrID)
                            ' Flag 0 asks GetParentFolder for a file's parent.
                            .Parameters.Add("@PARENTID", GetParentFolder(drdr.Item(0), 0, fbTrans))
                            .Parameters.Add("@FILE_FOLDERID", drdr.Item(0))
                            ' FILEFLAG "1" marks a file reached through a binned folder, so a
                            ' restore sends it to its parent's replaced folder.
                            .Parameters.Add("@FILEFLAG", "1")
                            .Parameters.Add("@FOLDERFLAG", "0")

                            strPath = Split(GetPath(drdr.Item(0), drdr.Item("FFNAME"), 0, fbTrans), ">")
                            .Parameters.Add("@IDPATH", strPath(0))
                            .Parameters.Add("@NAMEPATH", strPath(1))
                            .Parameters.Add("@FILESIZE", drdr.Item("FSIZE"))
                        End With
                        Dim strNamePath As String
                        Dim fbcmdFile As FbCommand
                        fbcmdFile = New FbCommand("select FILENAME,AUDITFLAG,FILEDESC,FILECREATEDDATE,FILEMODIFIEDDATE,FILEACCESSEDDATE,VERSIONFLAG,VERSIONNOTE,THUMBNAIL from container where fileid=@FILEID", fbcon, fbTrans)
                        fbcmdFile.Parameters.Add("@FILEID", drdr.Item(0))
                        Dim drd As FbDataReader = fbcmdFile.ExecuteReader
                        While drd.Read
                            strNamePath = drd.Item("FILENAME")
                            fbcmd.Parameters.Add("@FILEFOLDERNAME", drd.Item("FILENAME"))
                            fbcmd.Parameters.Add("@AUDITFLAG", drd.Item("AUDITFLAG"))
                            fbcmd.Parameters.Add("@FDESC", drd.Item("FILEDESC"))
                            fbcmd.Parameters.Add("@CREATEDDATE", drd.Item("FILECREATEDDATE"))
                            fbcmd.Parameters.Add("@MODIFIEDDATE", drd.Item("FILEMODIFIEDDATE"))
                            fbcmd.Parameters.Add("@ACCESSEDDATE", drd.Item("FILEACCESSEDDATE"))
                            fbcmd.Parameters.Add("@VERSIONFLAG", drd.Item("VERSIONFLAG"))
                            fbcmd.Parameters.Add("@VERSIONNOTE", drd.Item("VERSIONNOTE"))
                            fbcmd.Parameters.Add("@THUMBNAIL", drd.Item("THUMBNAIL"))
                        End While
                        drd.Close()
                        fbcmdFile.Dispose()
                        ' The bin row is inserted only after the metadata parameters are added
                        ' from the live row.
                        fbcmd.ExecuteNonQuery()

                        Dim obj As New clsAudit_Trail
                        AddEvent(drdr.Item(0), AuditEvent.Delete, fbTrans, False)
                        obj = Nothing

                        ' The container row is deleted after its bin copy and Delete event exist,
                        ' all in fbTrans.
                        fbcmd = New FbCommand("delete from container where fileid=@FILEID", fbcon, fbTrans)
                        fbcmd.Parameters.Add("@FILEID", drdr.Item(0))
                        fbcmd.ExecuteNonQuery()
                        fbcmd.Dispose()

                        ' The file is indexed after its row is deleted, using the last ID-path
                        ' segment plus the extension of the file name, as DeleteFileFolder does.
                        If objMain.trvExplorer.FocusedNode.RootNode.Tag = "DV" Then
                            Dim fs As New clsFileServer
                            If InStr(strNamePath, ".") Then
                                fs.CreateIndexing(strMainPath & "\" & System.IO.Path.GetDirectoryName(strPath(0)), strPath(0).ToString.Substring(strPath(0).LastIndexOf("\") + 1) & strNamePath.ToString.Substring(strNamePath.ToString.LastIndexOf(".")), False)
                            Else
                                fs.CreateIndexing(strMainPath & "\" & System.IO.Path.GetDirectoryName(strPath(0)), strPath(0).ToString.Substring(strPath(0).LastIndexOf("\") + 1), False)
                            End If
                            fs = Nothing
                        End If
                    Else
                        ' Missing files do not stop the walk; only the flag records them.
                        ExistMessage = True
                    End If
                End If
            End While
            fbqry.Dispose()

        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

            ' Rethrown after display so the caller's transaction is rolled back.
            Throw
        Finally
            If drdr IsNot Nothing Then drdr.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the profile rows of one file in fbTrans and rethrows errors so the caller can roll
    ''' back.
    ''' </summary>
    Private Sub DeleteFileProfile(ByVal FileID As String)
        Dim fbcmd As FbCommand
        Try
            fbcmd = New FbCommand("delete from FileProfile where fileid=@FILEID", fbcon, fbTrans)
            fbcmd.Parameters.Add("@FILEID", FileID)
            fbcmd.ExecuteNonQuery()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
            ' Rethrown so DeleteDrawer and PermanentDelete roll back the whole operation.
            Throw
        Finally
            fbcmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the profile rows of one folder in fbTrans and rethrows errors, like
    ''' DeleteFileProfile.
    ''' </summary>
    Private Sub DeleteFolderProfile(ByVal FolderID As String)
        Dim fbcmd As FbCommand
        Try
            fbcmd = New FbCommand("delete from FolderProfile where folderid=@FOLDERID", fbcon, fbTrans)
            fbcmd.Parameters.Add("@FOLDERID", FolderID)
            fbcmd.ExecuteNonQuery()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
            Throw
        Finally
            fbcmd.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Deletes every version of a file, first on disk and then in FileVersion. A version belongs to
    ''' the file when the first 10 characters of its fileid equal FileID.
    ''' </summary>
    Private Sub DeleteFileVersion(ByVal FileID As String, ByVal StrFileExtension As String)
        Dim objds As New DataSet

        Dim fbcmd As FbCommand
        Try
            Dim fbcmdVers As FbCommand
            ' The match is on the first 10 characters only, so FileID is expected to be a
            ' 10-character ID.
            fbcmdVers = New FbCommand("select fileid, filepath from FileVersion where substring(fileid from 1 for 10)=@FILEID")
            fbcmdVers.Parameters.Add("@FILEID", FileID)
            With fbcmdVers
                .Connection = fbcon
                .Transaction = fbTrans
            End With
            Dim AdRestVers As New FbDataAdapter(fbcmdVers)

            objds.Tables.Clear()
            AdRestVers.Fill(objds, "Version")

            For intROw As Short = 0 To objds.Tables("Version").Rows.Count - 1
                ' The disk path is the directory part of filepath plus the version ID and
                ' extension: filepath "DR01\FD01\FL00000001" with version "FL00000001A" and ".pdf"
                ' gives "DR01\FD01\FL00000001A.pdf". A filepath without "\" uses its first 10
                ' characters as the directory.
                Dim strFilePath As String = (objds.Tables("Version").Rows(intROw).Item("filepath").ToString.Substring(0, IIf(InStr(objds.Tables("Version").Rows(intROw).Item("filepath").ToString, "\") > 0, objds.Tables("Version").Rows(intROw).Item("filepath").ToString.LastIndexOf("\"), 10)) & "\" & objds.Tables("Version").Rows(intROw).Item("fileid")) & StrFileExtension
                Dim objfs As New clsFileServer
                objfs.DoAction(clsFileServer.Action.Delete, strFilePath, "", Nothing)
            Next

            ' Rows are deleted after their disk files, whatever the DoAction results were.
            fbcmd = New FbCommand("delete from fileversion where substring(fileid from 1 for 10)=@FILEID", fbcon, fbTrans)
            fbcmd.Parameters.Add("@FILEID", FileID)
            fbcmd.ExecuteNonQuery()

        Catch ex As Exception
            If Show_Error Then

                MessageBox.Show(ex.ToString)
            End If
            Throw
        Finally
            fbcmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Moves a bin file's versions over to a live file. dstFileID is the live file's ID path
    ''' without extension, and its last segment is the live ID. The live file's old versions are
    ''' deleted first, then each source version is renamed to that ID and moved beside it.
    ''' </summary>
    Private Sub MoveFileVersion(ByVal srcFileID As String, ByVal dstFileID As String, ByVal StrFileExtension As String)
        'Delete existing version of file
        Dim fbcmd As FbCommand
        Dim fbcmdpath As FbCommand
        Dim strNewPath As String
        Dim objfs As clsFileServer
        Dim objds As New DataSet
        Dim AdRestVers As FbDataAdapter
        Try
            fbcmdpath = New FbCommand("select fileid, filepath from FileVersion where substring(fileid from 1 for 10)=@FILEID")
            ' Only the last segment of the destination path, the live file ID, selects the
            ' versions to remove.
            fbcmdpath.Parameters.Add("@FILEID", dstFileID.Substring(dstFileID.LastIndexOf("\") + 1))
            With fbcmdpath
                .Connection = fbcon
                .Transaction = fbTrans
            End With
            AdRestVers = New FbDataAdapter(fbcmdpath)
            objds.Tables.Clear()
            AdRestVers.Fill(objds, "Version")

            Dim i As Short
            For i = 0 To objds.Tables("Version").Rows.Count - 1
                objfs = New clsFileServer
                ' Target version files sit in the destination's directory, named by version ID
                ' plus extension.
                objfs.DoAction(clsFileServer.Action.Delete, dstFileID.Substring(0, dstFileID.LastIndexOf("\")) & "\" & objds.Tables("Version").Rows(i).Item("fileid") & StrFileExtension, "", Nothing)
            Next


            fbcmd = New FbCommand("delete from fileversion where substring(fileid from 1 for 10)=@FILEID", fbcon, fbTrans)
            fbcmd.Parameters.Add("@FILEID", dstFileID.Substring(dstFileID.LastIndexOf("\") + 1))
            fbcmd.ExecuteNonQuery()

            'Updating records and moving
            fbcmdpath = New FbCommand("select fileid, filepath from FileVersion where substring(fileid from 1 for 10)=@FILEID")
            ' srcFileID is the bin file's ID, so these are the versions that get moved.
            fbcmdpath.Parameters.Add("@FILEID", srcFileID)
            With fbcmdpath
                .Connection = fbcon
                .Transaction = fbTrans
            End With
            AdRestVers = New FbDataAdapter(fbcmdpath)
            objds.Tables.Clear()
            AdRestVers.Fill(objds, "Version")

            For i = 0 To objds.Tables("Version").Rows.Count - 1
                objfs = New clsFileServer
                ' Current disk path of the source version: the directory of its stored filepath
                ' plus version ID and extension.
                Dim strOldPath As String = objds.Tables("Version").Rows(i).Item("filepath").ToString.Substring(0, objds.Tables("Version").Rows(i).Item("filepath").ToString.LastIndexOf("\")) & "\" & objds.Tables("Version").Rows(i).Item("fileid") & StrFileExtension
                ' The first 10 characters of the version ID are replaced by the live ID. With
                ' destination "DR01\FD01\FL00000004", version "FL00000009A" becomes "FL00000004A"
                ' and moves to "DR01\FD01\FL00000004A.pdf".
                strNewPath = dstFileID.Substring(0, dstFileID.LastIndexOf("\")) & "\" & Replace(objds.Tables("Version").Rows(i).Item("fileid"), objds.Tables("Version").Rows(i).Item("fileid").ToString.Substring(0, 10), dstFileID.Substring(dstFileID.LastIndexOf("\") + 1)) & StrFileExtension
                objfs.DoAction(clsFileServer.Action.Cut, strOldPath, strNewPath, Nothing)

                ' The row gets the renamed ID, and filepath is set to the destination ID path.
                fbcmd = New FbCommand("update fileversion set fileid=@NEWID,filepath=@FILEPATH where fileid=@FILEID", fbcon, fbTrans)
                fbcmd.Parameters.Add("@NEWID", Replace(objds.Tables("Version").Rows(i).Item("fileid"), objds.Tables("Version").Rows(i).Item("fileid").ToString.Substring(0, 10), dstFileID.Substring(dstFileID.LastIndexOf("\") + 1)))
                fbcmd.Parameters.Add("@FILEPATH", dstFileID)
                fbcmd.Parameters.Add("@FILEID", objds.Tables("Version").Rows(i).Item("fileid"))
                fbcmd.ExecuteNonQuery()

            Next
        Catch ex As Exception
            If Show_Error Then

                MessageBox.Show(ex.ToString)
            End If
            Throw
        Finally
            fbcmdpath.Dispose()
            fbcmd.Dispose()
            AdRestVers.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Calls UPDATEFILEFOLDER to merge a bin item into a live one: flgFileFolder 1 for folders and
    ''' 2 for files. DeleteFlag receives the row's FILEFLAG from every caller. Errors are shown but
    ''' not rethrown, so the restore goes on.
    ''' </summary>
    Private Sub OverwriteFileFolder(ByVal flgFileFolder As Short, ByVal ExistFileFolderID As String, ByVal FileFolderID As String, ByVal HeadFileFolderID As String, ByVal AuditFlag As Char, ByVal VersionFlag As Char, ByVal FDesc As String, ByVal DeleteFlag As Short, Optional ByVal FileSize As String = "", Optional ByVal VERSIONNOTE As String = "")
        Dim fbcmd As FbCommand
        Try
            fbcmd = New FbCommand
            With fbcmd
                .CommandText = "UPDATEFILEFOLDER"
                .CommandType = CommandType.StoredProcedure
                .Transaction = fbTrans
                .Connection = fbcon
                ' The mode value goes straight to the procedure as INTID.
                .Parameters.Add("@INTID", flgFileFolder)
                .Parameters.Add("@EXISTFID", ExistFileFolderID)
                .Parameters.Add("@FID", FileFolderID)
                .Parameters.Add("@FHEAD", HeadFileFolderID)
                .Parameters.Add("@AUDITFLAG", AuditFlag)
                .Parameters.Add("@VERSIONFLAG", VersionFlag)
                .Parameters.Add("@FILESIZE", FileSize)
                .Parameters.Add("@FDESC", FDesc)
                .Parameters.Add("@SELEDELETE", DeleteFlag)
                .Parameters.Add("@VERSIONNOTE", VERSIONNOTE)
                .ExecuteNonQuery()
                .Dispose()
            End With
            ' Only file overwrites log the PermanentOverWrite event, against the ID passed in the
            ' EXISTFID slot, which for files is the bin item.
            If flgFileFolder = 2 Then  'for file
                'Audit entry for permanent Overwrite file
                AddEvent(ExistFileFolderID, AuditEvent.PermanentOverWrite, fbTrans, True)
            End If
        Catch ex As Exception
            ' Errors stay here and are not rethrown, so a failed overwrite does not roll back the
            ' restore.
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' True when the cabinet or folder holds any file or subfolder. A cabinet ID ("DR" prefix) is
    ''' first replaced by the first top folder that ExecuteScalar returns for it; on error the
    ''' result is False.
    ''' </summary>
    Public Function CheckChild(ByVal Drid As String) As Boolean
        Dim cm As FbCommand
        Try
            ' For a cabinet with no folders, Drid becomes Nothing, both counts are 0 and the
            ' result is False.
            If Drid.Substring(0, 2) = "DR" Then
                cm = New FbCommand("select folderid from folderstructure where folderheader=@DRID", fbcon, fbTrans)
                cm.Parameters.Add("@DRID", Drid)
                Drid = cm.ExecuteScalar
            End If

            ' Files directly in the folder are counted first, then the folders it heads.
            cm = New FbCommand("select count(*) from container where folderid=@DRID", fbcon, fbTrans)
            cm.Parameters.Add("@DRID", Drid)
            Dim shcount As Short = cm.ExecuteScalar
            cm = New FbCommand("select count(*) from folderstructure where folderheader=@DRID", fbcon, fbTrans)
            cm.Parameters.Add("@DRID", Drid)
            Dim shfolder As Short = cm.ExecuteScalar
            ' Either count above zero is enough for True.
            If shcount > 0 Or shfolder > 0 Then
                CheckChild = True
            Else
                CheckChild = False
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        Finally
            cm.Dispose()
        End Try
    End Function

End Class
