' Shows the Firebird table recyclebin in a DevExpress grid and lets the user restore or
' permanently delete its entries. FillGrid is the single loading path: it queries the table into
' the RECYCLE DataTable, adds an icon index column tied to the shared objMain.iconCombo, IconArray
' and iconList, configures columns and resets button states. Restore and Delete hand the grid view
' to clsDeleteFileFolders, then reload through FillGrid and reopen the global connection. A custom
' sort keeps folder rows above file rows, and mouse handlers support drag-to-toggle selection.
Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraEditors

Public Class frmRecyclebin
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Last mouse position in grid client coordinates. MouseDown, MouseMove and MouseUp update it,
    ''' and Click tests it to see whether the release landed on a row.
    ''' </summary>
    Private HitPoint As New Point
    Private fbcomRecycle As New FbCommand
    ''' <summary>
    ''' Holds the single RECYCLE table, which FillGrid clears and refills on every load.
    ''' </summary>
    Private ds As DataSet = New DataSet()
    ''' <summary>
    ''' True between MouseDown and MouseUp. MouseMove only toggles selection while it is set.
    ''' </summary>
    Private blnMouseDown As Boolean = False
    ''' <summary>
    ''' Set by each MouseDown so the first MouseMove of a drag records the pressed row before
    ''' anything is toggled.
    ''' </summary>
    Private blnNewDrag As Boolean = False
    Private folImagelist As New ImageList
    ''' <summary>
    ''' IDX is never changed in this class, so the icon lookup in FillGrid always runs, and nidx is
    ''' reset to IDX after each row.
    ''' </summary>
    Private IDX As Integer = -1
    Private nidx As Integer = -1

    Private Sub FillGrid()
        Dim fileExtension As String
        Dim Column As System.Data.DataColumn
        Dim folIconsObj As New clsGetIcon
        Dim dataAdapter As FbDataAdapter
        Dim strSql As String
        Dim introw As Integer
        Dim intExt As Short
        intExt = 10
        ' FILESIZE is turned into whole kilobytes with a floor of 1, for example 2048 becomes "2
        ' KB" and 500 becomes "1 KB", while an empty size stays empty. LN duplicates NAMEPATH so
        ' CustomDrawCell can trim it for display while NAMEPATH stays intact.
        strSql = "select file_folderid,FILEFOLDERNAME,NAMEPATH,NAMEPATH AS LN,"
        strSql = strSql + "DELETEDDATE,CASE FILESIZE WHEN '' THEN '' ELSE "
        strSql = strSql + "case cast((cast(FILESIZE as double precision)/1024) as integer) when 0 then 1 else "
        strSql = strSql + "cast((cast(FILESIZE as double precision)/1024) as integer) end || ' KB' end "
        strSql = strSql + "FILESIZE,FOLDERFLAG,IDPATH,FDESC from recyclebin "
        ' The filter reduces to fileflag '0' with folderflag '0' or '1'. Sorting by folderflag
        ' descending puts folder rows ('1') first, each group newest-deleted first.
        strSql = strSql + "where ((fileflag='0' and folderflag='0') or (fileflag='0' and "
        strSql = strSql + "folderflag='1')) order by folderflag desc,deleteddate desc"
        dataAdapter = New FbDataAdapter(strSql, fbcon)
        ds.Tables.Clear()
        dataAdapter.Fill(ds, "RECYCLE")

        ' Extra untyped column that receives, for each row, an integer index into iconList. The
        ' grid shows it through iconCombo.
        Column = New System.Data.DataColumn()
        Column.DataType = System.Type.GetType("System.Object")
        Column.ColumnName = "ColImage"
        Column.Caption = ""
        ds.Tables("RECYCLE").Columns.Add(Column)

        Try
            For introw = 0 To ds.Tables("RECYCLE").Rows.Count - 1
                ' File rows get an icon keyed by extension including the dot, for example
                ' "report.txt" gives ".txt". A name with no dot uses the fixed key "Norvatro".
                ' Folder rows always use image 0.
                If ds.Tables("RECYCLE").Rows(introw).Item("folderflag") = 0 Then
                    fileExtension = ds.Tables("RECYCLE").Rows(introw).Item("FILEFOLDERNAME")
                    If InStr(fileExtension, ".", CompareMethod.Text) > 0 Then
                        fileExtension = fileExtension.Substring(fileExtension.LastIndexOf("."))
                    Else
                        fileExtension = "Norvatro"
                    End If
                    If IDX = -1 Then
                        ' IconArray positions line up with iconList images and iconCombo item
                        ' values, because Load seeds one entry per existing image. A new extension
                        ' therefore appends its icon, key and combo item together, and its index
                        ' is Count - 1.
                        nidx = IconArray.IndexOf(fileExtension)
                        If nidx = -1 Then
                            iconList.Images.Add(folIconsObj.GetDefaultIcon(fileExtension, IconType.select_file, True))
                            IconArray.Add(fileExtension)
                            objMain.iconCombo.SmallImages = iconList
                            objMain.iconCombo.Items.AddRange(New Object() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", iconList.Images.Count - 1, iconList.Images.Count - 1)})
                            nidx = IconArray.IndexOf(fileExtension)
                        End If
                    End If
                    ds.Tables("RECYCLE").Rows(introw).Item("ColImage") = nidx
                    nidx = IDX
                Else
                    ds.Tables("RECYCLE").Rows(introw).Item("ColImage") = 0
                End If
            Next
            ' The combo editor is registered with the grid before the table is bound, so
            ' ColumnEdit can use it below.
            gdRecyclebin.RepositoryItems.Add(objMain.iconCombo)
            gdRecyclebin.DataSource = ds.Tables("RECYCLE")
            ' Column 0 is file_folderid, hidden but kept in the row for the restore and delete
            ' code.
            gViewRecyclebin.Columns.Item(0).VisibleIndex = -1
            gViewRecyclebin.Columns.Item("FILEFOLDERNAME").Caption = "Name"
            gViewRecyclebin.Columns.Item("FILEFOLDERNAME").Width = 190
            ' Custom sort mode routes every header sort through gViewRecyclebin_CustomColumnSort,
            ' which keeps folders grouped first.
            gViewRecyclebin.Columns.Item("FILEFOLDERNAME").SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
            gViewRecyclebin.Columns.Item("FILEFOLDERNAME").VisibleIndex = 0

            gViewRecyclebin.Columns.Item("NAMEPATH").Caption = "Original Location"
            gViewRecyclebin.Columns.Item("NAMEPATH").SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
            ' NAMEPATH is hidden but stays bound, because CustomDrawCell and the LN display depend
            ' on its full value.
            gViewRecyclebin.Columns.Item("NAMEPATH").VisibleIndex = -1

            gViewRecyclebin.Columns.Item("LN").Caption = "Original Location"
            gViewRecyclebin.Columns.Item("LN").Width = 220
            gViewRecyclebin.Columns.Item("LN").SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
            gViewRecyclebin.Columns.Item("LN").VisibleIndex = 2

            gViewRecyclebin.Columns.Item("DELETEDDATE").Caption = "Deleted"
            gViewRecyclebin.Columns.Item("DELETEDDATE").Width = 90
            gViewRecyclebin.Columns.Item("DELETEDDATE").SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
            gViewRecyclebin.Columns.Item("DELETEDDATE").VisibleIndex = 3

            gViewRecyclebin.Columns.Item("FILESIZE").Caption = "Size"
            gViewRecyclebin.Columns.Item("FILESIZE").Width = 70
            gViewRecyclebin.Columns.Item("FILESIZE").SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
            ' Sizes are right-aligned so the "KB" suffixes line up.
            gViewRecyclebin.Columns.Item("FILESIZE").AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
            gViewRecyclebin.Columns.Item("FILESIZE").VisibleIndex = 4

            gViewRecyclebin.Columns.Item("FDESC").Caption = "Description"
            gViewRecyclebin.Columns.Item("FDESC").Width = 165
            gViewRecyclebin.Columns.Item("FDESC").SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
            gViewRecyclebin.Columns.Item("FDESC").VisibleIndex = 1

            ' FOLDERFLAG stays bound although hidden, because the custom sort reads it for every
            ' row pair.
            gViewRecyclebin.Columns.Item("FOLDERFLAG").VisibleIndex = -1


            ' Each ColImage cell shows the combo item whose value equals the stored index.
            gViewRecyclebin.Columns("ColImage").ColumnEdit = objMain.iconCombo
            gViewRecyclebin.Columns.Item("ColImage").VisibleIndex = 0
            gViewRecyclebin.Columns.Item("ColImage").Width = 20

            gViewRecyclebin.Columns.Item("ColImage").OptionsColumn.AllowEdit = True
            gViewRecyclebin.Columns.Item("ColImage").OptionsColumn.AllowSize = False
            gViewRecyclebin.Columns.Item("ColImage").Caption = ""
            gViewRecyclebin.Columns.Item("IDPATH").VisibleIndex = -1
            barStaticPanel.Caption = gViewRecyclebin.RowCount & " object(s)"

            barstaticSelected.Caption = gViewRecyclebin.SelectedRowsCount.ToString & " object(s) selected"

            If blncolor = True Then setcolor(gViewRecyclebin)

            ' With an empty bin, restore, delete and empty are disabled. This also re-enables them
            ' after Restore or Delete turned them off, while Close is always re-enabled.
            If gViewRecyclebin.RowCount = 0 Then
                btnEmptyReBin.Enabled = False
                btnRestore.Enabled = False
                btnDelete.Enabled = False
            Else
                btnEmptyReBin.Enabled = True
                btnRestore.Enabled = True
                btnDelete.Enabled = True
            End If
            btnClose.Enabled = True

            Dim a() As Integer
            Dim elem As Integer
            ' Rebinding can leave a row selected, so every selected row is cleared and the grid
            ' starts with no selection.
            a = gViewRecyclebin.GetSelectedRows()
            If Not a Is Nothing Then

                For elem = 0 To a.Length - 1

                    gViewRecyclebin.UnselectRow(a(elem))

                Next

            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try

    End Sub

    Private Sub frmRecyclebin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Short
        Try
            LoadApplicationIcon(Me)
            Text = " " & strDPETitle.Trim & " - Recycle Bin"
            ' iconList is rebound to the main form's folder images on every load. The combo's
            ' image list follows it, so item values are image indexes.
            iconList = objMain.imgFolder
            objMain.iconCombo.SmallImages = iconList
            ' The combo and IconArray are seeded only while the combo holds fewer than 22 items.
            ' Later loads skip this once it has grown that large. The first item maps to image 0
            ' and the loop adds one item per remaining image.
            If objMain.iconCombo.Items.Count < 22 Then
                objMain.iconCombo.Items.AddRange(New Object() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", 0, 0)})
                IconArray.Add("")
                For i = 0 To iconList.Images.Count - 2
                    Call fillIconCollection(i)
                Next
            End If
            FillGrid()

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Adds a combo item for image i + 1 and a blank IconArray key at the same position, keeping
    ''' the three collections index-aligned.
    ''' </summary>
    Private Sub fillIconCollection(ByVal i As Short)
        Try
            objMain.iconCombo.Items.AddRange(New Object() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", CInt(i + 1), i + 1)})
            IconArray.Add("")

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try

    End Sub
    'Custom sorting of grid
    Private Sub gViewRecyclebin_CustomColumnSort(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.CustomColumnSortEventArgs) Handles gViewRecyclebin.CustomColumnSort
        Dim nComparison As Short
        Dim strFirst As String
        Dim strSecond As String
        Dim fldSort1 As String
        Dim fldSort2 As String
        Try
            e.Handled = True
            ' Folder flags are compared first, so a folder and a file are ordered by type
            ' regardless of which column is sorted.
            fldSort1 = gViewRecyclebin.GetRowCellValue(e.RowHandle1, gViewRecyclebin.Columns("FOLDERFLAG"))
            fldSort2 = gViewRecyclebin.GetRowCellValue(e.RowHandle2, gViewRecyclebin.Columns("FOLDERFLAG"))
            nComparison = FolderComparer(fldSort1, fldSort2)
            If nComparison = 0 Then
                strFirst = Convert.ToString(e.Value1)
                strSecond = Convert.ToString(e.Value2)
                ' Size text such as "12 KB" loses its last three characters, giving "12", so Val
                ' compares 12 numerically. An empty folder size gives Val("") = 0.
                If InStr(strFirst, "KB") > 0 Then
                    strFirst = strFirst.Substring(0, strFirst.Length - 3)
                End If
                If InStr(strSecond, "KB") > 0 Then
                    strSecond = strSecond.Substring(0, strSecond.Length - 3)
                End If

                If e.Column.FieldName = "FILESIZE" Then
                    nComparison = Comparer.Default.Compare(Val(strFirst), Val(strSecond))
                ElseIf e.Column.FieldName = "DELETEDDATE" Then
                    ' Dates are compared as their raw values, because their text would order by
                    ' characters rather than by time.
                    nComparison = Comparer.Default.Compare(e.Value1, e.Value2)
                Else
                    nComparison = Comparer.Default.Compare(strFirst, strSecond)
                End If

            Else

                ' The result is flipped only under descending order. The view reverses the result
                ' for descending sorts, so the flip cancels that and folders stay above files in
                ' both directions.
                If (e.SortOrder = DevExpress.Data.ColumnSortOrder.Descending And nComparison <> 0) Then
                    nComparison = IIf(nComparison > 0, -1, 1)

                ElseIf (e.SortOrder = DevExpress.Data.ColumnSortOrder.Ascending And nComparison <> 0) Then
                    nComparison = IIf(nComparison > 0, 1, -1)

                End If
            End If

            e.Result = nComparison
            e.Handled = True
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try


    End Sub
    ''' <summary>
    ''' Returns 0 for equal flags and -1 when only the first item is a folder ("1"), so folder rows
    ''' sort before file rows.
    ''' </summary>
    Private Function FolderComparer(ByVal item1 As String, ByVal item2 As String) As Integer
        Try
            If item1 = item2 Then Return 0
            If item1 = "1" Then Return (-1)
            If item2 = "1" Then Return 1


        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Function

    Private Sub gViewRecyclebin_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gViewRecyclebin.MouseUp
        Dim hitinfo1 As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo

        Try
            ' While Restore or Delete is running with the wait cursor, right-clicks are ignored so
            ' the popup cannot start a second operation.
            If Cursor Is Cursors.WaitCursor Then Exit Sub
            If e.Button = Windows.Forms.MouseButtons.Right Then
                hitinfo1 = New DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo
                hitinfo1 = gViewRecyclebin.CalcHitInfo(New Point(e.X, e.Y))
                ' Only a right-click on a cell or row indicator adds that row to the selection and
                ' opens the context menu at the screen cursor position.
                If hitinfo1.HitTest.ToString = "RowCell" Or hitinfo1.HitTest.ToString = "RowIndicator" Then
                    gViewRecyclebin.SelectRow(hitinfo1.RowHandle)
                    popupRecycleBin.ShowPopup(MousePosition)
                End If
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub btnRestore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRestore.Click
        Restore()
    End Sub
    ''' <summary>
    ''' Acts on the selected rows only after the user confirms message A26. Buttons and cursor are
    ''' locked for the duration.
    ''' </summary>
    Private Sub Restore()
        Dim objFile As clsDeleteFileFolders
        Try

            If gViewRecyclebin.RowCount = 0 Then Exit Sub
            If gViewRecyclebin.SelectedRowsCount = 0 Then Exit Sub
            If XtraMessageBox.Show(Message("A26"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                objFile = New clsDeleteFileFolders("")
                btnEmptyReBin.Enabled = False
                btnRestore.Enabled = False
                btnDelete.Enabled = False
                btnClose.Enabled = False
                Me.Cursor = Cursors.WaitCursor

                Try
                    ' The Finally block closes the helper's connection and reloads the grid even
                    ' if restoring throws. FillGrid there restores the button states.
                    objFile.RestoreFileFolder(gViewRecyclebin)
                Finally
                    objFile.Connection(False)
                    objFile = Nothing
                    Me.Cursor = Cursors.Default
                    FillGrid()

                    gdRecyclebin.Refresh()
                End Try
                ' After the helper finishes, the main form's recycle bin icon is refreshed and the
                ' shared connection is closed and reopened.
                objMain.SetRecyclebinIcon(Nothing)

                CloseConnection()
                OpenConnection()
            End If

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' intAll = 1 empties the whole bin and needs no selection. Any other value needs at least one
    ''' selected row. The value is passed unchanged to PermanentDelete after the user confirms
    ''' message A12.
    ''' </summary>
    Private Sub Delete(ByVal intAll As Short)
        Dim objFile As clsDeleteFileFolders
        Try
            If gViewRecyclebin.RowCount = 0 Then Exit Sub
            If intAll <> 1 Then
                If gViewRecyclebin.SelectedRowsCount = 0 Then Exit Sub
            End If
            If XtraMessageBox.Show(Message("A12"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                objFile = New clsDeleteFileFolders("")
                btnEmptyReBin.Enabled = False
                btnRestore.Enabled = False
                btnDelete.Enabled = False
                btnClose.Enabled = False
                Me.Cursor = Cursors.WaitCursor

                ' Same cleanup order as Restore: release the helper's connection, reset the
                ' cursor, then reload the grid, whether or not the delete succeeds.
                Try
                    objFile.PermanentDelete(gViewRecyclebin, intAll)
                Finally
                    objFile.Connection(False)
                    objFile = Nothing
                    Me.Cursor = Cursors.Default
                    FillGrid()

                    gdRecyclebin.Refresh()
                End Try

                objMain.SetRecyclebinIcon(Nothing)

                CloseConnection()
                OpenConnection()
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Delete(0)
    End Sub

    Private Sub imPopup_Restore_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles impopup_Restore.ItemClick
        Restore()
    End Sub

    Private Sub imPopup_Delete_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles imPopup_Delete.ItemClick
        Delete(0)
    End Sub

    Private Sub btnEmptyReBin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEmptyReBin.Click
        Delete(1)
    End Sub

    Private Sub imPopup_Empty_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles imPopup_Empty.ItemClick
        Delete(1)
    End Sub
    ''' <summary>
    ''' Records the release point, which Click reads next to decide whether the click missed every
    ''' row.
    ''' </summary>
    Private Sub gdRecyclebin_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gdRecyclebin.MouseUp
        blnMouseDown = False
        HitPoint.X = e.X
        HitPoint.Y = e.Y
    End Sub

    Private Sub gdRecyclebin_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gdRecyclebin.MouseDown
        Try
            blnMouseDown = True
            blnNewDrag = True
            HitPoint.X = e.X
            HitPoint.Y = e.Y
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Dragging over cells toggles each newly entered row's selection once, so a sweep selects
    ''' unselected rows and deselects selected ones.
    ''' </summary>
    Private Sub gdRecyclebin_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gdRecyclebin.MouseMove
        ' Static keeps the last toggled row across calls, so dragging inside one row toggles it
        ' only once. A new press starts it at the pressed row, which the press itself selected.
        Static intLastRowHandle As Short
        Dim hitinfo1 As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo
        Try
            If blnMouseDown = True Then
                If blnNewDrag = True Then
                    ' The press point is used, not the current one, so the row under the initial
                    ' press is not toggled again.
                    intLastRowHandle = gViewRecyclebin.CalcHitInfo(HitPoint).RowHandle
                    blnNewDrag = False
                End If
                hitinfo1 = New DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo
                hitinfo1 = gViewRecyclebin.CalcHitInfo(New Point(e.X, e.Y))
                If hitinfo1.HitTest.ToString() = "RowCell" Then

                    If intLastRowHandle = hitinfo1.RowHandle Then Exit Sub

                    If gViewRecyclebin.IsRowSelected(hitinfo1.RowHandle) = False Then
                        gViewRecyclebin.SelectRow(hitinfo1.RowHandle)
                        intLastRowHandle = hitinfo1.RowHandle
                    Else
                        gViewRecyclebin.UnselectRow(hitinfo1.RowHandle)
                        intLastRowHandle = hitinfo1.RowHandle
                    End If
                End If
                ' HitPoint follows the pointer during a drag.
                HitPoint.X = e.X
                HitPoint.Y = e.Y
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub gdRecyclebin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles gdRecyclebin.Click
        Dim ii As Short
        Try
            ' A click whose release point is outside any row clears the whole selection. Rows are
            ' walked by handle from 0 to RowCount - 1.
            If gViewRecyclebin.CalcHitInfo(HitPoint).InRow = False Then
                For ii = 0 To gViewRecyclebin.RowCount - 1
                    gViewRecyclebin.UnselectRow(ii)
                Next
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub


    Private Sub gViewRecyclebin_SelectionChanged(ByVal sender As Object, ByVal e As DevExpress.Data.SelectionChangedEventArgs) Handles gViewRecyclebin.SelectionChanged
        If gViewRecyclebin.SelectedRowsCount = 0 Then
            barstaticSelected.Caption = gViewRecyclebin.SelectedRowsCount.ToString & " object(s) selected"
        Else
            barstaticSelected.Caption = gViewRecyclebin.SelectedRowsCount.ToString & " object(s) selected"
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click

    End Sub

    ''' <summary>
    ''' The Delete key removes only the selected rows, the same as the delete button.
    ''' </summary>
    Private Sub gViewRecyclebin_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gViewRecyclebin.KeyDown
        If e.KeyCode = Keys.Delete Then
            Delete(0)
        End If
    End Sub

    Private Sub gViewRecyclebin_CustomDrawCell(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs) Handles gViewRecyclebin.CustomDrawCell
        Dim x As Short

        ' LN shows the parent location by cutting the trailing separator and name off the full
        ' path. For example, "Docs\Reports\a.txt" (18 characters) minus "a.txt" (5) minus 1 leaves
        ' 12 characters, "Docs\Reports".
        If e.Column.FieldName = "LN" Then
            x = Len(gViewRecyclebin.GetRowCellValue(e.RowHandle, gViewRecyclebin.Columns("NAMEPATH"))) - Len(gViewRecyclebin.GetRowCellValue(e.RowHandle, gViewRecyclebin.Columns("FILEFOLDERNAME"))) - 1
            e.DisplayText = e.DisplayText.Substring(0, x)
        End If
    End Sub
End Class
