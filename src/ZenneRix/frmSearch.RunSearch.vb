' Runs the search form's document search on a worker thread. It chooses between fixed Firebird
' CONTAINER queries for saved searches and Lucene index queries built from the typed text.
' SearchResult_SU is the entry point: a saved search selected by blnSS and intSSno reads CONTAINER
' rows straight into FillRowResult, and any other search is checked and sent to AdvanceSearch or
' SearchIndexResult. SearchIndexResult builds strSearchText from the words under the OR/AND/phrase
' option and hands strSearchQuery to GetIndexResult, which filters Lucene hits into
' objMain.dtSearch. The search routines watch objMain.blnThread so they can stop early, and they
' pass UI work to objMain.Invoke.
Imports Lucene
Imports Lucene.Net
Imports Lucene.Net.Analysis
Imports Lucene.Net.QueryParsers
Imports Lucene.Net.Search
Imports Lucene.Net.Documents
Imports Lucene.Net.store

Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Imports FirebirdSql.Data.Firebird
Imports System.Windows.Forms
Imports System.IO


Partial Public Class frmSearch
    Inherits DevExpress.XtraEditors.XtraForm
#Region "Search"
    ''' <summary>
    ''' Entry point for a search run. A saved search returns early after its own query, while other
    ''' searches fall through to the shared cleanup at the end. Because every exit leaves through
    ''' the Try, the Finally invokes SetSaveSearch after each run, including Exit Sub, Return and
    ''' errors.
    ''' </summary>
    Public Sub SearchResult_SU() 'Searching Document 
        Try
            strSearchPath = strFolPath
            blnGroupDisp = False
            ' Nothing is searched unless objMain.blnThread is set. The cleanup and SetSaveSearch
            ' still run either way.
            If objMain.blnThread = True Then
                If blnSS = True Then
                    ' intSSno holds a string code, so it is compared with string literals. The
                    ' code "-1" lists the CONTAINER rows whose checkoutflg is '1'.
                    If intSSno = "-1" Then
                        Dim cmd As New FbCommand
                        cmd.Connection = fbcon
                        blnGroupDisp = False
                        cmd.CommandText = "select * from CONTAINER where checkoutflg='1'"
                        Dim dr As FbDataReader
                        dr = cmd.ExecuteReader
                        While dr.Read
                            Dim strID() As String = New String(1) {}
                            ' GetPath's result is split on '>', and part 0 is tested. Rows whose
                            ' part 0 begins with the fixed prefix FD00000001 are left out of the
                            ' result grid.
                            strID = GetPath(dr.Item("Fileid"), dr.Item("filename"), 0, Nothing).Split(New Char() {">"c})
                            If strID(0).StartsWith("FD00000001") = False Then
                                FillRowResult(dr, "FL", "", "FLNAME", False, strID)
                            End If
                        End While
                        ' The order here is reader and command released, flags reset, FillSearch
                        ' shows the rows, then the connection is reopened before memory is
                        ' trimmed. Exit Sub skips the shared cleanup below but not the Finally.
                        dr.Close()
                        cmd.Dispose()
                        blnSS = False
                        blnSearchCont = False
                        FillSearch()
                        CloseConnection()
                        OpenConnection()
                        optimizeMemory()
                        Exit Sub
                    ElseIf intSSno = "-3" Or intSSno = "-4" Or intSSno = "-5" Then
                        Dim cmd As New FbCommand
                        cmd.Connection = fbcon
                        blnGroupDisp = False
                        Dim dr As FbDataReader
                        If intSSno = "-4" Then
                            ' Code "-4" filters on creation date and ends the window at 23:59:00
                            ' yesterday. For example, with spnDays at 7 on the 10th, it covers the
                            ' 3rd at 00:00:00 through the 9th at 23:59:00. Dates are inserted as
                            ' MM/dd/yyyy text.
                            cmd.CommandText = "select * from CONTAINER where FILECREATEDDATE >='" & Format(DateAdd(DateInterval.Day, -(spnDays.Value), Now), "MM/dd/yyyy 00:00:00") & "'" & "   AND FILECREATEDDATE <='" & Format(DateAdd(DateInterval.Day, -1, Now), "MM/dd/yyyy 23:59:00") & "'"
                            dr = cmd.ExecuteReader
                        Else
                            ' Codes "-3" and "-5" use the same start as "-4" but end at 23:59:00
                            ' today. With spnDays at 7 on the 10th, that is the 3rd through the
                            ' 10th.
                            cmd.CommandText = "select * from CONTAINER where FILECREATEDDATE >='" & Format(DateAdd(DateInterval.Day, -(spnDays.Value), Now), "MM/dd/yyyy 00:00:00") & "'" & "   AND FILECREATEDDATE <='" & Format(Now, "MM/dd/yyyy 23:59:00") & "'"
                            dr = cmd.ExecuteReader
                        End If
                        While dr.Read
                            Dim strID() As String = New String(1) {}
                            strID = GetPath(dr.Item("Fileid"), dr.Item("filename"), 0, Nothing).Split(New Char() {">"c})
                            If strID(0).StartsWith("FD00000001") = False Then
                                FillRowResult(dr, "FL", "", "FLNAME", False, strID)
                            End If
                        End While
                        dr.Close()
                        cmd.Dispose()
                        blnSS = False
                        blnSearchCont = False
                        FillSearch()
                        CloseConnection()
                        OpenConnection()
                        optimizeMemory()
                        Exit Sub
                    ElseIf intSSno = "-2" Or intSSno = "-6" Then
                        Dim cmd As New FbCommand
                        cmd.Connection = fbcon
                        blnGroupDisp = False
                        ' Codes "-2" and "-6" use the same window as "-3" but filter on
                        ' FILEMODIFIEDDATE instead of the creation date.
                        cmd.CommandText = "select * from CONTAINER where FILEMODIFIEDDATE >='" & Format(DateAdd(DateInterval.Day, -(spnDays.Value), Now), "MM/dd/yyyy 00:00:00 ") & "'" & "   AND FILEMODIFIEDDATE <='" & Format(Now, "MM/dd/yyyy 23:59:00") & "'"
                        Dim dr As FbDataReader
                        dr = cmd.ExecuteReader
                        While dr.Read
                            Dim strID() As String = New String(1) {}
                            strID = GetPath(dr.Item("Fileid"), dr.Item("filename"), 0, Nothing).Split(New Char() {">"c})
                            If strID(0).StartsWith("FD00000001") = False Then
                                FillRowResult(dr, "FL", "", "FLNAME", False, strID)
                            End If
                        End While
                        dr.Close()
                        cmd.Dispose()
                        blnSS = False
                        blnSearchCont = False
                        FillSearch()
                        CloseConnection()
                        OpenConnection()
                        optimizeMemory()
                        Exit Sub
                    End If
                End If
                ' A text search runs only when at least one of the file name, description, content
                ' or version-note boxes is ticked.
                If cbkFileName.Checked = True Or cbkDescription.Checked = True Or cbkContent.Checked = True Or cbkVersionNote.Checked = True Then
                    If tbxSearchText.Text.Trim <> "" Then
                        ' The text is split on single spaces, so runs of spaces give empty
                        ' entries, and those entries are skipped.
                        Dim arrStr() As String = tbxSearchText.Text.Trim.Split(New Char() {" "c})
                        For i As Int16 = 0 To arrStr.Length - 1
                            If arrStr(i).ToString.Trim <> "" Then
                                ' The whole text is checked against the listed characters before
                                ' any query is built, and the search stops with message A126. They
                                ' are query parser syntax characters. "\" stays first: after "-" it
                                ' would make a range that takes in letters and digits.
                                If Checkstring(tbxSearchText.Text.Trim, "\~!&|^:'{}[]?()-+") = True Then
                                    ' The check inside the loop covers the whole text. The first
                                    ' non-empty word therefore decides, and the routine ends here
                                    ' without building a query.
                                    XtraMessageBox.Show(Me, Message("A126") + "' + - && || ! ( ) { } [ ] ^ ~ ? : \ ", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    blnSearchCont = False
                                    Exit Sub
                                End If
                            End If
                        Next
                        ' The literal text "*.*" together with advanced search and the file-name
                        ' box goes to AdvanceSearch. Any other text goes to the index.
                        If tbxSearchText.Text.Trim = "*.*" And blnAdvSearch = True And cbkFileName.Checked Then
                            AdvanceSearch()
                        Else
                            SearchIndexResult()
                        End If
                        ' DoEvents lets the form process pending messages before version notes are
                        ' searched.
                        System.Windows.Forms.Application.DoEvents()
                        If blnVer Then
                            Dim Bh1 As Display = AddressOf SearchAllVersionNote
                            ' When blnVer is set, SearchAllVersionNote runs on objMain's thread
                            ' through Invoke.
                            objMain.Invoke(Bh1)
                        End If
                    Else
                        ' Empty text with a field box ticked runs the advanced search if it is
                        ' enabled, and the index search otherwise. SearchIndexResult turns empty
                        ' text into "*.*".
                        If blnAdvSearch Then
                            AdvanceSearch()
                        Else
                            SearchIndexResult()
                        End If
                    End If
                ElseIf cbkFileName.Checked = False And cbkDescription.Checked = False And cbkContent.Checked = False And cbkVersionNote.Checked = False And blnAdvSearch = True Then
                    AdvanceSearch()
                ElseIf cbkFileName.Checked = False And cbkDescription.Checked = False And cbkContent.Checked = False And cbkVersionNote.Checked = False And blnAdvSearch = False Then
                    ' With no field box ticked and no advanced search, btnSS is disabled. A date
                    ' or size filter alone then forces the file-name box on so the index search
                    ' has a field. With no filter at all, message A129 is shown.
                    objMain.btnSS.Enabled = False
                    If cbkDate.Checked = True Or cbkSize.Checked = True Then
                        cbkFileName.Checked = True
                        SearchIndexResult()
                    Else
                        XtraMessageBox.Show(Me, Message("A129"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If
            ' Shared cleanup for searches that did not exit early. It mirrors the sequence in the
            ' saved-search branches.
            blnSearchCont = False
            FillSearch()
            CloseConnection()
            OpenConnection()
            optimizeMemory()
            Return
        Catch ex As Exception
            ' On an error only blnSearchCont is reset. FillSearch and the reconnect are skipped,
            ' and the trace is shown only when Show_Error is set.
            blnSearchCont = False
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
            Dim Bh As Display = AddressOf SetSaveSearch
            objMain.Invoke(Bh)
        End Try
    End Sub
    ''' <summary>
    ''' Scans every CONTAINER row and passes to FillRowResult only the rows inside the current
    ''' folder that satisfy CheckDateSize. Clearing objMain.blnThread stops the scan, and the
    ''' Finally still closes the reader.
    ''' </summary>
    Private Sub SeachbyDateSize()
        Dim cmdPath As New FbCommand
        Dim odr As FbDataReader = Nothing
        Try
            Dim strID() As String = New String(1) {}
            cmdPath.Connection = fbcon
            cmdPath.CommandText = "Select * from CONTAINER"
            odr = cmdPath.ExecuteReader
            While odr.Read
                If objMain.blnThread = False Then
                    Exit Sub
                End If
                strID = GetPath(odr.Item("fileid"), odr.Item("filename"), 0, Nothing).Split(New Char() {">"c})
                ' GetPath's part 0 equal to the text "False" marks a row that cannot be placed,
                ' and such rows are skipped.
                If strID(0).ToString.Trim <> "False" Then
                    ' With an empty strFolPath, InStr against an empty string returns 1. The
                    ' folder test therefore accepts every row, and only the prefix check filters.
                    ' Substring(0, 10) throws on a shorter part 0, and the Catch below handles it.
                    If strFolPath = "" And strID(0).ToString.Substring(0, 10) <> "FD00000001" Then
                        If InStr(strID(0), strFolPath) Then
                            ' Only the first ten characters of Fileid go to CheckDateSize,
                            ' together with the row's FILESIZE.
                            If CheckDateSize(odr.Item("Fileid").ToString.Substring(0, 10), odr.Item("FILESIZE"), Nothing) Then
                                FillRowResult(odr, "FL", "PP", "PP", False, Nothing)
                            End If

                        End If
                    ElseIf strID(0).ToString.Substring(0, 10) <> "FD00000001" And InStr(strID(0), strFolPath) Then
                        If CheckDateSize(odr.Item("Fileid").ToString.Substring(0, 10), odr.Item("FILESIZE"), Nothing) Then
                            FillRowResult(odr, "FL", "PP", "PP", False, Nothing)
                        End If
                    End If
                End If

            End While
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
            If odr IsNot Nothing Then odr.Close()
            cmdPath.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Builds strSearchText from the typed words according to rbtnOpt, then runs SetSearchQuery and
    ''' GetIndexResult and shows strLabel on clsSr.
    ''' </summary>
    Public Sub SearchIndexResult()
        Try

            If objMain.blnThread = True Then
                ' Invoke is synchronous, so SetValue has written "*.*" into the box before the
                ' text is split on the next line.
                If tbxSearchText.Text.Trim = "" Then
                    Dim Bh1 As Display = AddressOf SetValue
                    objMain.Invoke(Bh1)
                End If
                Dim arrStr() As String = tbxSearchText.Text.Trim.Split(New Char() {" "c})
                ' Option 0 joins the words with OR.
                If rbtnOpt.SelectedIndex = 0 Then 'Or
                    Dim strTmp As String
                    Dim ch As Int16
                    For i As Int16 = 0 To arrStr.Length - 1
                        If arrStr(i).ToString.Trim <> "" Then

                            ' A word with a leading '*' becomes a set of alternatives: one for
                            ' each letter A–Z, each digit 0–9, and @ $ _ %. For example, "*doc"
                            ' becomes "A*doc OR B*doc … OR Z*doc 0*doc 1*doc … 9*doc OR @*doc OR
                            ' $*doc OR _*doc OR %*doc". The digit alternatives are joined by
                            ' spaces, not OR.
                            If arrStr(i).Substring(0, 1) = "*" Then
                                strTmp = arrStr(i)
                                ch = Asc("A")
                                Do While ch <= Asc("Z")
                                    If ch = Asc("A") Then
                                        arrStr(i) = Chr(ch) + "*" + strTmp.ToString.Substring(1)
                                    Else
                                        arrStr(i) = arrStr(i) + " OR " + Chr(ch) + "*" + strTmp.ToString.Substring(1)
                                    End If
                                    ch = ch + 1
                                Loop
                                ch = 0
                                Do While ch <= 9
                                    arrStr(i) = arrStr(i) + " " + CStr(ch) + "*" + strTmp.ToString.Substring(1)
                                    ch = ch + 1
                                Loop
                                arrStr(i) = arrStr(i) + " OR " + "@*" + strTmp.ToString.Substring(1)
                                arrStr(i) = arrStr(i) + " OR " + "$*" + strTmp.ToString.Substring(1)
                                arrStr(i) = arrStr(i) + " OR " + "_*" + strTmp.ToString.Substring(1)
                                arrStr(i) = arrStr(i) + " OR " + "%*" + strTmp.ToString.Substring(1)
                            End If
                            ' Any word without a '*' gets one appended, so it matches as a prefix.
                            ' For example, "report plan" becomes "report* OR plan*". The first
                            ' word starts the string fresh, and later words are appended.
                            If i = 0 Then
                                If InStr(arrStr(i), "*") = 0 Then
                                    strSearchText = arrStr(i) + "*"
                                Else
                                    strSearchText = arrStr(i)
                                End If
                            Else
                                If InStr(arrStr(i), "*") = 0 Then
                                    strSearchText = strSearchText + " OR " + arrStr(i) + "*"
                                Else
                                    strSearchText = strSearchText + " OR " + arrStr(i)
                                End If
                            End If

                        End If
                    Next
                ElseIf rbtnOpt.SelectedIndex = 1 Then 'And
                    ' Option 1 joins the words with AND and resets strSearchText first, because
                    ' empty words are skipped here.
                    strSearchText = ""
                    For i As Int16 = 0 To arrStr.Length - 1
                        If arrStr(i).ToString.Trim <> "" Then
                            ' All leading asterisks are removed, so "**plan" becomes "plan". This
                            ' branch does not expand them as the OR branch does.
                            Do While arrStr(i).ToString.StartsWith("*")
                                If arrStr(i).ToString.Substring(0, 1) = "*" Then
                                    arrStr(i) = arrStr(i).Remove(0, 1)
                                End If
                            Loop
                            ' A word made only of asterisks ends up empty and adds nothing. The
                            ' first word that is kept starts the string, and "a b" becomes "a* AND
                            ' b*".
                            If arrStr(i) = "" Then
                            ElseIf strSearchText = "" Then
                                If InStr(arrStr(i), "*") = 0 Then
                                    strSearchText = arrStr(i) + "*"
                                Else
                                    strSearchText = arrStr(i)
                                End If
                            Else
                                If InStr(arrStr(i), "*") = 0 Then
                                    strSearchText = strSearchText + " AND " + arrStr(i) + "*"
                                Else
                                    strSearchText = strSearchText + " AND " + arrStr(i)
                                End If
                            End If

                        End If
                    Next
                ElseIf rbtnOpt.SelectedIndex = 2 Then 'n
                    ' Option 2 quotes the whole untrimmed text as one phrase with '*' before the
                    ' closing quote. For example, annual plan becomes "annual plan*".
                    strSearchText = """" + tbxSearchText.Text + "*" + """"
                End If
                ' SetSearchQuery runs before strSearchQuery is read, so the query uses the text
                ' built above.
                SetSearchQuery()
                blnSearchCont = False
                GetIndexResult(strSearchQuery)
                clsSr.lblSearchCond.Text = strLabel
            End If

        Catch ex As Exception
            blnSearchCont = False
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Runs on objMain's thread through Invoke. Any error while setting the text is ignored.
    ''' </summary>
    Private Sub SetValue()
        Try
            tbxSearchText.Text = "*.*"
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Parses strCond over the fields in strFld with StandardAnalyzer and runs it against the
    ''' Lucene index at strIdxPath. It then turns each qualifying hit into a row of
    ''' objMain.dtSearch, with dates read from CONTAINER and an icon index. The searcher is closed
    ''' in the Finally, early returns included.
    ''' </summary>
    Public Function GetIndexResult(ByVal strCond As String, ByVal strFld() As String, ByVal intFlag() As Integer) As String
        'Searching Index file
        Dim Searchr As IndexSearcher = Nothing
        Try
            ' A missing segments file means there is no index yet, so the function returns before
            ' any searcher is opened.
            If Not System.IO.File.Exists(strIdxPath & "\segments") Then
                Return ""
            End If
            Searchr = New IndexSearcher(strIdxPath)
            Dim Querys As Query
            ' Several fields go through MultiFieldQueryParser and a single field through
            ' QueryParser. An empty strFld makes strFld(0) throw, and the Catch handles it.
            If strFld.Length > 1 Then
                Querys = MultiFieldQueryParser.Parse(strCond, strFld, New Lucene.Net.Analysis.Standard.StandardAnalyzer())
            Else
                Querys = QueryParser.Parse(strCond, strFld(0), New Lucene.Net.Analysis.Standard.StandardAnalyzer())
            End If
            Dim ResultHits As Hits = Searchr.Search(Querys)
            Dim cnt As Integer = 0
            Dim jcnt As Integer = 0
            Dim intMDI As Integer = 0
            Dim dr As FbDataReader
            Dim cmd As FbCommand
            Dim strID() As String = New String(2) {}
            ' The VB bound gives Length+1 slots. Each hit, before any filtering, is stored as
            ' "name>fullpath>size>score>". For example, C:\d\a.txt gives "a.txt>C:\d\a.txt>…".
            Dim fileArr(ResultHits.Length()) As String
            Dim blnCheckedOut As Boolean
            blnGroupDisp = False
            While cnt < ResultHits.Length()
                If objMain.blnThread = False Then
                    Return ""
                End If
                Dim DocSearch As Document = ResultHits.Doc(cnt)
                fileArr(jcnt) = DocSearch.Get("filename").Substring(DocSearch.Get("filename").LastIndexOf("\") + 1).ToString & ">" & DocSearch.Get("filename") & ">" & DocSearch.Get("size") & ">" & ResultHits.Score(cnt) & ">"
                jcnt = jcnt + 1
                ' Interlocked.Increment moves cnt to the next hit. The Math.Min result is
                ' discarded.
                Math.Min(System.Threading.Interlocked.Increment(cnt), cnt - 1)
                ' A hit is kept only when its path contains strFolPath, and an empty strFolPath
                ' matches every hit. It must also pass both CheckDateSize and checkAdvSearch.
                If Not InStr(DocSearch.Get("path"), strFolPath) = 0 Then

                    If CheckDateSize(DocSearch.Get("fileid"), DocSearch.Get("size"), Nothing) = True And (checkAdvSearch(DocSearch.Get("fileid"))) = True Then
                        strID = GetPath(DocSearch.Get("fileid"), DocSearch.Get("filename"), 0, Nothing).Split(New Char() {">"c})
                        ' GetPath returning "False" drops the hit without touching the database.
                        If Not strID(0) = "False" Then
                            cmd = New FbCommand
                            cmd.Connection = fbcon
                            ' The dates come from CONTAINER through a parameterised query keyed on
                            ' file ID and file name.
                            cmd.CommandText = "select FILECREATEDDATE,FILEMODIFIEDDATE ,FILEACCESSEDDATE,FILESIZE FROM CONTAINER where FileID =@fileid and filename =@filename"
                            cmd.Parameters.Add(New FbParameter("@fileid", DocSearch.Get("fileid")))
                            cmd.Parameters.Add(New FbParameter("@filename", DocSearch.Get("filename")))
                            dr = cmd.ExecuteReader
                            ' Hits whose part 0 starts with FD00000001 are not listed. Instead,
                            ' the else branch removes them from the index.
                            If strID(0).ToString.Substring(0, 10) <> "FD00000001" Then
                                If ((btnEditPath.Text.Trim()) <> "Melranex") Then
                                    dtRow = objMain.dtSearch.Tables(0).NewRow()
                                    dtRow(0) = DocSearch.Get("filename")
                                    dtRow(1) = DocSearch.Get("desc")
                                    dtRow(2) = strID(1)
                                    dtRow(8) = strID(0)
                                    dtRow(3) = DocSearch.Get("size")
                                    ' If several CONTAINER rows match, the dates from the last row
                                    ' are the ones kept.
                                    Do While dr.Read()
                                        dtRow(4) = dr.Item("FILECREATEDDATE")
                                        dtRow(5) = dr.Item("FILEMODIFIEDDATE")
                                        dtRow(6) = dr.Item("FILEACCESSEDDATE")
                                    Loop
                                    dtRow(12) = "b"
                                    dtRow(9) = DocSearch.Get("fileid")
                                ElseIf ((btnEditPath.Text.Trim()) = "Melranex") Then
                                    dtRow = objMain.dtSearch.Tables(0).NewRow()
                                    dtRow(0) = DocSearch.Get("filename")
                                    dtRow(1) = DocSearch.Get("desc")
                                    dtRow(2) = strID(1)
                                    dtRow(8) = strID(0)
                                    dtRow(3) = DocSearch.Get("size")
                                    Do While dr.Read()
                                        dtRow(4) = dr.Item("FILECREATEDDATE")
                                        dtRow(5) = dr.Item("FILEMODIFIEDDATE")
                                        dtRow(6) = dr.Item("FILEACCESSEDDATE")
                                    Loop
                                    dtRow(12) = "b"
                                    dtRow(9) = DocSearch.Get("fileid")
                                End If
                                cmd.Dispose()
                                dr.Close()
                                ' Size is shown in KB rounded by CInt, with a floor of 1. A string
                                ' compared with a number is compared as a number, so a size of 300
                                ' gives 0 and shows "1 KB", while 5000 gives 4.88→5 and shows "5
                                ' KB".
                                If CInt(Val(DocSearch.Get("size")) / 1024).ToString >= 1 Then
                                    dtRow(11) = CInt(Val(DocSearch.Get("size")) / 1024).ToString & " KB"
                                Else
                                    dtRow(11) = "1" & " KB"
                                End If
                                blnCheckedOut = objmyimg.IsCheckOut(dtRow(9))
                                ' The icon key is the file extension plus "me" or "OutOthers" when
                                ' the file is checked out. A name without a dot uses the fixed key
                                ' "Dirgh".
                                ext = DocSearch.Get("filename")
                                Dim ext_name As String
                                If InStr(ext, ".") > 0 Then
                                    ext_name = ext.Substring(ext.LastIndexOf("."))
                                    ext = ext.Substring(ext.LastIndexOf("."))
                                Else
                                    ext = "Dirgh"
                                    ext_name = "Dirgh"
                                End If
                                Dim blnChkOut As Boolean = objmyimg.IsCheckOutbyMe(dtRow(9))
                                If blnCheckedOut Then
                                    If blnChkOut = True Then
                                        ext = ext & "me"
                                    Else
                                        ext = ext & "OutOthers"
                                    End If
                                End If
                                ' IconArray and iconList grow together, so a key's position in
                                ' IconArray is also its image index. An unknown key adds an image,
                                ' a combo item and a key in one step.
                                nidx = IconArray.IndexOf(ext)
                                If nidx = -1 Then
                                    If blnCheckedOut Then
                                        If blnChkOut = True Then
                                            iconList.Images.Add(objmyimg.GetDefaultIcon(ext_name, IconType.Selectedcheck, True))
                                            IconArray.Add(ext_name & "me")
                                        Else
                                            iconList.Images.Add(objmyimg.GetDefaultIcon(ext_name, IconType.CheckoutOthers, True))
                                            IconArray.Add(ext_name & "OutOthers")
                                        End If
                                        iconList.ColorDepth = ColorDepth.Depth32Bit
                                    Else
                                        iconList.Images.Add(objmyimg.GetDefaultIcon(ext_name, IconType.select_file, True))
                                        iconList.ColorDepth = ColorDepth.Depth32Bit
                                        IconArray.Add(ext_name)
                                    End If
                                    objMain.iconCombo.SmallImages = iconList
                                    objMain.iconCombo.Items.AddRange(New DevExpress.XtraEditors.Controls.ImageComboBoxItem() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", iconList.Images.Count - 1, iconList.Images.Count - 1)})
                                    ' The new key was appended last, so Count-1 is the index of
                                    ' the image just added.
                                    nidx = IconArray.Count - 1
                                End If
                                dtRow(10) = nidx
                                ' Once dtRow(10) holds the icon index, nidx is reset to idx.
                                nidx = idx
                                objMain.dtSearch.Tables(0).Rows.Add(dtRow)
                            Else
                                ' The reader and command are released first. The index lock is
                                ' then cleared and every document whose "path" term equals this
                                ' hit's path is deleted through an IndexReader.
                                dr.Close()
                                cmd.Dispose()
                                Dim Dir As Store.Directory
                                Dir = Store.FSDirectory.GetDirectory(strIdxPath, False)
                                Dim Read As Index.IndexReader
                                Read = Index.IndexReader.Open(Dir)
                                Index.IndexReader.Unlock(Dir)
                                Read.Delete(New Index.Term("path", DocSearch.Get("path")))
                                Read.Close()
                                Dir.Close()
                            End If
                        End If
                    End If
                End If
            End While
        Catch ex As Exception
            blnSearchCont = False
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
            ' The searcher is closed here on every exit, including the Return when the thread flag
            ' is cleared.
            If Searchr IsNot Nothing Then Searchr.Close()
        End Try
    End Function
#End Region
End Class
