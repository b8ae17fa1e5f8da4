' Saves, lists and reloads saved searches kept in the Firebird SAVESEARCH table, and stages file
' rows for drag-drop or cut/copy in a Container table. DisplaySearch fills the search tree with
' six fixed entries tagged -1 to -6, then adds one node per stored row, tagged with its SSNO.
' GetSaveSearchDet takes one of those tags and either runs a default search or reads the stored
' row and passes it to SetSearchCriteria, which loads a new frmSearch. SaveSearch stores the
' criteria row for the selected tab under a number from autogenerates, then any profile
' conditions, and adds the new node. All database calls share the connection fbcon.
Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes

Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Adds one row to the Container table of whichever staging DataSet is active. The optional
    ''' flags default to "N" and the status defaults to "F", so a plain file call needs only the
    ''' first four arguments.
    ''' </summary>
    Private Sub FillContainer(ByVal fname As String, ByVal fpath As String, ByVal description As String, ByVal filesize As String, Optional ByVal Auditflg As Char = "N"c, Optional ByVal versionflg As Char = "N"c, Optional ByVal ParentPath As String = "::", Optional ByVal FFStatus As String = "F", Optional ByVal ThumbnailByte() As Byte = Nothing)
        Try
            Dim dsAll As DataSet
            ' blnFlagDragDrop chooses the target: dsDragDrop while a drag-drop is in progress,
            ' otherwise dsCutCopy. The same flag is read again below when the DataSet is stored
            ' back.
            If blnFlagDragDrop = True Then
                dsAll = dsDragDrop
            Else
                dsAll = dsCutCopy
            End If
            Dim dr As DataRow
            dr = dsAll.Tables("Container").NewRow()
            ' When the focused explorer node's Tag contains "DR" (compared case-insensitively),
            ' the parent comes from that node's second column. Otherwise the caller's ParentPath
            ' is used, which defaults to "::".
            If InStr(trvExplorer.FocusedNode.Tag, "DR", CompareMethod.Text) > 0 Then
                dr(dsAll.Tables("Container").Columns("parenttag")) = trvExplorer.FocusedNode(1)
            Else
                dr(dsAll.Tables("Container").Columns("parenttag")) = ParentPath
            End If
            dr(dsAll.Tables("Container").Columns("Filename")) = fname
            dr(dsAll.Tables("Container").Columns("fileDesc")) = description
            dr(dsAll.Tables("Container").Columns("fileSize")) = filesize
            dr(dsAll.Tables("Container").Columns("Auditflag")) = Auditflg
            dr(dsAll.Tables("Container").Columns("versionFlag")) = versionflg
            dr(dsAll.Tables("Container").Columns("versionNotes")) = ""
            dr(dsAll.Tables("Container").Columns("DFilepath")) = ""
            ' Only the extension is appended, taken from the last dot. For fname "report.v2.pdf"
            ' and fpath "C:\t\a1", SFilepath becomes "C:\t\a1.pdf". A name with no dot keeps fpath
            ' unchanged.
            If InStr(fname, ".", CompareMethod.Text) <> 0 Then
                dr(dsAll.Tables("Container").Columns("SFilepath")) = fpath + fname.Substring(fname.LastIndexOf("."))
            Else
                dr(dsAll.Tables("Container").Columns("SFilepath")) = fpath
            End If
            ' The ParentPath column holds a backslash plus the status letter, for example "\F"
            ' when the default is used.
            dr(dsAll.Tables("Container").Columns("ParentPath")) = "\" + FFStatus
            ' A missing thumbnail is stored as DBNull so the column stays empty rather than
            ' holding Nothing.
            If ThumbnailByte Is Nothing Then
                dr(dsAll.Tables("Container").Columns("Thumbnail")) = DBNull.Value
            Else
                dr(dsAll.Tables("Container").Columns("Thumbnail")) = ThumbnailByte
            End If
            dsAll.Tables("Container").Rows.Add(dr)
            ' The same flag check as above, so the DataSet is stored back into the field it was
            ' taken from.
            If blnFlagDragDrop = True Then
                dsDragDrop = dsAll
            Else
                dsCutCopy = dsAll
            End If
            dsAll = Nothing
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Clears the thread and continue flags so a running search can see that it should stop. The
    ''' button states are then swapped back, and frmSearch is told to save its search.
    ''' </summary>
    Private Sub btnstopSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnstopSearch.Click
        Try
            blnThread = False
            btnstopSearch.Enabled = False
            btnSearch.Enabled = True
            blnSearchCont = False
            fobjSearch.SetSaveSearch()
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the name is already stored in SAVESEARCH or matches one of the six
    ''' built-in search captions. Trimming and upper-casing make "  created today " count as a
    ''' clash.
    ''' </summary>
    Public Function DuplicateSaveSearch(ByVal strSSname As String) As Boolean
        Dim fbcomand As FbCommand
        ' These six strings are the upper-cased captions of the fixed nodes that DisplaySearch
        ' adds, so a user save cannot take one of those names.
        Dim aryString(5) As String
        Try
            aryString(0) = "CHECKED OUT"
            aryString(1) = "MODIFIED WITHIN 15 DAYS"
            aryString(2) = "CREATED TODAY"
            aryString(3) = "CREATED YESTERDAY"
            aryString(4) = "CREATED WITHIN WEEK"
            aryString(5) = "MODIFIED WITHIN WEEK"
            ' Upper-casing both the column and the parameter makes the lookup case-insensitive.
            ' The name is passed as a parameter, not joined into the SQL.
            fbcomand = New FbCommand("select SSNAME FROM SAVESEARCH WHERE upper(SSNAME)=@SSNAME", fbcon)
            fbcomand.Parameters.Add("@SSNAME", UCase(strSSname.ToString.Trim))
            Dim strtemp As String
            strtemp = fbcomand.ExecuteScalar
            ' A stored row with a non-blank name returns True. A row whose name is blank returns
            ' False without checking the reserved captions.
            If strtemp IsNot Nothing Then
                If strtemp.Trim <> "" AndAlso (Not UCase(Replace(strSSname.ToString.Trim, "'", "''")) = aryString(0) Or Not UCase(Replace(strSSname.ToString.Trim, "'", "''")) = aryString(1) Or Not UCase(Replace(strSSname.ToString.Trim, "'", "''")) = aryString(2) Or Not UCase(Replace(strSSname.ToString.Trim, "'", "''")) = aryString(3) Or Not UCase(Replace(strSSname.ToString.Trim, "'", "''")) = aryString(4) Or Not UCase(Replace(strSSname.ToString.Trim, "'", "''")) = aryString(5)) Then
                    Return True
                Else
                    Return False
                End If
            End If
            ' No stored row was found, so only the six reserved captions count as duplicates.
            If UCase(Replace(strSSname.ToString.Trim, "'", "''")) = aryString(0) Or UCase(Replace(strSSname.ToString.Trim, "'", "''")) = aryString(1) Or UCase(Replace(strSSname.ToString.Trim, "'", "''")) = aryString(2) Or UCase(Replace(strSSname.ToString.Trim, "'", "''")) = aryString(3) Or UCase(Replace(strSSname.ToString.Trim, "'", "''")) = aryString(4) Or UCase(Replace(strSSname.ToString.Trim, "'", "''")) = aryString(5) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Does nothing for a blank name. Otherwise it copies the criteria row of the selected tab into
    ''' SAVESEARCH, adds its profile conditions, and appends a tree node tagged with the new number.
    ''' </summary>
    Public Sub SaveSearch(ByVal strSSName As String)
        Try
            Dim fbcomand As FbCommand
            If strSSName.ToString.Trim <> "" Then
                Dim i As Short
                ' Finds the dtSS row whose SearchIdx equals the selected tab page's name. If none
                ' matches, RowSearch keeps whatever row it held before.
                For i = 0 To dtSS.Rows.Count - 1
                    If dtSS.Rows(i).Item("SearchIdx") = tabcMain.SelectedTabPage.Name Then
                        RowSearch = dtSS.Rows(i)
                        Exit For
                    End If
                Next
                fbcomand = New FbCommand
                fbcomand.Connection = fbcon
                Dim SSno As Short
                ' A failed insert is retried with a freshly computed number when another save
                ' took the same SSNO; any other failure ends the save.
                While True
                    SSno = autogenerates()
                    With fbcomand
                        .Parameters.Clear()
                        .CommandText = "ADDSAVESEARCH"
                        .CommandType = CommandType.StoredProcedure
                        .Parameters.Add("@SSNO", SSno)
                        .Parameters.Add("@SNAME", strSSName.ToString.Trim)
                        .Parameters.Add("@SCON", RowSearch.Item("CONDFLG"))
                        .Parameters.Add("@SFNAME", RowSearch.Item("SFNAME"))
                        .Parameters.Add("@SDESC", RowSearch.Item("SDESC"))
                        .Parameters.Add("@SCONT", RowSearch.Item("SCONT"))
                        .Parameters.Add("@SVERSION", RowSearch.Item("SVERSION"))
                        .Parameters.Add("@SPATH", RowSearch.Item("SPATH")) 'for searching path
                        .Parameters.Add("@FILECREATED", RowSearch.Item("FILECREATED"))
                        .Parameters.Add("@FROM_DT", RowSearch.Item("FROM_DT"))
                        .Parameters.Add("@THROUGH_DT", RowSearch.Item("THROUGH_DT"))
                        .Parameters.Add("@FILEMODE", RowSearch.Item("FILEMODE"))
                        .Parameters.Add("@DAYS", RowSearch.Item("DAYS"))
                        .Parameters.Add("@SIZEMODE", RowSearch.Item("SIZEMODE"))
                        .Parameters.Add("@FSIZE", RowSearch.Item("SIZE"))
                        .Parameters.Add("@ADVSEARCH", RowSearch.Item("ADVSEARCH"))
                        .Parameters.Add("@STEXT", RowSearch.Item("STEXT"))
                        .Parameters.Add("@VER", RowSearch.Item("VERSION"))
                        Try
                            .ExecuteNonQuery()
                            Exit While
                        Catch ex As Exception
                            ' If a fresh call to autogenerates gives the number that just failed,
                            ' the failure was not a number clash, so it is rethrown. Example: 8
                            ' was tried and max(SSNO) is now 8, so the next pass tries 9; if max
                            ' is still 7, the error propagates.
                            If autogenerates() = SSno Then Throw
                        End Try
                    End With
                End While
                ' Only advanced searches store property conditions. Each dtPP row becomes one
                ' SSPROFILE entry under the same SSno, so SetProfileSearch can load them later.
                If RowSearch.Item("ADVSEARCH") = "1" Then
                    For i = 0 To dtPP.Rows.Count - 1
                        With fbcomand
                            .Parameters.Clear()
                            .CommandText = "ADDSSPROFILE"
                            .CommandType = CommandType.StoredProcedure
                            .Parameters.Add("@SSNO", SSno)
                            .Parameters.Add("@PROFID", dtPP.Rows(i).Item("PFID"))
                            .Parameters.Add("@PROPID", dtPP.Rows(i).Item("PPID"))
                            .Parameters.Add("@COND", dtPP.Rows(i).Item("COND"))
                            .Parameters.Add("@VAL", dtPP.Rows(i).Item("VAL"))
                            .ExecuteNonQuery()
                        End With
                    Next
                End If
                Dim trn As TreeListNode
                ' The new node goes under the root of the focused node, the same place
                ' DisplaySearch puts saved searches. Its Tag is the number GetSaveSearchDet needs
                ' later.
                trn = trvSearch.AppendNode(New Object() {strSSName.ToString}, trvSearch.FocusedNode.RootNode)
                trn.Tag = SSno
                trn.ImageIndex = 13
                trn.SelectImageIndex = 13
                tbxSaveSearch.Text = ""
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns one more than the highest stored SSNO, or 1 for an empty table, where max returns
    ''' DBNull. If the query throws, the Catch leaves the Integer default of 0 as the result.
    ''' </summary>
    Private Function autogenerates() As Integer
        Dim fcommand As FbCommand
        fcommand = New FbCommand("select max(SSNO) from SAVESEARCH", fbcon)
        Try
            Dim intSSNo As Integer
            ' IIf evaluates both of its arguments, so the max query runs twice on every call.
            intSSNo = IIf(IsDBNull(fcommand.ExecuteScalar), 0, fcommand.ExecuteScalar)
            ' For example, with a max of 7 the result is 8; with DBNull, treated as 0, the result
            ' is 1.
            If intSSNo <> 0 Then
                intSSNo = intSSNo + 1
                Return intSSNo
            Else
                intSSNo = 1
                Return intSSNo
            End If
        Catch ex As Exception
        Finally
            fcommand.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' The save button is enabled only while the box holds non-whitespace text, which keeps
    ''' SaveSearch from being called with a blank name.
    ''' </summary>
    Private Sub tbxSaveSearch_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxSaveSearch.EditValueChanged
        Try
            If tbxSaveSearch.Text.Trim <> "" Then
                btnSaveSearch.Enabled = True
            Else
                btnSaveSearch.Enabled = False
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
#Region "Saved Search Code "
    ''' <summary>
    ''' Rebuilds the saved-search list under the root of the focused node. It needs a focused node
    ''' in trvSearch; without one the call throws, and the error handler catches it.
    ''' </summary>
    Private Sub DisplaySearch()


        Try
            Dim fbcomand As FbCommand
            Dim fbdrsearch As FbDataReader
            Dim trn As TreeListNode
            ' Existing children are removed first so repeated calls do not duplicate entries.
            trvSearch.FocusedNode.RootNode.Nodes.Clear()
            trn = trvSearch.AppendNode(New Object() {"Checked Out"}, trvSearch.FocusedNode.RootNode)
            trn.ImageIndex = 13
            trn.SelectImageIndex = 13
            ' Negative tags mark built-in searches; GetSaveSearchDet routes "-1" to "-6" to
            ' DefaultSearchSet instead of the table.
            trn.Tag = "-1"
            trn = trvSearch.AppendNode(New Object() {"Modified within 15 days"}, trvSearch.FocusedNode.RootNode)
            trn.ImageIndex = 13
            trn.SelectImageIndex = 13
            trn.Tag = "-2"
            trn = trvSearch.AppendNode(New Object() {"Created Today"}, trvSearch.FocusedNode.RootNode)
            trn.ImageIndex = 13
            trn.SelectImageIndex = 13
            trn.Tag = "-3"
            trn = trvSearch.AppendNode(New Object() {"Created Yesterday"}, trvSearch.FocusedNode.RootNode)
            trn.ImageIndex = 13
            trn.SelectImageIndex = 13
            trn.Tag = "-4"
            trn = trvSearch.AppendNode(New Object() {"Created within week"}, trvSearch.FocusedNode.RootNode)
            trn.ImageIndex = 13
            trn.SelectImageIndex = 13
            trn.Tag = "-5"
            trn = trvSearch.AppendNode(New Object() {"Modified within week"}, trvSearch.FocusedNode.RootNode)
            trn.ImageIndex = 13
            trn.SelectImageIndex = 13
            trn.Tag = "-6"
            ' Stored searches follow the six fixed ones, ordered by name, each tagged with its
            ' SSNO.
            fbcomand = New FbCommand("Select SSNAME,SSNO from SAVESEARCH order by SSNAME", fbcon)
            fbdrsearch = fbcomand.ExecuteReader
            While fbdrsearch.Read
                trn = trvSearch.AppendNode(New Object() {fbdrsearch.Item(0)}, trvSearch.FocusedNode.RootNode)
                trn.Tag = fbdrsearch.Item(1)
                trn.ImageIndex = 13
                trn.SelectImageIndex = 13
            End While
            trvSearch.ExpandAll()
            fbcomand.Dispose()
            fbdrsearch.Close()
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Loads the criteria for a tree node's tag. The built-in tags skip the database, and any other
    ''' tag is read from SAVESEARCH.
    ''' </summary>
    Private Sub GetSaveSearchDet(ByVal ssno As String)
        Try
            'default saved searches
            If ssno = "-1" Or ssno = "-2" Or ssno = "-3" Or ssno = "-4" Or ssno = "-5" Or ssno = "-6" Then
                Call DefaultSearchSet(ssno)
                btnSS.Enabled = False
            Else
                Dim fbcomand As New FbCommand
                fbcomand.Connection = fbcon
                ' CInt forces the tag to a number before it is joined into the SQL. A non-numeric
                ' tag throws here and ends in the error handler.
                fbcomand.CommandText = "select * from SAVESEARCH where SSNO =" & CInt(ssno) 'different instance so replacing @id with value not working
                Dim fbread As FbDataReader
                fbread = fbcomand.ExecuteReader
                ' Every matching row builds a new frmSearch in SetSearchCriteria, so if several
                ' rows matched, the last one would be the form that stays in fobjSearch.
                While fbread.Read
                    SetSearchCriteria(fbread)
                End While
                fbread.Close()
                fbcomand.Dispose()
            End If
            btnstopSearch.Enabled = True
            tbxSaveSearch.Text = ""
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Copies one SAVESEARCH row onto a newly created frmSearch held in fobjSearch. Text flags "0"
    ''' and "1" map to unchecked and checked; any other value leaves a checkbox at the state the new
    ''' form gives it.
    ''' </summary>
    Private Sub SetSearchCriteria(ByVal tempRead As FbDataReader)
        Try
            Dim ssno As Integer
            ssno = tempRead.Item("SSNO")
            fobjSearch = New frmSearch("", True, "", 0) 'Condition flag
            fobjSearch.rbtnOpt.SelectedIndex = Val(tempRead.Item("CONDFLG")) 'string converted into Number
            If tempRead.Item("SFNAME") = "0" Then
                fobjSearch.cbkFileName.Checked = False
            ElseIf tempRead.Item("SFNAME") = "1" Then
                fobjSearch.cbkFileName.Checked = True
            End If
            If tempRead.Item("SDESC") = "0" Then
                fobjSearch.cbkDescription.Checked = False
            ElseIf tempRead.Item("SDESC") = "1" Then
                fobjSearch.cbkDescription.Checked = True
            End If
            If tempRead.Item("SCONT") = "0" Then
                fobjSearch.cbkContent.Checked = False
            ElseIf tempRead.Item("SCONT") = "1" Then
                fobjSearch.cbkContent.Checked = True
            End If
            If tempRead.Item("SVERSION") = "0" Then
                fobjSearch.cbkVersionNote.Checked = False
                fobjSearch.blnVer = False
            ElseIf tempRead.Item("SVERSION") = "1" Then
                fobjSearch.cbkVersionNote.Checked = True
            End If
            fobjSearch.strFolPath = tempRead.Item("SPATH")
            'The following block of code is used to set the selection of a particular code in a radio group as File date modification/access etc.
            If tempRead.Item("FILEMODE").ToString <> "" Then
                fobjSearch.cbkDate.Checked = True
                fobjSearch.blnDate = True
            Else
                fobjSearch.blnDate = False
            End If
            ' The date pickers are set even when FILEMODE is empty, so FROM_DT and THROUGH_DT must
            ' be readable as dates for the rest of the row to load.
            fobjSearch.dtpFrom.DateTime = tempRead.Item("FROM_DT")
            fobjSearch.dtpThrough.DateTime = tempRead.Item("THROUGH_DT")
            fobjSearch.cmbDate.Text = tempRead.Item("FILEMODE")
            ' The date-mode text picks which file column and folder column the date filter uses.
            ' Text other than these three captions leaves strDateCon and strDateConFld unset.
            If fobjSearch.cmbDate.Text = "Access Date" Then
                fobjSearch.strDateCon = "FILEACCESSEDDATE"
                fobjSearch.strDateConFld = "FOLDERACCESSEDDATE"
            ElseIf fobjSearch.cmbDate.Text = "Modified Date" Then
                fobjSearch.strDateCon = "FILEMODIFIEDDATE"
                fobjSearch.strDateConFld = "FOLDERMODIFIEDDATE"
            ElseIf fobjSearch.cmbDate.Text = "Created Date" Then
                fobjSearch.strDateCon = "FILECREATEDDATE"
                fobjSearch.strDateConFld = "FOLDERCREATEDATE"
            End If
            fobjSearch.spnDays.Value = tempRead.Item("DAYS")
            ' A non-empty SIZEMODE turns the size filter on, just as FILEMODE does for dates.
            If tempRead.Item("SIZEMODE").ToString <> "" Then
                fobjSearch.cbkSize.Checked = True
                fobjSearch.blnSize = True
            Else
                fobjSearch.blnSize = False
            End If
            fobjSearch.cmbSize.Text = tempRead.Item("SIZEMODE")
            fobjSearch.spnSize.Text = tempRead.Item("FSIZE")
            fobjSearch.tbxSearchText.Text = tempRead.Item("STEXT")
            fobjSearch.rbtnVersion.SelectedIndex = tempRead.Item("VERSION") 'string converted into Number
            ' The VERSION choice sets blnVer last, so it overrides the False that SVERSION "0" set
            ' earlier.
            If fobjSearch.rbtnVersion.SelectedIndex = 0 Then
                fobjSearch.blnVer = False
            ElseIf fobjSearch.rbtnVersion.SelectedIndex = 1 Then
                fobjSearch.blnVer = True
            End If
            ' Advanced searches also load their stored property conditions for this SSNO through
            ' SetProfileSearch.
            If tempRead.Item("ADVSEARCH") = 1 Then
                fobjSearch.blnAdvSearch = True
                Call SetProfileSearch(ssno)
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
#End Region

End Class
