' Moves repository files between the server store and a local checkout folder, and keeps the
' container and FOLDERSTRUCTURE CHECKOUTFLG values in step. EditFile downloads one file, marks it
' checked out and may open it. Save_File copies the local edit back, with versionFlag first
' renaming the server copy into a new version inside a transaction, and then clears the flag.
' UndoCheckout deletes the local copy and clears the flag. Folder items, whose last path segment
' starts with "FD", go through GetFolderFile, which walks the folder's container rows and, when
' blnSubFolder is set, its child folders recursively, calling UndoCheckout or PasteFolderFile for
' each file. Instance fields such as blnDispMsg, blnFlOpen, blnSubFolder and strDestination carry
' state between these calls, and local targets built from stored names are checked with
' IsInsideFolder before files are written or deleted.
Imports System.IO
Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraEditors
Imports System.Management

Public Class clsCheckinCheckout
    ''' <summary>
    ''' strDestination is the target folder for the current level of a folder download;
    ''' PasteFolderFile sets it and GetFolderFile rewrites it for each child folder.
    ''' </summary>
    Dim strDestination, strVerNote As String
    ''' <summary>
    ''' blnDispMsg records that the open-file question was already answered, so EditFile asks at
    ''' most once per instance; blnFlOpen holds the answer, and blnSubFolder tells GetFolderFile
    ''' whether to recurse into child folders.
    ''' </summary>
    Dim blnDispMsg, blnSubFolder, blnFlOpen As Boolean
    ''' <summary>
    ''' Set by Save_File to the configured checkout root, or to a folder under the user's Personal
    ''' folder when none is configured.
    ''' </summary>
    Dim strCheckinPath As String
    ''' <summary>
    ''' UndoCheckout sets blnSubFolder from whether this holds any text.
    ''' </summary>
    Dim strCheck As String
    Dim blnNewVer As Boolean
    Dim blnDelFls As Boolean

