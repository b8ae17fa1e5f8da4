' Copies, moves, renames, deletes, imports and exports files under the folder tree rooted at
' strMainPath, and keeps a Lucene full-text index (at strIdxPath) in step with those changes.
' DoAction dispatches on an Action value. Paths containing FD00000001 are passed to SecureFile
' instead of the index. For all other paths, CreateIndexing first deletes the old index entry for
' the file and then, when asked, calls addOfficeDocument to add a new one. The three methods share
' state: DoAction sets intAction and dtFileRow, and the caller may set strVersionNote;
' addOfficeDocument reads all three. The writer field is opened in CreateIndexing and closed
' either there or in addOfficeDocument. SearchFiles runs a query against the same index.
Imports Microsoft.Win32
Imports DevExpress.XtraEditors
Public Class clsFileServer

    ''' <summary>
    ''' Holds the temp working folder. It is built without an added backslash because GetTempPath
    ''' already ends with one.
    ''' </summary>
    Private strTempPath As String
    Private strCheckoutpath As String
    Private VarExt(4) As String
    Private strExtArr As ArrayList
    ''' <summary>
    ''' Shared index writer. CreateIndexing opens it, and it must be closed on every path, either by
    ''' CreateIndexing or by addOfficeDocument, before the index can be opened again.
    ''' </summary>
    Private writer As Lucene.Net.Index.IndexWriter
    Private myobj As New Index_Filter.Parser
    ''' <summary>
    ''' Written into the versionnote field of the next document that is indexed, then reset to empty
    ''' so one note applies to one document.
    ''' </summary>
    Public strVersionNote As String
    ''' <summary>
    ''' Supplies filename, filedesc and the three date columns to addOfficeDocument. DoAction
    ''' replaces it only when a row is passed, so otherwise the previous row is reused.
    ''' </summary>
    Public dtFileRow As DataRow
    ''' <summary>
    ''' The last action given to DoAction. addOfficeDocument uses it to choose where the created,
    ''' accessed and modified dates come from.
    ''' </summary>
    Public intAction As Short
    ''' <summary>
    ''' When True, Download asks before overwriting an existing export target; when False it
    ''' overwrites without asking.
    ''' </summary>
    Public blnAskOWMsg As Boolean = True

    Public Sub New()
        If Not System.IO.Directory.Exists(System.IO.Path.GetTempPath & "\Melranex") Then
            System.IO.Directory.CreateDirectory(System.IO.Path.GetTempPath & "\Melranex")
        End If
        strTempPath = System.IO.Path.GetTempPath & "Melranex"
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Paths are relative to strMainPath, except Download's dstPath, Upload's srcPath and both
    ''' Xcopy paths, which are absolute. True means done or stopped on purpose (the user declined an
    ''' overwrite, or the path was too long). False means a missing file, a failed lock test or an
    ''' exception.
    ''' </summary>
    Public Function DoAction(ByVal Action As Action, Optional ByVal srcPath As String = "", Optional ByVal dstPath As String = "", Optional ByVal dtRow As DataRow = Nothing) As Boolean
        Dim strDstFileName As String
        Dim NumFile As Integer
        Dim r As Integer

        Try
            If dtRow IsNot Nothing Then
                dtFileRow = dtRow
            End If
            ' Recorded before any indexing happens, because addOfficeDocument reads it when
            ' choosing the date fields.
            intAction = Action

            Select Case Action
                ' Only names whose last segment starts with FL are moved; for example
                ' "FD00000005\FL00000012.doc" qualifies. Any other name skips this case and
                ' reaches the final Return True without doing anything.
                Case Action.Cut
                    'Purpose: To cut file and move to specified location
                    If srcPath.Substring(srcPath.LastIndexOf("\") + 1, 2) = "FL" Then
                        If System.IO.File.Exists(strMainPath & "\" & srcPath) = True Then
                            ' The test looks at dstPath itself, which names a file, so it normally
                            ' passes. Creating the parent folder does no harm when it already
                            ' exists.
                            If Not (System.IO.Directory.Exists(strMainPath & "\" & dstPath)) Then
                                System.IO.Directory.CreateDirectory(strMainPath & "\" & dstPath.ToString.Substring(0, dstPath.ToString.LastIndexOf("\")))
                            End If
                            ' Read-only flags are cleared on both ends so that the overwriting
                            ' copy and the later delete of the source do not fail.
                            System.IO.File.SetAttributes(strMainPath & "\" & srcPath, IO.FileAttributes.Normal)
                            Application.DoEvents()

                            If System.IO.File.Exists(strMainPath & "\" & dstPath) = True Then
                                System.IO.File.SetAttributes(strMainPath & "\" & dstPath, IO.FileAttributes.Normal)
                                Application.DoEvents()
                            End If
                            ' Copy-with-overwrite followed by delete lets the move replace an
                            ' existing destination, which File.Move would refuse to do.
                            System.IO.File.Copy(strMainPath & "\" & srcPath, strMainPath & "\" & dstPath, True)
                            Application.DoEvents()
                            System.IO.File.Delete(strMainPath & "\" & srcPath)
                            Application.DoEvents()
                            ' Compares the first ten characters of the relative path, so a source
                            ' path shorter than ten characters throws and DoAction returns False.
                            ' Outside that folder, the source's index entry is removed without
                            ' adding a new one.
                            If srcPath.ToString.Substring(0, 10) = "FD00000001" Then
                                SecureFile(strMainPath & "\" & dstPath, blnEncr:=False)
                                Application.DoEvents()
                            Else
                                CreateIndexing(strMainPath & "\" & System.IO.Path.GetDirectoryName(srcPath), srcPath.ToString.Substring(srcPath.ToString.LastIndexOf("\") + 1))
                            End If
                            ' Unlike the prefix test above, this matches FD00000001 anywhere in
                            ' the destination. A matching file goes to SecureFile; any other file
                            ' is indexed again under its new location.
                            If InStr(dstPath.ToString, "FD00000001") Then
                                SecureFile(strMainPath & "\" & dstPath)
                            Else
                                CreateIndexing(strMainPath & "\" & System.IO.Path.GetDirectoryName(dstPath), dstPath.ToString.Substring(dstPath.ToString.LastIndexOf("\") + 1), True)
                            End If

                        Else
                            ' A missing source shows message A47 and reports failure.
                            XtraMessageBox.Show(Message("A47"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                            Return False
                        End If
                    End If
                ' Same steps as Cut, but the source and its index entry stay as they are; only the
                ' destination is handled.
                Case Action.Copy
                    'Purpose: To Copy file and move to specified location
                    If srcPath.Substring(srcPath.LastIndexOf("\") + 1, 2) = "FL" Then
                        If System.IO.File.Exists(strMainPath & "\" & srcPath) = True Then
                            If Not (System.IO.Directory.Exists(strMainPath & "\" & dstPath)) Then
                                System.IO.Directory.CreateDirectory(strMainPath & "\" & dstPath.ToString.Substring(0, dstPath.ToString.LastIndexOf("\")))
                            End If
                            System.IO.File.SetAttributes(strMainPath & "\" & srcPath, IO.FileAttributes.Normal)
                            Application.DoEvents()
                            If System.IO.File.Exists(strMainPath & "\" & dstPath) = True Then
                                System.IO.File.SetAttributes(strMainPath & "\" & dstPath, IO.FileAttributes.Normal)
                            End If
                            System.IO.File.Copy(strMainPath & "\" & srcPath, strMainPath & "\" & dstPath, True)
                            Application.DoEvents()
                            ' If the source is under FD00000001 and the destination is too, the
                            ' copy is first passed to SecureFile with blnEncr False and then
                            ' passed again by the check below.
                            If srcPath.ToString.Substring(0, 10) = "FD00000001" Then
                                SecureFile(strMainPath & "\" & dstPath, blnEncr:=False)
                                Application.DoEvents()
                            End If
                            If InStr(dstPath.ToString, "FD00000001") Then
                                SecureFile(strMainPath & "\" & dstPath)
                            Else
                                CreateIndexing(strMainPath & "\" & System.IO.Path.GetDirectoryName(dstPath), dstPath.ToString.Substring(dstPath.ToString.LastIndexOf("\") + 1), True)
                            End If
                        Else
                            XtraMessageBox.Show(Message("A47"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                            Return False
                        End If
                    End If
                Case Action.Delete
                    'Purpose: To Delete file and from specified location
                    If srcPath.Substring(srcPath.LastIndexOf("\") + 1, 2) = "FL" Then
                        If System.IO.File.Exists(strMainPath & "\" & srcPath) = True Then
                            System.IO.File.SetAttributes(strMainPath & "\" & srcPath, IO.FileAttributes.Normal)
                            Application.DoEvents()

                            Try
                                ' FreeFile returns the same number until a file is opened, so
                                ' NumFile matches the handle opened on the next line. If the open
                                ' fails, False is returned with the file and its index entry
                                ' left in place.
                                NumFile = FreeFile()
                                FileOpen(FreeFile(), strMainPath & "\" & srcPath, OpenMode.Random, OpenAccess.Read, OpenShare.LockRead)
                                FileClose(NumFile)
                            Catch ex As Exception
                                Return False
                            End Try
                            ' Deleted only after the lock test above has succeeded. The index
                            ' entry is then removed by file id.
                            System.IO.File.Delete(strMainPath & "\" & srcPath)
                            Application.DoEvents()
                            'Purpose: Delete the indexing of file from kazaa Index
                            CreateIndexing(strMainPath & "\" & System.IO.Path.GetDirectoryName(srcPath), srcPath.ToString.Substring(srcPath.ToString.LastIndexOf("\") + 1))
                            Application.DoEvents()
                            Return True
                        Else
                            Return False
                        End If
                        'Purpose: deleting the Document folder with its subfolders and files on deleting it from GUI
                    ElseIf srcPath.Substring(srcPath.LastIndexOf("\") + 1, 2) = "FD" Then
                        If System.IO.Directory.Exists(strMainPath & "\" & srcPath) = True Then
                            DeleteFolder(strMainPath & "\" & srcPath)
                        End If
                    End If
                    Return True
                ' No FL check here. A missing source returns True without doing anything.
                Case Action.Rename
                    'Purpose: To Rename file and move to specified location
                    If System.IO.File.Exists(strMainPath & "\" & srcPath) = True Then
                        ' An existing destination is removed first because File.Move will not
                        ' overwrite.
                        If System.IO.File.Exists(strMainPath & "\" & dstPath) = True Then
                            System.IO.File.SetAttributes(strMainPath & "\" & dstPath, IO.FileAttributes.Normal)
                            Application.DoEvents()
                            System.IO.File.Delete(strMainPath & "\" & dstPath)
                        End If

                        ' The old index entry is removed before the move. Its file id comes from
                        ' the source name, so the file itself is not needed.
                        If InStr(srcPath.ToString, "FD00000001") = 0 Then
                            CreateIndexing(strMainPath & "\" & System.IO.Path.GetDirectoryName(srcPath), srcPath.ToString.Substring(srcPath.ToString.LastIndexOf("\") + 1))
                        End If

                        System.IO.File.SetAttributes(strMainPath & "\" & srcPath, IO.FileAttributes.Normal)
                        Application.DoEvents()
                        System.IO.File.Move(strMainPath & "\" & srcPath, strMainPath & "\" & dstPath)

                        ' Only names whose base, without the extension, is exactly ten characters
                        ' are indexed again. "FL00000012.doc" gives "FL00000012" and is indexed;
                        ' "FL00000012_old.doc" gives 14 characters and is not.
                        If InStr(dstPath.ToString, "FD00000001") = 0 Then
                            strDstFileName = dstPath.ToString.Substring(dstPath.ToString.LastIndexOf("\") + 1).ToString
                            If InStr(dstPath.ToString.Substring(dstPath.ToString.LastIndexOf("\") + 1).ToString, ".") Then
                                If strDstFileName.ToString.Substring(0, strDstFileName.LastIndexOf(".")).Length = 10 Then
                                    CreateIndexing(strMainPath & "\" & System.IO.Path.GetDirectoryName(dstPath), dstPath.ToString.Substring(dstPath.ToString.LastIndexOf("\") + 1), True)
                                End If

                            ElseIf strDstFileName.Length = 10 Then
                                CreateIndexing(strMainPath & "\" & System.IO.Path.GetDirectoryName(dstPath), dstPath.ToString.Substring(dstPath.ToString.LastIndexOf("\") + 1), True)
                            End If
                        End If
                        Return True
                    End If
                    Return True
                Case Action.Download
                    'Purpose: To Download/Export file to secified location outside DP
                    Try
                        ' Too long a target shows A67, sets blnChrLimit and returns True, so
                        ' callers must check the flag to tell this case from success.
                        If dstPath.ToString.Length > 250 Then
                            XtraMessageBox.Show(Message("A67"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                            blnChrLimit = True
                            Return True
                        End If
                        If Not (System.IO.Directory.Exists(dstPath.ToString.Substring(0, dstPath.ToString.LastIndexOf("\")))) Then
                            System.IO.Directory.CreateDirectory(dstPath.ToString.Substring(0, dstPath.ToString.LastIndexOf("\")))
                        End If
                        ' A missing source shows A93 and returns False. A failure to clear its
                        ' attributes is only reported, and the copy is still tried.
                        If System.IO.File.Exists(strMainPath & "\" & srcPath) = True Then
                            'Purpose: Check if download file is already loked or checked out from Window explorer... 
                            Try
                                System.IO.File.SetAttributes(strMainPath & "\" & srcPath, IO.FileAttributes.Normal)
                                Application.DoEvents()

                            Catch ex As Exception
                                If Show_Error Then
                                    MessageBox.Show(ex.ToString)
                                End If
                            End Try
                        Else
                            XtraMessageBox.Show(Message("A93"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                            Return False
                        End If

                        ' To delete Overlapping files
                        If System.IO.File.Exists(dstPath) Then

                            ' Declining the overwrite returns True without copying anything.
                            If blnAskOWMsg Then
                                If XtraMessageBox.Show(Message("A176") & "'" & dstPath.ToString.Substring(dstPath.ToString.LastIndexOf("\") + 1) & "'. " & Message("A177"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                                    Return True
                                End If
                            End If


                            Try
                                System.IO.File.SetAttributes(dstPath, IO.FileAttributes.Normal)
                                System.IO.File.Delete(dstPath)
                            Catch ex As Exception
                                ' Only Err.Number 57 is turned into blnFileExpError with a True
                                ' result. Other delete errors are ignored here, and the copy
                                ' below, which does not overwrite, then throws, which gives the
                                ' A-style message and False.
                                If Err.Number = 57 Then
                                    blnFileExpError = True
                                    Return True
                                End If
                            End Try
                        End If
                        'End: Overlapping


                        System.IO.File.SetAttributes(strMainPath & "\" & srcPath, IO.FileAttributes.Normal)
                        Application.DoEvents()
                        System.IO.File.Copy(strMainPath & "\" & srcPath, dstPath)
                        ' Text-mode InStr makes this FD00000001 test ignore case, unlike the other
                        ' tests. If blnDecrypt is set after SecureFile, the export is reported as
                        ' failed even though the file was already copied.
                        If InStr(srcPath, "FD00000001", CompareMethod.Text) Then
                            SecureFile(dstPath, blnEncr:=False)
                            If blnDecrypt Then
                                Return False
                            End If
                        End If

                        Return True
                    Catch ex As Exception
                        XtraMessageBox.Show(ex.Message, strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        Return False
                    End Try


                ' srcPath is an outside absolute path and dstPath is relative. A missing source
                ' still returns True, with nothing copied.
                Case Action.Upload
                    'Purpose: To upload file to specified location of DP from outside
                    If Not (System.IO.Directory.Exists(strMainPath & "\" & System.IO.Path.GetDirectoryName(dstPath))) Then
                        System.IO.Directory.CreateDirectory(strMainPath & "\" & System.IO.Path.GetDirectoryName(dstPath))
                    End If

                    If System.IO.File.Exists(srcPath) = True Then
                        If System.IO.File.Exists(strMainPath & "\" & dstPath) = True Then
                            System.IO.File.SetAttributes(strMainPath & "\" & dstPath, IO.FileAttributes.Normal)
                        End If
                        Application.DoEvents()
                        System.IO.File.Copy(srcPath, strMainPath & "\" & dstPath, True)

                        If InStr(dstPath.ToString, "FD00000001") Then
                            SecureFile(strMainPath & "\" & dstPath)
                        Else
                            CreateIndexing(strMainPath & "\" & System.IO.Path.GetDirectoryName(dstPath), dstPath.ToString.Substring(dstPath.ToString.LastIndexOf("\") + 1), True)
                        End If
                    End If
                    Return True
                ' Both paths are absolute, and dstPath must contain a backslash or Substring
                ' throws. Because the source is deleted after the copy, this is a move into the
                ' tree.
                Case Action.Xcopy
                    'Purpose: To xcopy file to specified location of DP 
                    If System.IO.File.Exists(srcPath) = False Then Return False

                    If Not (System.IO.Directory.Exists(dstPath.Substring(0, dstPath.LastIndexOf("\")))) Then
                        System.IO.Directory.CreateDirectory(dstPath.Substring(0, dstPath.LastIndexOf("\")))
                    End If

                    ' To delete Overlapping files
                    If System.IO.File.Exists(dstPath) Then
                        System.IO.File.SetAttributes(dstPath, IO.FileAttributes.Normal)
                        Application.DoEvents()
                    End If
                    'End: Overlapping

                    System.IO.File.Copy(srcPath, dstPath, True)

                    If InStr(dstPath.ToString, "FD00000001") Then
                        SecureFile(dstPath)
                    End If


                    ' CreateIndexing gets the absolute folder here, since dstPath is already
                    ' rooted.
                    If InStr(dstPath, "FD00000001") = 0 Then
                        CreateIndexing(System.IO.Path.GetDirectoryName(dstPath), dstPath.ToString.Substring(dstPath.ToString.LastIndexOf("\") + 1), True)
                    End If
                    System.IO.File.Delete(srcPath)
                    Return True
            End Select

            ' Reached by Index, RetriveIndex, Send, Receive, Length, Quit and Quit, and by Cut or
            ' Copy when the name is not FL.
            Return True

        Catch ex As Exception
            ' Any exception gives False. When Show_Error is on, the full exception text is shown
            ' first.
            If Not Show_Error Then
                Return False
            End If
            MessageBox.Show(ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Removes every index document whose fileid equals the first ten characters of strFName's base
    ''' name. When blnAddDoc is True, it then adds a fresh document through addOfficeDocument.
    ''' strPPath shorter than ten characters throws, and the outer handler catches it.
    ''' </summary>
    Public Sub CreateIndexing(ByVal strPPath As String, ByVal strFName As String, Optional ByVal blnAddDoc As Boolean = False)
        ' Whn creating index file of folder of file ... check whether the file can wher folder is in projects   IF IT IS IN PROJECTS DON'T CREATE IT

        Dim conn As IDbConnection
        Dim blnCrtFolder As Boolean = False
        Try

            If strPPath.Substring(0, 10) = "FD00000001" Then
                Exit Sub

            Else
                blnCrtFolder = True
            End If

            If blnCrtFolder Then
                Dim reader As Lucene.Net.Index.IndexReader
                Dim index As Lucene.Net.Store.Directory

                ' No index folder means a new index is created. A folder containing a "segments"
                ' file is opened for appending (create = False). A folder without that file is
                ' created again from nothing. A reader is opened on the same directory next to the
                ' writer.
                If Not (System.IO.Directory.Exists(strIdxPath)) Then

                    writer = New Lucene.Net.Index.IndexWriter(strIdxPath, New Lucene.Net.Analysis.Standard.StandardAnalyzer, True)
                    'Open searcher to delet the terms
                    index = Lucene.Net.Store.FSDirectory.GetDirectory(strIdxPath, False)

                    reader = Lucene.Net.Index.IndexReader.Open(index)
                ElseIf System.IO.File.Exists(strIdxPath & "\" & "segments") Then
                    writer = New Lucene.Net.Index.IndexWriter(strIdxPath, New Lucene.Net.Analysis.Standard.StandardAnalyzer, False)
                    'Open searcher to delet the terms
                    index = Lucene.Net.Store.FSDirectory.GetDirectory(strIdxPath, False)
                    reader = Lucene.Net.Index.IndexReader.Open(index)
                Else
                    writer = New Lucene.Net.Index.IndexWriter(strIdxPath, New Lucene.Net.Analysis.Standard.StandardAnalyzer, True)
                    'Open searcher to delet the terms
                    index = Lucene.Net.Store.FSDirectory.GetDirectory(strIdxPath, False)
                    reader = Lucene.Net.Index.IndexReader.Open(index)
                End If


                ' The writer just opened holds the directory's write lock. IndexReader.Unlock
                ' clears it so that reader.Delete below can run.
                Try

                    Dim il As Integer = 0

                    'unlock before editing
                    Lucene.Net.Index.IndexReader.Unlock(index)

                    'Open Reader to delete the terms
                    Dim strId As String
                    ' For example, strPPath = strMainPath & "\FD00000005" and strFName =
                    ' "FL00000012.doc" give "FD00000005\FL00000012.doc", then
                    ' "FD00000005\FL00000012", and the fileid term becomes "FL00000012".
                    strId = strPPath & "\" & strFName


                    strId = strId.Replace(strMainPath & "\", "")
                    If InStr(strId, ".") Then
                        strId = strId.Substring(0, strId.LastIndexOf("."))
                    End If

                    ' A name shorter than ten characters after the last backslash throws here. The
                    ' catch then closes the reader and indexing still goes on.
                    reader.Delete(New Lucene.Net.Index.Term("fileid", strId.Substring(strId.LastIndexOf("\") + 1, 10)))
                    reader.Close()
                    index.Close()

                Catch ex As Exception
                    reader.Close()
                End Try
                ' Exactly one of the two branches closes the writer. addOfficeDocument closes it
                ' in its Finally block after adding the document.
                If blnAddDoc Then
                    addOfficeDocument(strPPath & "\" & strFName)
                Else
                    'Purpose: clossing Index writer if no new index is added.
                    writer.Close()
                End If
            End If
        Catch ex As Exception


            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try


    End Sub

    ''' <summary>
    ''' Builds one Lucene document for the file at path and adds it with the writer that
    ''' CreateIndexing opened. It needs dtFileRow to hold the file's row, and it reads intAction and
    ''' strVersionNote.
    ''' </summary>
    Private Sub addOfficeDocument(ByVal path As String)
        Dim doc As New Lucene.Net.Documents.Document
        Dim fileInfo As System.IO.FileInfo
        Dim myDate As New DateTime
        Dim strDate As String
        Dim stridxdata As String
        Dim strdesc As String
        Dim strvernote As String
        Dim strFName As String
        Dim fout As System.IO.TextWriter
        Dim streamReader As System.IO.StreamReader
        Dim fOpen As Boolean = True
        Dim ei As Integer

        Try
            'Purpose: to avoid creation of index of folder in Index folder.
            Dim strNewName As String
            strNewName = path.ToString.Substring(path.ToString.LastIndexOf("\") + 1)
            ' Keeps the ten-character naming rule: "FL00000012.doc" and "FL00000012" are indexed,
            ' while "FL00000012.doc.bak" has the base "FL00000012.doc" (14 characters) and is
            ' skipped.
            If InStr(strNewName, ".") Then
                If strNewName.Substring(0, strNewName.LastIndexOf(".")).Length > 10 Then
                    Exit Sub
                End If
            ElseIf strNewName.ToString.Length > 10 Then
                Exit Sub
            End If
            Dim strsize As String
            'Create A stream Reader
            streamReader = New System.IO.StreamReader(path, System.Text.Encoding.Default)
            doc.Add(Lucene.Net.Documents.Field.Text("text", streamReader))

            fileInfo = New System.IO.FileInfo(path)
            Application.DoEvents()

            Try
                ' Parseable files get their extracted text as a second unstored "text" field. A
                ' parse failure is ignored and leaves only the raw stream content.
                If Index_Filter.Parser.IsParseable(path) Then
                    Try
                        doc.Add(Lucene.Net.Documents.Field.UnStored("text", Index_Filter.Parser.Parse(path)))
                        Application.DoEvents()
                    Catch ex As Exception
                    End Try
                Else
                    'Creare Empty index for non parsed file
                    doc.Add(Lucene.Net.Documents.Field.UnStored("text", ""))

                End If
                ' Same ten-character id that CreateIndexing deletes by, which keeps removal and
                ' re-adding paired.
                doc.Add(Lucene.Net.Documents.Field.Keyword("fileid", path.Substring(path.LastIndexOf("\") + 1, 10)))

                ' A DBNull filename makes CStr throw. The inner catch then skips AddDocument, but
                ' Finally still closes the writer and the stream.
                strFName = CStr(dtFileRow("filename"))
                doc.Add(Lucene.Net.Documents.Field.Text("filename", strFName))

                If Not dtFileRow("filedesc") Is Nothing AndAlso Not IsDBNull(dtFileRow("filedesc")) Then
                    strdesc = CStr(dtFileRow("filedesc"))
                Else
                    strdesc = ""
                End If

                doc.Add(Lucene.Net.Documents.Field.Text("desc", strdesc))
                If strVersionNote Is Nothing Then
                    strVersionNote = ""
                End If
                doc.Add(Lucene.Net.Documents.Field.Text("versionnote", strVersionNote))
                'Purpose: Release the Memory occupied by variable after utilisation.
                strVersionNote = ""

                ' PadLeft keeps string order equal to numeric order for sizes up to ten digits.
                ' For example, 4096 becomes "0000004096" and sorts before "0000012000"; longer
                ' values are not cut.
                strsize = CStr(fileInfo.Length)
                'Purpose: Padding the file size by '0' at 1000th digit to solve the problem in range search
                strsize = strsize.PadLeft(10, "0"c)
                doc.Add(Lucene.Net.Documents.Field.Text("size", strsize))
                ' Stored path is relative and has no extension, for example
                ' "FD00000005\FL00000012".
                path = path.Replace(strMainPath & "\", "")

                If InStr(path, ".") Then
                    path = path.Substring(0, path.LastIndexOf("."))
                End If
                doc.Add(Lucene.Net.Documents.Field.Text("path", path))

                'Purpose: to add date fileds on index file
                'adding created date

                'Purpose: Adding the date parameters as fields to do Range search 

                'Purpose: blnXcopy will be 1 only in case of check in or xcopy action so as to save current date as Modify date and Access date
                If intAction = Action.Upload Or intAction = Action.Copy Or intAction = Action.Cut Then
                    strDate = Format(Now, "yyyyMMddHHmmss")
                    doc.Add(Lucene.Net.Documents.Field.Text("createddate", strDate))
                    doc.Add(Lucene.Net.Documents.Field.Text("accessdate", strDate))
                    doc.Add(Lucene.Net.Documents.Field.Text("modifydate", strDate))
                ElseIf intAction = Action.Download Then
                    Dim dtConv As DateTime
                    dtConv = CDate(dtFileRow("CREATEDDATE"))
                    doc.Add(Lucene.Net.Documents.Field.Text("createddate", Format(dtConv, "yyyyMMddHHmmss")))
                    dtConv = CDate(dtFileRow("ACCESSEDDATE"))
                    doc.Add(Lucene.Net.Documents.Field.Text("accessdate", Format(dtConv, "yyyyMMddHHmmss")))
                    dtConv = CDate(dtFileRow("MODIFIEDDATE"))
                    doc.Add(Lucene.Net.Documents.Field.Text("modifydate", Format(dtConv, "yyyyMMddHHmmss")))
                Else
                    Dim dtConv As DateTime
                    dtConv = formatDateTimeConv(dtFileRow("CREATEDDATE").ToString)
                    doc.Add(Lucene.Net.Documents.Field.Text("createddate", Format(dtConv, "yyyyMMddHHmmss")))
                    dtConv = formatDateTimeConv(dtFileRow("ACCESSEDDATE").ToString)
                    doc.Add(Lucene.Net.Documents.Field.Text("accessdate", Format(dtConv, "yyyyMMddHHmmss")))
                    dtConv = formatDateTimeConv(dtFileRow("MODIFIEDDATE").ToString)
                    strDate = Format(dtConv, "yyyyMMddHHmmss")
                    doc.Add(Lucene.Net.Documents.Field.Text("modifydate", strDate))
                End If
                ' Any failure before or during this call is swallowed by the empty catch, so a
                ' file can end up with no index entry without any message.
                writer.AddDocument(doc)

            Catch ex As Exception

            Finally
                'Purpose: clossing Index writer again if  new index is added.
                writer.Close()

                streamReader.Close()
            End Try
        Catch ex As Exception

            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Parses strSearch against the "text" field with StandardAnalyzer. For each hit it builds a
    ''' "&gt;"-separated record of the name's last segment, the filename, the zero-padded size and
    ''' the score, for example "report.doc&gt;report.doc&gt;0000004096&gt;0.53&gt;". The records
    ''' stay in local variables.
    ''' </summary>
    Private Sub SearchFiles(ByVal strSearch As String)
        Dim strLucIdxLoc As String
        Dim ValueArray As Byte()
        Dim hits As Lucene.Net.Search.Hits
        Dim pos, i, j, iVal As Integer
        Dim queryString As String
        Dim query As Lucene.Net.Search.Query
        Dim num1 As Long = 0
        Dim num2 As Integer = 0
        Dim intResultCount As Integer
        Dim data As Byte()
        Dim searcher As Lucene.Net.Search.IndexSearcher
        Dim str1 As String = ""
        Dim Ret_Search(), FileInfo As String
        Dim LenofStr As Long

        Try
            strLucIdxLoc = strIdxPath
            searcher = New Lucene.Net.Search.IndexSearcher(strLucIdxLoc)
            queryString = strSearch
            query = Lucene.Net.QueryParsers.QueryParser.Parse(queryString, "text", New Lucene.Net.Analysis.Standard.StandardAnalyzer)
            hits = searcher.Search(query)

            i = 0
            intResultCount = 0
            j = 0

            ' VB ReDim takes an upper bound, so this makes hits.Length + 1 slots and the last one
            ' stays Nothing.
            ReDim Ret_Search(hits.Length())

            While i < hits.Length()
                Dim doc As Lucene.Net.Documents.Document = hits.Doc(i)
                Ret_Search(intResultCount) = doc.Get("filename").Substring(doc.Get("filename").LastIndexOf("\") + 1).ToString & ">" & doc.Get("filename") & ">" & doc.Get("size") & ">" & CStr(hits.Score(i)) & ">"
                intResultCount += 1
                ' Advances i by one; the value of Math.Min is not used.
                Math.Min(Threading.Interlocked.Increment(i), i - 1)

            End While

            searcher.Close()

            num1 = 0
            iVal = 0
            data = New Byte(4095) {}

            ' Adds up the total length of all records into LenofStr. Each record is then encoded
            ' to UTF-8 in the next loop, which replaces the preallocated data buffer.
            For pos = 0 To hits.Length() - 1
                Try
                    LenofStr = LenofStr + Ret_Search(pos).Length

                Catch ex As Exception
                    If Show_Error Then
                        MessageBox.Show(ex.ToString)
                    End If
                End Try
            Next pos

            ValueArray = New Byte(512) {}

            For pos = 0 To intResultCount - 1

                Try
                    If Ret_Search(pos) = vbNullString Then
                        pos += 1

                    End If
                    data = System.Text.Encoding.UTF8.GetBytes(Ret_Search(pos))
                    iVal = data.Length


                Catch ex As Exception

                End Try
            Next pos
        Catch ex As Exception

            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Values are numbered from 0 in this order and stored in intAction as Short. Only Cut, Copy,
    ''' Delete, Rename, Download, Upload and Xcopy have a case in DoAction.
    ''' </summary>
    Public Enum Action
        Cut
        Copy
        Delete
        Rename
        Download
        Upload
        Index
        RetriveIndex
        Send
        Receive
        Length
        Quit
        Xcopy
    End Enum
End Class
