' Handles the explorer grid's edit, key, selection, focus and click events: it commits an in-place
' rename to the Firebird tables, the folder tree and the open tab captions, keeps the status-bar
' selection count current, and refreshes the preview and profile panes for the focused row. Rename
' state is shared through objMain: blnRenaming, intRenameRowHandle and strOldName are read here,
' so they must already hold the row and previous name when the edit is committed. Focus and column
' changes clear the flag and lock the grid again. Throughout, the last backslash segment of a
' row's Path decides the kind of row, with an "FL" prefix marking a file. The profile region
' builds and fills a four-column table of property values for one file id.
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraEditors
Imports FirebirdSql.Data.Firebird
Imports System.IO

Partial Public Class clsExplorerGridFill
#Region "DPE EventsCode"

    ''' <summary>
    ''' Validates an edited Name cell and applies the rename to a file, folder or cabinet. On
    ''' rejection the grid goes back to the previous name in objMain.strOldName. Every path that
    ''' finishes switches editing off again.
    ''' </summary>
    Private Sub gvExplorer_CellValueChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles gvExplorer.CellValueChanged
        Try
            ' The flag is cleared before any validation, so a rejected or failed name also ends
            ' the rename state.
            objMain.blnRenaming = False
            Dim strNewName As String
            Dim i, nodenamecount, tbi As Short
            ' The new name is read from the row recorded when renaming began, not from
            ' e.RowHandle.
            strNewName = gvActiveView.GetRowCellValue(objMain.intRenameRowHandle, "Name")
            Dim pth As String
            ' In thumbnail mode nothing is validated or saved, and FillTabPage is not called
            ' either.
            If Not blnthumbnail Then
                ' A blank or whitespace-only name restores the old name without a message.
                If strNewName.ToString.Trim = "" Then
                    gvActiveView.SetFocusedValue(objMain.strOldName)
                    gvActiveView.OptionsBehavior.Editable = False
                    gvActiveView.OptionsSelection.InvertSelection = False
                    Exit Sub
                ElseIf strNewName.ToString.Substring(0, 1) = "." Then
                    ' A name whose first character is a dot is refused with message A212, and the
                    ' old name is put back.
                    gvActiveView.OptionsBehavior.Editable = False
                    gvActiveView.OptionsSelection.InvertSelection = False
                    XtraMessageBox.Show(Message("A212"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    gvActiveView.SetFocusedValue(objMain.strOldName)
                    Exit Sub
                End If
                ' Checkstring is given the new value and the characters \ / : * ? < > | and the
                ' double quote; a True result refuses the name.
                If (Checkstring(e.Value.ToString, "\/:*?<>|""")) Then
                    gvActiveView.SetFocusedValue(objMain.strOldName)
                    gvActiveView.OptionsBehavior.Editable = False
                    gvActiveView.OptionsSelection.InvertSelection = False
                    XtraMessageBox.Show(".\/:*?<>|"" " & Message("A191"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub

                ElseIf strNewName.ToString.Length > 150 Then
                    ' A name longer than 150 characters is refused, and the cell gets the old name
                    ' cut to at most 150 characters.
                    gvActiveView.SetFocusedValue(Left(objMain.strOldName, 150))
                    gvActiveView.OptionsBehavior.Editable = False
                    gvActiveView.OptionsSelection.InvertSelection = False
                    XtraMessageBox.Show(Message("A33"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                ' Trailing dots are stripped and the trimmed result is written back to the cell,
                ' e.g. "report.." becomes "report".
                If strNewName.ToString.Trim.EndsWith(".") Then
                    strNewName = strNewName.ToString.TrimEnd("."c)
                    gvActiveView.SetRowCellValue(objMain.intRenameRowHandle, "Name", Trim(strNewName))
                End If

                ' The extension comparison ignores case. If the extensions differ, the old
                ' extension is appended: old "scan.pdf" with new "scan" gives "scan.pdf", and new
                ' "scan.txt" gives "scan.txt.pdf". For a folder with no extension the appended
                ' text is empty, so "a.b" stays "a.b".
                If Path.GetExtension(strNewName).ToUpper <> Path.GetExtension(objMain.strOldName).ToUpper Then
                    strNewName = strNewName & Path.GetExtension(objMain.strOldName)
                End If
                ' Counts name clashes, ignoring case and surrounding spaces. The rename row is
                ' compared without extensions and normally matches itself, giving 1. Every other
                ' row is compared on its full name, so any other row with the same name raises the
                ' count to 2 and the rename is refused.
                For i = 0 To gvActiveView.RowCount - 1
                    If i = objMain.intRenameRowHandle Then
                        If (Path.GetFileNameWithoutExtension(Trim(gvActiveView.GetRowCellValue(i, "Name")).ToString.ToUpper) = Path.GetFileNameWithoutExtension(Trim(strNewName.ToUpper)).ToUpper) Then
                            nodenamecount = nodenamecount + 1
                        End If
                    ElseIf (Trim(gvActiveView.GetRowCellValue(i, "Name").ToString.ToUpper) = Trim(strNewName.ToUpper)) Then
                        nodenamecount = nodenamecount + 1
                    End If
                Next
                pth = gvActiveView.GetRowCellValue(objMain.intRenameRowHandle, "Path")
                ' One match or none means the name is free, and the rename is applied.
                If nodenamecount <= 1 Then
                    Dim OldPath As Object
                    OldPath = pth
                    ' A Path longer than 10 characters marks a file or folder, identified by its
                    ' last backslash segment. Shorter values are taken whole as a cabinet id in
                    ' the Else branch.
                    If pth.Length > 10 Then
                        pth = pth.Substring(pth.LastIndexOf("\") + 1)
                        ' An "FL" prefix marks a file, whose name is kept in the container table
                        ' keyed by Fileid.
                        If pth.StartsWith("FL") Then
                            ' If the old name had no dot, the new name is stored as typed,
                            ' trimmed.
                            If objMain.strOldName.LastIndexOf(".") = -1 Then
                                Dim clsUpd1 As New FbCommand("Update container set Filename=@Filename where Fileid = @Fileid", fbcon)
                                clsUpd1.Parameters.Add(New FbParameter("@Filename", Trim(strNewName)))
                                clsUpd1.Parameters.Add(New FbParameter("@Fileid", pth))
                                clsUpd1.ExecuteNonQuery()
                            Else
                                ' If the old name had an extension and the new one has none, the
                                ' old extension is added back, e.g. "memo.docx" renamed to "notes"
                                ' is stored as "notes.docx".
                                If strNewName.LastIndexOf(".") = -1 Then
                                    Dim strextension As String
                                    strextension = objMain.strOldName.Substring(objMain.strOldName.LastIndexOf("."))
                                    strNewName = strNewName & strextension
                                    Dim clsUpd2 As New FbCommand("Update container set Filename=@Filename where Fileid = @Fileid", fbcon)
                                    clsUpd2.Parameters.Add(New FbParameter("@Filename", Trim(strNewName)))
                                    clsUpd2.Parameters.Add(New FbParameter("@Fileid", pth))
                                    clsUpd2.ExecuteNonQuery()
                                Else
                                    ' When bolflg is set, no update is issued on this path, but
                                    ' the index, audit and tab refresh below still run.
                                    If Not bolflg Then
                                        Dim strext As String
                                        strext = objMain.strOldName.Substring(objMain.strOldName.LastIndexOf("."))
                                        ' The old extension is appended unless it occurs after the
                                        ' first character, a case-sensitive check. For an old
                                        ' ".pdf", "a.txt" becomes "a.txt.pdf", while "a.pdf" is
                                        ' left as is.
                                        If (strNewName.LastIndexOf(strext) <= 0) Then
                                            strNewName = strNewName & strext
                                        End If
                                        Dim clsUpd3 As New FbCommand("Update container set Filename=@Filename where Fileid = @Fileid", fbcon)
                                        clsUpd3.Parameters.Add(New FbParameter("@Filename", Trim(strNewName)))
                                        clsUpd3.Parameters.Add(New FbParameter("@Fileid", pth))
                                        clsUpd3.ExecuteNonQuery()
                                    End If
                                End If
                            End If
                            ' The database always receives the trimmed name; the grid cell is only
                            ' rewritten when it still has leading or trailing spaces.
                            If strNewName.StartsWith(" ") Or strNewName.EndsWith(" ") Then
                                gvActiveView.SetRowCellValue(objMain.intRenameRowHandle, "Name", Trim(strNewName))
                            End If
                            ' setindex receives the file id, the original full Path and the
                            ' previous name.
                            setindex(pth, OldPath, objMain.strOldName)
                        Else
                            ' Folder rows are renamed in Folderstructure by Folderid.
                            Dim clsUpd4 As New FbCommand("Update Folderstructure set Foldername=@Foldername where Folderid = @Folderid", fbcon)
                            clsUpd4.Parameters.Add(New FbParameter("@Foldername", Trim(strNewName)))
                            clsUpd4.Parameters.Add(New FbParameter("@Folderid", pth))
                            clsUpd4.ExecuteNonQuery()
                            If strNewName.StartsWith(" ") Or strNewName.EndsWith(" ") Then
                                gvActiveView.SetRowCellValue(objMain.intRenameRowHandle, "Name", Trim(strNewName))
                            End If
                            ' Renames the first child of the focused tree node whose trimmed
                            ' caption equals the old name, plus any tab page whose Tag holds that
                            ' node's Id.
                            For i = 0 To trvExplorer.FocusedNode.Nodes.Count - 1
                                If (trvExplorer.FocusedNode.Nodes(i).GetValue(0) = Trim(objMain.strOldName)) Then
                                    trvExplorer.FocusedNode.Nodes(i).SetValue(0, Trim(strNewName))
                                    Dim childNode As DevExpress.XtraTreeList.Nodes.TreeListNode
                                    childNode = trvExplorer.FocusedNode.Nodes(i)
                                    ' The loop stops at Count - 2, so the last tab page is never
                                    ' renamed.
                                    For tbi = 0 To objMain.tabcMain.TabPages.Count - 2
                                        If (Trim(objMain.tabcMain.TabPages(tbi).Tag).ToString = childNode.Id.ToString) Then
                                            objMain.tabcMain.TabPages(tbi).Text = Trim(strNewName)
                                        End If
                                    Next
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        ' A cabinet is renamed in Drawer, and the Folderstructure rows whose
                        ' Folderheader equals the same id get the same name, which keeps both
                        ' tables in step.
                        Dim clsUpd4 As New FbCommand("Update Drawer set Drawername=@Drawername where Drawerid = @Drawerid", fbcon)
                        clsUpd4.Parameters.Add(New FbParameter("@Drawername", Trim(strNewName)))
                        clsUpd4.Parameters.Add(New FbParameter("@Drawerid", pth))
                        clsUpd4.ExecuteNonQuery()
                        Dim clsUpd5 As New FbCommand("Update Folderstructure set Foldername=@Foldername where Folderheader = @Folderheader", fbcon)
                        clsUpd5.Parameters.Add(New FbParameter("@Foldername", Trim(strNewName)))
                        clsUpd5.Parameters.Add(New FbParameter("@Folderheader", pth))
                        clsUpd5.ExecuteNonQuery()
                        If strNewName.StartsWith(" ") Or strNewName.EndsWith(" ") Then
                            gvActiveView.SetRowCellValue(objMain.intRenameRowHandle, "Name", Trim(strNewName))
                        End If
                        For i = 0 To trvExplorer.FocusedNode.Nodes.Count - 1
                            ' Unlike the folder branch, the tree caption here is compared with the
                            ' untrimmed old name.
                            If (trvExplorer.FocusedNode.Nodes(i).GetValue(0) = objMain.strOldName) Then
                                trvExplorer.FocusedNode.Nodes(i).SetValue(0, Trim(strNewName))
                                Dim childNode As DevExpress.XtraTreeList.Nodes.TreeListNode
                                childNode = trvExplorer.FocusedNode.Nodes(i)
                                For tbi = 0 To objMain.tabcMain.TabPages.Count - 2
                                    If (Trim(objMain.tabcMain.TabPages(tbi).Tag).ToString = childNode.Id.ToString) Then
                                        objMain.tabcMain.TabPages(tbi).Text = Trim(strNewName)
                                    End If
                                Next
                                Exit For
                            End If
                        Next
                    End If
                    ' The audit entry gets pth, which by now holds only the last segment for files
                    ' and folders but the whole value for cabinets.
                    AddEvent(pth, AuditEvent.Rename, Nothing, False)
                    gvActiveView.OptionsBehavior.Editable = False
                    gvActiveView.OptionsSelection.InvertSelection = False
                Else
                    ' On a clash the message wording depends on the "FL" prefix of the Path's
                    ' file-name part, and the cell is reset to the old name.
                    pth = Path.GetFileName(pth)
                    If pth.StartsWith("FL") Then
                        XtraMessageBox.Show("File " & Message("A9") & ". Specify a different name.", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        XtraMessageBox.Show("Cabinet/Folder " & Message("A9") & ". Specify a different name.", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                    gvActiveView.SetRowCellValue(objMain.intRenameRowHandle, "Name", Trim(objMain.strOldName))
                    gvActiveView.OptionsBehavior.Editable = False
                    gvActiveView.OptionsSelection.InvertSelection = False
                End If


                ' The tab page refresh runs after both accepted and refused duplicates, but not
                ' after the early validation exits above.
                objMain.FillTabPage()
            End If
        Catch ex As Exception
            ' Errors are only shown when Show_Error is set; otherwise they are swallowed, and the
            ' grid may stay editable.
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Only the Down arrow refreshes the selection count; other keys rely on SelectionChanged.
    ''' </summary>
    Private Sub gvExplorer_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gvExplorer.KeyUp
        Try
            If (e.KeyCode = Keys.Down) AndAlso Not (gvActiveView Is Nothing) Then
                objMain.Barbtnstatic.Caption = gvActiveView.SelectedRowsCount.ToString & " object(s) selected"
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Keeps the status-bar caption equal to the number of selected rows.
    ''' </summary>
    Private Sub gvExplorer_SelectionChanged(ByVal sender As Object, ByVal e As DevExpress.Data.SelectionChangedEventArgs) Handles gvExplorer.SelectionChanged
        Try
            If Not (gvActiveView Is Nothing) Then
                objMain.Barbtnstatic.Caption = gvActiveView.SelectedRowsCount.ToString & " object(s) selected"
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Moving focus ends any rename. Both branches lock the grid, but only the first also clears
    ''' the flag. After that, the preview and profile panes are loaded for the newly focused row.
    ''' </summary>
    Private Sub gvExplorer_FocusedRowChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles gvExplorer.FocusedRowChanged
        Try
            If objMain.blnRenaming Then
                objMain.blnRenaming = False
                If Not gvActiveView Is Nothing Then
                    gvActiveView.OptionsBehavior.Editable = False
                    gvActiveView.OptionsSelection.InvertSelection = False
                End If
            Else
                If Not objMain.blnRenaming Then
                    If gvActiveView IsNot Nothing Then
                        gvActiveView.OptionsBehavior.Editable = False
                        gvActiveView.OptionsSelection.InvertSelection = False
                    End If
                End If
            End If
            ' This inner handler keeps a failure while loading the preview apart from the locking
            ' step above.
            Try
                ' When Path is DBNull, the profile pane is left as it was, unlike the Nothing and
                ' no-selection cases, which reset it.
                If gvExplorer.SelectedRowsCount > 0 Then
                    If Not IsDBNull(gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, "Path")) Then
                        If Not gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, "Path") Is Nothing Then
                            Dim pth As String
                            pth = gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, "Path").ToString
                            pth = pth.Substring(pth.LastIndexOf("\") + 1)
                            ' For file rows stoprofile receives the id, the full Path value and
                            ' the Name.
                            If pth.StartsWith("FL") Then
                                stoprofile(pth, gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Path")), gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Name")), Nothing)
                            Else
                                objMain.picPrev.Image = SetNoPreviewImage()
                                objMain.gdProf.DataSource = Nothing
                                objMain.GrpProfile.Text = "Profile"
                                objMain.ToolTipController1.SetToolTip(objMain.GrpProfile, "Profile")
                            End If
                        Else
                            objMain.picPrev.Image = SetNoPreviewImage()
                            objMain.gdProf.DataSource = Nothing
                            objMain.GrpProfile.Text = "Profile"
                            objMain.ToolTipController1.SetToolTip(objMain.GrpProfile, "Profile")
                        End If
                    End If
                Else
                    objMain.picPrev.Image = SetNoPreviewImage()
                    objMain.gdProf.DataSource = Nothing
                    objMain.GrpProfile.Text = "Profile"
                    objMain.ToolTipController1.SetToolTip(objMain.GrpProfile, "Profile")
                End If
                ' A non-null Thumbnail shows the Open button and its panel. Page navigation is
                ' offered only for pdf, tif, tiff and dcx names, the multi-page formats.
                If Not gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, "Thumbnail") Is System.DBNull.Value Then
                    objMain.cmdOPenFile.Visible = True
                    objMain.PanelControl4.Visible = True
                    ' When Name is Nothing, the navigation buttons keep whatever state they had
                    ' before.
                    If Not gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, "Name") Is Nothing Then
                        If gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, "Name").ToString.ToLower.EndsWith(".pdf") _
                        Or gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, "Name").ToString.ToLower.EndsWith(".tif") _
                        Or gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, "Name").ToString.ToLower.EndsWith(".tiff") _
                        Or gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, "Name").ToString.ToLower.EndsWith(".dcx") Then
                            objMain.pnlPrevNext.Visible = True
                            objMain.cmdPrevPg.Visible = True
                            objMain.cmdNextPg.Visible = True
                            objMain.cmdPrevPg.Enabled = True
                            objMain.cmdNextPg.Enabled = True
                        Else
                            objMain.pnlPrevNext.Visible = False
                            objMain.cmdPrevPg.Visible = False
                            objMain.cmdNextPg.Visible = False
                        End If
                    End If
                Else
                    objMain.pnlPrevNext.Visible = False
                    objMain.cmdPrevPg.Visible = False
                    objMain.cmdNextPg.Visible = False
                    objMain.cmdOPenFile.Visible = False
                    objMain.PanelControl4.Visible = False
                    objMain.picPrev.Image = SetNoPreviewImage()
                End If
            Catch ex As Exception
                If Show_Error Then
                    MessageBox.Show(ex.ToString)
                End If
            End Try
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Changing the focused column cancels a rename in progress and makes the grid read-only again.
    ''' </summary>
    Private Sub gvExplorer_FocusedColumnChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.FocusedColumnChangedEventArgs) Handles gvExplorer.FocusedColumnChanged
        Try
            If objMain.blnRenaming Then
                objMain.blnRenaming = False
                If Not gvActiveView Is Nothing Then
                    gvActiveView.OptionsBehavior.Editable = False
                    gvActiveView.OptionsSelection.InvertSelection = False
                End If
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' A click refreshes only the profile pane, not the preview image. A profile is loaded only for
    ''' a file row while at least one row is selected, and every other case clears the profile grid
    ''' and resets its caption.
    ''' </summary>
    Private Sub gdExplorer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles gdExplorer.Click
        Try
            If Not IsDBNull(gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, "Path")) Then
                If Not gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, "Path") Is Nothing Then
                    Dim pth As String
                    pth = gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, "Path").ToString()
                    pth = pth.Substring(pth.LastIndexOf("\") + 1)
                    If pth.StartsWith("FL") Then
                        If gvExplorer.SelectedRowsCount > 0 Then
                            stoprofile(pth, gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Path")), gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Name")), Nothing)
                        Else
                            objMain.gdProf.DataSource = Nothing
                            objMain.GrpProfile.Text = "Profile"
                            objMain.ToolTipController1.SetToolTip(objMain.GrpProfile, "Profile")
                        End If
                    Else
                        objMain.gdProf.DataSource = Nothing
                        objMain.GrpProfile.Text = "Profile"
                        objMain.ToolTipController1.SetToolTip(objMain.GrpProfile, "Profile")
                    End If
                Else
                    objMain.gdProf.DataSource = Nothing
                    objMain.GrpProfile.Text = "Profile"
                    objMain.ToolTipController1.SetToolTip(objMain.GrpProfile, "Profile")
                End If
            Else
                objMain.gdProf.DataSource = Nothing
                objMain.GrpProfile.Text = "Profile"
                objMain.ToolTipController1.SetToolTip(objMain.GrpProfile, "Profile")
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
#End Region
#Region "Grid Profile"
    ''' <summary>
    ''' Builds an empty table with four string columns matching the fields selected in storeprofile;
    ''' VB's upper bound of 3 gives four slots. If an error is caught, the function returns Nothing.
    ''' </summary>
    Private Function proftable()
        Try
            Dim dtProf As New DataTable
            Dim columns(3) As DataColumn
            columns(0) = New DataColumn("fileid", Type.GetType("System.String"))
            columns(1) = New DataColumn("Profilename", Type.GetType("System.String"))
            columns(2) = New DataColumn("PropertyName", Type.GetType("System.String"))
            columns(3) = New DataColumn("PropertyValue", Type.GetType("System.String"))
            dtProf.Columns.AddRange(columns)
            Return dtProf
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Adds rows to the protable field for one file id and returns no value. DataAdapter.Fill
    ''' appends, so rows from earlier calls stay unless the table is cleared elsewhere.
    ''' </summary>
    Private Function storeprofile(ByVal strfileid As String)
        Try
            ' Joins fileprofile to profile and properties by their ids, giving one row per stored
            ' property value with its profile and property names.
            Dim da As New FbDataAdapter("Select fp.fileid,pf.profilename,pr.propertyname,fp.propertyvalue from fileprofile fp, profile pf, properties pr where (fp.profileid=pf.profileid) and (pr.propertyid=fp.propertyid) and (fp.fileid=@fileid)", fbcon)
            da.SelectCommand.Parameters.Add(New FbParameter("@fileid", strfileid))
            da.Fill(protable)
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function

#End Region

End Class
