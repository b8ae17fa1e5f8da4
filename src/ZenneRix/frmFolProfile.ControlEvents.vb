' Handles the folder profile form's control events: it totals bytes, files and folders for the
' rows selected in objMain's active grid view, fills the icon picker from the drawericon table,
' and keeps the profile and property grids consistent as the user edits them. Focusing or clicking
' the general fields and pressing Space in the profile grid set bolGenaral or bolProfile and
' enable btnApply. For the property grid, GridViewProp_CustomRowCellEdit picks an editor by the
' row's type. For Date rows it also stores the row in inthandle and sets blnhandle, which
' GridViewProp_CellValueChanged reads and then clears. Commands run on the shared fbcon connection
' without opening it, so it must be open beforehand, and most handlers show errors only when
' Show_Error is True.
Imports FirebirdSql.Data.Firebird
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraTab
Imports DevExpress.XtraEditors.Repository
Imports System.IO
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns


Partial Public Class frmFolProfile
    Inherits DevExpress.XtraEditors.XtraForm
    ''' <summary>
    ''' Sums bytes, files and folders over every selected row of objMain.gvActiveView and writes the
    ''' totals to lblbyte and lblFileFol. Paths longer than 10 characters use only the text after
    ''' the last backslash, or the whole string when there is none. Shorter paths are used as they
    ''' are. Ids starting with FL are single files, DR ids are drawers resolved to their folder, and
    ''' anything else is treated as a folder id.
    ''' </summary>
    Private Sub SETSIZE()
        Try
            Dim cmdFolSize As FbCommand
            Dim drFolSize As FbDataReader
            Dim intFileCount As Integer
            Dim strFolderId As String
            Dim fileSize As Double
            Dim intFileSize As Integer, intFolderCount As Integer
            Dim i As Integer
            Dim selrow() As Integer

            selrow = objMain.gvActiveView.GetSelectedRows

            For i = 0 To objMain.gvActiveView.SelectedRowsCount - 1
                Dim str As String
                ' Rows whose Path is DBNull are skipped and add nothing to any total.
                If Not IsDBNull(objMain.gvActiveView.GetRowCellValue(selrow(i), "Path")) Then
                    str = objMain.gvActiveView.GetRowCellValue(selrow(i), "Path")

                    If str.Length > 10 Then
                        str = str.Substring(str.LastIndexOf("\") + 1)
                        If str.StartsWith("FL") Then
                            cmdFolSize = New FbCommand("Select FILESIZE FROM CONTAINER WHERE FILEID = @FILEID", fbcon)
                            cmdFolSize.Parameters.Add("@FILEID", str.Trim)
                            ' The scalar result is converted to Integer. A FILEID with no
                            ' CONTAINER row returns Nothing, which converts to 0.
                            intFileSize = cmdFolSize.ExecuteScalar
                            fileSize = fileSize + intFileSize
                            intFileCount += 1
                            cmdFolSize.Dispose()
                        Else
                            ' FOLDERSIZE gets the folder id and fixed starting values for its
                            ' other parameters. Each row it returns adds column 0 to the byte
                            ' total, column 2 minus one to the file count and column 1 minus one
                            ' to the folder count, so a row of (4096, 3, 5) adds 4096 bytes, 4
                            ' files and 2 folders.
                            cmdFolSize = New FbCommand("FOLDERSIZE", fbcon)
                            cmdFolSize.CommandType = CommandType.StoredProcedure
                            With cmdFolSize
                                .Parameters.Clear()
                                .Parameters.Add("@FLID", str.Trim)
                                .Parameters.Add("@SIZE4", 0.0)
                                .Parameters.Add("@FDNT", 1)
                                .Parameters.Add("@FLNT", 1)
                            End With
                            drFolSize = cmdFolSize.ExecuteReader
                            While drFolSize.Read
                                fileSize = fileSize + drFolSize(0)
                                intFileCount = intFileCount + drFolSize(2) - 1
                                intFolderCount = intFolderCount + drFolSize(1) - 2 + 1
                            End While
                            drFolSize.Close()
                            cmdFolSize.Dispose()
                        End If
                    ElseIf (str.StartsWith("FL")) Then
                        cmdFolSize = New FbCommand("Select FILESIZE FROM CONTAINER WHERE FILEID = @FILEID", fbcon)
                        cmdFolSize.Parameters.Add("@FILEID", str.Trim)
                        intFileSize = cmdFolSize.ExecuteScalar
                        fileSize = fileSize + intFileSize
                        intFileCount += 1
                        cmdFolSize.Dispose()
                    ElseIf (str.StartsWith("DR")) Then
                        Dim cmdDrawer As FbCommand
                        cmdDrawer = New FbCommand("Select FOLDERID from Drawer where DRAWERID = @DRAWERID", fbcon)
                        ' The drawer id is sent untrimmed, unlike the other ids. If no Drawer row
                        ' matches, strFolderId is Nothing and Trim throws, which ends the tally.
                        cmdDrawer.Parameters.Add("@DRAWERID", str)
                        strFolderId = cmdDrawer.ExecuteScalar

                        cmdFolSize = New FbCommand("FOLDERSIZE", fbcon)
                        cmdFolSize.CommandType = CommandType.StoredProcedure
                        With cmdFolSize
                            .Parameters.Clear()
                            .Parameters.Add("@FLID", strFolderId.Trim)
                            .Parameters.Add("@SIZE4", 0.0)
                            .Parameters.Add("@FDNT", 1)
                            .Parameters.Add("@FLNT", 1)
                        End With
                        drFolSize = cmdFolSize.ExecuteReader
                        While drFolSize.Read
                            fileSize = fileSize + drFolSize(0)
                            intFileCount = intFileCount + drFolSize(2) - 1
                            intFolderCount = intFolderCount + drFolSize(1) - 2 + 1
                        End While
                        drFolSize.Close()
                        cmdFolSize.Dispose()

                    Else
                        cmdFolSize = New FbCommand("FOLDERSIZE", fbcon)
                        cmdFolSize.CommandType = CommandType.StoredProcedure
                        With cmdFolSize
                            .Parameters.Clear()
                            .Parameters.Add("@FLID", str.Trim)
                            .Parameters.Add("@SIZE4", 0.0)
                            .Parameters.Add("@FDNT", 1)
                            .Parameters.Add("@FLNT", 1)
                        End With
                        drFolSize = cmdFolSize.ExecuteReader
                        While drFolSize.Read
                            fileSize = fileSize + drFolSize(0)
                            intFileCount = intFileCount + drFolSize(2) - 1
                            intFolderCount = intFolderCount + drFolSize(1) - 2 + 1
                        End While
                        drFolSize.Close()
                        cmdFolSize.Dispose()
                    End If

                End If

            Next
            ' The labels are written only after the loop, so an exception on any row leaves both
            ' labels unchanged. ConvertSize gets the total as a Long, and the raw byte count
            ' follows in parentheses.
            lblbyte.Text = ConvertSize(CLng(fileSize)).ToString & "  (" & fileSize.ToString & "  bytes)"
            lblFileFol.Text = intFileCount & " Files, " & intFolderCount & " Folders"
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub



    Private Sub dgridviewprof_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgridviewprof.MouseUp
        Try
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub cmbIcon_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbIcon.SelectedIndexChanged
        Try
            ' Only raises the flag; no save happens here.
            blnChangeIcon = True
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Loads every non-null icon from drawericon into imglist, which the combo shows, and into
    ''' imglist2, which feeds pictFolfil. It then adds one combo item per image and selects the item
    ''' derived from idx. Rows with a DBNull icon are skipped, so image positions count loaded
    ''' icons, not table rows.
    ''' </summary>
    Private Sub fillImageCombo(ByVal idx As Integer)
        Try
            ' Only imglist is cleared here; imglist2 and the combo items keep earlier contents, so
            ' their positions match imglist only when they start empty.
            imglist.Images.Clear()
            Dim ds As New DataSet
            Dim dscomm As New FbDataAdapter("select icon from drawericon", fbcon)
            Dim i As Int16
            Dim MyData() As Byte
            Dim MyStream As MemoryStream
            dscomm.Fill(ds)
            For i = 0 To ds.Tables(0).Rows.Count - 1
                If Not IsDBNull(ds.Tables(0).Rows(i).Item("icon")) Then
                    MyData = ds.Tables(0).Rows(i).Item("icon")
                    MyStream = New MemoryStream(MyData)
                    imglist.Images.Add(Image.FromStream(MyStream))
                    ' Each list gets its image from its own MemoryStream over the same bytes.
                    imglist2.Images.Add(Image.FromStream(New MemoryStream(MyData)))
                End If
            Next
            cmbIcon.Properties.LargeImages = imglist
            For i = 0 To imglist.Images.Count - 1
                cmbIcon.Properties.Items.Add(New ImageComboBoxItem(i))
                ' Tag is overwritten on each pass and ends as the image count plus one, so with 3
                ' images the last pass sets it to 4.
                cmbIcon.Tag = i + 2
            Next
            If cmbIcon.Properties.Items.Count > 0 Then
                ' The selected position is idx minus 25, so an idx of 27 selects item 2. The
                ' picture box shows the image at that same position in imglist2, so idx must land
                ' inside the loaded range.
                idx = idx - 24 - 1
                cmbIcon.SelectedIndex = idx
                pictFolfil.Image = imglist2.Images(cmbIcon.SelectedIndex)
            End If

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' A click marks the general settings as edited and enables Apply, even if the same icon is
    ''' kept.
    ''' </summary>
    Private Sub cmbIcon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbIcon.Click
        Try
            bolGenaral = True
            btnApply.Enabled = True
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Entering the field is enough to mark the general settings edited and enable Apply; no text
    ''' change is needed.
    ''' </summary>
    Private Sub txtDescr_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDescr.Enter
        Try
            bolGenaral = True
            btnApply.Enabled = True
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Same rule as the description box: focus alone marks the general settings edited.
    ''' </summary>
    Private Sub txtVer_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVer.Enter
        Try
            bolGenaral = True
            btnApply.Enabled = True
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same focus rule as the other general fields.
    ''' </summary>
    Private Sub txtName_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.Enter
        Try
            bolGenaral = True
            btnApply.Enabled = True
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' While blnhandle is set, the DEFAULTVALUE of row inthandle is cut to its text before the
    ''' first space. On that path Apply is then enabled and bolProfile is set. On every change, the
    ''' edited row's value is passed to CheckPropertyValue, and a value it returns True for is
    ''' blanked with message A33.
    ''' </summary>
    Private Sub GridViewProp_CellValueChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles GridViewProp.CellValueChanged
        Try
            Dim str As String
            If blnhandle = True Then
                If Not IsDBNull(GridViewProp.GetRowCellValue(inthandle, "DEFAULTVALUE")) Then
                    str = GridViewProp.GetRowCellValue(inthandle, "DEFAULTVALUE")
                    ' In Visual Basic a Nothing string compares equal to an empty string, so this
                    ' skips empty text as well as missing text.
                    If str <> Nothing Then
                        Dim strarr(2) As String
                        strarr = str.Split(" ")
                        ' The flag is cleared before writing back because SetRowCellValue raises
                        ' this event again. The nested call skips the trimming and only runs the
                        ' check, so a value "A B" is written back as "A".
                        blnhandle = False
                        GridViewProp.SetRowCellValue(inthandle, "DEFAULTVALUE", strarr(0))
                        GridViewProp.ZoomView()

                    End If
                    blnhandle = False
                End If
                btnApply.Enabled = True
                bolProfile = True
                blnhandle = False
            End If
            ' If the edited cell holds Nothing, ToString throws and the check is skipped through
            ' the Catch.
            If CheckPropertyValue(GridViewProp.GetRowCellValue(e.RowHandle, "DEFAULTVALUE").ToString) Then
                ' Blanking the cell raises this event again, so the empty value also passes
                ' through CheckPropertyValue.
                GridViewProp.SetRowCellValue(e.RowHandle, "DEFAULTVALUE", "")
                XtraMessageBox.Show(Message("A33"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' GridViewProp_CustomRowCellEdit replaces dtpTemp. Because Handles is bound to the WithEvents
    ''' field, this handler follows whichever editor the field holds at the time.
    ''' </summary>
    Private Sub dtpTemp_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpTemp.EditValueChanged
        blndate = True
    End Sub

    Private Sub tabctrlPref_SelectedPageChanged(ByVal sender As Object, ByVal e As DevExpress.XtraTab.TabPageChangedEventArgs) Handles tabctrlPref.SelectedPageChanged
        ' The caption must match exactly, mnemonic ampersand included; renaming the tab stops
        ' chkAll from getting focus.
        If tabctrlPref.SelectedTabPage.Text = "A&udit Settings" Then chkAll.Focus()
    End Sub

    Private Sub txtName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtName.KeyPress
        ' Swallows typed | > < ? * \ / and :, characters Windows does not allow in file and folder
        ' names.
        If e.KeyChar = "|" Or e.KeyChar = ">" Or e.KeyChar = "<" Or e.KeyChar = "?" Or e.KeyChar = "*" Or e.KeyChar = "\" Or e.KeyChar = "/" Or e.KeyChar = ":" Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Rewrites the focused row's Default cell after Space. A row can gain the Default mark only
    ''' when its Add is "1". When another row already holds the mark, that row is cleared.
    ''' </summary>
    Private Sub deffield_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles deffield.KeyUp
        Dim i, j As Integer
        If e.KeyCode = Keys.Space Then

            Try
                ' Finds the first row marked Default, so i becomes 1 and j holds its index. With
                ' no such row, i stays 0 and j ends at RowCount.
                For j = 0 To dgridviewprof.RowCount - 1
                    If dgridviewprof.GetRowCellValue(j, "Default") = "1" Then
                        i += 1
                        Exit For
                    End If
                Next

                If i > 0 Then
                    If dgridviewprof.GetRowCellValue(dgridviewprof.FocusedRowHandle, "Add") = "1" Then

                        If dgridviewprof.GetRowCellValue(dgridviewprof.FocusedRowHandle, "Default") = "1" Then
                            dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Default", "1")

                            ' AcceptChanges marks every row of profTable as unchanged, so later
                            ' code cannot find these edits through RowState.
                            profTable.AcceptChanges()
                        Else
                            ' Moves the mark. For example, with row 1 as Default and focused row 3
                            ' added, row 3 becomes Default and row 1 is cleared.
                            dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Default", "1")
                            dgridviewprof.SetRowCellValue(j, "Default", "0")
                            profTable.AcceptChanges()
                        End If
                    Else
                        If dgridviewprof.GetRowCellValue(dgridviewprof.FocusedRowHandle, "Default") = "1" Then
                            dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Default", "1")
                            profTable.AcceptChanges()
                        Else
                            dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Default", "0")
                            profTable.AcceptChanges()
                        End If

                    End If
                Else
                    ' With no Default anywhere, an added focused row gets the mark and a row that
                    ' is not added stays clear.
                    If dgridviewprof.GetRowCellValue(dgridviewprof.FocusedRowHandle, "Default") = "0" Then
                        If dgridviewprof.GetRowCellValue(dgridviewprof.FocusedRowHandle, "Add") = "0" Then
                            dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Default", "0")
                            profTable.AcceptChanges()
                        Else
                            dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Default", "1")

                            profTable.AcceptChanges()
                        End If
                    End If

                End If
                btnApply.Enabled = True
                bolProfile = True
            Catch ex As Exception
                If Show_Error = True Then MessageBox.Show(ex.ToString)
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Toggles the focused row's Add flag after Space and keeps Default consistent. Clearing Add
    ''' also clears that row's Default, and when exactly one added row remains, that row becomes
    ''' Default. With no Default anywhere, adding a row also makes it Default.
    ''' </summary>
    Private Sub chkreqfield_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles chkreqfield.KeyUp
        Dim i, defloc As Int16
        Dim addloc As Int16
        If e.KeyCode = Keys.Space Then
            Try
                ' defloc becomes 1 if any row is marked Default; below it is reused as a count of
                ' added rows.
                For i = 0 To dgridviewprof.RowCount - 1

                    If dgridviewprof.GetRowCellValue(i, "Default") = "1" Then
                        defloc += 1
                        Exit For
                    End If
                Next
                If defloc > 0 Then
                    If dgridviewprof.GetRowCellValue(dgridviewprof.FocusedRowHandle, "Add") = "0" Then
                        deffield.Enabled = True

                        dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Add", "1")
                        profTable.AcceptChanges()
                    Else
                        ' Assigning Nothing to an Int16 sets it to 0, restarting the count.
                        defloc = Nothing
                        dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Default", "0")

                        dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Add", "0")
                        profTable.AcceptChanges()
                        ' Counts added rows and remembers the last one. If rows 0 and 2 were added
                        ' and row 0 is cleared, only row 2 remains and becomes Default. With two
                        ' or more left, no row is given the mark.
                        For i = 0 To dgridviewprof.RowCount - 1
                            If dgridviewprof.GetRowCellValue(i, "Add") = "1" Then
                                defloc += 1
                                addloc = i
                            End If
                        Next
                        If defloc = 1 Then
                            dgridviewprof.SetRowCellValue(addloc, "Default", "1")
                            profTable.AcceptChanges()
                        End If
                    End If
                Else
                    If dgridviewprof.GetRowCellValue(dgridviewprof.FocusedRowHandle, "Add") = "0" Then
                        deffield.Enabled = True
                        dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Add", "1")
                        dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Default", "1")
                        profTable.AcceptChanges()
                    Else
                        dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Default", "0")

                        dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Add", "0")
                        profTable.AcceptChanges()
                    End If
                    ' defloc is still 0 here because no Default was found, so the count covers
                    ' added rows alone.
                    For i = 0 To dgridviewprof.RowCount - 1
                        If dgridviewprof.GetRowCellValue(i, "Add") = "1" Then
                            defloc += 1
                            addloc = i
                        End If
                    Next
                    If defloc = 1 Then
                        dgridviewprof.SetRowCellValue(addloc, "Default", "1")
                        profTable.AcceptChanges()
                    End If
                End If
                btnApply.Enabled = True
                bolProfile = True
            Catch ex As Exception
                If Show_Error = True Then MessageBox.Show(ex.ToString)
            End Try
        End If
        ' Runs on every key release, not only Space.
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Chooses the DEFAULTVALUE editor from the type text in column 3 of the row. Date, Numeric and
    ''' Static get their own repository items, and any other type keeps the column's editor. The
    ''' grid raises this event for each cell that needs an editor, so every call builds new items
    ''' and a Static cell runs its query each time.
    ''' </summary>
    Private Sub GridViewProp_CustomRowCellEdit(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventArgs) Handles GridViewProp.CustomRowCellEdit
        Try
            If e.Column.FieldName = "DEFAULTVALUE" Then
                Dim str As String
                str = GridViewProp.GetRowCellValue(e.RowHandle, GridViewProp.Columns(3))
                Select Case str
                    Case "Date"
                        dtpTemp = New RepositoryItemDateEdit
                        ' These tell GridViewProp_CellValueChanged which row to trim; inthandle
                        ' holds the last Date row passed through here.
                        inthandle = e.RowHandle
                        blnhandle = True
                        e.RepositoryItem = dtpTemp
                    Case "Numeric"
                        Dim StrNumeric(1) As String
                        spnNum = New RepositoryItemSpinEdit
                        e.RepositoryItem = spnNum

                    Case "Static"
                        Dim cmdStatic As FbCommand
                        Dim drStatic As FbDataReader
                        cmbTemp = New RepositoryItemComboBox
                        ' HideTextEditor limits the cell to picking one of the listed values.
                        cmbTemp.TextEditStyle = TextEditStyles.HideTextEditor
                        cmdStatic = New FbCommand("Select PROPERTYVALUE from PROPERTYVALUE where PROPERTYID = @PROPERTYID", fbcon)
                        ' Choices come from PROPERTYVALUE rows whose PROPERTYID matches column 0
                        ' of the same grid row; with no matches the list stays empty.
                        cmdStatic.Parameters.Add("@PROPERTYID", GridViewProp.GetRowCellValue(e.RowHandle, GridViewProp.Columns(0)))
                        drStatic = cmdStatic.ExecuteReader()
                        While drStatic.Read()
                            cmbTemp.Items.Add(drStatic("PROPERTYVALUE"))
                        End While
                        e.RepositoryItem = cmbTemp
                        drStatic.Close()
                        cmdStatic.Dispose()

                End Select
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
End Class
