Imports System
Imports System.Security.Principal
Imports FirebirdSql.Data.Firebird
Imports System.Windows.Forms
Imports System.Timers

Partial Public Class frmSearch
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Builds one query from the filled rows of GridViewProp, using one Fileprofile alias per row.
    ''' It then reads the matching FileIDs and loads each file's container rows. For each row it
    ''' finds the path through GETPATH, filters on folder path and CheckDateSize, and hands the
    ''' survivors to FillRowResult.
    ''' </summary>
    Private Sub AdvanceSearch()
        Try
            Dim m As String
            Dim ik As Integer
            Dim count As Integer
            count = 1
            ' 65 is the character code of "A", so the first qualifying row uses alias A, the next
            ' B, and so on; the FROM builder below also restarts at 65 so its aliases line up with
            ' the WHERE terms.
            ik = 65
            For r As Integer = 0 To GridViewProp.RowCount - 1
                ' A row counts only when both its Condition (Columns(4)) and its value
                ' (Columns(2)) are non-empty; rows that fail this use no alias letter.
                If GridViewProp.GetRowCellValue(r, GridViewProp.Columns(4)).ToString <> "" AndAlso GridViewProp.GetRowCellValue(r, GridViewProp.Columns(2)) <> "" Then
                    ' "Is" rows become an equality test, while any other operator from Columns(4)
                    ' is placed as written between PROPERTYVALUE and the quoted value.
                    If GridViewProp.GetRowCellValue(r, GridViewProp.Columns(4)).ToString = "Is" And GridViewProp.GetRowCellValue(r, GridViewProp.Columns(2)) <> "" Then
                        If m Is Nothing Then
                            ' Single quotes in the value are doubled so it stays inside its SQL
                            ' string literal, e.g. O'Neil becomes 'O''Neil'; every term also
                            ' limits its alias to the current intProfileID.
                            m = " " & "(" & Chr(ik) & ".PROPERTYID =" & GridViewProp.GetRowCellValue(r, GridViewProp.Columns(0)) & " AND " & Chr(ik) & ".PROPERTYVALUE = '" & Replace(GridViewProp.GetRowCellValue(r, GridViewProp.Columns(2)), "'", "''") & "'" & " AND " & Chr(ik) & ".PROFILEID = " & intProfileID & ")"
                        Else
                            ' Terms are joined with AND, so a file must satisfy every condition
                            ' row.
                            m = m & " AND " & " (" & Chr(ik) & ".PROPERTYID =" & GridViewProp.GetRowCellValue(r, GridViewProp.Columns(0)) & " AND " & Chr(ik) & ".PROPERTYVALUE = '" & Replace(GridViewProp.GetRowCellValue(r, GridViewProp.Columns(2)), "'", "''") & "'" & " AND " & Chr(ik) & ".PROFILEID = " & intProfileID & ")"
                        End If
                    ElseIf GridViewProp.GetRowCellValue(r, GridViewProp.Columns(2)) <> "" Then
                        If m Is Nothing Then
                            ' Example: property id 7, operator ">", value 10 and profile 5 give "
                            ' (A.PROPERTYID =7 AND A.PROPERTYVALUE > '10'  AND A.PROFILEID = 5)",
                            ' so the value is compared as quoted text.
                            m = " " & "(" & Chr(ik) & ".PROPERTYID =" & GridViewProp.GetRowCellValue(r, GridViewProp.Columns(0)) & " AND " & Chr(ik) & ".PROPERTYVALUE " & GridViewProp.GetRowCellValue(r, GridViewProp.Columns(4)) & " '" & Replace(GridViewProp.GetRowCellValue(r, GridViewProp.Columns(2)), "'", "''") & "' " & " AND " & Chr(ik) & ".PROFILEID = " & intProfileID & ")"
                        Else
                            m = m & " AND " & " (" & Chr(ik) & ".PROPERTYID =" & GridViewProp.GetRowCellValue(r, GridViewProp.Columns(0)) & " AND " & Chr(ik) & ".PROPERTYVALUE " & GridViewProp.GetRowCellValue(r, GridViewProp.Columns(4)) & " '" & Replace(GridViewProp.GetRowCellValue(r, GridViewProp.Columns(2)), "'", "''") & "' " & " AND " & Chr(ik) & ".PROFILEID = " & intProfileID & ")"
                        End If
                    End If
                    ' Both counters advance only for qualifying rows; count starts at 1, so after
                    ' n qualifying rows it equals n + 1.
                    ik = ik + 1
                    count = count + 1
                End If
            Next
            Dim sQuery As String
            Dim Aval As Int16
            ik = 65
            ' count never drops below 1, so the loop always runs, count times. With two conditions
            ' count is 3 and the FROM list becomes " Fileprofile A join Fileprofile B on A.Fileid
            ' = B.Fileid join Fileprofile C on B.Fileid = C.Fileid".
            If count >= 1 Then
                For Aval = 1 To count
                    ' The first pass opens the list with alias A; each later pass joins the next
                    ' alias to the previous one on Fileid, so every alias refers to the same file.
                    If sQuery Is Nothing Then
                        If Aval = 1 Then
                            sQuery = " " & "Fileprofile " & Chr(ik)
                        End If
                    Else
                        sQuery = sQuery & " join " & "Fileprofile " & Chr(ik) & " on " & Chr(ik - 1) & ".Fileid = " & Chr(ik) & ".Fileid"
                    End If
                    ik = ik + 1
                Next
            End If
            Dim dsSearch As New DataSet
            Dim daSearch As FbDataAdapter

            ' m stays Nothing when no grid row qualified; the user then sees message A129 and no
            ' query runs.
            If m Is Nothing Then
                DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A129"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                ' distinct(A.FileID) returns each matching file once, even when the joins yield
                ' several row combinations for it.
                daSearch = New FbDataAdapter("select distinct(A.FileID) from " & sQuery & " where " & m & "", fbcon)
                daSearch.Fill(dsSearch)
                CloseConnection()
                OpenConnection()
                blnGroupDisp = False
                ' strArr is reused across all rows; when GETPATH reads no row, it keeps the
                ' previous file's path parts.
                Dim strArr() As String = New String(2) {}
                For i As Int16 = 0 To dsSearch.Tables(0).Rows.Count - 1
                    Dim dscontainer As New Data.DataSet
                    Dim dacontainer As New FbDataAdapter("select * from container where fileid=@FID", fbcon)
                    ' Each distinct FileID gets its container rows through a parameterized query.
                    dacontainer.SelectCommand.Parameters.Add("@FID", dsSearch.Tables(0).Rows(i).Item("FileID"))
                    dacontainer.Fill(dscontainer)
                    For k As Integer = 0 To dscontainer.Tables(0).Rows.Count - 1
                        ' objMain.blnThread is checked before each container row; when it is False
                        ' only this inner loop stops, and the outer loop moves on to the next
                        ' FileID.
                        If objMain.blnThread = False Then
                            Exit For
                        End If
                        Dim stCommandPathSelect As New FbCommand
                        stCommandPathSelect.Parameters.Clear()
                        stCommandPathSelect.CommandText = "GETPATH"
                        stCommandPathSelect.Connection = fbcon
                        stCommandPathSelect.CommandType = CommandType.StoredProcedure
                        stCommandPathSelect.Parameters.Add("@FID", dscontainer.Tables(0).Rows(k).Item("fileid"))
                        Dim drPath As FbDataReader = stCommandPathSelect.ExecuteReader
                        If drPath.Read Then
                            ' GETPATH's first column is split on ">"; strArr(0) is the segment
                            ' tested against strFolPath and, by its first 10 characters, against
                            ' "FD00000001".
                            strArr = drPath.Item(0).ToString().Split(">")
                        End If
                        drPath.Close()
                        stCommandPathSelect.Dispose()

                        ' With an empty strFolPath, InStr(strArr(0), "") returns 1 for a non-empty
                        ' strArr(0), so the inner test passes and only the prefix test filters.
                        If strFolPath = "" And strArr(0).ToString.Substring(0, 10) <> "FD00000001" Then
                            If InStr(strArr(0), strFolPath) Then
                                ' CheckDateSize receives the file id, the size and the whole row;
                                ' only rows it accepts reach FillRowResult with "FL", "PP", "PP",
                                ' False and the path parts.
                                If CheckDateSize(dscontainer.Tables(0).Rows(k).Item("fileid"), dscontainer.Tables(0).Rows(k).Item("FILESIZE"), dscontainer.Tables(0).Rows(k)) Then
                                    FillRowResult(dscontainer.Tables(0).Rows(k), "FL", "PP", "PP", False, strArr)
                                End If
                            End If
                        Else
                            ' And here combines InStr's position with a Boolean bitwise: position
                            ' 3 And True (-1) gives 3, which is treated as True, while any
                            ' position And False gives 0.
                            If InStr(strArr(0), strFolPath) And strArr(0).ToString.Substring(0, 10) <> "FD00000001" Then
                                If CheckDateSize(dscontainer.Tables(0).Rows(k).Item("fileid"), dscontainer.Tables(0).Rows(k).Item("FILESIZE"), dscontainer.Tables(0).Rows(k)) Then
                                    FillRowResult(dscontainer.Tables(0).Rows(k), "FL", "PP", "PP", False, strArr)
                                End If
                            End If
                        End If
                    Next
                    dacontainer.Dispose()
                Next
                daSearch.Dispose()
            End If
        Catch ex As Exception
            ' Any exception ends the whole search; its details are shown only when Show_Error is
            ' set.
            If Show_Error Then MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' For each entry of Arr, runs the query CheckCondition builds for FILENAME from the entry's
    ''' first 10 characters. Each file row read becomes a row in objMain.dtSearch with name,
    ''' description, path parts, size, dates, "Content" and an icon index.
    ''' </summary>
    Private Sub SearchWord(ByVal strSearch As String)
        Dim blnDocument As Boolean
        Dim dtSearchTable As New DataTable
        Dim objcommand As FbCommand
        Dim drsearch As FbDataReader
        Dim blnCheckOut As Boolean
        Dim strExt As String
        Try
            Dim Arr(), subArr(), strPathArr() As String
            Try
                ' blnThread is checked once, before the loop, not for each row.
                If objMain.blnThread Then
                    ' Length - 2 stops before the last element of Arr.
                    For i As Integer = 0 To Arr.Length - 2
                        subArr = New String(5) {}
                        subArr = Arr(i).Split(">")
                        objcommand = New FbCommand
                        objcommand.Connection = fbcon
                        objcommand.CommandText = CheckCondition("FILENAME", "", subArr(0).Substring(0, 10))
                        drsearch = objcommand.ExecuteReader
                        While drsearch.Read
                            ' GetPath's result is split on ">"; index 1 becomes the displayed path
                            ' in column 2 and index 0 goes to column 8.
                            strPathArr = Split(GetPath(drsearch.Item("FILEID"), drsearch.Item("FILENAME"), 0, Nothing), ">")
                            dtRow = objMain.dtSearch.Tables(0).NewRow
                            If strPathArr.Length > 0 Then
                                ' Unless the path box holds "Melranex", a file is kept only when
                                ' its path starts with btnEditPath.Text from the 11th character
                                ' on; with text "abcdefghij\Docs" the first 5 characters of
                                ' strPathArr(1) must be "\Docs".
                                If btnEditPath.Text.Trim <> "Melranex" Then
                                    If strPathArr(1).Substring(0, btnEditPath.Text.Substring(10).Length) = btnEditPath.Text.Substring(10) Then
                                        dtRow(0) = drsearch.Item("FILENAME")
                                        dtRow(1) = drsearch.Item("FILEDESC")
                                        If strPathArr.Length > 0 Then
                                            dtRow(2) = strPathArr(1)
                                            dtRow(8) = strPathArr(0)
                                        End If
                                        dtRow(3) = drsearch.Item("FILESIZE")
                                        dtRow(4) = drsearch.Item("FILECREATEDDATE")
                                        dtRow(5) = drsearch.Item("FILEMODIFIEDDATE")
                                        dtRow(6) = drsearch.Item("FILEACCESSEDDATE")
                                        dtRow(7) = "Content"
                                        dtRow(12) = "b"
                                        dtRow(9) = drsearch.Item("FILEID")
                                    Else
                                        ' Continue While moves to the next reader row, so the new
                                        ' dtRow is dropped without being added.
                                        Continue While
                                    End If
                                ElseIf btnEditPath.Text.Trim = "Melranex" Then
                                    dtRow(0) = drsearch.Item("FILENAME")
                                    dtRow(1) = drsearch.Item("FILEDESC")
                                    If strPathArr.Length > 0 Then
                                        dtRow(2) = strPathArr(1)
                                        dtRow(8) = strPathArr(0)
                                    End If
                                    dtRow(3) = drsearch.Item("FILESIZE")
                                    dtRow(4) = drsearch.Item("FILECREATEDDATE")
                                    dtRow(5) = drsearch.Item("FILEMODIFIEDDATE")
                                    dtRow(6) = drsearch.Item("FILEACCESSEDDATE")
                                    dtRow(7) = "Content"
                                    dtRow(12) = "b"
                                    dtRow(9) = drsearch.Item("FILEID")
                                End If
                                ' ext becomes the extension with its dot, taken from the last dot:
                                ' "report.pdf" gives ".pdf" and "a.tar.gz" gives ".gz"; names
                                ' without a dot use "Dirgh" as the key.
                                ext = drsearch.Item("FILENAME")
                                If InStr(ext, ".") > 0 Then
                                    strExt = ext.Substring(ext.LastIndexOf("."))
                                    ext = ext.Substring(ext.LastIndexOf("."))
                                Else
                                    ext = "Dirgh"
                                    strExt = "Dirgh"
                                End If
                                blnCheckOut = objmyimg.IsCheckOutbyMe(dtRow(9))
                                ' When blnDocument is True, IsCheckOutbyMe decides whether "me" or
                                ' "OutOthers" is added to the key, so one extension can have a
                                ' separate icon per check-out state.
                                If blnDocument Then
                                    If blnCheckOut Then
                                        ext &= "me"
                                    Else
                                        ext &= "OutOthers"
                                    End If
                                End If
                                ' IconArray and iconList grow in step, so a key's position in
                                ' IconArray equals its image index; an unseen key adds one image
                                ' and one key, and its index is Count - 1.
                                nidx = IconArray.IndexOf(ext)
                                If nidx = -1 Then
                                    If blnDocument Then
                                        If blnCheckOut Then
                                            iconList.Images.Add(objmyimg.GetDefaultIcon(strExt, 2, True))
                                            IconArray.Add(strExt & "me")
                                        Else
                                            iconList.Images.Add(objmyimg.GetDefaultIcon(strExt, 1, True))
                                            IconArray.Add(strExt & "OutOthers")
                                        End If
                                        iconList.ColorDepth = ColorDepth.Depth32Bit
                                    Else
                                        iconList.Images.Add(objmyimg.GetDefaultIcon(strExt, IconType.select_file, True))
                                        iconList.ColorDepth = ColorDepth.Depth32Bit
                                        IconArray.Add(strExt)
                                    End If
                                    objMain.iconCombo.SmallImages = iconList
                                    ' The combo gets a matching item whose image index is the
                                    ' position of the new image.
                                    objMain.iconCombo.Items.AddRange(New Object() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", iconList.Images.Count - 1, iconList.Images.Count - 1)})
                                    nidx = IconArray.Count - 1
                                End If
                                ' Column 10 stores the icon index that the row's display uses.
                                dtRow(10) = nidx
                                nidx = idx
                                objMain.dtSearch.Tables(0).Rows.Add(dtRow)
                            End If
                        End While
                        drsearch.Close()
                        objcommand.Dispose()
                    Next
                End If
            Catch ex As Exception
                If Show_Error Then MessageBox.Show(ex.ToString())
            End Try
        Finally
            ' The Finally closes the last reader and command even after an exception; earlier ones
            ' were closed inside the loop.
            If drsearch IsNot Nothing Then drsearch.Close()
            If objcommand IsNot Nothing Then objcommand.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Resets the form's search state, loads the date, size and profile lists, sets the default
    ''' criteria and copies strEditpath into the path box.
    ''' </summary>
    Private Sub frmSearch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Text = strDPETitle.Trim & " - " & "Search"
            Me.Top = 146
            LoadApplicationIcon(Me)
            blnFillTabPage = False
            strUID = ""
            strCkby = ""
            blnGroupDisp = False
            dtpFrom.DateTime = Date.Now
            dtpThrough.DateTime = Date.Now
            gbxAdvSearch.Visible = False
            ' FillData fills the combos and, through FillProfile, the profile grid before the
            ' controls below are set.
            FillData()
            cbkFileName.Checked = True
            cbkDescription.Checked = True
            cbkDate.Checked = False
            ' -1 leaves both radio groups with nothing selected.
            rbtnDate.SelectedIndex = -1
            rbtnDays.SelectedIndex = -1
            ' Each strSC entry is emptied; the array keeps its length.
            For i As Integer = 0 To strSC.Length - 1
                strSC(i) = ""
            Next
            btnAdvSearch.Image = ImageCollection(1)
            rbtnVersion.Enabled = False
            rbtnVersion.SelectedIndex = 0
            btnEditPath.Text = strEditpath.ToString.Trim
            objMain.btnSaveSearch.Enabled = False
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString())
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Date options, then size options, then profiles are filled; all three share one Try, so an
    ''' exception in one skips the rest.
    ''' </summary>
    Private Sub FillData()
        Try
            FillDate()
            FillSize()
            FillProfile()
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString())
        End Try
    End Sub

    Private Sub FillProfile()
        Dim tvCommand As FbCommand
        Dim tvReader As FbDataReader
        Try
            ' Profiles come sorted by name, and each row overwrites cmbProfile.Text and
            ' intProfileID. After the loop they hold the last profile by name, and FillPropfile
            ' loads its properties; with no profiles, intProfileID keeps its earlier value.
            tvCommand = New FbCommand("Select PROFILENAME,PROFILEID from PROFILE order by PROFILENAME", fbcon)
            tvReader = tvCommand.ExecuteReader
            cmbProfile.Properties.Items.Clear()
            While tvReader.Read
                cmbProfile.Properties.Items.Add(New DataItem(tvReader.Item("PROFILENAME"), tvReader.Item("PROFILEID"), Nothing))
                cmbProfile.Text = tvReader.Item("PROFILENAME")
                intProfileID = tvReader.Item("PROFILEID")
            End While
            FillPropfile(intProfileID)
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString())
        Finally
            ' The Nothing checks cover a failure that happens before either object is created.
            If tvCommand IsNot Nothing Then tvCommand.Dispose()
            If tvReader IsNot Nothing Then tvReader.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Owner and check-out combos get the same user list, each headed by an empty item; that blank
    ''' text is what the CheckedChanged handlers test to decide whether btnResult stays enabled.
    ''' </summary>
    Private Sub FillOWner()
        Dim fbcommand As FbCommand
        Dim fbDataReader As FbDataReader
        Try
            fbcommand = New FbCommand("Select UserName,UserID from USERMASTER order by Username", fbcon)
            fbDataReader = fbcommand.ExecuteReader
            cmbOwner.Properties.Items.Clear()
            cmbCheckOut.Properties.Items.Clear()
            cmbOwner.Properties.Items.Add("")
            cmbCheckOut.Properties.Items.Add("")
            While fbDataReader.Read
                cmbOwner.Properties.Items.Add(New DataItem(fbDataReader.Item("UserName"), fbDataReader.Item("UserID"), Nothing))
                cmbCheckOut.Properties.Items.Add(New DataItem(fbDataReader.Item("UserName"), fbDataReader.Item("UserID"), Nothing))
            End While
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString())
        Finally
            If fbcommand IsNot Nothing Then fbcommand.Dispose()
            If fbDataReader IsNot Nothing Then fbDataReader.Close()
        End Try
    End Sub

    Private Sub FillSize()
        Try
            ' Items are appended without clearing first, so each call adds another copy; "At
            ' least" matches the text cbkSize_CheckedChanged sets.
            cmbSize.Properties.Items.Add("At most")
            cmbSize.Properties.Items.Add("At least")
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString())
        End Try
    End Sub

    Private Sub FillDate()
        Try
            ' Items are appended without clearing; "Created Date" matches the text
            ' cbkDate_CheckedChanged sets.
            cmbDate.Properties.Items.Add("Created Date")
            cmbDate.Properties.Items.Add("Modified Date")
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString())
        End Try
    End Sub
End Class