#Region "Edit File"
    ''' <summary>
    ''' Only a path whose last segment starts with "FL" is handled, and the first ten characters of
    ''' that segment are the file ID, so "...\FL00000042.docx" gives "FL00000042". The file is
    ''' downloaded under the checkout root at the relative path from GetPath. The audit event and
    ''' CHECKOUTFLG='1' are written only after a successful download, and the file is opened unless
    ''' blnapndflg is True.
    ''' </summary>
    Public Sub EditFile(ByVal FilePath As String, Optional ByVal Filename As String = "", Optional ByVal blnapndflg As Boolean = False)
        Dim strCheckout As String
        Dim Comm As FbCommand
        Dim inp(2) As String
        Dim strChkPath As String
        If FilePath.Substring(FilePath.LastIndexOf("\") + 1, 2) = "FL" Then
            Try
                'If file is checked out by other user AND user has already clicked Yes to "do u want to open file" then dont ask to open file again.
                If objMain.blnChkoutFileOpen And Not blnDispMsg Then
                    If XtraMessageBox.Show(Message("A65"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        blnFlOpen = True
                        blnDispMsg = True
                    Else
                        blnFlOpen = False
                        blnDispMsg = True
                    End If
                ElseIf Not objMain.blnChkoutFileOpen And Not blnDispMsg Then
                    blnFlOpen = True
                End If
                Dim strFolName As String
                strChkPath = GetPath(FilePath.Substring(FilePath.LastIndexOf("\") + 1, 10), Filename, 0, Nothing)
                ' GetPath answers with two parts separated by ">". Save_File uses inp(0) as the
                ' server name under strMainPath, and inp(1) is the path relative to the checkout
                ' root; the text "False" in inp(1) ends the checkout at the next check.
                inp = strChkPath.Split(">")
                strCheckout = getXml("CheckoutPath")
                If inp(1) = "False" Then
                    XtraMessageBox.Show(Message("A96"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                ' Throwing rather than exiting sends a path that would resolve outside the
                ' checkout root to the outer catch, so nothing is downloaded and no flag is set.
                If Not IsInsideFolder(strCheckout, strCheckout & "\" & inp(1)) Then Throw New System.IO.IOException(inp(1))
                ' inp(1) must contain a backslash. "Plans\Site\a.docx" gives the folder
                ' "Plans\Site", while a bare name makes Substring(0, -1) throw into the outer
                ' catch.
                strFolName = inp(1).Substring(0, inp(1).LastIndexOf("\"))
                If Not Directory.Exists(strCheckout & "\" & strFolName) Then
                    System.IO.Directory.CreateDirectory(strCheckout & "\" & strFolName)
                End If
                strCheckout = strCheckout & "\" & inp(1)
                Dim objFileServer As New clsFileServer
                ' A failed download ends here, before the audit event and the flag update, so no
                ' checkout is recorded for it.
                If Not objFileServer.DoAction(clsFileServer.Action.Download, FilePath, strCheckout, Nothing) Then Exit Sub

                AddEvent(FilePath.Substring(FilePath.LastIndexOf("\") + 1, 10), AuditEvent.Checkout, Nothing, False)
                ' The accessed date is the server's time, written as text into the statement,
                ' while the file ID is passed as a parameter.
                Comm = New FbCommand("Update container set CHECKOUTFLG='1',fileaccesseddate='" & Format(GetServerDateTime(Nothing), "MM/dd/yyyy H:mm:ss") & "' where fileid = @FileID", fbcon)
                Comm.Parameters.Add("@FileID", FilePath.Substring(FilePath.LastIndexOf("\") + 1, 10))
                Comm.ExecuteNonQuery()

                ' With blnapndflg set to True, the file is checked out but not opened.
                If Not blnapndflg Then
                    If blnFlOpen Then
                        If File.Exists(strCheckout) Then
                            ' The extension test uses the server file name. With a dot, the shell
                            ' association opens the local copy, and if Process.Start throws, the
                            ' Windows Open With dialog is shown instead; without a dot the dialog
                            ' is shown directly. Shell waits with no timeout until rundll32 exits.
                            If InStr(FilePath.Substring(FilePath.LastIndexOf("\") + 1), ".") Then
                                Try
                                    System.Diagnostics.Process.Start(strCheckout)
                                Catch ex As Exception
                                    Shell("rundll32.exe shell32.dll,OpenAs_RunDLL " & strCheckout, AppWinStyle.NormalFocus, True, -1)
                                Finally
                                End Try
                            Else
                                Shell("rundll32.exe shell32.dll,OpenAs_RunDLL " & strCheckout, AppWinStyle.NormalFocus, True, -1)
                            End If
                        Else
                            ' Reached when the download reported success but the local file is
                            ' missing; the checkout flag has already been set by then.
                            XtraMessageBox.Show(Message("A93"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If

                    End If

                End If
            Catch ex As Exception
                ' Any failure here, including the containment IOException, is shown only when
                ' Show_Error is set and is otherwise silent.
                If Show_Error Then MessageBox.Show(ex.ToString())
            End Try
        End If
    End Sub

#End Region

#Region "Save FILE and SET CHECKOUT FLG=0 "
    ''' <summary>
    ''' Both the local copy and the server copy are probed before anything changes. With
    ''' versionFlag, the current server file is renamed to the next version number and recorded
    ''' through clsFileVersion inside a transaction, and then the local copy replaces it. Both
    ''' branches end by clearing CHECKOUTFLG, storing the new size and thumbnail, and logging a
    ''' check-in event. Errors are shown to the user rather than thrown.
    ''' </summary>
    Public Sub Save_File(ByVal FilePath As String, ByVal Filename As String, ByVal strVNote As String, ByVal versionFlag As Boolean, Optional ByVal dtRow As DataRow = Nothing)
        Try
            Dim filesize As Integer
            Dim vdate As Date
            Dim Trans As FirebirdSql.Data.Firebird.FbTransaction
            Dim objVersionUpg As clsFileVersion
            Dim strThumbNail() As Byte
            Dim Comm As FbCommand
            Dim inp() As String
            Dim ds As DataSet
            Dim drcont As DataRow
            Dim strExtn As String
            Dim newver, FilNm, ChkPath As String
            Dim objFileServer As clsFileServer
            Dim strLocalFile As String
            Dim intFileNo As Integer
            Dim strVerNote As String
            ' strVNote is the note for the new check-in; strVerNote is later overwritten with the
            ' note already stored on the row, which goes to the version entry.
            strVerNote = strVNote
            strCheckinPath = getXml("CheckoutPath") 'value got from config file
            ' When no checkout path is configured, the Melranex folder under the user's Personal
            ' folder is used.
            If strCheckinPath Is Nothing Or strCheckinPath = "" Then strCheckinPath = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\Melranex"
            ChkPath = GetPath(FilePath.Substring(FilePath.LastIndexOf("\") + 1, 10), Filename, 0, Nothing)
            inp = ChkPath.Split(">")
            ' A path that resolves outside the checkout root ends the check-in with no message.
            If Not IsInsideFolder(strCheckinPath, strCheckinPath & "\" & inp(1)) Then Exit Sub
            If Not File.Exists(strCheckinPath & "\" & inp(1)) Then
                XtraMessageBox.Show(Message("A181") & vbNewLine & Message("A182"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Try
                ' Opening with a read lock fails when the file cannot be locked for reading, for
                ' example while an editor still holds it; this shows message A72 and stops before
                ' anything changes.
                intFileNo = FreeFile()
                FileOpen(FreeFile(), strCheckinPath & "\" & inp(1), OpenMode.Random, OpenAccess.Read, OpenShare.LockRead)
                FileClose(intFileNo)
            Catch ex As Exception
                XtraMessageBox.Show(Message("A72"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            ' The same probe runs on the server copy under strMainPath, so neither side is locked
            ' when the copy starts.
            Try
                intFileNo = FreeFile()
                FileOpen(FreeFile(), strMainPath & "\" & FilePath, OpenMode.Random, OpenAccess.Read, OpenShare.LockRead)
                FileClose(intFileNo)
            Catch ex As Exception
                XtraMessageBox.Show(Message("A72"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            ' The extension comes from the last path segment only: "\FL00000042.docx" gives
            ' ".docx" and "\FL00000042" gives an empty string. It is appended to the version name
            ' and the server name below.
            strExtn = FilePath.Substring(FilePath.LastIndexOf("\"))
            If InStr(strExtn, ".") > 0 Then
                strExtn = strExtn.Substring(strExtn.LastIndexOf("."))
            Else
                strExtn = ""
            End If

            ' Size and thumbnail are both taken from the local edited copy.
            filesize = FileLen(strCheckinPath & "\" & inp(1))
            strThumbNail = CreateThumbnail(strCheckinPath & "\" & inp(1), WT, HT)
            ' Thumbnails of files whose path starts with FD00000001 are encrypted with passPhrase
            ' before being stored.
            If FilePath.StartsWith("FD00000001") AndAlso strThumbNail IsNot Nothing Then strThumbNail = EncryptFile(strThumbNail, passPhrase, "SALT_PLACEHOLDER", "MD5", 2, "IV_PLACEHOLDER16", 128)
            objFileServer = New clsFileServer
            If versionFlag Then
                objVersionUpg = New clsFileVersion
                Comm = New FbCommand("Select * from container where fileid = @FileID", fbcon)
                Comm.Parameters.Add("@FileID", FilePath.Substring(FilePath.LastIndexOf("\") + 1, 10))
                Dim rd As FbDataReader = Comm.ExecuteReader
                If rd.Read Then
                    ' These values describe the server copy about to be replaced (its size,
                    ' creation date and existing note) and are passed to addVersion.
                    filesize = rd("filesize")
                    vdate = rd("filecreateddate")
                    If IsDBNull(rd("versionnote")) Then
                        strVerNote = ""
                    Else
                        strVerNote = (rd("versionnote"))
                    End If
                Else
                    filesize = ""
                    strVerNote = ""
                End If
                ' The transaction covers only the database writes. Rollback does not undo the file
                ' rename and copy below, so each failure path restores the files itself before
                ' rolling back.
                Try
                    Trans = fbcon.BeginTransaction
                    objVersionUpg.addVersion(FilePath.Trim.Substring(FilePath.Trim.LastIndexOf("\") + 1, 10), FilePath, filesize, vdate, strVerNote, Trans, False)
                    ' MaxVerNo, read after addVersion, is the new version name; the server copy is
                    ' renamed to it plus the extension in the same folder.
                    newver = objVersionUpg.MaxVerNo
                    ds = myDataset()
                    ' drcont carries the file's metadata to clsFileServer for the rename and the
                    ' copy; it is a detached row and is not added to the table here.
                    drcont = ds.Tables("Container").NewRow
                    drcont(ds.Tables("Container").Columns("fileid")) = FilePath.Substring(FilePath.LastIndexOf("\") + 1, 10)
                    drcont(ds.Tables("Container").Columns("filename")) = rd("Filename")
                    drcont(ds.Tables("Container").Columns("fileDesc")) = rd("filedesc")
                    drcont(ds.Tables("Container").Columns("fileSize")) = rd("Filesize")
                    drcont(ds.Tables("Container").Columns("versionNotes")) = strVerNote
                    drcont(ds.Tables("Container").Columns("CREATEDDATE")) = Format(GetServerDateTime(Trans), "MM/dd/yyyy H:mm:ss")
                    drcont(ds.Tables("Container").Columns("MODIFIEDDATE")) = Format(GetServerDateTime(Trans), "MM/dd/yyyy H:mm:ss")
                    drcont(ds.Tables("Container").Columns("ACCESSEDDATE")) = Format(GetServerDateTime(Trans), "MM/dd/yyyy H:mm:ss")

                    ' A failed rename leaves the server file untouched, so only the transaction
                    ' needs to be rolled back.
                    If Not objFileServer.DoAction(clsFileServer.Action.Rename, FilePath, FilePath.Substring(0, FilePath.LastIndexOf("\") + 1) & newver & strExtn, drcont) Then
                        Trans.Rollback()
                        Trans.Dispose()
                        Exit Sub
                    End If

                    ' filesize switches from the old server size used by addVersion to the size of
                    ' the local file, for the container update.
                    filesize = FileLen(strCheckinPath & "\" & inp(1))
                    objFileServer.strVersionNote = strVNote
                    ' Copies the local edit to the server name inp(0) plus the extension, which is
                    ' free again after the rename.
                    If Not objFileServer.DoAction(clsFileServer.Action.Xcopy, strCheckinPath & "\" & inp(1), strMainPath & "\" & inp(0) & strExtn, drcont) Then
                        ' The server file takes its own name back, so the record still finds it.
                        objFileServer.DoAction(clsFileServer.Action.Rename, FilePath.Substring(0, FilePath.LastIndexOf("\") + 1) & newver & strExtn, FilePath, drcont)
                        Trans.Rollback()
                        Trans.Dispose()
                        Exit Sub
                    End If
                    ' The WHERE clause includes CHECKOUTFLG='1', so a row not marked as checked
                    ' out is left unchanged and no error is raised. All three dates are reset
                    ' because the row now describes a new version.
                    Comm = New FbCommand("Update container set CHECKOUTFLG='0',FILESIZE =" & filesize & ",versionnote = @VersionNote,fileaccesseddate='" & Format(GetServerDateTime(Trans), "MM/dd/yyyy H:mm:ss") & "',filecreateddate='" & Format(GetServerDateTime(Trans), "MM/dd/yyyy H:mm:ss") & "',filemodifieddate='" & Format(GetServerDateTime(Trans), "MM/dd/yyyy H:mm:ss") & "',THUMBNAIL=  @ThumbnailByte   where fileid = @FileID and CHECKOUTFLG='1' ", fbcon, Trans)
                    Comm.Parameters.Add("@VersionNote", strVNote.Trim)
                    Comm.Parameters.Add("@ThumbnailByte", strThumbNail)
                    Comm.Parameters.Add("@FileID", FilePath.Substring(FilePath.LastIndexOf("\") + 1, 10))
                    Comm.ExecuteNonQuery()

                    Trans.Commit()
                    rd.Close()
                Catch ex As Exception
                    ' Rethrowing sends the error to the outer handler, which shows it and skips
                    ' the check-in event.
                    Trans.Rollback()
                    Trans.Dispose()
                    Throw
                End Try
            Else
                ' Without versioning, the server copy is overwritten in place and the row keeps
                ' its creation date.
                Comm = New FbCommand("Select * from container where fileid = @FileID", fbcon)
                Comm.Parameters.Add("@FileID", FilePath.Substring(FilePath.LastIndexOf("\") + 1, 10))
                Dim rd As FbDataReader = Comm.ExecuteReader
                ds = myDataset()
                drcont = ds.Tables("Container").NewRow
                ' If no container row exists, drcont stays blank and the copy still runs with it.
                If rd.Read Then
                    drcont(ds.Tables("Container").Columns("fileid")) = FilePath.Substring(FilePath.LastIndexOf("\") + 1, 10)
                    drcont(ds.Tables("Container").Columns("filename")) = rd("Filename")
                    drcont(ds.Tables("Container").Columns("fileDesc")) = rd("filedesc")
                    drcont(ds.Tables("Container").Columns("fileSize")) = rd("Filesize")
                    drcont(ds.Tables("Container").Columns("versionNotes")) = strVerNote
                    drcont(ds.Tables("Container").Columns("CREATEDDATE")) = Format((rd("FILECREATEDDATE")), "MM/dd/yyyy H:mm:ss")
                    ' Trans is not assigned on this branch, so these calls receive Nothing, just
                    ' as EditFile passes Nothing.
                    drcont(ds.Tables("Container").Columns("MODIFIEDDATE")) = Format(GetServerDateTime(Trans), "MM/dd/yyyy H:mm:ss")
                    drcont(ds.Tables("Container").Columns("ACCESSEDDATE")) = Format(GetServerDateTime(Trans), "MM/dd/yyyy H:mm:ss")
                End If
                objFileServer.strVersionNote = strVNote
                ' A failed copy ends here with the row still marked as checked out.
                If Not objFileServer.DoAction(clsFileServer.Action.Xcopy, strCheckinPath & "\" & inp(1), strMainPath & "\" & inp(0) & strExtn, drcont) Then
                    Exit Sub
                End If
                ' The same guarded update as in the version branch, but it stores no note and
                ' keeps filecreateddate.
                Comm = New FbCommand("Update container set CHECKOUTFLG='0',FILESIZE =" & filesize & ",fileaccesseddate='" & Format(GetServerDateTime(Trans), "MM/dd/yyyy H:mm:ss") & "',filemodifieddate='" & Format(GetServerDateTime(Trans), "MM/dd/yyyy H:mm:ss") & "', THUMBNAIL=@ThumbnailByte  where fileid = @FileID and CHECKOUTFLG='1'", fbcon)
                Comm.Parameters.Add("@ThumbnailByte", strThumbNail)
                Comm.Parameters.Add("@FileID", FilePath.Substring(FilePath.LastIndexOf("\") + 1, 10))
                Comm.ExecuteNonQuery()
            End If

            ' A failed check-in is shown by the outer handler and logs no check-in event.
            AddEvent(FilePath.Substring(FilePath.LastIndexOf("\") + 1, 10), AuditEvent.Checkin, Nothing, False)
        Catch ex As Exception
            XtraMessageBox.Show(ex.Message, strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "Checkout Item"
    Dim blnCheckout As Boolean
    ''' <summary>
    ''' For a folder ("FD"), the shared flags are set so that later per-file opening is off and the
    ''' open question counts as answered, and the work passes to GetFolderFile. For a file ("FL"),
    ''' only the database flag is set and nothing is downloaded here.
    ''' </summary>
    Public Sub Checkout(ByVal dtRow As DataRow, Optional ByVal blnOFile As Boolean = True, Optional ByVal blnsubFld As Boolean = False, Optional ByVal strDownPath As String = "")
        Dim strChkout As String
        Dim Comm As FbCommand
        Dim inp(2) As String
        Dim strParentID As String
        Try
            Dim strPath As String = dtRow("Path")
            blnSubFolder = blnsubFld
            If strPath.Substring(strPath.LastIndexOf("\") + 1, 2) = "FD" Then
                blnFlOpen = False
                objMain.blnChkoutFileOpen = True
                blnDispMsg = True
                GetFolderFile(strPath.Substring(strPath.LastIndexOf("\") + 1), enmChekinOut.Checkout, dtRow("Path"), blnOFile, blnsubFld, strDownPath)
            ElseIf strPath.Substring(strPath.LastIndexOf("\") + 1, 2) = "FL" Then
                strChkout = GetPath(strPath.Substring(strPath.LastIndexOf("\") + 1, 10), dtRow("Name"), 0, Nothing)
                inp = strChkout.Split(">")
                strParentID = GetParentFolder(strPath.Substring(strPath.LastIndexOf("\") + 1, 10), 0, Nothing)
                Comm = New FbCommand("select FOLDERNAME from FOLDERSTRUCTURE where FOLDERID = @FolderID", fbcon)
                Comm.Parameters.Add("@FolderID", strParentID)
                Dim strFolderName As String = Comm.ExecuteScalar
                ' The command is reused, so the FolderID parameter is cleared before the FileID
                ' parameter is added.
                Comm.CommandText = "Update container set CHECKOUTFLG='1' where fileid = @FileID"
                Comm.Parameters.Clear()
                Comm.Parameters.Add("@FileID", strPath.Substring(strPath.LastIndexOf("\") + 1, 10))
                Comm.ExecuteNonQuery()
                Comm.Dispose()
            End If
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString())
        End Try
    End Sub

    'Checkinout='0': Checkout Folder
    'Checkinout='1': Undocheckout Fold
    'Checkinout='2': Checkin all checkin files
    'Checkinout='3': Download Folder
    Private Sub GetFolderFile(ByVal strFolID As String, ByVal Checkinout As Integer, Optional ByVal strPath As String = "", Optional ByVal blnOFile As Boolean = True, Optional ByVal blnsubFld As Boolean = False, Optional ByVal strDownPath As String = "C:\Documents and Settings\Administrator\My Documents\Melranex", Optional ByRef frmPB As frmProgress = Nothing, Optional ByVal blnFldOW As Boolean = False)
        ' Handles one folder level of the operation chosen by Checkinout, then recurses into child
        ' folders when the field blnSubFolder is True; the blnsubFld argument is only forwarded.
        ' Undocheckout passes every file row to UndoCheckout, and Download passes every file row
        ' to PasteFolderFile with the current strDestination. Checkout and Checkin only build rows
        ' for files whose CHECKOUTFLG is '0' or '1' respectively. The folder's own flag is updated
        ' afterwards.
        Dim Coms As New FbCommand
        Dim ds As New DataSet
        Dim blnfolderEmpty As Boolean = True
        Dim blnfnew As Boolean = True
        Dim dr As FbDataReader
        Dim drv As DataRow
        Try
            ds = myDataset()
            Coms.Connection = fbcon
            Coms.Parameters.Clear()
            Coms.CommandText = "select * from container WHERE FOLDERID = @FolderID"
            Coms.Parameters.Add("@FolderID", strFolID)
            dr = Coms.ExecuteReader
            While (dr.Read())
                blnfolderEmpty = False
                If Checkinout = enmChekinOut.Checkout Then
                    If (dr.Item("CHECKOUTFLG") = "0") Then
                        drv = ds.Tables("Container").NewRow
                        drv("fileid") = dr("FileID")
                        drv("parenttag") = dr("FolderID")
                        drv("Name") = dr("FileName")
                        drv("filedesc") = dr("FileDesc")
                        drv("Auditflag") = dr("AuditFlag")
                        drv("versionFlag") = dr("VersionFlag")
                        ' The row path is the parent path plus the file ID, which UndoCheckout and
                        ' PasteFolderFile read back to find the ID.
                        drv("path") = strPath & "\" & dr("FileID")
                        drv("size") = dr("FileSize")
                    End If
                ElseIf Checkinout = enmChekinOut.Undocheckout Then
                    drv = ds.Tables("Container").NewRow
                    drv("fileid") = dr("FileID")
                    drv("parenttag") = dr("FolderID")
                    drv("Name") = dr("FileName")
                    drv("filedesc") = dr("FileDesc")
                    drv("Auditflag") = dr("AuditFlag")
                    drv("versionFlag") = dr("VersionFlag")
                    drv("path") = strPath & "\" & dr("FileID")
                    drv("size") = dr("FileSize")
                    UndoCheckout(drv)
                ElseIf Checkinout = enmChekinOut.Checkin Then
                    If (dr.Item("CHECKOUTFLG") = "1") Then
                        drv = ds.Tables("Container").NewRow
                        drv("fileid") = dr("FileID")
                        drv("parenttag") = dr("FolderID")
                        drv("Name") = dr("FileName")
                        drv("filedesc") = dr("FileDesc")
                        drv("Auditflag") = dr("AuditFlag")
                        drv("versionFlag") = dr("VersionFlag")
                        drv("path") = strPath & "\" & dr("FileID")
                        drv("size") = dr("FileSize")
                    End If
                ElseIf Checkinout = enmChekinOut.Download Then
                    drv = ds.Tables("Container").NewRow
                    drv("fileid") = dr("FileID")
                    drv("parenttag") = dr("FolderID")
                    drv("Name") = dr("FileName")
                    drv("filedesc") = dr("FileDesc")
                    drv("Auditflag") = dr("AuditFlag")
                    drv("versionFlag") = dr("VersionFlag")
                    drv("path") = strPath & "\" & dr("FileID")
                    drv("size") = dr("FileSize")
                    PasteFolderFile(drv, strDestination, blnFlOpen, frmPB, False, blnFldOW)
                End If
            End While
            ' The reader is closed before Coms is reused for the child-folder query below.
            dr.Close()
            Dim Coms1 As New FbCommand
            Coms1.Connection = fbcon
            Coms1.Parameters.Add("@FolderID", strFolID)
            If Checkinout = enmChekinOut.Checkout Then
                ' In Checkout mode the folder is marked as checked out only while blnCheckout is
                ' False.
                If Not blnCheckout Then
                    Coms1.CommandText = "Update FOLDERSTRUCTURE set CHECKOUTFLG =1 Where FOLDERID = @FolderID"
                    Coms1.ExecuteNonQuery()
                End If
            ElseIf Checkinout = enmChekinOut.Undocheckout Or Checkinout = enmChekinOut.Checkin Then
                Coms1.CommandText = "Update FOLDERSTRUCTURE set CHECKOUTFLG =0 Where FOLDERID = @FolderID"
                Coms1.ExecuteNonQuery()
            End If


            If blnSubFolder Then
                ' strOldDest keeps this level's target, so each child gets a subfolder of it
                ' rather than of a sibling.
                Dim strOldDest As String = strDestination
                ' Coms still holds the @FolderID parameter set to strFolID, so this query returns
                ' the direct children of this folder.
                Coms.CommandText = "SELECT FOLDERID,FOLDERNAME from FOLDERSTRUCTURE where FOLDERHEADER = @FolderID"
                Dim dr1 As FbDataReader = Coms.ExecuteReader

                While (dr1.Read())
                    ' In Download mode, a child whose name would resolve outside the current
                    ' target is skipped rather than treated as an error.
                    If Checkinout = enmChekinOut.Download AndAlso Not IsInsideFolder(strOldDest, strOldDest & "\" & dr1("FOLDERNAME")) Then Continue While
                    strDestination = strOldDest & "\" & dr1("FOLDERNAME")
                    GetFolderFile(dr1("FOLDERID"), Checkinout, strPath & "\" & dr1("FOLDERID"), blnOFile, blnsubFld, strDownPath, frmPB, blnFldOW)
                    ' Any child folder marks this folder as having children.
                    blnfnew = False
                End While

                ' An empty folder with no children still gets a local directory on download, so
                ' empty folders appear in the copy.
                If blnfolderEmpty And Checkinout = ZenneRix.clsCheckinCheckout.enmChekinOut.Download And blnfnew Then
                    Dim cmdFolderName As New FbCommand()
                    cmdFolderName.Connection = fbcon
                    cmdFolderName.CommandText = "Select FOLDERNAME from FOLDERSTRUCTURE WHERE FOLDERID = @FolderID"
                    cmdFolderName.Parameters.Add("@FolderID", strFolID)
                    If Not Directory.Exists(strDestination & "\" & cmdFolderName.ExecuteScalar()) Then
                        Directory.CreateDirectory(strDestination) 'Check Null Folder
                    End If
                    cmdFolderName.Dispose()
                End If
                dr1.Close()
            End If
            Coms1.Dispose()
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString())
        Finally
            Coms.Dispose()
        End Try
    End Sub

#End Region

#Region "Undo Checkout"
    ''' <summary>
    ''' For a file, deletes the local checked-out copy if it is inside the checkout root and clears
    ''' CHECKOUTFLG; for a folder, GetFolderFile does this for each file row. A failure in the
    ''' delete or the update shows A186, and a failed delete also skips the flag update.
    ''' </summary>
    Public Sub UndoCheckout(ByVal dtRow As DataRow)
        Dim UndoComm As New FbCommand
        Dim strChkPath, FilePath As String
        Dim inp(2) As String
        Try
            If strCheck = "" Or strCheck Is Nothing Then
                blnSubFolder = False
            Else
                blnSubFolder = True
            End If
            FilePath = dtRow("Path")
            If FilePath.Substring(FilePath.LastIndexOf("\") + 1, 2) = "FD" Then
                GetFolderFile(FilePath.Substring(FilePath.LastIndexOf("\") + 1), enmChekinOut.Undocheckout, "", blnSubFolder)
            ElseIf FilePath.Substring(FilePath.LastIndexOf("\") + 1, 2) = "FL" Then
                strChkPath = GetPath(FilePath.Substring(FilePath.LastIndexOf("\") + 1, 10), dtRow("Name"), 0, Nothing)
                inp = strChkPath.Split(">")
                Dim strLocalBase As String = getXml("CheckoutPath")
                Dim strLocalPath As String = strLocalBase & "\" & inp(1)
                Try
                    ' A local copy that is missing or outside the root is left alone, and the flag
                    ' is still cleared.
                    If File.Exists(strLocalPath) AndAlso IsInsideFolder(strLocalBase, strLocalPath) Then
                        File.Delete(strLocalPath)
                    End If
                    UndoComm = New FbCommand("Update container set CHECKOUTFLG='0' where fileid = @FileID", fbcon)
                    UndoComm.Parameters.Add("@FileID", FilePath.Substring(FilePath.LastIndexOf("\") + 1, 10))
                    UndoComm.ExecuteNonQuery()
                Catch ex As Exception
                    XtraMessageBox.Show(Message("A186"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try

            End If
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString())
        End Try
    End Sub

#End Region
    ''' <summary>
    ''' The values match the Integer codes that GetFolderFile compares and that are listed above it.
    ''' </summary>
    Public Enum enmChekinOut
        Checkout = 0
        Undocheckout = 1
        Checkin = 2
        Download = 3
    End Enum
    ''' <summary>
    ''' A folder sets strDestination and runs GetFolderFile in Download mode, which calls back here
    ''' for each file. A file is downloaded from the server, or, with blnLC, copied directly from
    ''' dtRow("Path") by File.Copy. blnSubFolder is forced to True, so folder downloads include
    ''' child folders.
    ''' </summary>
    Public Sub PasteFolderFile(ByVal dtRow As DataRow, ByVal strDest As String, Optional ByRef isProgressVisible As Boolean = True, Optional ByRef frmPB As frmProgress = Nothing, Optional ByRef blnLC As Boolean = False, Optional ByVal blnFolOW As Boolean = False)
        Try
            blnFlOpen = isProgressVisible
            blnSubFolder = True
            Dim strPath As String = dtRow("Path")
            Dim ObjFileServer As clsFileServer
            If strPath.Substring(strPath.LastIndexOf("\") + 1, 2) = "FD" Then
                If Not IsInsideFolder(strDest, strDest & "\" & dtRow("Name")) Then Throw New System.IO.IOException(strDest & "\" & dtRow("Name"))
                strDestination = strDest & "\" & dtRow("Name")
                GetFolderFile(strPath.Substring(strPath.LastIndexOf("\") + 1), enmChekinOut.Download, dtRow("Path"), False, True, frmPB:=frmPB, blnFldOW:=blnFolOW)
            ElseIf strPath.Substring(strPath.LastIndexOf("\") + 1, 2) = "FL" Or blnLC Then
                ObjFileServer = New clsFileServer
                Dim strPathName As String
                Try
                    If Not IsInsideFolder(strDest, strDest & "\" & dtRow("Name")) Then Throw New System.IO.IOException(strDest & "\" & dtRow("Name"))
                    If Not blnLC Then
                        If blnChrLimit Then Exit Sub
                        If blnFolOW Then ObjFileServer.blnAskOWMsg = False
                        ' The server name is the item path plus the extension of the display name:
                        ' path "...\FL00000042" with name "plan.docx" is fetched as
                        ' "...\FL00000042.docx".
                        ObjFileServer.DoAction(clsFileServer.Action.Download, dtRow("Path") & System.IO.Path.GetExtension(dtRow("Name")), strDest & "\" & dtRow("Name"), Nothing)
                    Else
                        File.Copy(dtRow("Path"), strDest & "\" & dtRow("Name"))
                    End If
                Catch ex As Exception
                    If Show_Error Then MessageBox.Show(ex.ToString())
                    ' A failed file sets blnFileExpError, and the folder loop moves on to the next
                    ' file.
                    blnFileExpError = True
                End Try
                ' The progress bar advances once per attempted file, whether or not the attempt
                ' succeeded.
                If frmPB IsNot Nothing Then frmPB.pbcFile.Increment(1) : frmPB.pbcFile.Update()
                ObjFileServer = Nothing
            End If
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString())
        End Try
    End Sub


    ''' <summary>
    ''' Both paths are resolved to full form before comparing, so ".." segments cannot escape the
    ''' base. The base always ends in the directory separator ("\" on Windows) so that "C:\Out"
    ''' does not match "C:\OutOther\x". For example, base "C:\Out" with target
    ''' "C:\Out\..\Other\a.txt" resolves to "C:\Other\a.txt" and returns False. The comparison
    ''' ignores case.
    ''' </summary>
    Friend Shared Function IsInsideFolder(ByVal strBase As String, ByVal strTarget As String) As Boolean
        ' Replacing "\" with DirectorySeparatorChar lets the callers' backslash-joined paths
        ' resolve with any separator; on Windows this changes nothing.
        Dim strFullBase As String = System.IO.Path.GetFullPath((strBase & "\").Replace("\", System.IO.Path.DirectorySeparatorChar))
        If Not strFullBase.EndsWith(System.IO.Path.DirectorySeparatorChar) Then strFullBase &= System.IO.Path.DirectorySeparatorChar
        Return System.IO.Path.GetFullPath(strTarget.Replace("\", System.IO.Path.DirectorySeparatorChar)).StartsWith(strFullBase, StringComparison.OrdinalIgnoreCase)
    End Function

    Public Sub New()
        ' Each new instance clears blnFileExpError, which PasteFolderFile sets when any file
        ' fails.
        blnFileExpError = False
    End Sub

End Class
