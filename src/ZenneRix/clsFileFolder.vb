Imports System.IO
Imports DevExpress.XtraEditors
Imports FirebirdSql.Data.Firebird

''' <summary>
''' The DataSet given to New must hold a "Container" table with columns such as filename, ParentTag,
''' ParentPath, DFilepath, SFilePath, filesize, fileDesc and THUMBNAIL, and a "Profile" table with
''' profileid, PropertyId and PropertyValue. The helpers reach a row through the index i of the loop
''' that calls them.
''' </summary>
Public Class clsFileFolder
    ''' <summary>
    ''' Holds the caller's DataSet object itself, because DataSet is a reference type. The row
    ''' clearing on cancel and the DFilepath rewrites in InsertFolder are therefore visible to the
    ''' caller.
    ''' </summary>
    Dim dsFileFolder As New DataSet
    Dim fbcmd As FirebirdSql.Data.Firebird.FbCommand
    Dim fbTrans As FirebirdSql.Data.Firebird.FbTransaction
    ''' <summary>
    ''' Set by InsertContainer: True when the destination folder already holds a file of the same
    ''' name, compared upper-cased. CopyFileFolder logs Created or Scaned only when it is False, and
    ''' DeleteVersion uses it to choose between merging versions and moving them.
    ''' </summary>
    Dim FlgDuplicate As Boolean
    ''' <summary>
    ''' Id of the file row that the current Container row writes to. It is either a newly drawn id
    ''' from InsertContainer or the existing FILEID found by DuplicateCheck. The upload, profile
    ''' inserts, versions and audit events all key on it, so it must be set before they run;
    ''' checkEmpFld also reuses it for new folder ids.
    ''' </summary>
    Dim strMaxID As String
    Dim strFileID As String
    ''' <summary>
    ''' Current destination folder id. InsertFolder starts it at the row's ParentTag and moves it
    ''' one level down for each path segment, so afterwards it names the innermost folder, which
    ''' InsertContainer and DuplicateCheck use as the file's FOLDERID.
    ''' </summary>
    Public strParentTag As String
    Public strDescription As String
    ''' <summary>
    ''' Backslash path of folder ids leading to the destination, grown in step with strParentTag.
    ''' File server targets are built as strDestPath + "\" + id + extension, and its length counts
    ''' toward the 250-character limit.
    ''' </summary>
    Dim strDestPath As String
    ''' <summary>
    ''' Set when the user answered 'No' for this row's folder or file. The loop then skips the
    ''' container write and the upload for the row.
    ''' </summary>
    Dim blnNo As Boolean
    ''' <summary>
    ''' Public result flag: cleared at the start of CopyFileFolder and set when a duplicate file is
    ''' declined with 'No' or when a cancel follows InsertContainer. The caller can read it after
    ''' the call.
    ''' </summary>
    Public blnNoScan As Boolean
    ''' <summary>
    ''' Public switch: when True, both loops build frmProgress with False instead of True.
    ''' </summary>
    Public blnCancelBtn As Boolean = False
    ''' <summary>
    ''' Raised by InsertFolder, InsertContainer and DeleteVersion so that the running loop rolls
    ''' back the current row and stops. The loop clears it before leaving.
    ''' </summary>
    Dim blnCancel As Boolean
    Dim blnSocketSucess As Boolean
    Dim blnsocketConnect As Boolean
    ''' <summary>
    ''' Outcome of the file server step, read right after SingleUserSocket or Socket4Copy. False
    ''' makes the loop roll back the row and stop.
    ''' </summary>
    Dim blnFileServerSucess As Boolean
    ''' <summary>
    ''' True when checkFileExists finds the source file checked out during a cut, or when
    ''' InsertFolder finds the matched folder checked out. InsertContainer creates no new row while
    ''' it is True, and CopyIn stops with message A168.
    ''' </summary>
    Dim blnFilecheckout As Boolean
    ''' <summary>
    ''' True only after NEWFILE succeeds, and set False before an overwrite, so CopyIn adds a
    ''' Created event only for rows it created.
    ''' </summary>
    Dim blnAuditAdd As Boolean
    ''' <summary>
    ''' Transaction of the row being processed. Each loop pass begins a new one and the helpers
    ''' attach their commands to it, so the row's database writes commit or roll back together.
    ''' </summary>
    Dim myTrans As FirebirdSql.Data.Firebird.FbTransaction
    ''' <summary>
    ''' True once the row's top-level folder has matched an existing folder in InsertFolder. While
    ''' it is set, DuplicateCheck takes the existing file size from the database instead of asking
    ''' with frmCopy, and InsertContainer does not act on a 'No'.
    ''' </summary>
    Dim blnDupFld As Boolean
    ''' <summary>
    ''' Set when a new folder or file id would push the server path past 250 characters. The helpers
    ''' test it and return without writing, and the loops roll back or stop.
    ''' </summary>
    Dim blnCrossPathLength As Boolean
    ''' <summary>
    ''' True when an overwritten file should keep its old content as a version. CopyFileFolder calls
    ''' insertVersion only when this flag and blnVersion are both True.
    ''' </summary>
    Dim blnNewFileVersion As Boolean
    ''' <summary>
    ''' Version note read from frmCopy.strVN. It is handed to the file server as strVersionNote and
    ''' written to versionnote when an overwrite runs with versioning on.
    ''' </summary>
    Dim strVersion As String
    ''' <summary>
    ''' The version note the existing file had before DuplicateUpdate replaced it. It is kept when
    ''' versioning is off, and insertVersion records it as the old version's note.
    ''' </summary>
    Dim strExtVN As String
    ''' <summary>
    ''' Top-level folder names already met in this run, so the folder question is asked once per
    ''' name and not once per file under it.
    ''' </summary>
    Dim strFldArry As String()
    ''' <summary>
    ''' Folder modified date, or server time set in DuplicateCheck. It is passed as text to frmCopy
    ''' and written back as FOLDERMODIFIEDDATE when the user accepts a folder merge.
    ''' </summary>
    Dim dtmodify As Date
    ''' <summary>
    ''' Distinct source folder ids collected by DeleteFile during a move. DeleteFolder deletes their
    ''' rows after the last Container row and resets the array to Nothing.
    ''' </summary>
    Dim strDelFldArry As String()
    ''' <summary>
    ''' Next free index in strFldArry. ReDim Preserve grows the array up to this index before each
    ''' append.
    ''' </summary>
    Dim intFldCount As Integer = 0
    ''' <summary>
    ''' Ids of the folders InsertFolder created for the current row, in creation order. It is reset
    ''' to Nothing at the start of each InsertFolder call.
    ''' </summary>
    Dim strArrayFDID() As String
    ''' <summary>
    ''' Size of the existing file being overwritten, which insertVersion stores with the old
    ''' version.
    ''' </summary>
    Dim dblCurrentSize As Double
    ''' <summary>
    ''' Version number read from clsFileVersion.MaxVerNo after insertVersion. The socket methods
    ''' rename the old stored file to this name before uploading the new content under the existing
    ''' id.
    ''' </summary>
    Public maxVersion As String
    ''' <summary>
    ''' FILECREATEDDATE of the existing file, read by DuplicateCheck and handed to insertVersion.
    ''' </summary>
    Dim dtCreation As Date
    ''' <summary>
    ''' Reused across DeleteVersion passes: after each addVersion its MaxVerNo becomes the
    ''' destination name of the moved version file.
    ''' </summary>
    Dim clsVer As New clsFileVersion
    ''' <summary>
    ''' Source folder id last set by DeleteFile. After a moved row commits, CopyIn passes it to
    ''' objMain.CloseTab.
    ''' </summary>
    Dim strId As String

    ''' <summary>
    ''' Only keeps the DataSet reference. A missing table is not detected here and shows up later as
    ''' an exception inside the copy methods.
    ''' </summary>
    Sub New(ByVal dsCopy As DataSet)
        Try
            'initialize the dataset
            dsFileFolder = dsCopy
        Catch ex As Exception

            If Show_Error Then
                'Display the error message.
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Imports every Container row when bolScanFlag is False, or records them as scanned when it is
    ''' True. Each row commits at the end of its own pass, so a cancel or failure on row n leaves
    ''' rows 0 to n-1 committed. Scans log Scaned instead of Created and leave fobjFile visible.
    ''' </summary>
    Sub CopyFileFolder(Optional ByVal bolScanFlag As Boolean = False)
        Dim blnTransComp, RollbackFlag As Boolean
        Dim frmpro As frmProgress

        Try
            Dim i As Integer
            ' A scan or blnCancelBtn builds frmProgress with False, other calls with True.
            If bolScanFlag Or blnCancelBtn Then
                frmpro = New frmProgress(False)
            Else
                frmpro = New frmProgress(True)
            End If
            ' Shared answers and flags are reset so that a 'Yes All' or a pending 'No' left by an
            ' earlier call does not apply to the first row of this one.
            strMsg = ""
            blnDupFld = False
            blnNo = False
            blnNoScan = False
            blnVersion = False
            blnNewFileVersion = False
            blnCancel = False
            strFldArry = Nothing
            ' The bar's maximum is the row count but it advances only for rows that reach the
            ' upload, so skipped or declined rows leave it short of full.
            frmpro.pbcFile.Properties.Maximum = dsFileFolder.Tables("Container").Rows.Count
            frmpro.Owner = objMain
            frmpro.Show()
            If Not bolScanFlag Then
                fobjFile.Visible = False
            End If
            ' DoEvents lets the progress form paint, and lets a click that sets blnCancelProg be
            ' handled before the loop starts.
            Windows.Forms.Application.DoEvents()
            blnCancelProg = False
            For i = 0 To dsFileFolder.Tables("Container").Rows.Count - 1
                ' The connection is cycled for every row before that row's transaction begins, so
                ' each transaction starts on a newly opened connection.
                CloseConnection()
                OpenConnection()

                ' On cancel, the Container and Profile rows and strEmpFld are emptied in the
                ' caller's DataSet so a later call finds nothing left over. Rows committed in
                ' earlier passes stay in the database.
                If blnCancelProg Then
                    dsFileFolder.Tables("Container").Rows.Clear()
                    dsFileFolder.Tables("Profile").Rows.Clear()
                    strEmpFld = New String(0) {}
                    strEmpFld(0) = ""
                    blnCancelProg = False
                    objMain.Activate()
                    Exit Sub
                End If
                myTrans = fbcon.BeginTransaction

                blnTransComp = True
                RollbackFlag = False
                ' The ampersand is doubled so the label shows it literally rather than as a
                ' mnemonic marker.
                frmpro.lblMsg.Text = ("Importing files...  " + Replace(dsFileFolder.Tables("Container").Rows(i).Item("filename"), "&", "&&"))
                frmpro.lblMsg.Update()
                'insert user in the folder table
                InsertFolder(i)
                ' InsertFolder reports through fields rather than a return value: blnCancel for a
                ' checked-out folder, a 'Cancel' answer or a failed NEWFOLDER, blnCrossPathLength
                ' for the length limit, and blnNo for a 'No'.
                If blnCancel Then
                    blnCancel = False
                    myTrans.Rollback()
                    objMain.Activate()
                    Exit Sub
                End If
                If blnCrossPathLength = True Then
                    myTrans.Rollback()
                    Exit Sub
                End If

                ' A 'No' from the folder dialog skips the container and upload steps, but the pass
                ' still commits whatever InsertFolder wrote.
                If blnNo = False Then
                    'insert the user in the container table

                    InsertContainer(i)

                    ' Cancel after InsertContainer also sets blnNoScan so the caller can see the
                    ' row was not scanned.
                    If blnCancel Then
                        blnCancel = False
                        blnNoScan = True
                        myTrans.Rollback()
                        objMain.Activate()
                        Exit Sub
                    End If
                    If blnCrossPathLength = True Then
                        objMain.Activate()
                        Exit Sub
                    End If
                    ' blnNo here comes from InsertContainer when the user declined to overwrite
                    ' this file; it is cleared for the next row in the Else branch.
                    If blnNo = False Then
                        ' The text after the last backslash in column 8 is used as the folder id
                        ' for the lookup. FileIsOpen returns True when the stored file cannot be
                        ' opened, and it has already rolled back myTrans by then, so RollbackFlag
                        ' only keeps the commit from running.
                        If FileIsOpen(dsFileFolder.Tables("Container").Rows(i).Item("filename"), dsFileFolder.Tables("Container").Rows(i).Item(8).ToString.Substring(dsFileFolder.Tables("Container").Rows(i).Item(8).ToString.LastIndexOf("\") + 1)) = False Then
                            ' The old content is kept as a version only for an overwrite with
                            ' versioning on. insertVersion must run before SingleUserSocket,
                            ' because the upload renames the stored file to maxVersion, which
                            ' insertVersion sets.
                            If blnVersion = True And blnNewFileVersion = True Then
                                insertVersion(dsFileFolder.Tables("container").Rows(i))
                            End If
                            Windows.Forms.Application.DoEvents()
                            ' SingleUserSocket uploads the source to strDestPath\strMaxID plus the
                            ' extension, or with versioning first renames the existing file.
                            SingleUserSocket(i, dsFileFolder.Tables("Container").Rows(i), blnVersion)
                            If blnFileServerSucess = False Then
                                myTrans.Rollback()
                                objMain.Activate()
                                Exit Sub
                            End If
                            ' Profile properties are written for strMaxID. For an overwrite,
                            ' DuplicateUpdate has already deleted the old ones, so the new set
                            ' replaces them rather than adding to them.
                            insertProfProp()

                            'Fill the progressbar
                            frmpro.pbcFile.Increment(1)
                            frmpro.pbcFile.Update()
                            If bolScanFlag = False Then
                                ' An overwrite was already logged as Modified by DuplicateUpdate,
                                ' so Created or Scaned is added only for a newly created row.
                                If FlgDuplicate = False Then
                                    AddEvent(strMaxID, AuditEvent.Created, myTrans, False)
                                End If
                            Else
                                If FlgDuplicate = False Then
                                    AddEvent(strMaxID, AuditEvent.Scaned, myTrans, False)
                                End If
                            End If
                            ' Called with this row's transaction and ImportCopy True: the listed
                            ' folders are created inside this transaction, and the
                            ' nested-destination check and the cut deletions are skipped.
                            checkEmpFld(myTrans, dsFileFolder.Tables("Container").Rows(i).Item("fileDesc"), True)
                            RollbackFlag = False
                        Else
                            RollbackFlag = True
                        End If
                    Else
                        blnNo = False
                    End If
                End If
                ' Commits unless FileIsOpen already rolled the transaction back.
                If RollbackFlag = False Then
                    myTrans.Commit()
                End If
                ' optimizeMemory runs after every pass of the loop.
                optimizeMemory()
            Next
            objMain.Activate()
            frmpro.Close()

            ' A For loop that runs to the end leaves i at the row count, for example 3 after rows
            ' 0 to 2. So i is 0 here only when the Container table was empty, and then checkEmpFld
            ' runs without a transaction using strDescription.
            If i = 0 Then
                checkEmpFld(Nothing, strDescription.ToString.Trim, True)
            End If
            blnDupFld = False
            blnNo = False
            blnCancel = False
            strMsg = ""
        Catch ex As Exception
            ' Rolls back only the row in progress; rows committed in earlier passes remain. Error
            ' number 5 gets message A195 instead of the exception text.
            myTrans.Rollback()
            If (Err.Number = 5) Then

                XtraMessageBox.Show(Message("A195"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                If Show_Error Then
                    'Display the error message.
                    MessageBox.Show(ex.ToString)
                End If
            End If

            Exit Sub

        Finally
            ' blnTransComp is set at the start of every pass, so myTrans is disposed only if at
            ' least one pass began. With an empty table, or a cancel before the first transaction,
            ' the transaction left by an earlier call is not touched.
            blnVersion = False
            If blnTransComp Then

                myTrans.Dispose()
            End If

            frmpro.Dispose()
            ' The connection is cycled again so the next caller starts on a newly opened
            ' connection.
            CloseConnection()
            OpenConnection()

        End Try
    End Sub
    ''' <summary>
    ''' Looks up the destination's existing file with this name and builds its stored path from the
    ''' first '&gt;' part of GetPath plus the extension. It then tries to open that file with
    ''' LockRead. The result is False when there is no such row or the file is not on disk;
    ''' "a.b.txt" gives the extension ".txt", and a name without a dot gives "".
    ''' </summary>
    Private Function FileIsOpen(ByVal fileName As String, ByVal folderid As String) As Boolean
        Dim id As String
        Dim ext As String
        If InStr(fileName, ".") > 0 Then
            ext = fileName.Substring(fileName.LastIndexOf("."))
        Else
            ext = ""
        End If
        Try
            ' A failed lookup is swallowed: id stays Nothing and the method returns False.
            Dim fbcmd As New FirebirdSql.Data.Firebird.FbCommand("select fileid from container where filename=@FILENAME and folderid =@FOLDERID", fbcon, myTrans)
            fbcmd.Parameters.Add("@FILENAME", fileName)
            fbcmd.Parameters.Add("@FOLDERID", folderid)
            id = CType(fbcmd.ExecuteScalar(), String)

        Catch ex As Exception
        End Try

        Dim strPath As String
        If Not id Is Nothing Then
            strPath = GetPath(id, fileName, 0, myTrans)

            Dim patharry(2) As String
            patharry = strPath.Split(">")
            Try
                ' Opening and closing the stored file is a probe. An exception from FileOpen, such
                ' as a sharing conflict with another process, is treated as "open".
                If System.IO.File.Exists(strMainPath + "\" + patharry(0) + ext) Then
                    Dim handle As Integer
                    handle = FreeFile()
                    FileOpen(FreeFile(), strMainPath + "\" + patharry(0) + ext, OpenMode.Random, OpenAccess.Read, OpenShare.LockRead)
                    FileClose(handle)
                End If
            Catch ex As Exception

                ' On a failed probe the method shows A186, rolls back myTrans itself and returns
                ' True, so callers must not commit after it.
                XtraMessageBox.Show(Message("A186"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                myTrans.Rollback()
                Return True
            End Try
        End If

        Return False
    End Function

    ''' <summary>
    ''' Recreates the folder chains listed in strEmpFld under the chosen parent, each entry being
    ''' text of the form "names&gt;id". For copies and cuts (ImportCopy False) it first refuses a
    ''' destination inside the source, and afterwards removes the source folder rows when the
    ''' operation is a move. strEmpFld is emptied when it finishes, so the same entries are not
    ''' replayed by the next call.
    ''' </summary>
    Private Sub checkEmpFld(Optional ByVal myTran As FirebirdSql.Data.Firebird.FbTransaction = Nothing, Optional ByVal strFDDesc As String = "", Optional ByVal ImportCopy As Boolean = False)
        Dim fbcmd As New FirebirdSql.Data.Firebird.FbCommand
        Dim Fdcmd As New FirebirdSql.Data.Firebird.FbCommand
        Dim strFolderID As String
        Dim i As Integer
        Dim splEmpFld() As String
        Dim strEntryParts() As String
        Dim strPathParts() As String
        Dim strPath As String

        Try
            'Check for Empty Folders
            If Not blnCrossPathLength Then
                If Not (strEmpFld Is Nothing) Then
                    fbcmd.Connection = fbcon
                    Fdcmd.Connection = fbcon
                    If Not myTran Is Nothing Then
                        fbcmd.Transaction = myTran
                        Fdcmd.Transaction = myTran
                    End If
                    For j As Integer = 0 To strEmpFld.Length - 1
                        If strEmpFld(j).ToString.Trim <> "" Then
                            ' Parent choice: with no strEmpFldParentTag, the first Container row's
                            ' ParentTag, or the entry's text after '>' when there are no rows. A
                            ' blank tag also uses the first Container row. Otherwise the tag's
                            ' last backslash segment is used.
                            If objMain.strEmpFldParentTag Is Nothing Then

                                If dsFileFolder.Tables("Container").Rows.Count > 0 Then
                                    strParentTag = dsFileFolder.Tables("Container").Rows(0).Item("ParentTag")
                                Else
                                    strParentTag = strEmpFld(j).ToString.Substring(strEmpFld(j).LastIndexOf(">") + 1)
                                End If
                            Else
                                If objMain.strEmpFldParentTag.Trim = "" Then

                                    strParentTag = dsFileFolder.Tables("Container").Rows(0).Item("ParentTag")

                                Else
                                    strParentTag = objMain.strEmpFldParentTag.Trim.Substring(objMain.strEmpFldParentTag.Trim.LastIndexOf("\") + 1)
                                End If
                            End If
                            If strEmpFld(j) Is Nothing Then
                            Else
                                ' Example: "Docs\Reports>AB12345678" gives the names "Docs" and
                                ' "Reports" and the id "AB12345678". GetPath is asked, in mode 1,
                                ' for that id and the last name "Reports".
                                strEntryParts = strEmpFld(j).Trim.Split(">")
                                splEmpFld = strEntryParts(0).Split("\")
                                strPath = GetPath(strEntryParts(1), strEntryParts(0).ToString.Substring(strEntryParts(0).LastIndexOf("\") + 1), 1, myTran)
                                strPathParts = strPath.Split(">")
                                ' Copy and cut only: if GetPath found a stored path (its first
                                ' part is not "False") and the target tag contains the entry's id,
                                ' or equals the folder holding the entry's stored path, message
                                ' A59 is shown and nothing is created.
                                If ImportCopy = False Then
                                    If strPathParts(0).ToString.Trim <> "False" Then
                                        If InStr(objMain.strEmpFldParentTag, strEntryParts(1)) Or objMain.strEmpFldParentTag = strPathParts(0).Substring(0, strPathParts(0).LastIndexOf("\")) Then
                                            XtraMessageBox.Show(Message("A59"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            objMain.Activate()
                                            Exit Sub
                                        End If
                                    End If
                                End If


                                ' Walks the names in order: an existing folder is entered and a
                                ' missing one is created under the current parent, so
                                ' "Docs\Reports" yields Docs, then Reports inside Docs.
                                For i = 0 To splEmpFld.Length - 1
                                    If splEmpFld(i).ToString.Trim <> "" Then
                                        'Check for the exists of folder
                                        fbcmd.CommandText = "select FOLDERID from FOLDERSTRUCTURE where FOLDERNAME =@FOLDERNAME and FOLDERHEADER =@FOLDERHEADER"
                                        fbcmd.Parameters.Clear()
                                        fbcmd.Parameters.Add("@FOLDERNAME", splEmpFld(i).ToString)
                                        fbcmd.Parameters.Add("@FOLDERHEADER", strParentTag)
                                        strFolderID = fbcmd.ExecuteScalar()
                                        If strFolderID Is Nothing Then

                                            'insert new folder in DB
                                            Do
                                                ' A new id is drawn on every pass. A failure of
                                                ' NEWFOLDER on an id that is already taken makes
                                                ' the loop try again with the next id. Any other
                                                ' failure is raised, so the loop ends on a
                                                ' successful insert, an error or the path-length exit.
                                                strMaxID = GetMaxNo("FOLDERID", "FOLDERSTRUCTURE", "FD", 10, myTran)
                                                ' Worked example: with intSvrPathLength 40, a parent
                                                ' tag of 200 characters and a 10-character id, 40 +
                                                ' 200 + 1 + 10 = 251, which is over 250, so nothing
                                                ' is created.
                                                If (intSvrPathLength + strParentTag.Length + 1 + strMaxID.ToString.Length) > 250 Then
                                                    blnCrossPathLength = True
                                                    fbcmd.Dispose()

                                                    XtraMessageBox.Show(Message("A67"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                    Exit Sub
                                                End If

                                                Fdcmd.CommandType = CommandType.StoredProcedure
                                                Fdcmd.CommandText = "NEWFOLDER"
                                                With Fdcmd
                                                    .Parameters.Clear()

                                                    .Parameters.Add("@PRF", 2)
                                                    .Parameters.Add("@SEC", 2)
                                                    .Parameters.Add("@INTID", 1)
                                                    .Parameters.Add("@FID", strMaxID.Trim)
                                                    .Parameters.Add("@FHEAD", strParentTag)
                                                    .Parameters.Add("@FNAME", splEmpFld(i))
                                                    .Parameters.Add("@FDELFLG", "0")
                                                    .Parameters.Add("@FDESC", strFDDesc)
                                                    .Parameters.Add("@AUDITFLAG", "F")
                                                    .Parameters.Add("@VERSIONFLAG", "F")
                                                    Try
                                                        .ExecuteNonQuery()
                                                        Exit Do
                                                    Catch ex As Exception
                                                        If Not IdExists("select count(FOLDERID) from FOLDERSTRUCTURE where FOLDERID =@ID", strMaxID.Trim, myTran) Then
                                                            Throw
                                                        End If
                                                    End Try
                                                End With
                                            Loop
                                            ' The new folder becomes the parent of the next name
                                            ' in the chain.
                                            strParentTag = strMaxID
                                        Else
                                            ' An existing folder prompts frmCopy only when no
                                            ' answer is pending, no transaction was given and this
                                            ' is the last name. 'Yes' or 'Yes All' enters it, and
                                            ' 'Cancel' stops the remaining names of this entry.
                                            If strMsg = "" And myTran Is Nothing And i = splEmpFld.Length - 1 Then
                                                Dim flgFileFolder As Short
                                                Dim flgProcess As Short
                                                Dim dblFsize As Double
                                                flgFileFolder = 1
                                                flgProcess = 1
                                                dblFsize = 0
                                                Dim frmCopy As New frmCopy(strFolderID, flgFileFolder, flgProcess, dblFsize, myTrans, dtmodify.ToString)
                                                frmCopy.ShowDialog(objMain)
                                                strVersion = frmCopy.strVN
                                                frmCopy.Dispose()
                                                If strMsg = "Yes" Or strMsg = "Yes All" Then
                                                    strParentTag = strFolderID
                                                ElseIf strMsg = "Cancel" Then
                                                    Exit For
                                                End If
                                            Else
                                                strParentTag = strFolderID
                                            End If
                                        End If
                                    End If
                                Next i
                            End If
                        End If
                    Next j

                    ' Copy and cut only. A menu cut ("Cut" without drag and drop), or a drag
                    ' without blnFlagDragCopy, deletes the source folder, folder profile and audit
                    ' rows for each entry's id, walking the entries from last to first.
                    If ImportCopy = False Then
                        Dim cmd As New FirebirdSql.Data.Firebird.FbCommand
                        If Not myTran Is Nothing Then
                            cmd.Transaction = myTran
                        End If
                        If objMain.blnFlagDragDrop = False Then
                            If objMain.cutCopyFlag = "Cut" Then
                                'Start delete the old chain of folder in case of cut
                                cmd.Connection = fbcon
                                For j As Integer = strEmpFld.Length - 1 To 0 Step -1
                                    If strEmpFld(j).ToString.Trim <> "" Then
                                        strEntryParts = strEmpFld(j).Trim.Split(">")
                                        splEmpFld = strEntryParts(0).Split("\")

                                        cmd.Parameters.Clear()
                                        cmd.Parameters.Add("@ID", strEntryParts(1).Trim)
                                        cmd.CommandText = "Delete from folderstructure where folderid =@ID"
                                        Try
                                            ' A failed folder delete is ignored, but failures of
                                            ' the two deletes after it reach the outer Catch,
                                            ' which empties strEmpFld.
                                            cmd.ExecuteNonQuery()
                                        Catch ex As Exception
                                        End Try

                                        cmd.CommandText = "Delete from FOLDERPROFILE where folderid =@ID"
                                        cmd.ExecuteNonQuery()
                                        cmd.CommandText = "delete from audittrail where fileid=@ID"
                                        cmd.ExecuteNonQuery()
                                    End If
                                Next j
                                strEmpFld = New String(0) {}
                                strEmpFld(0) = ""
                            End If
                        Else
                            If objMain.blnFlagDragCopy = False Then

                                cmd.Connection = fbcon

                                For j As Integer = strEmpFld.Length - 1 To 0 Step -1
                                    If strEmpFld(j).ToString.Trim <> "" Then
                                        strEntryParts = strEmpFld(j).Trim.Split(">")
                                        splEmpFld = strEntryParts(0).Split("\")

                                        cmd.Parameters.Clear()
                                        cmd.Parameters.Add("@ID", strEntryParts(1).Trim)
                                        cmd.CommandText = "Delete from folderstructure where folderid =@ID"
                                        Try
                                            cmd.ExecuteNonQuery()
                                        Catch ex As Exception
                                        End Try

                                        cmd.CommandText = "Delete from FOLDERPROFILE where folderid =@ID"
                                        cmd.ExecuteNonQuery()
                                        cmd.CommandText = "delete from audittrail where fileid=@ID"
                                        cmd.ExecuteNonQuery()
                                    End If
                                Next j

                                strEmpFld = New String(0) {}
                                strEmpFld(0) = ""
                            End If
                        End If
                        cmd.Dispose()
                        ' The entries are dropped after processing so the next call does not
                        ' recreate the same folders.
                        strEmpFld = Nothing
                    Else
                        If ImportCopy = True Then
                            strEmpFld = New String(0) {}
                            strEmpFld(0) = ""
                            strEmpFld = Nothing
                        End If
                    End If
                End If

            End If
            ' The target tag is cleared so the next run takes its parent from the Container rows
            ' again.
            objMain.strEmpFldParentTag = ""
            objMain.strEmpFldParentTag = Nothing
            Fdcmd.Dispose()
            fbcmd.Dispose()
        Catch ex As Exception

            If Show_Error Then
                'Display the error message.
                MessageBox.Show(ex.ToString)
            End If
            ' On an error, strEmpFld is dropped as well, so the remaining entries are not retried
            ' by a later call.
            strEmpFld = Nothing
            Exit Sub
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Overwrites the metadata of the existing same-named file in strParentTag. The old versionnote
    ''' is read into strExtVN first, because the update replaces it and insertVersion needs it as
    ''' the old version's note.
    ''' </summary>
    Private Sub DuplicateUpdate(ByVal i As Integer, ByVal mytrans As FirebirdSql.Data.Firebird.FbTransaction)
        Dim strFileID As String
        Dim strSQL As String
        Dim bytThumbnail As Byte()
        Try
            strSQL = "select versionnote from container where filename =@FILENAME and folderid = @FOLDERID"
            fbcmd = New FirebirdSql.Data.Firebird.FbCommand(strSQL, fbcon, mytrans)
            fbcmd.Parameters.Add("@FILENAME", dsFileFolder.Tables("Container").Rows(i).Item("filename"))
            fbcmd.Parameters.Add("@FOLDERID", strParentTag)
            strExtVN = CType(fbcmd.ExecuteScalar(), String)

            'Fetch Fileid of dulipicate file
            strSQL = "select fileid from container where filename =@FILENAME and folderid = @FOLDERID"
            fbcmd = New FirebirdSql.Data.Firebird.FbCommand(strSQL, fbcon, mytrans)
            fbcmd.Parameters.Add("@FILENAME", dsFileFolder.Tables("Container").Rows(i).Item("filename"))
            fbcmd.Parameters.Add("@FOLDERID", strParentTag)
            ' The existing FILEID identifies the row to update and the audit and profile rows to
            ' touch.
            strFileID = CType(fbcmd.ExecuteScalar(), String)

            'Update container
            strSQL = "Update container set "
            'Size
            strSQL = (strSQL + " filesize = @FileSize,filecreateddate ='" & Format(GetServerDateTime(mytrans), "MM/dd/yyyy H:mm:ss") & "'")
            'Description
            strSQL = strSQL + ",filedesc=@FileDesc"
            ' The created, accessed and modified dates are each set from their own
            ' GetServerDateTime call, formatted as MM/dd/yyyy H:mm:ss inside the SQL text.
            strSQL = strSQL + ",fileaccesseddate='" + Format(GetServerDateTime(mytrans), "MM/dd/yyyy H:mm:ss") + "'"
            ' With versioning, the note entered in frmCopy replaces the old one; without it the
            ' old note is written back. Quotes are doubled so that, for example, it's becomes
            ' it''s and the SQL literal closes in the right place.
            If blnVersion = True Then
                'Modif date
                strSQL = strSQL + ",filemodifieddate = '" + Format(GetServerDateTime(mytrans), "MM/dd/yyyy H:mm:ss") + "', versionnote='" + Replace(strVersion, "'", "''") + "'"
            Else
                strSQL = strSQL + ",filemodifieddate = '" + Format(GetServerDateTime(mytrans), "MM/dd/yyyy H:mm:ss") + "', versionnote='" + Replace(strExtVN, "'", "''") + "'"
            End If
            'THUMBNAIL
            strSQL = (strSQL & " ,THUMBNAIL=@ThumbnailByte where fileid = @FileID")
            ' Rows whose DFilePath starts with "FD00000001" have their thumbnail bytes passed
            ' through EncryptFile before storing. Other rows store the bytes as given, and a
            ' DBNull becomes Nothing in both cases.
            If (dsFileFolder.Tables("Container").Rows(i).Item("DFilePath").ToString.StartsWith("FD00000001")) Then
                If dsFileFolder.Tables("Container").Rows(i).Item("THUMBNAIL") Is DBNull.Value Then
                    bytThumbnail = Nothing
                Else
                    bytThumbnail = CType(dsFileFolder.Tables("Container").Rows(i).Item("THUMBNAIL"), Byte())
                    bytThumbnail = EncryptFile(bytThumbnail, passPhrase, "s@1tValue", "MD5", 2, "@1B2c3D4e5F6g7H8", 128)
                End If
            Else
                If dsFileFolder.Tables("Container").Rows(i).Item("THUMBNAIL") Is DBNull.Value Then
                    bytThumbnail = Nothing
                Else
                    bytThumbnail = CType(dsFileFolder.Tables("Container").Rows(i).Item("THUMBNAIL"), Byte())
                End If
            End If

            fbcmd = New FirebirdSql.Data.Firebird.FbCommand(strSQL, fbcon, mytrans)
            fbcmd.Parameters.Add("@FileDesc", dsFileFolder.Tables("Container").Rows(i).Item("fileDesc"))
            fbcmd.Parameters.Add("@ThumbnailByte", bytThumbnail)
            fbcmd.Parameters.Add("@FileSize", dsFileFolder.Tables("Container").Rows(i).Item("filesize"))
            fbcmd.Parameters.Add("@FileID", strFileID)
            fbcmd.ExecuteNonQuery()

            'Create new audit event modified
            AddEvent(strFileID, AuditEvent.Modified, mytrans, True)

            'DELETE old profile property
            fbcmd = New FirebirdSql.Data.Firebird.FbCommand
            fbcmd.Connection = fbcon
            fbcmd.Transaction = mytrans
            fbcmd.CommandText = "Delete from fileprofile where FILEID = @FILEID"
            fbcmd.Parameters.Add("@FILEID", strFileID)
            fbcmd.ExecuteNonQuery()

        Catch ex As Exception

            ' Errors are only shown and not raised again, so the calling loop goes on to upload
            ' and commit the row with whatever updates ran.
            If Show_Error Then
                'Display the error message.
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Private Sub DeleteAllFiles(ByVal strFlg As String)
        Dim cmd As New FirebirdSql.Data.Firebird.FbCommand
        Dim strRealfileName As String
        Dim strFileid As String
        Dim strFoldarid As String
        Try

            'Delete the data from Container, fileprofile and Audittrail.
            cmd.CommandText = "select FILEID from CONTAINER where FILENAME =@FILENAME  and FOLDERID=@FOLDERID"
            cmd.Parameters.Add("@FILENAME", strRealfileName.Trim)
            cmd.Parameters.Add("@FOLDERID", strFoldarid.Trim)
            strFileid = CType(cmd.ExecuteScalar(), String)
            Try
                cmd.Parameters.Clear()
                cmd.Parameters.Add("@FILEID", strFileid.Trim)
                cmd.CommandText = "Delete from Container where FILEID =@FILEID"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "Delete from fileprofile where FILEID =@FILEID"
                cmd.ExecuteNonQuery().ToString()
                cmd.CommandText = "Delete from AuditTrail where FILEID =@FILEID"
                cmd.ExecuteNonQuery()
                Select Case strFlg
                    Case "Copy"

                    Case "Import"

                End Select
            Catch ex As Exception
            End Try

        Catch ex As Exception

            If Show_Error Then
                'Display the error message.
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Returns True when the row's file name already exists in strParentTag, or when a pending
    ''' answer is 'No' or 'Cancel'. A blank strMsg asks with frmCopy unless blnDupFld is set, while
    ''' 'Yes' and 'Yes All' reread the existing row without asking. In the asking and the 'Yes'
    ''' branches, strMaxID, dtCreation and dblCurrentSize are set from the existing row for the
    ''' overwrite steps.
    ''' </summary>
    Private Function DuplicateCheck(ByVal i As Integer, ByVal parentflag As Boolean) As Boolean
        Dim strSQL As String
        Dim fbRead As FirebirdSql.Data.Firebird.FbDataReader
        Dim fbDupCmd As FirebirdSql.Data.Firebird.FbCommand
        Dim fbintCmd As FirebirdSql.Data.Firebird.FbCommand
        Dim strCurrentFileName, strCurrentFolderId As String
        Dim intCurrentsize As Long

        Try
            If strMsg = "" Then
                strCurrentFileName = dsFileFolder.Tables("Container").Rows(i).Item("filename")
                strCurrentFolderId = strParentTag
                ' Both sides are upper-cased, so "Report.PDF" matches a stored "report.pdf".
                strSQL = ("select FILEID,FILENAME,FILESIZE,FILECREATEDDATE,CHECKOUTFLG from CONTAINER where FOLDERID =@FOLDERID AND UPPER(FILENAME) = @FILENAME")
                fbDupCmd = New FirebirdSql.Data.Firebird.FbCommand(strSQL, fbcon, myTrans)
                fbDupCmd.Parameters.Add("@FOLDERID", strCurrentFolderId)
                fbDupCmd.Parameters.Add("@FILENAME", UCase(strCurrentFileName))
                fbRead = fbDupCmd.ExecuteReader
                ' Read is not checked. With no matching row, reading FILESIZE fails, and the Catch
                ' returns False, which InsertContainer takes as "new file".
                fbRead.Read()
                ' The existing size and creation date are kept in dblCurrentSize and dtCreation.
                ' insertVersion records them for the version that is being replaced.
                intCurrentsize = fbRead.Item("FILESIZE")
                dtCreation = fbRead.Item("FILECREATEDDATE")
                strSQL = ("select FILEMODIFIEDDATE from container where  FOLDERID =@FOLDERID  AND UPPER(FILENAME) = @FILENAME")
                fbintCmd = New FirebirdSql.Data.Firebird.FbCommand(strSQL, fbcon, myTrans)
                fbintCmd.Parameters.Add("@FOLDERID", strCurrentFolderId)
                fbintCmd.Parameters.Add("@FILENAME", UCase(strCurrentFileName))
                ' dtmodify is set to the server's current time and handed to frmCopy as text.
                dtmodify = GetServerDateTime(myTrans)
                fbintCmd.Dispose()
                ' A checked-out file sets strMsg to 'Cancel' and returns True, so InsertContainer
                ' raises blnCancel and the loop rolls the row back.
                If fbRead.Item("CHECKOUTFLG") = "1" Then
                    'add message
                    XtraMessageBox.Show("The file '" + strCurrentFileName + Message("A63"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    strMsg = "Cancel"
                    DuplicateCheck = True
                    fbRead.Close()
                    Exit Function
                End If
                ' The user is asked only when the top folder was not already matched; otherwise
                ' the size comes from the database without a dialog.
                If blnDupFld = False Then
                    Dim frmCopy As New frmCopy(fbRead.Item("FILEID"), 0, 1, CType(dsFileFolder.Tables("Container").Rows(i).Item("filesize"), Double), myTrans, dtmodify.ToString)
                    frmCopy.TopMost = True
                    frmCopy.ShowDialog(objMain)
                    strVersion = frmCopy.strVN
                    dblCurrentSize = frmCopy.intExistFileSize
                    frmCopy.Dispose()
                Else
                    dblCurrentSize = intCurrentsize
                End If

                ' The existing FILEID becomes strMaxID, so the upload, versions and profile rows
                ' target the file being overwritten.
                strMaxID = fbRead.Item("FILEID")
                DuplicateCheck = True
                fbDupCmd.Dispose()
                fbRead.Close()
                Exit Function
            Else
                ' After 'Yes' or 'Yes All' the existing row is reread without asking, including
                ' the check-out test.
                If strMsg = "Yes All" Or strMsg = "Yes" Then
                    Dim intyesCurrentsize As Long
                    strCurrentFileName = dsFileFolder.Tables("Container").Rows(i).Item("filename")
                    strCurrentFolderId = strParentTag
                    strSQL = ("select FILEID,FILENAME,FILESIZE,FILECREATEDDATE,CHECKOUTFLG from CONTAINER where FOLDERID =@FOLDERID AND UPPER(FILENAME) =@FILENAME")
                    fbDupCmd = New FirebirdSql.Data.Firebird.FbCommand(strSQL, fbcon, myTrans)
                    fbDupCmd.Parameters.Add("@FOLDERID", strCurrentFolderId)
                    fbDupCmd.Parameters.Add("@FILENAME", UCase(strCurrentFileName))
                    fbRead = fbDupCmd.ExecuteReader
                    fbRead.Read()
                    intyesCurrentsize = fbRead.Item("FILESIZE")
                    dtCreation = fbRead.Item("FILECREATEDDATE")
                    dblCurrentSize = intyesCurrentsize
                    strMaxID = fbRead.Item("FILEID")
                    If fbRead.Item("CHECKOUTFLG") = "1" Then
                        'add message
                        XtraMessageBox.Show("The file '" + strCurrentFileName + Message("A63"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        strMsg = "Cancel"
                        DuplicateCheck = True
                        fbRead.Close()
                        Exit Function
                    End If
                    DuplicateCheck = True
                    fbRead.Close()
                    Exit Function
                Else
                    ' A pending 'No' returns True without querying, so the row is treated as a
                    ' declined duplicate.
                    If strMsg = "No" Then
                        DuplicateCheck = True
                        Exit Function
                    Else
                        If strMsg = "Cancel" Then
                            DuplicateCheck = True
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' An unmatched name also ends here, and it yields False.
            fbRead.Close()
            DuplicateCheck = False
        End Try
    End Function

    ''' <summary>
    ''' Resolves the destination folder for Container row i. For rows outside "\File", each segment
    ''' of ParentPath is matched upper-cased under the current parent or created with NEWFOLDER,
    ''' moving strParentTag and strDestPath down one level each time. For the first segment, an
    ''' existing folder leads, at most once per name, to the folder overwrite dialog, whose answer
    ''' lands in blnNo or blnCancel. blnimport False (copy) takes a new folder's description from
    ''' the source folder, and True takes it from the row's fileDesc.
    ''' </summary>
    Private Sub InsertFolder(ByVal i As Integer, Optional ByVal blnimport As Boolean = True)
        Dim blnDFldExists As Boolean
        Dim fbcmd As New FirebirdSql.Data.Firebird.FbCommand
        Dim fbcmd1 As FirebirdSql.Data.Firebird.FbCommand
        Dim fbRead As FirebirdSql.Data.Firebird.FbDataReader
        Dim fldIndex As Short = 0
        Try
            Dim k As Integer
            Dim strFolderId As String
            Dim strDscr As String
            Dim spltfolder As String()
            Dim j As Integer
            Dim strId As String
            Dim strFileID As String
            Dim flg As Boolean
            strParentTag = dsFileFolder.Tables("Container").Rows(i).Item("ParentTag")
            strDestPath = dsFileFolder.Tables("Container").Rows(i).Item("DFilepath")
            strArrayFDID = Nothing
            ' Rows under "\File" create no folders. The per-row answer is cleared here, except
            ' 'Yes All', which is meant to cover later rows too.
            If dsFileFolder.Tables("Container").Rows(i).Item("ParentPath") = "\File" Then
                blnDupFld = False
                If Not strMsg = "Yes All" Then
                    strMsg = ""
                End If
                blnNo = False
                strDestPath = dsFileFolder.Tables("Container").Rows(i).Item("DFilepath")
            Else
                blnDFldExists = False
                ' Scans the earlier rows: the first one with the same ParentPath makes strDestPath
                ' end with the parent tag, adding "\" + strParentTag when it does not end with it
                ' already.
                For k = 0 To i - 1
                    If dsFileFolder.Tables("Container").Rows(k).Item("ParentPath") = dsFileFolder.Tables("Container").Rows(i).Item("ParentPath") Then
                        blnDFldExists = True

                        If strDestPath.Substring(strDestPath.LastIndexOf("\") + 1) = strParentTag Then
                            Exit For
                        Else
                            strDestPath = strDestPath + "\" + strParentTag
                            Exit For
                        End If
                    Else
                        blnDFldExists = False
                    End If
                Next
                ' The loop starts at index 1. For a ParentPath like "\Docs\Reports", Split gives
                ' "", "Docs" and "Reports", and the empty text before the first backslash is
                ' skipped.
                spltfolder = dsFileFolder.Tables("Container").Rows(i).Item("ParentPath").ToString.Split("\")
                fbcmd.Connection = fbcon
                fbcmd.Transaction = myTrans
                For j = 1 To spltfolder.Length - 1
                    fbcmd.CommandText = "select FOLDERID from FOLDERSTRUCTURE where upper(FOLDERNAME) =@FOLDERNAME and FOLDERHEADER =@FOLDERHEADER"
                    fbcmd.Parameters.Clear()
                    fbcmd.Parameters.Add("@FOLDERNAME", UCase(spltfolder(j).ToString))
                    fbcmd.Parameters.Add("@FOLDERHEADER", strParentTag)
                    strId = fbcmd.ExecuteScalar()
                    If strId Is Nothing Then
                        ' A missing top-level name is recorded so later rows under it are not
                        ' asked again. A pending 'No' is cleared because a new folder holds
                        ' nothing to overwrite.
                        If j = 1 Then
                            ReDim Preserve strFldArry(intFldCount)
                            strFldArry(intFldCount) = spltfolder(j).ToString
                            intFldCount = intFldCount + 1
                            If strMsg = "No" Then
                                strMsg = ""
                                blnNo = False
                            End If

                        End If
                        If Not blnimport Then
                            ' Copy mode: the source folder id is the ten characters just before
                            ' the last backslash of SFilepath. "P\Q123456789\R123456789.txt" gives
                            ' "Q123456789".
                            strFileID = dsFileFolder.Tables("Container").Rows(i).Item("SFilepath")
                            strFileID = strFileID.ToString.Substring(strFileID.LastIndexOf("\") - 10, 10)
                            fbcmd.CommandText = "Select FOLDERDESC FROM folderstructure where folderid=@FOLDERID"
                            fbcmd.Parameters.Clear()
                            fbcmd.Parameters.Add("@FOLDERID", strFileID.ToString)
                            strDscr = fbcmd.ExecuteScalar
                        Else
                            strDscr = dsFileFolder.Tables("Container").Rows(i).Item("fileDesc")
                        End If
                        fbcmd1 = New FirebirdSql.Data.Firebird.FbCommand
                        fbcmd1.Connection = fbcon
                        fbcmd1.Transaction = myTrans
                        ' Same retry rule as in checkEmpFld: a new id is drawn on each pass and
                        ' the loop repeats only while the failed id is already taken.
                        Do
                            strFolderId = GetMaxNo("FOLDERID", "FOLDERSTRUCTURE", "FD", 10, myTrans)
                            ' The path limit is checked before each insert, with the same sum as
                            ' in checkEmpFld.
                            If (intSvrPathLength + strDestPath.ToString.Length + 1 + strFolderId.ToString.Length) > 250 Then
                                blnCrossPathLength = True
                                fbcmd1.Dispose()

                                XtraMessageBox.Show(Message("A67"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            End If
                            fbcmd1.CommandText = "NEWFOLDER"
                            With fbcmd1
                                .Parameters.Clear()
                                .CommandType = CommandType.StoredProcedure
                                .Parameters.Add("@PRF", 2)
                                .Parameters.Add("@SEC", 2)
                                .Parameters.Add("@INTID", 1)
                                .Parameters.Add("@FID", strFolderId.Trim)
                                .Parameters.Add("@FHEAD", strParentTag)
                                .Parameters.Add("@FNAME", spltfolder(j))
                                .Parameters.Add("@FDELFLG", "0")
                                .Parameters.Add("@FDESC", strDscr)
                                .Parameters.Add("@AUDITFLAG", "F")
                                .Parameters.Add("@VERSIONFLAG", "F")
                                Try
                                    .ExecuteNonQuery()
                                    Exit Do
                                Catch ex As Exception
                                    ' A failure not caused by a taken id cancels the row, so
                                    ' its files are not placed in the parent folder instead.
                                    If Not IdExists("select count(FOLDERID) from FOLDERSTRUCTURE where FOLDERID =@ID", strFolderId.Trim, myTrans) Then
                                        blnCancel = True
                                        Exit Sub
                                    End If
                                End Try
                            End With
                        Loop
                        fbcmd1.Dispose()
                        fbcmd1 = Nothing
                        ' The new folder extends the path and becomes the parent, and its id is
                        ' recorded in strArrayFDID.
                        strDestPath = strDestPath + "\" + strFolderId
                        strParentTag = strFolderId
                        ReDim Preserve strArrayFDID(fldIndex)
                        strArrayFDID(fldIndex) = strFolderId
                        fldIndex = fldIndex + 1
                    Else
                        ' The existing folder is entered. The row's DFilepath is rewritten to the
                        ' resolved path so the steps after InsertFolder, and later rows, use it.
                        strParentTag = fbcmd.ExecuteScalar
                        If strDestPath.Substring(strDestPath.LastIndexOf("\") + 1) = strParentTag Then
                        Else
                            strDestPath = strDestPath + "\" + strParentTag
                        End If
                        dsFileFolder.Tables("Container").Rows(i).Item("DFilepath") = strDestPath

                        ' First segment only: the overwrite question concerns the top folder. flg
                        ' is True when the name was already recorded, and blnDupFld marks that the
                        ' folder matched.
                        If j = 1 Then
                            If strFldArry Is Nothing Then
                                ReDim Preserve strFldArry(intFldCount)
                                strFldArry(intFldCount) = spltfolder(j).ToString
                                intFldCount = intFldCount + 1
                                blnDupFld = True
                                flg = False
                            ElseIf strFldArry.Length > 0 Then
                                For k = 0 To strFldArry.Length - 1
                                    If strFldArry(k) = spltfolder(j).ToString Then
                                        flg = True
                                        blnDupFld = True

                                        Exit For
                                    Else
                                        blnDupFld = False
                                        If k = strFldArry.Length - 1 Then
                                            ReDim Preserve strFldArry(intFldCount)
                                            strFldArry(intFldCount) = spltfolder(j).ToString
                                            intFldCount = intFldCount + 1
                                            blnDupFld = True
                                            If strMsg = "Yes" Or strMsg = "No" Then
                                                strMsg = ""
                                                blnNo = False
                                                blnCancel = False
                                                flg = False
                                            Else
                                                flg = True
                                            End If
                                        End If
                                    End If
                                Next

                            End If
                            If blnDupFld = True Then
                                fbcmd1 = New FirebirdSql.Data.Firebird.FbCommand
                                fbcmd1.Connection = fbcon
                                fbcmd1.Transaction = myTrans
                                fbcmd1.CommandText = "select CHECKOUTFLG,FOLDERMODIFIEDDATE,FOLDERDESC  from FOLDERSTRUCTURE WHERE FOLDERID =@FOLDERID"
                                fbcmd1.Parameters.Add("@FOLDERID", strParentTag)
                                fbRead = fbcmd1.ExecuteReader
                                ' A check-out flag of "1" stops the row with 'Cancel'. Otherwise
                                ' the folder's modified date and description are kept for the
                                ' dialog.
                                Do While fbRead.Read
                                    If IsDBNull(fbRead.Item("CHECKOUTFLG")) Then
                                        blnFilecheckout = False
                                    Else

                                        If (fbRead.Item("CHECKOUTFLG")) = "1" Then
                                            blnFilecheckout = True
                                            XtraMessageBox.Show("The folder " + strParentTag + Message("A63"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            blnCancel = True
                                            strMsg = "Cancel"
                                            fbRead.Close()
                                            fbcmd1.Dispose()
                                            Exit Sub
                                        Else
                                            blnFilecheckout = False
                                            If Not IsDBNull(fbRead.Item("FOLDERMODIFIEDDATE")) Then
                                                dtmodify = CType(fbRead.Item("FOLDERMODIFIEDDATE"), Date)
                                            End If
                                        End If
                                    End If
                                    If Not IsDBNull(fbRead.Item("FOLDERMODIFIEDDATE")) Then
                                        dtmodify = CType(fbRead.Item("FOLDERMODIFIEDDATE"), Date)
                                    End If
                                    If Not IsDBNull(fbRead.Item("FOLDERDESC")) Then
                                        strDscr = (fbRead.Item("FOLDERDESC"))
                                    Else
                                        strDscr = ""
                                    End If

                                Loop

                                fbRead.Close()
                                fbcmd1.Dispose()

                                ' The folder dialog opens only when the folder is not checked out,
                                ' it matched, no answer is pending and flg is False. 'No' then
                                ' skips the row and 'Cancel' stops the loop.
                                If blnFilecheckout = False And blnDupFld = True And strMsg = "" Then
                                    If Not flg Then
                                        DuplicateFld(strParentTag)
                                        If (strMsg = "No") Then
                                            blnNo = True
                                        ElseIf (strMsg = "Cancel") Then
                                            blnCancel = True

                                        End If
                                    End If
                                End If
                            Else
                                If strMsg = "No" Or strMsg = "Cancel" Or strMsg = "" Then
                                    strMsg = ""
                                    blnNo = False
                                    blnCancel = False
                                End If
                            End If
                        End If

                        ' An accepting answer stamps the folder's FOLDERMODIFIEDDATE with
                        ' dtmodify.
                        If strMsg = "Yes" Or strMsg = "Yes All" Then

                            fbcmd1 = New FirebirdSql.Data.Firebird.FbCommand
                            fbcmd1.Connection = fbcon
                            fbcmd1.Transaction = myTrans
                            fbcmd1.CommandText = "Update folderstructure set FOLDERMODIFIEDDATE ='" + Format(dtmodify, "MM/dd/yyyy H:mm:ss") + "' where folderid =@FOLDERID"
                            fbcmd1.Parameters.Add("@FOLDERID", strParentTag)
                            fbcmd1.ExecuteNonQuery()
                            fbcmd1.Dispose()

                        End If
                    End If
                Next
            End If


            fbcmd.Dispose()
        Catch ex As Exception

            If Show_Error Then
                'Display the error message.
                MsgBox(ex.ToString)
            End If
            Exit Sub
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Shows frmCopy for folder strPId (second argument 1, where DuplicateCheck passes 0 for a
    ''' file) and keeps the entered version note. The answer is read afterwards from strMsg by
    ''' InsertFolder.
    ''' </summary>
    Private Sub DuplicateFld(ByVal strPId As String)
        Try
            Dim frmCopy As New frmCopy(strPId, 1, 1, 0, myTrans, dtmodify.ToString)
            frmCopy.ShowDialog(objMain)
            strVersion = frmCopy.strVN
            frmCopy.Dispose()
        Catch ex As Exception
            If Show_Error Then
                'Display the error message.
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Handles the file row for Container row i. If DuplicateCheck finds a same-named file, the
    ''' pending answer decides: 'Yes' or 'Yes All' overwrite through DuplicateUpdate, 'No' skips and
    ''' 'Cancel' aborts. Otherwise, unless the source is checked out, a new row is created with
    ''' NEWFILE under a new strMaxID.
    ''' </summary>
    Private Sub InsertContainer(ByVal i As Integer)
        Dim FirebirdCmd As New FirebirdSql.Data.Firebird.FbCommand

        If blnCrossPathLength = False Then
            If DuplicateCheck(i, False) = True Then
                FlgDuplicate = True
                ' 'Yes' covers one file: it is cleared unless the folder matched, so the next
                ' duplicate asks again, while 'Yes All' stays in effect.
                If strMsg = "Yes" Or strMsg = "Yes All" Then
                    blnAuditAdd = False
                    DuplicateUpdate(i, myTrans)
                    If strMsg = "Yes" And blnDupFld = False Then
                        strMsg = ""
                    End If
                ElseIf (strMsg = "No" And blnDupFld = False) Then
                    blnNo = True
                    blnNoScan = True
                    strMsg = ""
                Else
                    If strMsg = "Cancel" Then
                        strMsg = ""
                        blnCancel = True
                        Exit Sub
                    End If
                End If
                ' An overwrite with versioning on marks that the old content must be kept as a
                ' version.
                If blnVersion = True Then
                    blnNewFileVersion = True
                End If
            Else
                FlgDuplicate = False
                ' A checked-out source gets no new row, and the flag for keeping a version is
                ' cleared for a new file.
                If blnFilecheckout = False Then
                    blnNewFileVersion = False
                    FirebirdCmd.Connection = fbcon
                    FirebirdCmd.Transaction = myTrans
                    Dim bytThumbnail As Byte()
                    Do While True
                        ' The loop retries NEWFILE with a fresh id while the id is already taken.
                        ' blnAuditAdd is set only on success, and CopyIn relies on it to decide
                        ' whether to log Created.
                        strMaxID = GetMaxNo("FILEID", "CONTAINER", "FL", 10, myTrans)
                        ' Same path-limit sum as for folders, using strDestPath and the new file
                        ' id.
                        If (intSvrPathLength + strDestPath.Length + 1 + strMaxID.ToString.Length) > 250 Then
                            blnCrossPathLength = True
                            FirebirdCmd.Dispose()
                            XtraMessageBox.Show(Message("A67"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                        With FirebirdCmd
                            .Parameters.Clear()
                            .CommandText = "NEWFILE"
                            .CommandType = CommandType.StoredProcedure
                            .Parameters.Add("@FID", strMaxID.Trim)
                            .Parameters.Add("@FLID", strParentTag)
                            .Parameters.Add("@FNAME", dsFileFolder.Tables("Container").Rows(i).Item("filename"))
                            .Parameters.Add("@FDESC", dsFileFolder.Tables("Container").Rows(i).Item("fileDesc"))
                            .Parameters.Add("@FPATH", "")
                            .Parameters.Add("@FSIZE", dsFileFolder.Tables("Container").Rows(i).Item("fileSize"))
                            .Parameters.Add("@AUDITFLAG", dsFileFolder.Tables("Container").Rows(i).Item("auditflag"))
                            .Parameters.Add("@VERSIONFLAG", dsFileFolder.Tables("Container").Rows(i).Item("versionflag"))
                            .Parameters.Add("@vernote", dsFileFolder.Tables("Container").Rows(i).Item("versionnotes"))
                            ' Same thumbnail rule as DuplicateUpdate: bytes for paths starting
                            ' with "FD00000001" pass through EncryptFile before storing.
                            If (strDestPath.StartsWith("FD00000001")) Then
                                If dsFileFolder.Tables("Container").Rows(i).Item("THUMBNAIL") Is DBNull.Value Then
                                    bytThumbnail = Nothing
                                Else
                                    bytThumbnail = CType(dsFileFolder.Tables("Container").Rows(i).Item("THUMBNAIL"), Byte())
                                    bytThumbnail = EncryptFile(bytThumbnail, passPhrase, "s@1tValue", "MD5", 2, "@1B2c3D4e5F6g7H8", 128)
                                End If
                                .Parameters.Add("@THUMBNAIL", bytThumbnail)
                            Else
                                ' Other paths pass the column value unchanged, DBNull included.
                                .Parameters.Add("@THUMBNAIL", dsFileFolder.Tables("Container").Rows(i).Item("THUMBNAIL"))
                            End If
                            Try
                                .ExecuteNonQuery()
                                blnAuditAdd = True
                                Exit Do
                            Catch ex As Exception
                                If Not IdExists("select count(FILEID) from CONTAINER where FILEID =@ID", strMaxID.Trim, myTrans) Then
                                    Throw
                                End If
                            End Try
                        End With
                    Loop
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Inserts one NEWFILEPROFILE row per Profile row for strMaxID, and an empty Profile table
    ''' inserts nothing. During import the same Profile rows serve every file, while CopyIn reloads
    ''' them per row with filldsprof.
    ''' </summary>
    Private Sub insertProfProp()
        Dim FirebirdCmd As New FirebirdSql.Data.Firebird.FbCommand
        Try
            FirebirdCmd.Connection = fbcon
            FirebirdCmd.Transaction = myTrans
            For j As Integer = 0 To dsFileFolder.Tables("Profile").Rows.Count - 1
                With FirebirdCmd
                    .Parameters.Clear()
                    .CommandText = "NEWFILEPROFILE"
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.Add("@FLID", strMaxID.Trim)
                    .Parameters.Add("@PFID", dsFileFolder.Tables("Profile").Rows(j).Item("profileid"))
                    .Parameters.Add("@PRID", dsFileFolder.Tables("Profile").Rows(j).Item("PropertyId"))
                    .Parameters.Add("@PFVAL", dsFileFolder.Tables("Profile").Rows(j).Item("PropertyValue"))
                    .ExecuteNonQuery()
                End With
            Next j
            dsFileFolder.Dispose()
        Catch ex As Exception

            If Show_Error Then
                'Display the error message.
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Records the content being overwritten as a version of strMaxID, stored at DFilepath\strMaxID
    ''' plus the extension. The old size, creation date and note come from DuplicateCheck and
    ''' DuplicateUpdate, so it must run after both.
    ''' </summary>
    Private Sub insertVersion(ByVal dtRow As DataRow)
        Try
            Dim strPath, strFileName, strSize As String
            strPath = dtRow.Item("DFilepath")
            strSize = dtRow.Item("fileSize")
            strFileName = dtRow.Item("filename")
            ' The name is cut to its extension from the last dot: "report.v2.pdf" gives ".pdf". A
            ' name without a dot is used whole.
            If InStr(strFileName, ".", CompareMethod.Text) Then
                strFileName = strFileName.Substring(strFileName.LastIndexOf("."))
            End If
            Dim vers As New clsFileVersion
            ' CInt of the stored size fails above 2,147,483,647, and that failure ends in the
            ' Catch with no version written.
            vers.addVersion(strMaxID, strPath + "\" + strMaxID + strFileName, CInt(dblCurrentSize), dtCreation, strExtVN, myTrans, False)

            ' maxVersion is the name the socket methods later give to the old stored file on the
            ' server.
            maxVersion = vers.MaxVerNo

        Catch ex As Exception

            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' After a move, deletes the source file's container, audit and profile rows. It also collects
    ''' the source folder id, once each, for DeleteFolder to remove after the last row.
    ''' </summary>
    Private Sub DeleteFile(ByVal i As Integer)
        ' Static, so the count of stored folder ids persists across calls on this instance.
        Static c As Integer = 0
        Dim blnDFldExists As Boolean
        Try
            Dim FirebirdCmd As New FirebirdSql.Data.Firebird.FbCommand
            Dim spltFile As String()
            FirebirdCmd.Connection = fbcon
            FirebirdCmd.Transaction = myTrans

            Dim k As Integer
            Dim strSrcPath As String = dsFileFolder.Tables("Container").Rows(i).Item("SFilePath")
            ' The source file id is the ten characters right after the last backslash:
            ' "P\Q123456789\R123456789.txt" gives "R123456789".
            FirebirdCmd.Parameters.Add("@FILEID", strSrcPath.Substring(strSrcPath.LastIndexOf("\") + 1, 10))
            FirebirdCmd.CommandText = "Delete from container where FILEID =@FILEID"
            FirebirdCmd.ExecuteNonQuery()

            'Start delete the audittrail
            FirebirdCmd.CommandText = "delete from audittrail where fileid=@FILEID"
            FirebirdCmd.ExecuteNonQuery()
            FirebirdCmd.CommandText = ("Delete from fileprofile where FILEID =@FILEID")
            FirebirdCmd.ExecuteNonQuery()

            If dsFileFolder.Tables("Container").Rows(i).Item("ParentPath") <> "\File" Then
                spltFile = strSrcPath.Split("\")
                ' The source folder id is the next-to-last segment, "Q123456789" in the same
                ' example; it also becomes strId for CloseTab.
                strId = spltFile(spltFile.Length - 2)
                FirebirdCmd.CommandText = "select count(folderid) from folderstructure where folderid=@FOLDERID"
                FirebirdCmd.Parameters.Clear()
                FirebirdCmd.Parameters.Add("@FOLDERID", strId)
                ' A folder id is queued only while its row still exists, and only once.
                If FirebirdCmd.ExecuteScalar > 0 Then
                    If strDelFldArry Is Nothing OrElse strDelFldArry.Length = 0 Then

                        ReDim Preserve strDelFldArry(c)
                        strDelFldArry(c) = strId
                        c = c + 1
                    Else
                        For k = 0 To strDelFldArry.Length - 1
                            If strDelFldArry(k) = strId Then
                                blnDFldExists = True
                                Exit For
                            End If
                        Next
                        If blnDFldExists = False Then
                            ReDim Preserve strDelFldArry(c)
                            strDelFldArry(c) = strId
                            c = c + 1
                        End If
                    End If
                End If

            End If
            FirebirdCmd.Dispose()
        Catch ex As Exception

            If Show_Error Then
                'Display the error message.
                MessageBox.Show(ex.ToString)
            End If
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Returns True when the count query in strSQL finds a row for strId.
    ''' </summary>
    Private Function IdExists(ByVal strSQL As String, ByVal strId As String, ByVal trans As FirebirdSql.Data.Firebird.FbTransaction) As Boolean
        ' The transaction is attached when given, so the count sees rows written earlier in the
        ' same uncommitted transaction. A failing query raises to the caller.
        Dim cmd As New FirebirdSql.Data.Firebird.FbCommand(strSQL, fbcon)
        If Not trans Is Nothing Then
            cmd.Transaction = trans
        End If
        cmd.Parameters.Add("@ID", strId)
        IdExists = CInt(cmd.ExecuteScalar()) > 0
        cmd.Dispose()
    End Function
    ''' <summary>
    ''' Copies the row's parenttag into strParentTag; a failure is only shown.
    ''' </summary>
    Private Sub setParentTag(ByVal i As Integer)
        Try
            strParentTag = dsFileFolder.Tables("Container").Rows(i).Item("parenttag")
        Catch ex As Exception

            If Show_Error Then
                'Display the error message.
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Copies (CutCopyFlag False) or moves (True) stored files to a new folder, one transaction per
    ''' row. Each row passes through InsertFolder, a source check, InsertContainer, lock probes,
    ''' versioning, Socket4Copy and a profile copy. A move then also hands over the source versions
    ''' and deletes the source rows. A failure on a row rolls back only that row and stops the loop,
    ''' leaving earlier rows committed.
    ''' </summary>
    Sub CopyIn(ByVal CutCopyFlag As Boolean)
        Dim blnCutTransComp As Boolean
        Dim strAudit As New clsAudit_Trail
        Dim RollbackFlag As Boolean
        Dim frmProg As frmProgress
        If blnCancelBtn Then
            frmProg = New frmProgress(False)
        Else
            frmProg = New frmProgress(True)
        End If
        Try
            Dim i As Integer
            strMsg = ""
            blnDupFld = False
            blnNo = False
            blnNoScan = False
            blnVersion = False
            blnNewFileVersion = False
            blnCancel = False
            strFldArry = Nothing
            frmProg.pbcFile.Properties.Maximum = dsFileFolder.Tables("Container").Rows.Count
            frmProg.Owner = objMain
            frmProg.Show()
            blnCancelProg = False
            For i = 0 To dsFileFolder.Tables("Container").Rows.Count - 1
                CloseConnection()
                OpenConnection()
                ' This exit comes before the row's transaction begins, so nothing is left open.
                If blnCancelProg Then
                    Exit Sub
                End If
                ' Cleared for each row, so a value left from an earlier call or row does not stop
                ' this one by itself.
                blnCrossPathLength = False
                myTrans = fbcon.BeginTransaction

                ' The label reads "Copying" for a drag-copy or a plain copy and "Moving"
                ' otherwise.
                If objMain.blnFlagDragCopy = True Or CutCopyFlag = False Then
                    frmProg.lblMsg.Text = ("Copying file..." & dsFileFolder.Tables("Container").Rows(i).Item("filename"))
                ElseIf (objMain.blnFlagDragCopy = False) Or (CutCopyFlag = True) Then
                    frmProg.lblMsg.Text = ("Moving file..." & dsFileFolder.Tables("Container").Rows(i).Item("filename"))
                End If
                frmProg.lblMsg.Update()
                setParentTag(i)
                'insert user in the folder table
                InsertFolder(i, False)

                'check for file exists or not 
                If checkFileExists(i, myTrans) = True Then
                    ' A checked-out source can block only a cut, because checkFileExists sets the
                    ' flag only then.
                    If blnFilecheckout = False Then
                        If blnCancel Then
                            blnCancel = False
                            myTrans.Rollback()
                            Exit Sub
                        End If
                        If blnCrossPathLength = True Then
                            myTrans.Rollback()
                            Exit Sub
                        End If
                        If blnNo = False Then
                            'insert the user in the container table
                            InsertContainer(i)
                            If blnCancel Then
                                blnCancel = False
                                myTrans.Rollback()
                                Exit Sub
                            End If
                            If blnNo = False Then
                                ' The destination's existing file is probed first, and the source
                                ' file under strMainPath is probed right after.
                                If FileIsOpen(dsFileFolder.Tables("Container").Rows(i).Item("filename"), dsFileFolder.Tables("Container").Rows(i).Item(8).ToString.Substring(dsFileFolder.Tables("Container").Rows(i).Item(8).ToString.LastIndexOf("\") + 1)) = False Then
                                    Dim handle As Integer
                                    Try
                                        If System.IO.File.Exists(strMainPath + "\" & dsFileFolder.Tables("Container").Rows(i).Item("SFilePath")) Then
                                            handle = FreeFile()
                                            FileOpen(FreeFile(), strMainPath + "\" & dsFileFolder.Tables("Container").Rows(i).Item("SFilePath"), OpenMode.Random, OpenAccess.Read, OpenShare.LockRead)
                                            FileClose(handle)
                                        End If
                                    Catch ex As Exception
                                        XtraMessageBox.Show(Message("A186"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        myTrans.Rollback()
                                        Exit Sub
                                    End Try

                                    ' With versioning on, the old destination content is recorded
                                    ' before Socket4Copy renames it.
                                    If blnVersion = True Then
                                        insertVersion(dsFileFolder.Tables("container").Rows(i))

                                    End If
                                    Socket4Copy(i, dsFileFolder.Tables("Container").Rows(i))
                                    If blnFileServerSucess = False Then
                                        myTrans.Rollback()
                                        Exit Sub
                                    End If

                                    ' The source file's profile rows are loaded into Profile and
                                    ' then written for the destination id.
                                    filldsprof(i)
                                    insertProfProp()
                                    Dim strFileid As String
                                    ' Source file id taken from SFilePath, as in DeleteFile.
                                    strFileid = dsFileFolder.Tables("Container").Rows(i).Item("SFilePath").ToString.Substring(dsFileFolder.Tables("Container").Rows(i).Item("SFilePath").ToString.LastIndexOf("\") + 1, 10)
                                    'insert Audit trial 'Created' event
                                    If blnAuditAdd = True Then
                                        AddEvent(strMaxID, AuditEvent.Created, myTrans, False)
                                    End If
                                    ' Move order: DeleteVersion hands the source versions over
                                    ' while the source rows still exist, since it reads the source
                                    ' container's versionnote. Then come the audit entry and
                                    ' SetPermanentDel, and DeleteFile removes the source rows
                                    ' last.
                                    If CutCopyFlag = True Then
                                        ' The extension is taken from the last dot of SFilePath,
                                        ' and with no dot the default "" is used.
                                        If InStr(dsFileFolder.Tables("Container").Rows(i).Item("SFilePath"), ".") > 0 Then
                                            DeleteVersion(strFileid, dsFileFolder.Tables("Container").Rows(i).Item("SFilePath").ToString.Substring(dsFileFolder.Tables("Container").Rows(i).Item("SFilePath").ToString.LastIndexOf(".")), myTrans)
                                        Else
                                            DeleteVersion(strFileid, , myTrans)
                                        End If
                                        If blnCancel Then
                                            blnCancel = False
                                            Exit Sub
                                        End If
                                        AddEvent(strFileid, AuditEvent.Modified, myTrans, False)
                                        strAudit.SetPermanentDel(strFileid, myTrans, False, "")
                                        DeleteFile(i)
                                        ' Folders are deleted once, after the last row, because
                                        ' several rows can empty the same folder.
                                        If i = dsFileFolder.Tables("Container").Rows.Count - 1 Then
                                            DeleteFolder()
                                        End If
                                    Else
                                        ' A copy is logged as Copied against the source file id.
                                        AddEvent(strFileid, AuditEvent.Copied, myTrans, False)
                                    End If
                                    frmProg.pbcFile.Increment(1)
                                    frmProg.pbcFile.Update()
                                    If i = dsFileFolder.Tables("Container").Rows.Count - 1 Then
                                        ' Runs on the last row with ImportCopy False, so the
                                        ' nested-destination check and the cut deletions apply.
                                        checkEmpFld(myTrans, dsFileFolder.Tables("Container").Rows(i).Item("fileDesc"), False)
                                    End If
                                    RollbackFlag = False
                                Else
                                    RollbackFlag = True
                                End If
                            Else
                                blnNo = False
                            End If

                        End If

                    Else
                        XtraMessageBox.Show(Message("A168"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        myTrans.Rollback()
                        Exit Sub
                    End If
                Else
                    XtraMessageBox.Show(Message("A47"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    myTrans.Rollback()
                    Exit Sub
                End If
                If RollbackFlag = False Then
                    myTrans.Commit()
                End If

                If CutCopyFlag = True Then
                    ' strId is the source folder id DeleteFile set on this or an earlier row.
                    objMain.CloseTab(strId)
                End If
            Next
            frmProg.pbcFile.Text = 100
            ' i stays 0 only when the Container table was empty, as in CopyFileFolder; checkEmpFld
            ' then runs without a transaction.
            If i = 0 Then
                checkEmpFld(, , False)
            End If
            'This is to take care of user enters an invalid password on the protect file dialog box, and then clicks on Cancel button.
            If blnCutTransComp Then
                XtraMessageBox.Show(Message("A168"))
            End If
        Catch ex As Exception
            myTrans.Rollback()

            If Show_Error Then
                'Display the error message.
                MessageBox.Show(ex.ToString)
            End If
            Exit Sub
        Finally
            ' strMsg is cleared on every exit, so 'Yes All' does not outlive the call.
            strMsg = ""
            blnVersion = False
            frmProg.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Hands the source file's versions over to strMaxID in strDestPath during a move. For a
    ''' duplicate with versioning, each one is added as a new version and its old row deleted. For a
    ''' duplicate without versioning, the destination's own versions are first cleared once, then
    ''' the source ones are added. Otherwise the files are renamed and the rows re-keyed to the new
    ''' id. MovFlg then copies the source note and removes the remaining source version rows at
    ''' Exitpath.
    ''' </summary>
    Private Sub DeleteVersion(ByVal fileid As String, Optional ByVal extn As String = "", Optional ByVal mytrans As FirebirdSql.Data.Firebird.FbTransaction = Nothing)
        Dim fbConDelFl As FirebirdSql.Data.Firebird.FbConnection
        Dim Fbcmd As FirebirdSql.Data.Firebird.FbCommand
        Dim fno As Integer
        Dim Flag As Boolean = False
        Dim MovFlg As Boolean = False
        Dim blnFileExists As Boolean = False
        Try
            Dim filebr As FbDataReader
            ' Version ids begin with the ten-character file id, so the prefix match selects every
            ' version of the source file.
            Fbcmd = New FirebirdSql.Data.Firebird.FbCommand("select fileid, filepath,filesize,filecreatedate,versionnote from FileVersion  where substring(fileid from 1 for 10)=@FILEID")
            Fbcmd.Parameters.Add("@FILEID", fileid)
            With Fbcmd
                .Connection = fbcon
                If Not mytrans Is Nothing Then
                    .Transaction = mytrans
                End If
            End With
            filebr = Fbcmd.ExecuteReader
            Dim id As String
            While filebr.Read()
                blnFileExists = True
                ' The stored file is the folder part of filepath plus the version id plus extn. A
                ' row whose file is not on disk is skipped.
                If System.IO.File.Exists(strMainPath + "\" & filebr.Item("filepath").Substring(0, filebr.Item("filepath").LastIndexOf("\") + 1) & filebr.Item("fileid") & extn) Then
                    id = filebr(0)
                    If FlgDuplicate Then
                        If blnVersion = True Then
                            If Not mytrans Is Nothing Then
                                ' Added as a new version of strMaxID, and the file is moved to
                                ' clsVer.MaxVerNo plus extn in the destination.
                                clsVer.addVersion(strMaxID, strDestPath + "\" + strMaxID + extn, CType(filebr("filesize"), Integer), filebr("filecreatedate"), filebr("versionnote"), mytrans, False)
                            Else
                                clsVer.addVersion(strMaxID, strDestPath + "\" + strMaxID + extn, CType(filebr("filesize"), Integer), filebr("filecreatedate"), filebr("versionnote"), Nothing, False)
                            End If
                            Fbcmd = New FbCommand("delete from FileVersion where fileid =@FILEID")
                            Fbcmd.Parameters.Add("@FILEID", id)
                            With Fbcmd
                                .Connection = fbcon
                                If Not mytrans Is Nothing Then
                                    .Transaction = mytrans
                                End If
                            End With
                            Fbcmd.ExecuteNonQuery()
                            Fbcmd.Dispose()
                            System.IO.File.Move(strMainPath + "\" & filebr.Item("filepath").Substring(0, filebr.Item("filepath").LastIndexOf("\") + 1) & filebr.Item("fileid") & extn, strMainPath + "\" + strDestPath + "\" + clsVer.MaxVerNo + extn)
                        Else
                            ' Flag limits the clearing of the destination's versions to the first
                            ' handled version of this call.
                            If Flag = False Then
                                'Deletes the previous delete versions in fileversion table when file is moved from source to destination
                                Try
                                    ' A second connection with the same connection string is
                                    ' opened, so these reads and the delete are not part of
                                    ' mytrans.
                                    fbConDelFl = New FirebirdSql.Data.Firebird.FbConnection
                                    fbConDelFl.ConnectionString = fbcon.ConnectionString
                                    fbConDelFl.Open()
                                    Dim cmdVersion As New FirebirdSql.Data.Firebird.FbCommand("select fileid from FileVersion where substring(fileid from 1 for 10)=@FILEID", fbConDelFl)
                                    cmdVersion.Parameters.Add("@FILEID", strMaxID)
                                    Dim fbReaderVersion As FirebirdSql.Data.Firebird.FbDataReader = cmdVersion.ExecuteReader
                                    While fbReaderVersion.Read
                                        Try
                                            If System.IO.File.Exists(strMainPath + "\" + strDestPath + "\" & fbReaderVersion(0) & extn) Then
                                                ' Each file is probed with LockRead, set to Normal
                                                ' attributes so File.Delete does not fail on a
                                                ' read-only file, and then deleted.
                                                fno = FreeFile()
                                                FileOpen(FreeFile(), strMainPath + "\" + strDestPath + "\" & fbReaderVersion(0) & extn, OpenMode.Random, OpenAccess.Read, OpenShare.LockRead)
                                                FileClose(fno)
                                                System.IO.File.SetAttributes(strMainPath + "\" + strDestPath + "\" & fbReaderVersion(0) & extn, IO.FileAttributes.Normal)
                                                System.IO.File.Delete(strMainPath + "\" + strDestPath + "\" & fbReaderVersion(0) & extn)
                                            End If
                                        Catch ex As Exception
                                            ' A failure sets blnCancel and rolls back mytrans;
                                            ' CopyIn checks blnCancel right after this method.
                                            XtraMessageBox.Show(Message("A186"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            blnCancel = True
                                            mytrans.Rollback()
                                            Exit Sub
                                        End Try
                                    End While
                                    fbReaderVersion.Close()
                                    cmdVersion.Dispose()
                                    MovFlg = True
                                    Dim fbComDelFl As New FirebirdSql.Data.Firebird.FbCommand("delete from FileVersion where substring(fileid from 1 for 10)=@FILEID", fbConDelFl)
                                    fbComDelFl.Parameters.Add("@FILEID", strMaxID)
                                    fbComDelFl.ExecuteNonQuery()
                                    fbComDelFl.Dispose()

                                Catch ex As Exception
                                    If Show_Error Then
                                        'Display the error message.
                                        MessageBox.Show(ex.ToString)
                                    End If
                                Finally
                                    fbConDelFl.Close()
                                    fbConDelFl.Dispose()
                                End Try
                                Flag = True
                            End If
                            If Not mytrans Is Nothing Then
                                clsVer.addVersion(strMaxID, strDestPath + "\" + strMaxID + extn, CType(filebr("filesize"), Integer), filebr("filecreatedate"), filebr("versionnote"), mytrans, False)
                            Else
                                clsVer.addVersion(strMaxID, strDestPath + "\" + strMaxID + extn, CType(filebr("filesize"), Integer), filebr("filecreatedate"), filebr("versionnote"), Nothing, False)
                            End If
                            System.IO.File.Move(strMainPath + "\" & filebr.Item("filepath").Substring(0, filebr.Item("filepath").LastIndexOf("\") + 1) & filebr.Item("fileid") & extn, strMainPath + "\" + strDestPath + "\" + clsVer.MaxVerNo + extn)
                        End If
                    Else
                        ' Cut File
                        System.IO.File.Move(strMainPath + "\" & filebr.Item("filepath").Substring(0, filebr.Item("filepath").LastIndexOf("\") + 1) & filebr.Item("fileid") & extn, strMainPath + "\" + strDestPath + "\" + strMaxID + id.Substring(10, 5) + extn)
                        'update version note to path for the file

                        Fbcmd = New FirebirdSql.Data.Firebird.FbCommand("select versionnote from container where fileid =@FILEID")
                        ' The moved file was named strMaxID plus the version id's last five
                        ' characters plus extn. The source file's note is copied to the new
                        ' container row next.
                        Fbcmd.Parameters.Add("@FILEID", fileid)
                        With Fbcmd
                            .Connection = fbcon
                            If Not mytrans Is Nothing Then
                                .Transaction = mytrans
                            End If
                        End With
                        Dim strVerNote As String
                        strVerNote = Fbcmd.ExecuteScalar
                        Fbcmd.Dispose()
                        ' The note is inlined into the SQL with its quotes doubled.
                        Fbcmd = New FirebirdSql.Data.Firebird.FbCommand("update container  set versionnote='" + Replace(strVerNote, "'", "''") + "'  where fileid =@FILEID")
                        Fbcmd.Parameters.Add("@FILEID", strMaxID)
                        With Fbcmd
                            .Connection = fbcon
                            If Not mytrans Is Nothing Then
                                .Transaction = mytrans
                            End If
                        End With
                        Fbcmd.ExecuteNonQuery()
                        Fbcmd.Dispose()
                        MovFlg = True

                        ' Example: version "ABCDEFGHIJ12345" moved to new file "KLMNOPQRST"
                        ' becomes "KLMNOPQRST12345", with filepath set to strDestPath\strMaxID
                        ' plus extn.
                        Fbcmd = New FirebirdSql.Data.Firebird.FbCommand("update fileversion  set fileid=@NEWFILEID,filepath =@FILEPATH  where fileid =@FILEID")
                        Fbcmd.Parameters.Add("@NEWFILEID", strMaxID + id.Substring(10, 5))
                        Fbcmd.Parameters.Add("@FILEPATH", strDestPath + "\" + strMaxID + extn)
                        Fbcmd.Parameters.Add("@FILEID", id)
                        With Fbcmd
                            .Connection = fbcon
                            If Not mytrans Is Nothing Then
                                .Transaction = mytrans
                            End If
                        End With
                        Fbcmd.ExecuteNonQuery()
                        Fbcmd.Dispose()
                    End If
                End If
            End While
            filebr.Close()
            'This is extra check that is added beacuase when a file deleted on server and user tries to copy/cut. VersionFile remains same.
            If blnFileExists = False Then

                ' The source had no version files on disk. Unless this is a duplicate with
                ' versioning, the destination's own version files and rows are cleared.
                Try
                    If FlgDuplicate And blnVersion Then
                        ' Skips straight to the note copy and cleanup, leaving the destination's
                        ' versions in place.
                        GoTo Exitpath
                    End If
                    Dim filebrV As FbDataReader
                    Fbcmd = New FirebirdSql.Data.Firebird.FbCommand("select fileid from FileVersion where substring(fileid from 1 for 10)=@FILEID")
                    Fbcmd.Parameters.Add("@FILEID", strMaxID)
                    With Fbcmd
                        .Connection = fbcon
                        If Not mytrans Is Nothing Then
                            .Transaction = mytrans
                        End If
                    End With
                    filebrV = Fbcmd.ExecuteReader
                    While filebrV.Read()
                        Try
                            If System.IO.File.Exists(strMainPath + "\" + strDestPath + "\" & filebrV(0) & extn) Then
                                fno = FreeFile()
                                FileOpen(FreeFile(), strMainPath + "\" + strDestPath + "\" & filebrV(0) & extn, OpenMode.Random, OpenAccess.Read, OpenShare.LockRead)
                                FileClose(fno)
                                System.IO.File.SetAttributes(strMainPath + "\" + strDestPath + "\" & filebrV(0) & extn, IO.FileAttributes.Normal)
                                System.IO.File.Delete(strMainPath + "\" + strDestPath + "\" & filebrV(0) & extn)
                            End If
                        Catch ex As Exception

                            XtraMessageBox.Show(Message("A186"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            blnCancel = True
                            mytrans.Rollback()

                            Exit Sub
                        End Try
                    End While
                    filebrV.Close()
                    Fbcmd.Dispose()
                    Fbcmd = New FirebirdSql.Data.Firebird.FbCommand("delete from FileVersion where substring(fileid from 1 for 10)=@FILEID")
                    Fbcmd.Parameters.Add("@FILEID", strMaxID)
                    Fbcmd.Connection = fbcon
                    If Not mytrans Is Nothing Then
                        Fbcmd.Transaction = mytrans
                    End If
                    Fbcmd.ExecuteNonQuery()
                    Fbcmd.Dispose()
                Catch ex As Exception
                    If Show_Error Then
                        'Display the error message.
                        MessageBox.Show(ex.ToString)
                    End If
                End Try
            End If

Exitpath:
            ' When versions were moved or cleared, the source note is copied to the destination
            ' row and the source version rows are deleted by their id prefix.
            If MovFlg Then
                'update version note to path for the file
                Fbcmd = New FirebirdSql.Data.Firebird.FbCommand("select versionnote from container where fileid =@FILEID")
                Fbcmd.Parameters.Add("@FILEID", fileid)
                With Fbcmd
                    .Connection = fbcon
                    If Not mytrans Is Nothing Then
                        .Transaction = mytrans
                    End If
                End With
                Dim strVerNote As String
                strVerNote = Fbcmd.ExecuteScalar
                Fbcmd.Dispose()
                Fbcmd = New FirebirdSql.Data.Firebird.FbCommand("update container  set versionnote='" + Replace(strVerNote, "'", "''") + "'  where fileid =@FILEID")
                Fbcmd.Parameters.Add("@FILEID", strMaxID)
                With Fbcmd
                    .Connection = fbcon
                    If Not mytrans Is Nothing Then
                        .Transaction = mytrans
                    End If
                End With
                Fbcmd.ExecuteNonQuery()
                Fbcmd.Dispose()

                Fbcmd = New FirebirdSql.Data.Firebird.FbCommand("delete from FileVersion where substring(fileid from 1 for 10)=@FILEID")
                Fbcmd.Parameters.Add("@FILEID", fileid)
                With Fbcmd
                    .Connection = fbcon
                    If Not mytrans Is Nothing Then
                        .Transaction = mytrans
                    End If
                End With
                Fbcmd.ExecuteNonQuery()
                Fbcmd.Dispose()
            End If
            Fbcmd.Dispose()
        Catch ex As Exception

            If Show_Error Then
                'Display the error message.
                MsgBox(ex.ToString)
            End If
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Deletes the folder, folder profile and audit rows for each queued source folder id, then
    ''' empties the queue. Nothing happens when the queue is Nothing.
    ''' </summary>
    Private Sub DeleteFolder()
        Dim Fbcmd As FirebirdSql.Data.Firebird.FbCommand
        Try
            If strDelFldArry Is Nothing Then Exit Sub
            Fbcmd = New FirebirdSql.Data.Firebird.FbCommand
            Fbcmd.Connection = fbcon
            Fbcmd.Transaction = myTrans
            For i As Integer = 0 To strDelFldArry.Length - 1
                Fbcmd.Parameters.Clear()
                Fbcmd.Parameters.Add("@ID", strDelFldArry(i))
                Fbcmd.CommandText = "Delete from FOLDERSTRUCTURE where folderid =@ID"
                Fbcmd.ExecuteNonQuery()
                Fbcmd.CommandText = "Delete from FOLDERPROFILE where folderid =@ID"
                Fbcmd.ExecuteNonQuery()
                Fbcmd.CommandText = "delete from audittrail where fileid=@ID"
                Fbcmd.ExecuteNonQuery()
            Next
            strDelFldArry = Nothing

        Catch ex As Exception

            If Show_Error Then
                'Display the error message.
                MessageBox.Show(ex.ToString)
            End If
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Returns True when the source file exists on disk and has a row in its source folder, and
    ''' sets blnFilecheckout from that row. The result stays False when the file is missing or no
    ''' row is found.
    ''' </summary>
    Private Function checkFileExists(ByVal i As Integer, Optional ByVal myTran As FirebirdSql.Data.Firebird.FbTransaction = Nothing) As Boolean
        Try
            Dim fbCmdFil As FirebirdSql.Data.Firebird.FbCommand
            Dim strFileid As String
            Dim FbReadFil As FirebirdSql.Data.Firebird.FbDataReader
            strFileid = dsFileFolder.Tables("Container").Rows(i).Item("SFilePath")
            If System.IO.File.Exists(strMainPath + "\" + strFileid) = False Then
                Return False
            End If
            ' The source folder id is the ten characters before the last backslash of SFilePath,
            ' as in InsertFolder's copy mode.
            strFileid = strFileid.Substring(strFileid.Trim.LastIndexOf("\") - 10, 10)
            fbCmdFil = New FirebirdSql.Data.Firebird.FbCommand
            fbCmdFil.Connection = fbcon
            If Not myTran Is Nothing Then
                fbCmdFil.Transaction = myTrans
            End If
            fbCmdFil.CommandText = "select FILENAME,CHECKOUTFLG from CONTAINER where FOLDERID =@FOLDERID AND FILENAME =@FILENAME"
            fbCmdFil.Parameters.Add("@FOLDERID", strFileid)
            fbCmdFil.Parameters.Add("@FILENAME", dsFileFolder.Tables("Container").Rows(i).Item("filename"))
            FbReadFil = fbCmdFil.ExecuteReader
            While FbReadFil.Read
                If Not IsDBNull(FbReadFil.Item("FILENAME")) Then
                    checkFileExists = True
                    ' Only a check-out flag of "0" clears the flag, and any other value blocks the
                    ' row only while the operation is a cut.
                    If (FbReadFil.Item("CHECKOUTFLG")) = "0" Then
                        blnFilecheckout = False
                    Else
                        If objMain.cutCopyFlag = "Cut" Then
                            blnFilecheckout = True
                        Else
                            blnFilecheckout = False
                        End If
                    End If
                Else
                    checkFileExists = False
                End If
            End While
            FbReadFil.Close()
            fbCmdFil.Dispose()
        Catch ex As Exception

            If Show_Error Then
                'Display the error message.
                MessageBox.Show(ex.ToString)
            End If
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Sends the source of row i to the file server as strDestPath\strMaxID plus the extension, as
    ''' a cut or a copy. With versioning, it first renames the existing destination file to
    ''' maxVersion and uploads the new content under the existing id.
    ''' </summary>
    Private Sub Socket4Copy(ByVal i As Integer, Optional ByVal dtRow As System.Data.DataRow = Nothing)
        Dim strFilepath As String
        Dim strFileName As String
        Dim FirebirdCmdFil As FirebirdSql.Data.Firebird.FbCommand
        Try
            ' Starts False, so the path-limit exit, the bad-extension exit and exceptions all
            ' count as failure, and CopyIn rolls the row back.
            blnFileServerSucess = False
            If blnCrossPathLength Then
                Exit Sub
            End If
            Dim objServer As New clsFileServer
            strFileName = dsFileFolder.Tables("Container").Rows(i).Item("filename")
            strFilepath = dsFileFolder.Tables("Container").Rows(i).Item("SFilePath")
            blnsocketConnect = True
            ' An extension containing any of ? \ / * < > | is refused with messages A77 and A78.
            If InStr(strFilepath.Trim, ".") <> 0 Then
                If InStr(strFileName.Substring(strFileName.LastIndexOf(".")), "?") = 0 AndAlso _
                   InStr(strFileName.Substring(strFileName.LastIndexOf(".")), "\") = 0 AndAlso _
                   InStr(strFileName.Substring(strFileName.LastIndexOf(".")), "/") = 0 AndAlso _
                   InStr(strFileName.Substring(strFileName.LastIndexOf(".")), "*") = 0 AndAlso _
                   InStr(strFileName.Substring(strFileName.LastIndexOf(".")), "<") = 0 AndAlso _
                   InStr(strFileName.Substring(strFileName.LastIndexOf(".")), ">") = 0 AndAlso _
                   InStr(strFileName.Substring(strFileName.LastIndexOf(".")), "|") = 0 Then
                    If Not strVersion Is Nothing Then
                        objServer.strVersionNote = strVersion
                    Else
                        objServer.strVersionNote = ""
                    End If
                    ' The existing id is looked up in the folder named by column 8, renamed to
                    ' maxVersion, and replaced by an upload of the source.
                    If blnVersion = True Then
                        Dim strVerPathArr(2) As String
                        Dim strVerPath, strExistFileID As String
                        FirebirdCmdFil = New FirebirdSql.Data.Firebird.FbCommand("select fileid from container where filename=@FILENAME and folderid =@FOLDERID", fbcon, myTrans)
                        FirebirdCmdFil.Parameters.Add("@FILENAME", strFileName)
                        FirebirdCmdFil.Parameters.Add("@FOLDERID", dsFileFolder.Tables("Container").Rows(i).Item(8).ToString.Substring(dsFileFolder.Tables("Container").Rows(i).Item(8).ToString.LastIndexOf("\") + 1))
                        strExistFileID = FirebirdCmdFil.ExecuteScalar()
                        strVerPath = GetPath(strExistFileID, strFileName, 0, myTrans)
                        strVerPathArr = strVerPath.Split(">")
                        objServer.DoAction(clsFileServer.Action.Rename, strVerPathArr(0) + strFileName.Substring(strFileName.LastIndexOf(".")), strDestPath + "\" + maxVersion + strFileName.Substring(strFileName.LastIndexOf(".")), dtRow)
                        objServer.DoAction(clsFileServer.Action.Upload, dsFileFolder.Tables("Container").Rows(i).Item("sfilepath"), strDestPath + "\" + strExistFileID + strFileName.Substring(strFileName.LastIndexOf(".")), dtRow)
                    End If

                    ' A menu cut, or a drag and drop without drag-copy, moves the source;
                    ' otherwise it is copied. Only this call's result sets the success flag.
                    If objMain.cutCopyFlag = "Cut" OrElse (objMain.blnFlagDragDrop = True And objMain.blnFlagDragCopy = False) Then
                        If objServer.DoAction(clsFileServer.Action.Cut, strFilepath, strDestPath + "\" + strMaxID + strFilepath.ToString.Substring(strFilepath.LastIndexOf(".")), dtRow) Then
                            blnFileServerSucess = True
                        Else
                            blnFileServerSucess = False
                        End If
                    Else
                        If objServer.DoAction(clsFileServer.Action.Copy, strFilepath, strDestPath + "\" + strMaxID + strFilepath.ToString.Substring(strFilepath.LastIndexOf(".")), dtRow) Then
                            blnFileServerSucess = True
                        Else
                            blnFileServerSucess = False
                        End If
                    End If
                Else
                    XtraMessageBox.Show(Message("A77") + vbCrLf + Message("A78"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    blnSocketSucess = False
                    Exit Sub
                End If
            Else

                ' Without a dot the target is strDestPath\strMaxID with no extension.
                If Not strVersion Is Nothing Then
                    objServer.strVersionNote = strVersion
                Else
                    objServer.strVersionNote = ""
                End If
                If blnVersion = True Then
                    Dim strVerPathArr(2) As String
                    Dim strVerPath, strExistFileID As String
                    FirebirdCmdFil = New FirebirdSql.Data.Firebird.FbCommand("select fileid from container where filename=@FILENAME and folderid =@FOLDERID", fbcon, myTrans)
                    FirebirdCmdFil.Parameters.Add("@FILENAME", strFileName)
                    FirebirdCmdFil.Parameters.Add("@FOLDERID", dsFileFolder.Tables("Container").Rows(i).Item(8).ToString.Substring(dsFileFolder.Tables("Container").Rows(i).Item(8).ToString.LastIndexOf("\") + 1))
                    strExistFileID = FirebirdCmdFil.ExecuteScalar()
                    strVerPath = GetPath(strExistFileID, strFileName, 0, myTrans)
                    strVerPathArr = strVerPath.Split(">")
                    If InStr(strFileName, ".") > 0 Then
                        objServer.DoAction(clsFileServer.Action.Rename, strVerPathArr(0) + strFileName.Substring(strFileName.LastIndexOf(".")), strDestPath + "\" + maxVersion + strFileName.Substring(strFileName.LastIndexOf(".")), dtRow)
                        objServer.DoAction(clsFileServer.Action.Upload, dsFileFolder.Tables("Container").Rows(i).Item("sfilepath"), strDestPath + "\" + strExistFileID + strFileName.Substring(strFileName.LastIndexOf(".")), dtRow)
                    Else
                        objServer.DoAction(clsFileServer.Action.Rename, strVerPathArr(0), strDestPath + "\" + maxVersion, dtRow)
                        objServer.DoAction(clsFileServer.Action.Upload, dsFileFolder.Tables("Container").Rows(i).Item("sfilepath"), strDestPath + "\" + strExistFileID, dtRow)
                    End If
                End If

                ' In this branch only cutCopyFlag chooses between cut and copy.
                If objMain.cutCopyFlag = "Cut" Then
                    If (objServer.DoAction(clsFileServer.Action.Cut, strFilepath, strDestPath + "\" + strMaxID, dtRow)) Then
                        blnFileServerSucess = True
                    Else
                        blnFileServerSucess = False
                    End If
                Else
                    If objServer.DoAction(clsFileServer.Action.Copy, strFilepath, strDestPath + "\" + strMaxID, dtRow) Then
                        blnFileServerSucess = True
                    Else
                        blnFileServerSucess = False
                    End If
                End If

            End If
        Catch ex As Exception
            blnSocketSucess = False

            If Show_Error Then
                'Display the error message.
                MessageBox.Show(ex.ToString)
            End If
            Exit Sub
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Reloads the Profile table with the source file's rows, the id being ten characters after the
    ''' last backslash of SFilePath. The table is cleared first so properties from earlier rows do
    ''' not pile up.
    ''' </summary>
    Private Sub filldsprof(ByVal intIndex As Integer)
        Dim strFilepath As String
        Dim cmdProperty As FirebirdSql.Data.Firebird.FbCommand
        Dim dadProperty As FirebirdSql.Data.Firebird.FbDataAdapter
        Try
            strFilepath = dsFileFolder.Tables("Container").Rows(intIndex).Item("SFilePath")
            strFilepath = strFilepath.ToString.Substring(strFilepath.LastIndexOf("\") + 1, 10)
            cmdProperty = New FirebirdSql.Data.Firebird.FbCommand("select * from FILEPROFILE where FILEID =@FILEID", fbcon, myTrans)
            cmdProperty.Parameters.Add("@FILEID", strFilepath.ToString)
            dadProperty = New FirebirdSql.Data.Firebird.FbDataAdapter(cmdProperty)
            dsFileFolder.Tables("Profile").Clear()
            dadProperty.Fill(dsFileFolder.Tables("Profile"))
            dadProperty.Dispose()
            cmdProperty.Dispose()
        Catch ex As Exception

            If Show_Error Then
                'Display the error message.
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Uploads the imported file of row i to strDestPath\strMaxID plus its extension. With
    ''' blnversion it renames the existing destination file to maxVersion and uploads under the
    ''' existing id instead.
    ''' </summary>
    Private Sub SingleUserSocket(ByVal i As Integer, Optional ByVal dtRow As System.Data.DataRow = Nothing, Optional ByVal blnversion As Boolean = False)
        Dim strFilepath As String
        Dim strFileName As String
        Dim FirebirdCmdFil As FirebirdSql.Data.Firebird.FbCommand
        Try
            Dim objServer As New clsFileServer
            ' Starts True, so the path-limit exit and the bad-extension exit leave it True. Only
            ' the non-versioned upload in each branch sets it from the DoAction result.
            blnFileServerSucess = True
            If blnCrossPathLength Then
                Exit Sub
            End If
            strFileName = dsFileFolder.Tables("Container").Rows(i).Item("filename")
            strFilepath = (dsFileFolder.Tables("Container").Rows(i).Item("sfilepath")).ToString.Substring(0, (dsFileFolder.Tables("Container").Rows(i).Item("sfilepath")).ToString.LastIndexOf("\") + 1)

            ' The extension is the text from the last dot of the file name; one containing ? \ / *
            ' < > | is refused with message A77 and the character list.
            If InStr(strFileName, ".") <> 0 Then
                If InStr(strFileName.Substring(strFileName.LastIndexOf(".")), "?") = 0 And _
                   InStr(strFileName.Substring(strFileName.LastIndexOf(".")), "\") = 0 And _
                   InStr(strFileName.Substring(strFileName.LastIndexOf(".")), "/") = 0 And _
                   InStr(strFileName.Substring(strFileName.LastIndexOf(".")), "*") = 0 And _
                   InStr(strFileName.Substring(strFileName.LastIndexOf(".")), "<") = 0 And _
                   InStr(strFileName.Substring(strFileName.LastIndexOf(".")), ">") = 0 And _
                   InStr(strFileName.Substring(strFileName.LastIndexOf(".")), "|") = 0 Then
                    If Not strVersion Is Nothing Then
                        objServer.strVersionNote = strVersion
                    Else
                        objServer.strVersionNote = ""
                    End If
                    If blnversion = True Then
                        Dim strVerPathArr(2) As String
                        Dim strVerPath, strExistFileID As String
                        FirebirdCmdFil = New FirebirdSql.Data.Firebird.FbCommand("select fileid from container where filename=@FILENAME and folderid =@FOLDERID", fbcon, myTrans)
                        FirebirdCmdFil.Parameters.Add("@FILENAME", strFileName)
                        FirebirdCmdFil.Parameters.Add("@FOLDERID", dsFileFolder.Tables("Container").Rows(i).Item(8).ToString.Substring(dsFileFolder.Tables("Container").Rows(i).Item(8).ToString.LastIndexOf("\") + 1))
                        strExistFileID = FirebirdCmdFil.ExecuteScalar()
                        strVerPath = GetPath(strExistFileID, strFileName, 0, myTrans)
                        strVerPathArr = strVerPath.Split(">")
                        objServer.DoAction(clsFileServer.Action.Rename, strVerPathArr(0) + strFileName.Substring(strFileName.LastIndexOf(".")), strDestPath + "\" + maxVersion + strFileName.Substring(strFileName.LastIndexOf(".")), dtRow)
                        objServer.DoAction(clsFileServer.Action.Upload, dsFileFolder.Tables("Container").Rows(i).Item("sfilepath"), strDestPath + "\" + strExistFileID + strFileName.Substring(strFileName.LastIndexOf(".")), dtRow)
                    Else
                        blnFileServerSucess = objServer.DoAction(clsFileServer.Action.Upload, dsFileFolder.Tables("Container").Rows(i).Item("sfilepath"), strDestPath + "\" + strMaxID + strFileName.Substring(strFileName.LastIndexOf(".")), dtRow)
                    End If

                    Windows.Forms.Application.DoEvents()
                Else
                    XtraMessageBox.Show(Message("A77") + vbCrLf + "\/:*?<>|", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            Else

                ' A name without a dot uses the ids alone as server names, with no extension
                ' appended.
                If blnversion = True Then
                    Dim strVerPathArr(2) As String
                    Dim strVerPath, strExistFileID As String
                    FirebirdCmdFil = New FirebirdSql.Data.Firebird.FbCommand("select fileid from container where filename=@FILENAME and folderid =@FOLDERID", fbcon, myTrans)
                    FirebirdCmdFil.Parameters.Add("@FILENAME", strFileName)
                    FirebirdCmdFil.Parameters.Add("@FOLDERID", dsFileFolder.Tables("Container").Rows(i).Item(8).ToString.Substring(dsFileFolder.Tables("Container").Rows(i).Item(8).ToString.LastIndexOf("\") + 1))
                    strExistFileID = FirebirdCmdFil.ExecuteScalar()
                    strVerPath = GetPath(strExistFileID, strFileName, 0, myTrans)
                    strVerPathArr = strVerPath.Split(">")

                    objServer.DoAction(clsFileServer.Action.Rename, strVerPathArr(0), strDestPath + "\" + maxVersion, dtRow)
                    objServer.DoAction(clsFileServer.Action.Upload, dsFileFolder.Tables("Container").Rows(i).Item("sfilepath"), strDestPath + "\" + strExistFileID, dtRow)
                Else
                    blnFileServerSucess = objServer.DoAction(clsFileServer.Action.Upload, dsFileFolder.Tables("Container").Rows(i).Item("sfilepath"), strDestPath + "\" + strMaxID, dtRow)
                End If
                If Not strVersion Is Nothing Then
                    objServer.strVersionNote = strVersion
                Else
                    objServer.strVersionNote = ""
                End If
                objServer.DoAction(clsFileServer.Action.Upload, dsFileFolder.Tables("Container").Rows(i).Item("sfilepath"), strDestPath + "\" + strMaxID, Nothing)
                Windows.Forms.Application.DoEvents()
            End If
        Catch ex As Exception
            blnSocketSucess = False

            If Show_Error Then
                'Display the error message.
                MessageBox.Show(ex.ToString)
            End If
            Exit Sub
        Finally

        End Try
    End Sub

End Class
