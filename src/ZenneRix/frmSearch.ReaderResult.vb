Imports System.IO
Imports System.Threading
Imports Lucene.Net.Documents
Imports Lucene.Net.Index
Imports Lucene.Net.Analysis.Standard
Imports Lucene.Net.Search
Imports Lucene.Net.Analysis
Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraEditors
Imports System.Drawing.Image
Imports System.IO.Compression
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns

Partial Public Class frmSearch
    Inherits DevExpress.XtraEditors.XtraForm
#Region "Declare Variable"
#End Region

    ''' <summary>
    ''' Rebuilds objMain.dtPP from scratch on each call, so rows from an earlier profile are
    ''' discarded. Each property-grid row whose condition cell (column 4) is filled gives one row:
    ''' the property id comes from column 0 and the value from column 2, tagged with the current
    ''' intProfileID.
    ''' </summary>
    Private Sub FillProfTable()
        Dim i As Int16
        Dim dtProRow As DataRow
        Dim ColProf(4) As DataColumn

        Try
            ColProf(0) = New DataColumn("PFID", System.Type.GetType("System.Int64"))
            ColProf(1) = New DataColumn("PPID", System.Type.GetType("System.Int64"))
            ColProf(2) = New DataColumn("COND", System.Type.GetType("System.String"))
            ColProf(3) = New DataColumn("VAL", System.Type.GetType("System.String"))
            objMain.dtPP = New DataTable
            objMain.dtPP.Columns.AddRange(ColProf)
            ' Rows with an empty condition are skipped even when a value was typed, matching the
            ' rows checkAdvSearch turns into criteria.
            For i = 0 To GridViewProp.RowCount - 1
                If GridViewProp.GetRowCellValue(i, GridViewProp.Columns(4)).ToString <> "" Then
                    dtProRow = objMain.dtPP.NewRow
                    dtProRow("PFID") = intProfileID
                    dtProRow("PPID") = GridViewProp.GetRowCellValue(i, GridViewProp.Columns(0))
                    dtProRow("COND") = GridViewProp.GetRowCellValue(i, GridViewProp.Columns(4))
                    dtProRow("VAL") = GridViewProp.GetRowCellValue(i, GridViewProp.Columns(2))
                    objMain.dtPP.Rows.Add(dtProRow)
                End If
            Next
        Catch ex As Exception
            ' Errors reach the user only when Show_Error is set; otherwise dtPP keeps whatever
            ' rows were added before the failure.
            If Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Builds the search-condition caption in the strLabel field from the ticked field boxes,
    ''' comma-separated, and adds the search text and strSerchCond. strLabel is not cleared here, so
    ''' any earlier value is extended. For example, File name and Inside file ticked, text "abc" and
    ''' condition "Owner=x" give "Search in File name,Inside file: abc and Owner=x".
    ''' </summary>
    Private Sub SetSearchLabel()
        Try
            ' Nothing is built once objMain.blnThread has been cleared by a stop request.
            If objMain.blnThread Then
                If cbkFileName.Checked = True Then
                    strLabel = "File name"
                End If
                If cbkDescription.Checked = True Then
                    If strLabel IsNot Nothing Then
                        strLabel = strLabel + ",Description"
                    Else : strLabel = "Description"
                    End If
                End If
                If cbkContent.Checked = True Then
                    If strLabel IsNot Nothing Then
                        strLabel = strLabel + ",Inside file"
                    Else : strLabel = "Inside file"
                    End If
                End If
                If cbkVersionNote.Checked = True Then
                    If strLabel IsNot Nothing Then
                        strLabel = strLabel + ",Version Note"
                    Else : strLabel = "Vesrsion Note"
                    End If
                End If
                ' A String compared with Nothing is treated as "", so this block runs only for a
                ' non-empty strSerchCond. When no field box was ticked, strLabel is still Nothing
                ' and the caption is just the condition.
                If strSerchCond <> Nothing Then
                    If strLabel IsNot Nothing And strSerchCond.Length > 0 Then
                        If tbxSearchText.Text.Trim <> "" Then
                            strLabel = "Search in " & strLabel & ": " & tbxSearchText.Text.Trim & " and " & strSerchCond
                        Else
                            strLabel = "Search in " & strLabel & ": " & strSerchCond
                        End If

                    Else : strLabel = strSerchCond
                    End If
                End If

            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Stops the result thread if it is still running; a thread that has already finished is left
    ''' alone.
    ''' </summary>
    Private Sub ThreadClose()
        Try

            If thrResult.IsAlive Then
                thrResult.Abort()
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Returns whether the file passes the profile-property filter. When the profile panel is off
    ''' (blnAdvSearch False), every file passes. Otherwise a Firebird count query joins one
    ''' Fileprofile alias per criterion, and the file passes when the count is above zero.
    ''' </summary>
    Private Function checkAdvSearch(ByVal strFileID As String) As Boolean
        Try
            If blnAdvSearch = True Then
                Dim strCriteria As String
                Dim strlink As String
                Dim strResult As String
                Dim intProperty As Int32
                Dim i As Int32
                Dim j As Int32
                Dim cmd As FbCommand
                Dim ch As Int32
                ' intProperty starts at 1 and grows once per criterion, so it ends one above the
                ' criterion count. ch walks the aliases from "A" (65), giving one letter per
                ' criterion.
                intProperty = 1
                ch = 65
                For i = 0 To GridViewProp.RowCount - 1
                    ' A row becomes a criterion only when both its condition (column 4) and its
                    ' value (column 2) are filled.
                    If GridViewProp.GetRowCellValue(i, GridViewProp.Columns(4)).ToString <> "" Then
                        If GridViewProp.GetRowCellValue(i, GridViewProp.Columns(2)) <> "" Then
                            ' The condition "Is" becomes an equality test. Any other condition
                            ' text is placed into the SQL as the operator in front of the quoted
                            ' value. Quotes in the value are doubled in both cases.
                            If GridViewProp.GetRowCellValue(i, GridViewProp.Columns(4)).ToString = "Is" And GridViewProp.GetRowCellValue(i, GridViewProp.Columns(2)) <> "" Then
                                If strCriteria Is Nothing Then
                                    strCriteria = " (" & Chr(ch) & ".PROPERTYID =" & GridViewProp.GetRowCellValue(i, GridViewProp.Columns(0)) & " AND " & Chr(ch) & ".PROPERTYVALUE = '" & Replace(GridViewProp.GetRowCellValue(i, GridViewProp.Columns(2)), "'", "''") & "'" & " AND " & Chr(ch) & ".PROFILEID = " & intProfileID & ")"
                                Else : strCriteria = strCriteria & " AND " & " (" & Chr(ch) & ".PROPERTYID =" & GridViewProp.GetRowCellValue(i, GridViewProp.Columns(0)) & " AND " & Chr(ch) & ".PROPERTYVALUE = '" & Replace(GridViewProp.GetRowCellValue(i, GridViewProp.Columns(2)), "'", "''") & "'" & " AND " & Chr(ch) & ".PROFILEID = " & intProfileID & ")"
                                End If
                            ElseIf GridViewProp.GetRowCellValue(i, GridViewProp.Columns(2)) <> "" Then
                                If strCriteria Is Nothing Then
                                    strCriteria = " (" & Chr(ch) & ".PROPERTYID =" & GridViewProp.GetRowCellValue(i, GridViewProp.Columns(0)) & " AND " & Chr(ch) & ".PROPERTYVALUE " & GridViewProp.GetRowCellValue(i, GridViewProp.Columns(4)) & " '" & Replace(GridViewProp.GetRowCellValue(i, GridViewProp.Columns(2)), "'", "''") & "' " & " AND " & Chr(ch) & ".PROFILEID = " & intProfileID & ")"
                                Else : strCriteria = strCriteria & " AND " & " (" & Chr(ch) & ".PROPERTYID =" & GridViewProp.GetRowCellValue(i, GridViewProp.Columns(0)) & " AND " & Chr(ch) & ".PROPERTYVALUE " & GridViewProp.GetRowCellValue(i, GridViewProp.Columns(4)) & " '" & Replace(GridViewProp.GetRowCellValue(i, GridViewProp.Columns(2)), "'", "''") & "' " & " AND " & Chr(ch) & ".PROFILEID = " & intProfileID & ")"
                                End If
                            End If
                            ' Each criterion uses its own alias, so several properties of the same
                            ' file can be tested at once through the self-join.
                            ch = ch + 1
                            intProperty = intProperty + 1
                        End If
                    End If
                Next
                ' The join chain is rebuilt from "A" and links each alias to the one before it on
                ' Fileid. For example, two criteria leave intProperty at 3, which gives
                ' "Fileprofile A join Fileprofile B on A.Fileid = B.Fileid join Fileprofile C on
                ' B.Fileid = C.Fileid".
                ch = 65
                If intProperty >= 1 Then
                    For j = 1 To intProperty
                        If strlink Is Nothing Then
                            If j = 1 Then
                                strlink = " Fileprofile " & Chr(ch)
                            End If
                        Else : strlink = strlink & " join Fileprofile " & Chr(ch) & " on " & Chr(ch - 1) & ".Fileid = " & Chr(ch) & ".Fileid"
                        End If
                        ch = ch + 1
                    Next
                End If
                cmd = New FbCommand
                cmd.Connection = fbcon
                ' The file id is bound as a parameter, but the criteria text is concatenated
                ' directly into the SQL. With no qualifying grid rows, strCriteria stays Nothing
                ' and nothing precedes "and". That command fails, and the Catch returns False.
                cmd.CommandText = "select count(A.FileID) from " & strlink & " where " & strCriteria & " and A.Fileid=@FileID"
                cmd.Parameters.Add("@FileID", strFileID.ToString)
                Try
                    ' ExecuteScalar's count is stored in a String and compared numerically below
                    ' through VB conversion.
                    strResult = cmd.ExecuteScalar()
                Finally
                    cmd.Dispose()
                End Try

                If strResult > 0 Then
                    checkAdvSearch = True
                Else
                    checkAdvSearch = False
                End If
            Else
                checkAdvSearch = True
                Exit Function
            End If
        Catch ex As Exception
            ' Any failure, including a failed query, excludes the file rather than including it.
            checkAdvSearch = False
        End Try
    End Function
    ''' <summary>
    ''' Strips "*" and "~" from the search text and turns "&gt;" into the marker "@@@@@" before
    ''' passing it to SearchWord. This runs only while the search thread flag is set.
    ''' </summary>
    Private Sub SearchInContent()
        Try
            If objMain.blnThread Then
                Dim strContent As String
                strContent = tbxSearchText.Text.Replace("*", "")
                strContent = strContent.ToString.Replace("~", "")
                strContent = strContent.ToString.Replace(">", "@@@@@")
                SearchWord(strContent)
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Applies the same text clean-up as SearchInContent and calls the same SearchWord.
    ''' </summary>
    Private Sub SearchInFile_SU()
        Try
            If objMain.blnThread Then
                Dim strContent As String
                strContent = tbxSearchText.Text.Replace("*", "")
                strContent = strContent.ToString.Replace("~", "")
                strContent = strContent.ToString.Replace(">", "@@@@@")
                SearchWord(strContent)
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Reader-based overload that builds one result row in objMain.dtSearch table 0 and adds it.
    ''' Option "FL" with an empty strDesc covers name, description and version-note hits. "FL" with
    ''' "PP" covers profile hits. blnVerCheck switches to version rows, whose name comes from
    ''' CONTAINER.
    ''' </summary>
    Public Sub FillRowResult(ByVal fbdrSearch As FbDataReader, ByVal strOption As String, ByVal strDesc As String, ByVal strFDFL As String, Optional ByVal blnVerCheck As Boolean = False, Optional ByVal strPathArray() As String = Nothing)

        Try
            Dim blnIsCheckout As Boolean
            Dim blnIsCheckoutByMe As Boolean
            Dim ext2 As String
            If objMain.blnThread Then
                If strOption = "FL" Then
                    If strDesc.Trim = "" Then
                        dtRow = objMain.dtSearch.Tables(0).NewRow
                        If blnVerCheck = False Then
                            dtRow(0) = fbdrSearch("FILENAME")
                            dtRow(1) = fbdrSearch("FILEDESC")
                            dtRow(5) = fbdrSearch("FILEMODIFIEDDATE")
                            dtRow(6) = fbdrSearch("FILEACCESSEDDATE")
                            dtRow(4) = fbdrSearch("FILECREATEDDATE")
                            ' Without a supplied path array, column 8 takes the reader's PathID
                            ' and column 2 is left unset. With one, element 0 goes to column 8 and
                            ' element 1 to column 2.
                            If strPathArray Is Nothing Then
                                dtRow(8) = fbdrSearch("PathID")
                            Else
                                dtRow(2) = strPathArray(1)
                                dtRow(8) = strPathArray(0)
                            End If
                        Else
                            Dim getFilename As FbCommand
                            getFilename = New FbCommand
                            getFilename.Connection = fbcon
                            getFilename.CommandText = "select FILENAME FROM CONTAINER WHERE FILEID = @FileID"
                            ' Substring(0, 10) needs a FILEID of at least 10 characters. A shorter
                            ' id throws, and the outer Catch drops the row.
                            getFilename.Parameters.Add("@FileID", fbdrSearch("FILEID").ToString.Substring(0, 10))
                            Dim st As String = getFilename.ExecuteScalar()
                            ' The path from GetPath is split on ">". The resulting array replaces
                            ' any path array the caller passed.
                            strPathArray = Split(GetPath(fbdrSearch("FILEID"), st, 0, Nothing), ">")
                            ' When no CONTAINER row matches, the name, description, date and path
                            ' columns stay empty, but size, id and icon are still filled and the
                            ' row is added.
                            If st Is Nothing Then
                            Else
                                dtRow(0) = st
                                dtRow(1) = ""
                                dtRow(4) = fbdrSearch("FILECREATEDATE")
                                If strPathArray Is Nothing Then
                                    dtRow(8) = fbdrSearch("PathID")
                                Else
                                    dtRow(2) = strPathArray(1)
                                    dtRow(8) = strPathArray(0)
                                End If

                            End If
                            getFilename.Dispose()
                        End If
                        dtRow(3) = fbdrSearch("FILESIZE")
                        dtRow(9) = fbdrSearch("FILEID")
                        ' strFDFL names the field that matched. The check below overwrites it with
                        ' the search condition when no text-field box is ticked.
                        If strFDFL = "FLNAME" Then
                            dtRow(7) = "FILENAME"
                        ElseIf strFDFL = "DESCRIPTION" Then
                            dtRow(7) = "DESCRIPTION"
                        ElseIf strFDFL = "VER" Then
                            dtRow(7) = "VERSION NOTE"
                        End If

                        If cbkFileName.Checked = False And cbkDescription.Checked = False And cbkContent.Checked = False And cbkVersionNote.Checked = False And blnAdvSearch = False Then
                            dtRow(7) = strSerchCond
                        ElseIf cbkFileName.Checked = False And cbkDescription.Checked = False And cbkContent.Checked = False And cbkVersionNote.Checked = False And blnAdvSearch = True Then
                            dtRow(7) = strSerchCond & " Profile = " & cmbProfile.Text
                        End If

                    ElseIf strDesc.Trim = "PP" Then
                        dtRow = objMain.dtSearch.Tables(0).NewRow
                        dtRow(0) = fbdrSearch("FILENAME")
                        dtRow(1) = fbdrSearch("FILEDESC")
                        ' Profile hits fill only column 8 from the path array; column 2 stays
                        ' unset.
                        If strPathArray IsNot Nothing AndAlso strPathArray.Length > 0 Then dtRow(8) = strPathArray(0)
                        dtRow(3) = fbdrSearch("FILESIZE")
                        dtRow(4) = fbdrSearch("FILECREATEDDATE")
                        dtRow(5) = fbdrSearch("FILEMODIFIEDDATE")
                        dtRow(6) = fbdrSearch("FILEACCESSEDDATE")
                        dtRow(7) = "PROFILE"
                        If cbkFileName.Checked = False And cbkDescription.Checked = False And cbkContent.Checked = False And cbkVersionNote.Checked = False And blnAdvSearch = False Then
                            dtRow(7) = strSerchCond
                        ElseIf cbkFileName.Checked = False And cbkDescription.Checked = False And cbkContent.Checked = False And cbkVersionNote.Checked = False And blnAdvSearch = True Then
                            dtRow(7) = strSerchCond & " Profile = " & cmbProfile.Text
                        End If

                        dtRow(9) = fbdrSearch("FILEID")
                    End If
                    ' Check-out state is looked up per file through objmyimg, unlike the DataRow
                    ' overload, which reads a Checkoutflg column.
                    blnIsCheckout = objmyimg.IsCheckOut(fbdrSearch("FILEID"))

                    ' The icon key starts as the extension from the last dot, dot included, so
                    ' "a.b.txt" gives ".txt". A name without a dot uses the key "Dirgh".
                    ext = dtRow(0)
                    If InStr(ext, ".") > 0 Then
                        ext2 = ext.Substring(ext.LastIndexOf("."))
                        ext = ext.Substring(ext.LastIndexOf("."))
                    Else
                        ext = "Dirgh"
                        ext2 = "Dirgh"
                    End If


                    blnIsCheckoutByMe = objmyimg.IsCheckOutbyMe(dtRow(9))

                    ' The suffix keeps separate icons for the same extension: "me" for files
                    ' checked out by the current user and "OutOthers" for files checked out by
                    ' someone else. Variants 2 and 1 are requested below to match.
                    If blnIsCheckout = True Then
                        If blnIsCheckoutByMe = True Then
                            ext = ext & "me"
                        Else : ext = ext & "OutOthers"
                        End If
                    End If
                    ' IconArray keys are appended alongside iconList images, so a found key's
                    ' position is also its image index. A miss adds the icon once and reuses it
                    ' for later rows with the same key.
                    nidx = IconArray.IndexOf(ext)
                    If nidx = -1 Then
                        If blnIsCheckout = True Then

                            If blnIsCheckoutByMe = True Then
                                iconList.Images.Add(objmyimg.GetDefaultIcon(ext2, 2, True))
                                IconArray.Add(ext2 & "me")  ' Add to List after adding to ImageList
                            Else : iconList.Images.Add(objmyimg.GetDefaultIcon(ext2, 1, True))
                                IconArray.Add(ext2 & "OutOthers")  ' Add to List after adding to ImageList
                            End If
                            iconList.ColorDepth = ColorDepth.Depth32Bit
                        Else : iconList.Images.Add(objmyimg.GetDefaultIcon(ext2, IconType.select_file, True))
                            iconList.ColorDepth = ColorDepth.Depth32Bit
                            IconArray.Add(ext2)
                        End If

                        ' The combo gets an item whose value and image index both equal the new
                        ' image's index, so the number stored in column 10 displays that icon.
                        ' Failures adding the item are ignored.
                        objMain.iconCombo.SmallImages = iconList

                        Try
                            objMain.iconCombo.Items.AddRange(New ImageComboBoxItem() {New ImageComboBoxItem("", iconList.Images.Count - 1, iconList.Images.Count - 1)})
                        Catch ex2 As Exception

                        End Try
                        nidx = IconArray.Count - 1
                    End If
                    dtRow(10) = nidx
                    nidx = idx
                    ' The string is converted back to a number for the comparison. For example,
                    ' 3000 bytes gives 2.93, which rounds to 3 and shows "3 KB". 100 bytes rounds
                    ' to 0 and is shown as "1 KB", so any file shows at least 1 KB.
                    If CInt(Val(fbdrSearch("FILESIZE")) / 1024).ToString >= 1 Then
                        dtRow(11) = CInt(Val(fbdrSearch("FILESIZE")) / 1024).ToString & " KB"
                    Else : dtRow(11) = "1 KB"
                    End If
                    dtRow(12) = "c"
                End If
                ' A failed Add is reported only under Show_Error, so the caller's loop continues
                ' with the next record.
                Try
                    objMain.dtSearch.Tables(0).Rows.Add(dtRow)
                Catch ex As Exception
                    If Show_Error = True Then
                        MessageBox.Show(ex.ToString())
                    End If
                End Try
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        Finally

        End Try
    End Sub
End Class
