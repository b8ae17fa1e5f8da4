' Runs a search started from this dialog and fills the shared result table objMain.dtSearch with
' one row per matching file. SearchAllVersionNote turns the search box text into a LIKE filter on
' version notes and looks up each hit's folder path with the GETPATH stored procedure. It filters
' hits by folder, date, size and profile, then passes the reader to FillRowResult, which maps its
' columns into a new table row, picks or creates an icon index, and adds the row. Both methods
' work only while objMain.blnThread is True, which btnResult_Click_1 sets before it starts the
' worker thread running SearchResult_SU. btnAdvSearch_Click shows or hides the profile panel and
' sets blnAdvSearch, which changes the text FillRowResult writes into the match column.
Imports vb = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Data
Imports FirebirdSql.Data.Firebird
Imports System.Drawing
Imports System.Threading
Partial Public Class frmSearch
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Builds one result row only when strOption is "FL"; strDesc "" gives a file or version row
    ''' and "PP" gives a profile row. The columns are: 0 name, 1 description, 2 and 8 path parts, 3
    ''' size, 4 to 6 created, modified and accessed dates, 7 match reason, 9 file ID, 10 icon index,
    ''' 11 size text and 12 "c". dtRow is not declared here, so the row being built is shared with
    ''' the rest of the form.
    ''' </summary>
    Sub FillRowResult(ByVal fbdrSearch As DataRow, ByVal strOption As String, ByVal strDesc As String, ByVal strFDFL As String, Optional ByVal blnVerCheck As Boolean = False, Optional ByVal strPathArray() As String = Nothing)
        Try
            ' Once blnThread is False the search has been stopped, and nothing more is added.
            If objMain.blnThread = True Then


                Dim strPathAr As String()

                ' A path array supplied by the caller is used as it stands; the version branch
                ' below builds its own array from GetPath instead.
                If strPathArray Is Nothing Then

                Else
                    strPathAr = strPathArray

                End If
                If strOption = "FL" Then
                    If strDesc.Trim = "" Then

                        ' NewRow only gives a row with the table's schema; the row joins the table
                        ' at the Rows.Add further down.
                        dtRow = objMain.dtSearch.Tables(0).NewRow()

                        If Not blnVerCheck Then
                            dtRow(0) = fbdrSearch("FILENAME")
                            dtRow(1) = fbdrSearch("FILEDESC")
                            dtRow(5) = fbdrSearch("FILEMODIFIEDDATE")
                            dtRow(6) = fbdrSearch("FILEACCESSEDDATE")
                            dtRow(4) = fbdrSearch("FILECREATEDDATE")
                        Else
                            ' For a version hit, the first 10 characters of FILEID are the
                            ' container's ID, so the name comes from CONTAINER. GetPath's result
                            ' is split on ">": element 0 goes to column 8 and element 1 to column
                            ' 2.
                            Dim fbCmd As New FbCommand
                            fbCmd.Connection = fbcon
                            fbCmd.CommandText = "select FILENAME FROM CONTAINER WHERE FILEID = @FID"
                            fbCmd.Parameters.Add("@FID", fbdrSearch("FILEID").ToString.Substring(0, 10))
                            Dim strFileName As String
                            strFileName = fbCmd.ExecuteScalar
                            strPathAr = Split(GetPath(fbdrSearch("FILEID"), strFileName, 0, Nothing), ">")
                            ' If ExecuteScalar finds no container row, the name, date and path
                            ' columns stay unset and only the size and ID are filled.
                            If Not strFileName Is Nothing Then
                                dtRow(0) = strFileName.ToString
                                dtRow(1) = ""
                                dtRow(5) = ""
                                dtRow(4) = fbdrSearch("FILECREATEDATE")
                                dtRow(2) = strPathAr(1)
                                dtRow(8) = strPathAr(0)
                                dtRow(6) = ""
                            End If
                            fbCmd.Dispose()

                        End If
                        dtRow(3) = fbdrSearch("FILESIZE")
                        dtRow(9) = fbdrSearch("FILEID")

                        ' strFDFL records which field matched, and a display label for it goes
                        ' into column 7.
                        If strFDFL = "FLNAME" Then
                            dtRow(7) = "FILENAME"
                        ElseIf strFDFL = "DESCRIPTION" Then
                            dtRow(7) = "DESCRIPTION"
                        ElseIf strFDFL = "VER" Then
                            dtRow(7) = "VERSION NOTE"
                        End If

                        ' When no field checkbox is ticked, the match column shows the search
                        ' condition instead. In profile mode the profile name is appended, so a
                        ' condition "X" and profile "Y" give "X Profile = Y".
                        If Me.cbkFileName.Checked = False And Me.cbkDescription.Checked = False And Me.cbkContent.Checked = False And Me.cbkVersionNote.Checked = False And blnAdvSearch = False Then
                            dtRow(7) = strSerchCond

                        ElseIf Me.cbkFileName.Checked = False And Me.cbkDescription.Checked = False And Me.cbkContent.Checked = False And Me.cbkVersionNote.Checked = False And blnAdvSearch = True Then
                            dtRow(7) = strSerchCond & " Profile = " & Me.cmbProfile.Text
                        End If


                    ElseIf strDesc.Trim = "PP" Then


                        ' Profile rows take every column from the data row and the path parts from
                        ' strPathAr, elements 0 and 1. Column 7 reads "PROFILE" unless the rule
                        ' below replaces it.
                        dtRow = objMain.dtSearch.Tables(0).NewRow()

                        dtRow(0) = fbdrSearch("FILENAME")
                        dtRow(1) = fbdrSearch("FILEDESC")
                        If strPathAr.Length > 0 Then
                            dtRow(2) = strPathAr(1)
                            dtRow(8) = strPathAr(0)
                        End If

                        dtRow(3) = fbdrSearch("FILESIZE")
                        dtRow(4) = fbdrSearch("FILECREATEDDATE")
                        dtRow(5) = fbdrSearch("FILEMODIFIEDDATE")
                        dtRow(6) = fbdrSearch("FILEACCESSEDDATE")
                        dtRow(7) = "PROFILE"
                        If Me.cbkFileName.Checked = False And Me.cbkDescription.Checked = False And Me.cbkContent.Checked = False And Me.cbkVersionNote.Checked = False And blnAdvSearch = False Then
                            dtRow(7) = strSerchCond

                        ElseIf Me.cbkFileName.Checked = False And Me.cbkDescription.Checked = False And Me.cbkContent.Checked = False And Me.cbkVersionNote.Checked = False And blnAdvSearch = True Then
                            dtRow(7) = strSerchCond & " Profile = " & Me.cmbProfile.Text
                        End If

                        dtRow(9) = fbdrSearch("FILEID")

                    End If
                    Dim Checkout As Boolean
                    ' A Checkoutflg of 1 marks the file as checked out, and that selects a
                    ' different icon.
                    If fbdrSearch("Checkoutflg") = 1 Then
                        Checkout = True
                    Else
                        Checkout = False
                    End If
                    Dim ipos As Integer
                    ' The extension is taken from the last dot and keeps the dot, so
                    ' "report.v1.pdf" gives ".pdf". A name with no dot uses the key "Norvatro".
                    ext = dtRow(0)
                    Dim ext1 As String
                    If InStr(ext, ".") > 0 Then
                        ext1 = ext.Substring(ext.LastIndexOf("."))
                        ext = ext.Substring(ext.LastIndexOf("."))
                    Else
                        ext = "Norvatro"
                        ext1 = "Norvatro"
                    End If


                    Dim Purchase As Boolean
                    Purchase = True
                    ' A checked-out file gets its own icon key by adding a suffix to the
                    ' extension. ".pdf" becomes ".pdfme", so it is cached apart from the plain
                    ' ".pdf" icon.
                    If Checkout = True Then
                        If Purchase = True Then
                            ext = ext & "me"
                        Else
                            ext = ext & "OutOthers"
                        End If
                    End If

                    ' IconArray and iconList.Images grow together, one key and one image at a
                    ' time, so a key's position is also its image index. An unknown key adds an
                    ' image from GetDefaultIcon, its key and a combo item for that image, and the
                    ' new last index is used.
                    nidx = IconArray.IndexOf(ext)
                    If nidx = -1 Then
                        If Checkout = True Then
                            If Purchase = True Then
                                iconList.Images.Add(objmyimg.GetDefaultIcon(ext1, 2, True))
                                IconArray.Add(ext1 & "me")
                            Else
                                iconList.Images.Add(objmyimg.GetDefaultIcon(ext1, 1, True))
                                IconArray.Add(ext1 & "OutOthers")
                            End If
                            iconList.ColorDepth = ColorDepth.Depth32Bit
                        Else
                            iconList.Images.Add(objmyimg.GetDefaultIcon(ext1, IconType.select_file, True))
                            iconList.ColorDepth = ColorDepth.Depth32Bit
                            IconArray.Add(ext1)
                        End If
                        objMain.iconCombo.SmallImages = iconList
                        Try
                            ' A failure to add the combo item is ignored, so the row still gets
                            ' its icon index.
                            objMain.iconCombo.Items.AddRange(New Object() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", iconList.Images.Count - 1, iconList.Images.Count - 1)})
                        Catch ex As Exception
                        End Try
                        nidx = IconArray.Count - 1
                    End If
                    ' Column 10 keeps the icon index. The shared nidx is then set back to idx.
                    dtRow(10) = nidx

                    nidx = idx

                    ' Size is bytes divided by 1024 and rounded by CInt. 5000 bytes gives 4.88 and
                    ' shows "5 KB"; 300 bytes gives 0, which fails the check and shows "1 KB".
                    If (CInt(Val(fbdrSearch("FILESIZE")) / 1024)).ToString >= 1 Then
                        dtRow(11) = (CInt(Val(fbdrSearch("FILESIZE")) / 1024)).ToString + " KB"
                    Else
                        dtRow(11) = "1 KB"
                    End If
                    dtRow(12) = "c"

                End If
                Try
                    ' Add errors are shown only when Show_Error is set; otherwise the row is
                    ' silently dropped.
                    objMain.dtSearch.Tables(0).Rows.Add(dtRow)

                Catch ex As Exception
                    If Show_Error Then MessageBox.Show(ex.ToString)
                End Try
            End If

        Catch ex As Exception

            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Searches version notes for the words in the search box. Any-word mode joins the words with
    ''' OR and removes asterisks, and all-words mode joins them with AND. Words are uppercased and
    ''' single quotes are doubled, so "alpha beta" in any-word mode gives two "like '%ALPHA%'"-style
    ''' terms joined by Or. Phrase mode adds no % wildcards, so the whole note must equal the text,
    ''' ignoring case.
    ''' </summary>
    Sub SearchAllVersionNote()
        Try
            Dim fbcmd As FbCommand
            Dim fbdrSearch As FbDataReader
            Dim strKeyword As String
            Dim j As Short
            Dim strttsearch() As String
            Dim arrL(2) As String
            Dim strMul As String
            If tbxSearchText.Text <> "" Then

                strttsearch = tbxSearchText.Text.Trim.Split(" ")

                If rbtnOpt.SelectedIndex = 0 Then  '' IS ANY WORD
                    For j = 0 To strttsearch.Length - 1
                        strttsearch(j) = Replace(strttsearch(j), "*", "")
                        If j = 0 Then
                            strMul = "UPPER(fileversion.VersionNote) like '%" & UCase(Replace(strttsearch(j), "'", "''")) & "%'"
                        Else
                            strMul = strMul + " Or UPPER(fileversion.VersionNote) like '%" & UCase(Replace(strttsearch(j), "'", "''")) & "%'"
                        End If
                    Next
                ElseIf rbtnOpt.SelectedIndex = 1 Then  '' IS ALL WORD
                    For j = 0 To strttsearch.Length - 1

                        If j = 0 Then
                            strMul = "UPPER(fileversion.VersionNote) like '%" & UCase(Replace(strttsearch(j), "'", "''")) & "%'"
                        Else
                            strMul = strMul + " AND UPPER(fileversion.VersionNote) like '%" & UCase(Replace(strttsearch(j), "'", "''")) & "%'"
                        End If

                    Next
                ElseIf rbtnOpt.SelectedIndex = 2 Then  '' IS PHRESE
                    strMul = " UPPER(fileversion.VersionNote) like '" & UCase(Replace(tbxSearchText.Text, "'", "''")) & "'"
                End If


            End If
            Application.DoEvents()
            fbcmd = New FbCommand
            fbcmd.Connection = fbcon

            ' Each version is joined to its container by matching container.Fileid against the
            ' first 10 characters of fileversion.fileid.
            fbcmd.CommandText = "Select fileversion.fileid," & _
                    "Container.filename, fileversion.filesize,fileversion.versionnote,fileversion.FileCreateDate  from fileversion,CONTAINER " & _
                    " where (" & strMul & ") and container.Fileid = substrlen(fileversion.fileid,1,10)"
            fbdrSearch = fbcmd.ExecuteReader
            Try
            Application.DoEvents()
            ' For each hit, GETPATH is called with the container ID and its first column is split
            ' on ">". If GETPATH returns no row, arrL keeps the previous hit's value.
            While fbdrSearch.Read
                Dim fbcmd2 As New FbCommand
                fbcmd2.Parameters.Clear()
                fbcmd2.CommandText = "GETPATH"
                fbcmd2.Connection = fbcon
                fbcmd2.CommandType = CommandType.StoredProcedure
                fbcmd2.Parameters.Add("@FID", fbdrSearch("FILEID").ToString.Substring(0, 10))
                Dim fbdr2 As FbDataReader
                fbdr2 = fbcmd2.ExecuteReader

                If fbdr2.Read = True Then
                    arrL = fbdr2(0).ToString.Split(">")
                End If
                fbdr2.Close()
                fbcmd2.Dispose()
                ' The stop flag is checked once per hit, so stopping ends the loop at the next row
                ' read.
                If objMain.blnThread = False Then Exit While


                ' Paths whose first 10 characters are "FD00000001" are always skipped. Otherwise
                ' the path must contain strFolPath, and an empty strFolPath lets any non-empty
                ' path through because InStr then returns 1. CheckDateSize and checkAdvSearch must
                ' both return True; with And, both are always called.
                If strFolPath = "" And Not arrL(0).ToString.Substring(0, 10) = "FD00000001" Then
                    If InStr(arrL(0), strFolPath) <> 0 Then

                        If CheckDateSize(fbdrSearch("Fileid").ToString.Substring(0, 10), fbdrSearch("FILESIZE"), Nothing) = True And checkAdvSearch(fbdrSearch("FILEID").ToString.Substring(0, 10)) Then
                            FillRowResult(fbdrSearch, "FL", "", "", True)
                        End If
                    End If
                ElseIf InStr(arrL(0), strFolPath) <> 0 And Not arrL(0).ToString.Substring(0, 10) = "FD00000001" Then

                    If CheckDateSize(fbdrSearch("Fileid").ToString.Substring(0, 10), fbdrSearch("FILESIZE"), Nothing) = True And checkAdvSearch(fbdrSearch("FILEID").ToString.Substring(0, 10)) Then
                        FillRowResult(fbdrSearch, "FL", "", "", True)
                    End If
                End If

            End While
            Finally
            fbdrSearch.Close()
            fbcmd.Dispose()
            End Try
        Catch ex As Exception

            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The button's own text tells which state the form is in. Showing the profile panel makes the
    ''' form 492 high and always enables Result. Hiding it makes the form 325 high and enables
    ''' Result only if there is search text or an owner, checkout, date or size criterion.
    ''' </summary>
    Sub btnAdvSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdvSearch.Click

        Try
            If btnAdvSearch.Text = "&Profile Search" Then
                Me.Height = 492
                gbxAdvSearch.Visible = True
                Me.blnAdvSearch = True
                Me.btnResult.Enabled = True
                btnAdvSearch.Text = "Hide &Profile"
                btnAdvSearch.Image = ImageCollection(0)

            ElseIf btnAdvSearch.Text = "Hide &Profile" Then
                Me.Height = 325
                gbxAdvSearch.Visible = False
                Me.blnAdvSearch = False
                btnAdvSearch.Text = "&Profile Search"
                btnAdvSearch.Image = ImageCollection(1)

                If Not tbxSearchText.Text.Trim = "" Then
                    btnResult.Enabled = True
                Else
                    If cmbOwner.Text <> "" Or cmbCheckOut.Text <> "" Or cbkDate.Checked = True Or cbkSize.Checked = True Then
                        btnResult.Enabled = True
                    Else
                        btnResult.Enabled = False
                    End If
                End If
            End If

        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)

        End Try
    End Sub

    ''' <summary>
    ''' Starts a search. A tab is chosen first: the Search tab if selectTabPage finds it, otherwise
    ''' the last tab, and the last tab also whenever the current tab is tagged "&lt;New Tab&gt;".
    ''' FillTabPage runs before the clsSearch view is created on that tab. A saved search with
    ''' intSSno "-1" or "-2" passes True as the second clsSearch argument. Grouped display is turned
    ''' on only when a name, description or version-note checkbox is ticked and the search text is
    ''' not blank.
    ''' </summary>
    Sub btnResult_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResult.Click

        Try
            Cursor = Cursors.WaitCursor
            objMain.trvSearch.Enabled = False
            If objMain.tabcMain.SelectedTabPage.Tag.ToString <> "<New Tab>" Then
                If objMain.selectTabPage("Search") = False Then

                    objMain.tabcMain.SelectedTabPage = objMain.tabcMain.TabPages(objMain.tabcMain.TabPages.Count - 1)

                End If
            Else
                objMain.tabcMain.SelectedTabPage = objMain.tabcMain.TabPages(objMain.tabcMain.TabPages.Count - 1)
            End If


            objMain.FillTabPage()


            objMain.btnstopSearch.Enabled = True

            If blnSS = True Then
                objMain.btnSS.Enabled = False
                If intSSno = "-1" Or intSSno = "-2" Then
                    clsSr = New clsSearch(objMain.tabcMain.SelectedTabPage, True, False)
                Else
                    If cbkFileName.Checked = True Or cbkDescription.Checked = True Or cbkVersionNote.Checked = True Then
                        If tbxSearchText.Text.Trim.Length > 0 Then
                            blnGroupDisp = True

                        End If
                    End If

                    clsSr = New clsSearch(objMain.tabcMain.SelectedTabPage, False, False)
                End If
            Else
                objMain.btnSS.Enabled = True
                If cbkFileName.Checked = True Or cbkDescription.Checked = True Or cbkVersionNote.Checked = True Then
                    If tbxSearchText.Text.Trim.Length > 0 Then
                        blnGroupDisp = True

                    End If
                End If
                clsSr = New clsSearch(objMain.tabcMain.SelectedTabPage, False, False)
            End If
            ' These flags and counters are reset before every run so the new thread does not see
            ' the previous search's state.
            blnSubFol = False
            blnSearchCont = True
            strSqlAllVer = ""
            intFindFol = 1
            Call SetSaveSearch()
            ' blnThread must be True before the thread starts, because FillRowResult and
            ' SearchAllVersionNote add nothing once it is False.
            objMain.blnThread = True
            clsSr.lblSearchCond.Text = ""
            objMain.trvSearch.Visible = True
            objMain.gbxSearch.Visible = True
            objMain.trvExplorer.Visible = False
            objMain.picPrev.Image = SetNoPreviewImage()
            objMain.Barbtnstatic.Caption = "0 object(s) selected"
            ' The worker thread is named from the main tab control's Tag, and blnFillTabPage is
            ' set only after the thread has started.
            thrResult = New Thread(AddressOf SearchResult_SU)
            thrResult.Name = objMain.tabcMain.Tag
            thrResult.Start()
            blnFillTabPage = True
            Cursor = Cursors.Default
            objMain.Activate()
            ' The form is hidden rather than closed because the thread runs this form's
            ' SearchResult_SU and reads its fields. The dialog result ends ShowDialog as the hiding
            ' does; Mono enables the windows ShowDialog disabled only when a dialog result is set.
            Me.DialogResult = DialogResult.Cancel
            Me.Visible = False
        Catch ex As Exception
            blnSearchCont = False
            If Show_Error Then MessageBox.Show(ex.ToString)

        End Try

    End Sub

End Class
