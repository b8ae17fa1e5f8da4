' Searches a Lucene file index with a user query and turns each hit that passes the folder, size
' and advanced filters into a row of objMain.dtSearch, with an icon chosen by extension and
' checkout state. GetIndexResult drives the loop, calling checkSize and checkAdvSearch per hit,
' and registers new icons through AddIcon on objMain's thread. iconList.Images and IconArray grow
' together, so an extension key's position in IconArray is its image index. CheckDateSize combines
' checkDate and checkSize according to the date and size check boxes, using either a Firebird
' count query or an in-memory DataRow.
Imports FirebirdSql.Data.Firebird
Imports System.Threading
Imports System.AppDomain
Imports Lucene.Net.Search
Imports Lucene.Net.QueryParsers
Imports Lucene.Net
Imports Lucene.Net.Analysis
Imports Lucene.Net.Analysis.Standard
Imports Lucene.Net.Documents
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Drawing.Image
Imports System.Drawing.Imaging

Partial Public Class frmSearch
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Variables"
#End Region

    Function GetIndexResult(ByVal strCond As String) As String
        Dim idxSearcher As IndexSearcher = Nothing
        Try
            Dim objhit As Hits, i As Integer, objQuery As Query
            Dim Dir_array() As String
            Dim Show_array() As String
            Dim Value1, j As Integer
            Dim doc As Document
            Dim Userview, blnCheckedOut As Boolean
            Dim dtCreated, dtModified, dtAccessed As DateTime
            Dim cdt, mdt, adt, dtModifiedDay, dtCreatedDay, dtAccessedDay As DateTime
            Dim ic As DisplayIcon

            ' An index folder without a "segments" file is treated as having no index, so the
            ' search returns an empty string before opening any searcher.
            If File.Exists(strIdxPath & "\segments") = False Then
                Return ""
            End If


            idxSearcher = New IndexSearcher(strIdxPath)
            strSearchQuery = strCond

            ' The query text is parsed against the "filename" field by default, with
            ' StandardAnalyzer applied to the query terms.
            objQuery = QueryParser.Parse(strSearchQuery.ToString, "filename", New StandardAnalyzer)
            objhit = idxSearcher.Search(objQuery)
            i = 0
            j = 0
            Value1 = 0
            Dir_array = New String(2) {}
            ' VB array bounds are inclusive, so this holds objhit.Length + 1 slots, one more than
            ' the hit count.
            Show_array = New String(objhit.Length) {}
            blnGroupDisp = False
            While (i < objhit.Length())
                ' Clearing objMain.blnThread stops the loop at the next hit; the Finally block
                ' still closes the searcher.
                If objMain.blnThread = False Then
                    Return ""
                End If
                doc = objhit.Doc(i)
                ' Each entry has the form name>fullpath>size>score>, with the name taken after the
                ' last backslash of the stored filename.
                Show_array(j) = doc.Get("filename").Substring(doc.Get("filename").LastIndexOf("\") + 1).ToString + ">" + doc.Get("filename") + ">" + doc.Get("size") + ">" & objhit.Score(i) & ">"
                j += 1
                ' The Min result is discarded; the only effect is advancing i by one, so later
                ' uses of i see the next hit's position.
                Math.Min(Threading.Interlocked.Increment(i), i - 1)
                ' Hits must lie under strFolPath and pass both filters; the size string goes
                ' through Val, so a missing or non-numeric size becomes 0 before checkSize sees
                ' it.
                If (InStr(doc.Get("path"), strFolPath) <> 0 AndAlso (checkSize(Val(doc.Get("size"))) And checkAdvSearch(doc.Get("fileid")))) Then
                    Dir_array(0) = doc.Get("path")
                    If Dir_array(0) <> "False" Then
                        ' A stored path shorter than ten characters throws here; the Catch block
                        ' then ends the whole search, not just this hit.
                        If Dir_array(0).ToString.Substring(0, 10) <> "FD00000001" Then
                            ' Both branches fill the same columns from the same fields and differ
                            ' only in the local variables that hold the dates.
                            If (btnEditPath.Text.Trim <> "Melranex") Then
                                dtRow = objMain.dtSearch.Tables(0).NewRow
                                dtRow(0) = doc.Get("filename")
                                dtRow(1) = doc.Get("desc")
                                dtRow(8) = Dir_array(0)
                                dtRow(3) = doc.Get("size")
                                ' Only modifydate's length picks the format for all three dates:
                                ' longer than eight characters reads characters 0-3, 4-5, 6-7,
                                ' 8-9, 10-11 and 12-13 as year, month, day, hour, minute and
                                ' second; otherwise only the first eight give a midnight date. The
                                ' substrings are converted to Integer implicitly.
                                If doc.Get("modifydate").Length > 8 Then
                                    cdt = New DateTime(doc.Get("createddate").Substring(0, 4), doc.Get("createddate").Substring(4, 2), doc.Get("createddate").Substring(6, 2), doc.Get("createddate").Substring(8, 2), doc.Get("createddate").Substring(10, 2), doc.Get("createddate").Substring(12, 2))
                                    dtRow(4) = cdt
                                    mdt = New DateTime(doc.Get("modifydate").Substring(0, 4), doc.Get("modifydate").Substring(4, 2), doc.Get("modifydate").Substring(6, 2), doc.Get("modifydate").Substring(8, 2), doc.Get("modifydate").Substring(10, 2), doc.Get("modifydate").Substring(12, 2))
                                    dtRow(5) = mdt
                                    adt = New DateTime(doc.Get("accessdate").Substring(0, 4), doc.Get("accessdate").Substring(4, 2), doc.Get("accessdate").Substring(6, 2), doc.Get("accessdate").Substring(8, 2), doc.Get("accessdate").Substring(10, 2), doc.Get("accessdate").Substring(12, 2))
                                    dtRow(6) = adt
                                Else
                                    cdt = New DateTime(doc.Get("createddate").Substring(0, 4), doc.Get("createddate").Substring(4, 2), doc.Get("createddate").Substring(6, 2))
                                    dtRow(4) = cdt
                                    mdt = New DateTime(doc.Get("modifydate").Substring(0, 4), doc.Get("modifydate").Substring(4, 2), doc.Get("modifydate").Substring(6, 2))
                                    dtRow(5) = mdt
                                    adt = New DateTime(doc.Get("accessdate").Substring(0, 4), doc.Get("accessdate").Substring(4, 2), doc.Get("accessdate").Substring(6, 2))
                                    dtRow(6) = adt
                                End If
                                dtRow(12) = "b"
                                dtRow(9) = doc.Get("fileid")
                            ElseIf (btnEditPath.Text.Trim = "Melranex") Then
                                dtRow = objMain.dtSearch.Tables(0).NewRow
                                dtRow(0) = doc.Get("filename")
                                dtRow(1) = doc.Get("desc")
                                dtRow(8) = Dir_array(0)
                                dtRow(3) = doc.Get("size")
                                If doc.Get("modifydate").Length > 8 Then
                                    dtCreated = New DateTime(doc.Get("createddate").Substring(0, 4), doc.Get("createddate").Substring(4, 2), doc.Get("createddate").Substring(6, 2), doc.Get("createddate").Substring(8, 2), doc.Get("createddate").Substring(10, 2), doc.Get("createddate").Substring(12, 2))
                                    dtRow(4) = dtCreated
                                    dtModified = New DateTime(doc.Get("modifydate").Substring(0, 4), doc.Get("modifydate").Substring(4, 2), doc.Get("modifydate").Substring(6, 2), doc.Get("modifydate").Substring(8, 2), doc.Get("modifydate").Substring(10, 2), doc.Get("modifydate").Substring(12, 2))
                                    dtRow(5) = dtModified
                                    dtAccessed = New DateTime(doc.Get("accessdate").Substring(0, 4), doc.Get("accessdate").Substring(4, 2), doc.Get("accessdate").Substring(6, 2), doc.Get("accessdate").Substring(8, 2), doc.Get("accessdate").Substring(10, 2), doc.Get("accessdate").Substring(12, 2))
                                    dtRow(6) = dtAccessed
                                Else
                                    dtCreatedDay = New DateTime(doc.Get("createddate").Substring(0, 4), doc.Get("createddate").Substring(4, 2), doc.Get("createddate").Substring(6, 2))
                                    dtRow(4) = dtCreatedDay
                                    dtModifiedDay = New DateTime(doc.Get("modifydate").Substring(0, 4), doc.Get("modifydate").Substring(4, 2), doc.Get("modifydate").Substring(6, 2))
                                    dtRow(5) = dtModifiedDay
                                    dtAccessedDay = New DateTime(doc.Get("accessdate").Substring(0, 4), doc.Get("accessdate").Substring(4, 2), doc.Get("accessdate").Substring(6, 2))
                                    dtRow(6) = dtAccessedDay
                                End If
                                dtRow(12) = "b"
                                dtRow(9) = doc.Get("fileid")
                            End If
                            ' Sizes are shown in rounded KB with a floor of 1: 500 bytes gives 0
                            ' and so "1 KB", 1536 gives 1.5 and rounds to 2, and 2560 gives 2.5
                            ' and rounds to even, 2.
                            If (CInt(Val(doc.Get("size")) / 1024).ToString) >= 1 Then
                                dtRow(11) = (CInt(Val(doc.Get("size")) / 1024).ToString + " KB")
                            Else
                                dtRow(11) = "1 KB"
                            End If
                            ' dtRow(9) must already hold the fileid, so this lookup has to stay
                            ' after the fileid is stored.
                            blnCheckedOut = objmyimg.IsCheckOut(dtRow(9))
                            ext = doc.Get("filename")
                            Dim strExt As String

                            ' The key is the extension from the last dot, so "a.b.pdf" gives
                            ' ".pdf"; a name without a dot uses the fixed key "Dirgh" for both ext
                            ' and strExt.
                            If InStr(ext, ".") > 0 Then
                                strExt = ext.Substring(ext.LastIndexOf("."))
                                ext = ext.Substring(ext.LastIndexOf("."))
                            Else
                                ext = "Dirgh"
                                strExt = "Dirgh"
                            End If
                            ' With Userview set to True, a checked-out file's key gets the "me"
                            ' suffix, for example ".pdfme", which keeps its icon separate from the
                            ' plain ".pdf" one.
                            Userview = True
                            If (blnCheckedOut) Then
                                If (Userview) Then
                                    ext &= "me"
                                Else
                                    ext &= "OutOthers"
                                End If
                            End If
                            ' IconArray caches keys already in iconList; -1 means this key needs a
                            ' new image before the row can point at it.
                            nidx = IconArray.IndexOf(ext)
                            If nidx = -1 Then
                                If (blnCheckedOut) Then
                                    If (Userview) Then
                                        iconList.Images.Add(objmyimg.GetDefaultIcon(strExt, 2, True))
                                        IconArray.Add(strExt + "me")
                                    Else
                                        iconList.Images.Add(objmyimg.GetDefaultIcon(strExt, 1, True))
                                        IconArray.Add(strExt + "OutOthers")
                                    End If
                                    ' The colour depth is set again after every new image, in both
                                    ' the checked-out and plain cases.
                                    iconList.ColorDepth = ColorDepth.Depth32Bit
                                Else
                                    iconList.Images.Add(objmyimg.GetDefaultIcon(strExt, IconType.select_file, True))
                                    iconList.ColorDepth = ColorDepth.Depth32Bit
                                    IconArray.Add(strExt)
                                End If

                                objMain.iconCombo.SmallImages = iconList
                                ' Invoke runs AddIcon on the thread that owns objMain, so the
                                ' combo's item is added there and not on the thread running this
                                ' loop.
                                ic = New DisplayIcon(AddressOf AddIcon)
                                objMain.Invoke(ic)
                                ' The new key was appended last, so its index is Count - 1,
                                ' matching the image just added to iconList.
                                nidx = IconArray.Count - 1
                            End If

                            dtRow(10) = nidx
                            ' This runs after dtRow(10) is written, so the row keeps the icon
                            ' index found above.
                            Me.nidx = Me.idx
                            dtRow("Thumbnail") = DBNull.Value
                            objMain.dtSearch.Tables(0).Rows.Add(dtRow)
                        Else
                            ' Hits whose path starts with "FD00000001" are not shown; instead
                            ' every document with that exact path is deleted from the index
                            ' through a separate reader.
                            Dim idxDir As Lucene.Net.Store.Directory = Lucene.Net.Store.FSDirectory.GetDirectory(strIdxPath, False)
                            Dim idxReader As Lucene.Net.Index.IndexReader = Lucene.Net.Index.IndexReader.Open(idxDir)
                            ' Unlock clears any write lock on the index directory so the delete
                            ' can proceed while the searcher is still open.
                            Lucene.Net.Index.IndexReader.Unlock(idxDir)
                            idxReader.Delete(New Lucene.Net.Index.Term("path", doc.Get("path")))
                            idxReader.Close()
                            idxDir.Close()
                        End If
                    End If
                End If
            End While
            Return ""
        Catch ex As Exception
            ' Any failure clears blnSearchCont and leaves the function without a Return, so the
            ' caller receives Nothing instead of "".
            blnSearchCont = False
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        Finally
            ' The searcher is closed on every exit, including the early returns for a stopped
            ' thread.
            If idxSearcher IsNot Nothing Then idxSearcher.Close()
        End Try
    End Function

    ''' <summary>
    ''' Relies on the image just appended to iconList being last; the new item uses that position as
    ''' both its value and its image index.
    ''' </summary>
    Private Sub AddIcon()
        Try
            objMain.iconCombo.Items.AddRange(New DevExpress.XtraEditors.Controls.ImageComboBoxItem() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", iconList.Images.Count - 1, iconList.Images.Count - 1)})
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Each combination of the date and size check boxes gets its own test; with both unchecked
    ''' every file passes. An exception leaves the Boolean at its default, False.
    ''' </summary>
    Public Function CheckDateSize(Optional ByVal strFileID As String = Nothing, Optional ByVal strFileSize As String = Nothing, Optional ByVal dtRow As DataRow = Nothing) As Boolean
        Try
            If cbkDate.Checked = True And cbkSize.Checked = False Then
                If checkDate(strFileID, dtRow) Then
                    Return True
                Else
                    Return False
                End If
            End If

            If cbkDate.Checked = True And cbkSize.Checked = True Then
                If checkDate(strFileID, dtRow) And checkSize(strFileSize) Then
                    Return True
                Else
                    Return False
                End If
            End If

            If cbkDate.Checked = False And cbkSize.Checked = True Then
                If checkSize(strFileSize) Then
                    Return True
                Else
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' The spinner is in KB and the file size in bytes: a value of 10 means 10240 bytes, so an
    ''' 8000-byte file fails "At least" and passes "At most". The size string is compared
    ''' numerically through implicit conversion.
    ''' </summary>
    Private Function checkSize(ByVal strFileSize As String) As Boolean
        Try
            If cbkSize.Checked = True Then
                If cmbSize.Text = "At least" Then
                    If strFileSize >= (spnSize.Text * 1024) Then
                        Return True
                    Else
                        Return False
                    End If
                ElseIf cmbSize.Text = "At most" Then
                    If strFileSize <= (spnSize.Text * 1024) Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Else
                Return True
            End If
        Catch ex As Exception
            ' A size or spinner text that cannot be converted makes the file fail the size filter.
            Return False
        End Try
    End Function

    Private Function checkDate(ByVal strFileID As String, Optional ByVal dtRow As DataRow = Nothing) As Boolean
        Dim cmdDate As FbCommand = Nothing
        Dim cnt As Int16
        Try
            ' The combo picks which date column is tested; if its text matches none of the three,
            ' strDateCon keeps whatever value it had before.
            If cmbDate.Text = "Access Date" Then
                strDateCon = "FILEACCESSEDDATE"
                strDateConFld = "FOLDERACCESSEDDATE"
            ElseIf cmbDate.Text = "Modified Date" Then
                strDateCon = "FILEMODIFIEDDATE"
                strDateConFld = "FOLDERMODIFIEDDATE"
            ElseIf cmbDate.Text = "Created Date" Then
                strDateCon = "FILECREATEDDATE"
                strDateConFld = "FOLDERCREATEDATE"
            End If
            cmdDate = New FbCommand
            cmdDate.Connection = fbcon
            ' A range mode runs from the start of the From day to 23:59 on the Through day.
            ' Without a DataRow it counts matching CONTAINER rows in Firebird, and with one it
            ' compares in memory.
            If rbtnDate.SelectedIndex = 0 Then
                If dtRow Is Nothing Then
                    ' The date bounds are formatted into the SQL text as MM/dd/yyyy literals,
                    ' while FileID is passed as a parameter, with Nothing sent as "".
                    cmdDate.CommandText = "SELECT count(*) FROM CONTAINER where " & strDateCon & ">= '" & Format(CDate(dtpFrom.Text.Trim), "MM/dd/yyyy 00:00:00") & "' AND " & strDateCon & " <=' " & Format(CDate(dtpThrough.Text), "MM/dd/yyyy 23:59:00") & "' and FileID = @FileID"
                    cmdDate.Parameters.Add("@FileID", If(strFileID, ""))
                    cnt = cmdDate.ExecuteScalar()
                    If cnt > 0 Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    ' The upper bound is 23:59:00, so a time later in that last minute falls
                    ' outside the range.
                    If CDate(dtRow(strDateCon)) >= CDate(dtpFrom.Text.Trim).Date And CDate(dtRow(strDateCon)) <= CDate(dtpThrough.Text.Trim).Date.AddHours(23).AddMinutes(59) Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            ElseIf rbtnDays.SelectedIndex = 0 Then
                If dtRow Is Nothing Then
                    cmdDate.CommandText = "SELECT count(*) FROM CONTAINER where " & strDateCon & ">= '" & Format(Microsoft.VisualBasic.DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "'  AND " & strDateCon & " <=' " & Format(Today.Date, "MM/dd/yyyy HH:mm:ss") & "' and FileID = @FileID"
                    cmdDate.Parameters.Add("@FileID", If(strFileID, ""))
                    cnt = cmdDate.ExecuteScalar()
                    If cnt > 0 Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    If CDate(dtRow(strDateCon)) >= Microsoft.VisualBasic.DateAdd(DateInterval.Day, -spnDays.Value, Today.Date) And CDate(dtRow(strDateCon)) <= Today.Date Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Else
                ' With neither mode selected the command is cancelled and the function returns the
                ' default False.
                cmdDate.Cancel()
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        Finally
            ' The command is disposed on every path; the shared connection fbcon stays open.
            If cmdDate IsNot Nothing Then cmdDate.Dispose()
        End Try
    End Function


End Class
