' Handlers on the main form for the Delete, Burn to CD/DVD, Rename and Refresh commands, plus a
' recursive routine that lists a stored folder tree from the Firebird database. Most handlers
' first check whether the explorer tree is visible and whether blnClickOnGrid is set, then pass
' the work to the grid or tree popup handler. When the tree is hidden, they act on the Search tab
' grid through clsSearch. Burning copies the selected items into a temp folder with
' clsCheckinCheckout.PasteFolderFile, then opens frmBurnToCD with a Name/Path/Size table. Shared
' state includes fbcon, Show_Error, blnChrLimit, fileCount and gvActiveView.
#Region "Namespace"

Imports System.ComponentModel
Imports System.Data
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes

Imports System
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports DevExpress.LookAndFeel
Imports System.ServiceProcess


Imports DevExpress.XtraBars.Docking
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports Microsoft.Win32
Imports FirebirdSql.Data.Firebird
Imports System.Security.Cryptography

#End Region

Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm


#Region "Public Functions"

    ''' <summary>
    ''' Adds one row to indexTable for each file stored under FolderId, then calls itself for each
    ''' child folder, so the whole subtree ends up in the same table. Column 0 gets FolderPath, a
    ''' backslash, the file id and the extension of the stored name, so fileid 7 with filename
    ''' "a.txt" under "C:\Out" gives "C:\Out\7.txt". Column 1 gets the stored name.
    ''' </summary>
    Public Sub GetFolderFiles(ByVal FolderPath As String, ByVal FolderId As String, ByRef indexTable As DataTable)
        Dim objCommand As FbCommand
        Dim dReader As FbDataReader = Nothing
        Dim dReaderChild As FbDataReader = Nothing
        Try
            ' The command and its @FolderId parameter are reused for the child-folder query below,
            ' so both queries filter on the same FolderId.
            objCommand = New FbCommand("select fileid,filename from container where folderid=@FolderId")
            objCommand.Parameters.Add("@FolderId", FolderId)
            objCommand.Connection = fbcon
            Dim objDataRow As DataRow
            Dim strFileName As String

            dReader = objCommand.ExecuteReader()

            While dReader.Read
                objDataRow = indexTable.NewRow
                strFileName = FolderPath & "\" & dReader(0) & Path.GetExtension(dReader(1).ToString())
                objDataRow(0) = strFileName
                objDataRow(1) = dReader(1)
                indexTable.Rows.Add(objDataRow)
            End While
            ' The file reader is closed before the same command is executed again for the child
            ' query.
            dReader.Close()
            objCommand.CommandText = "SELECT FOLDERID from FOLDERSTRUCTURE where FOLDERHEADER =@FolderId"
            dReaderChild = objCommand.ExecuteReader()
            While dReaderChild.Read
                ' Each child folder id becomes a subdirectory of the current path, so the built
                ' paths follow the folder nesting. Each recursive call opens its own command on
                ' the shared fbcon while this reader is still open.
                GetFolderFiles(FolderPath & "\" & dReaderChild(0), dReaderChild(0), indexTable)
            End While
            dReaderChild.Close()
        Catch ex As Exception
            ' Errors are caught and shown only when Show_Error is set, so the caller gets back
            ' whatever rows were added before the failure.
            If Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        Finally
            ' Closes any reader an exception left open, then disposes the command.
            If Not dReader Is Nothing AndAlso Not dReader.IsClosed Then
                dReader.Close()
            End If
            If Not dReaderChild Is Nothing AndAlso Not dReaderChild.IsClosed Then
                dReaderChild.Close()
            End If
            If Not objCommand Is Nothing Then
                objCommand.Dispose()
                objCommand = Nothing
            End If
        End Try
    End Sub

#End Region

#Region "Grid View Events And Functions"

    ''' <summary>
    ''' Deletes through the toolbar or menu. With the tree visible, the choice between grid and tree
    ''' delete follows blnClickOnGrid. Otherwise it deletes the selected rows of the Search tab
    ''' grid.
    ''' </summary>
    Private Sub miDeletefile_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnDelete.ItemClick, miDeletefile.ItemClick
        Try
            If trvExplorer.Visible = True Then
                ' A grid holding exactly one row with an empty Path is treated as a tree click, so
                ' the delete goes to the tree handler instead.
                If gvActiveView.RowCount = 1 Then
                    If (gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns("Path"))).ToString() = "" Then
                        blnClickOnGrid = False
                    End If
                End If
                If blnClickOnGrid = True Then
                    mi_popDelFileFolder_ItemClick(sender, e)
                Else
                    miPop_Delete_ItemClick(sender, e)
                End If

            Else
                If tabcMain.SelectedTabPage.Text.Trim = "Search" Then
                    Dim objclsSearch As New clsSearch
                    Dim records As Array
                    Dim j As Short
                    Dim count As Integer
                    objclsSearch.gvSearch = gvActiveView
                    ' Search results are deleted only when blnSearchTreeGrid is False. Otherwise
                    ' nothing is deleted, but the recycle bin icon is still refreshed below.
                    If blnSearchTreeGrid = False Then
                        records = objclsSearch.gvSearch.GetSelectedRows()
                        For j = 0 To records.Length - 1
                            If j = 0 Then
                                ' Confirmation is asked once, before the first selected row.
                                ' Answering No leaves without deleting anything.
                                If XtraMessageBox.Show(Message("A12"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                                    Exit Sub
                                End If
                            End If
                            ' The item id is the 10 characters after the last backslash in Path,
                            ' and its first two characters choose the kind: "FL" deletes a file
                            ' (type 0), "FD" a folder (type 1). The parent id is the 10 characters
                            ' just before that backslash, and the drawer id is looked up from the
                            ' first 10 characters of Path.
                            If objclsSearch.FileExists(objclsSearch.gvSearch.GetDataRow(records(j))("Path").ToString.Substring(objclsSearch.gvSearch.GetDataRow(records(j))("Path").ToString.LastIndexOf("\") + 1, 10)) = True Then
                                If objclsSearch.gvSearch.GetDataRow(records(j))("Path") <> Nothing Then
                                    If objclsSearch.gvSearch.GetDataRow(records(j))("Path").ToString.Substring(objclsSearch.gvSearch.GetDataRow(records(j))("Path").ToString.LastIndexOf("\") + 1, 2) = "FL" Then
                                        Dim objdelfiledata As DataRow
                                        objdelfiledata = objclsSearch.gvSearch.GetDataRow(records(j))
                                        Dim objdel As New clsDeleteFileFolders("")
                                        objdel.DeleteFileFolder(objdelfiledata("FileID"), objdelfiledata("Name"), 0, objdelfiledata("Path").ToString.Substring((objdelfiledata("Path").ToString.LastIndexOf("\")) - 10, 10), objdel.GetDrawerID(objdelfiledata("Path").ToString.Substring(0, 10)), "0")
                                        objdel.Connection(False)
                                        objdel = Nothing
                                        objdelfiledata = Nothing
                                    ElseIf objclsSearch.gvSearch.GetDataRow(records(j))("Path").ToString.Substring(objclsSearch.gvSearch.GetDataRow(records(j))("Path").ToString.LastIndexOf("\") + 1, 2) = "FD" Then
                                        Dim objdelfolderdata As DataRow
                                        objdelfolderdata = objclsSearch.gvSearch.GetDataRow(records(j))
                                        Dim objfolderdel As New clsDeleteFileFolders("")
                                        objfolderdel.DeleteFileFolder(objdelfolderdata("FileID"), objdelfolderdata("Name"), 1, objdelfolderdata("Path").ToString.Substring((objdelfolderdata("Path").ToString.LastIndexOf("\")) - 10, 10), objfolderdel.GetDrawerID(objdelfolderdata("Path").ToString.Substring(0, 10)), "0")
                                        objfolderdel.Connection(False)
                                        objfolderdel = Nothing
                                        objdelfolderdata = Nothing
                                    End If
                                End If
                            Else
                                ' A missing item only shows a message. The loop goes on with the
                                ' next selected row.
                                XtraMessageBox.Show(Message("A94"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        Next
                        ' Every selected row is then removed from the grid. Each DeleteRow shifts
                        ' later handles down by one, so the number already removed is subtracted.
                        ' With handles 2 and 5 selected, row 2 is removed, then handle 4, which
                        ' now holds the old row 5.
                        count = 0
                        For j = 0 To records.Length - 1
                            objclsSearch.gvSearch.DeleteRow(records(j) - count)
                            count = count + 1

                        Next
                        ' The Delete button stays enabled only while a selection remains.
                        If objclsSearch.gvSearch.SelectedRowsCount > 0 Then
                            btnDelete.Enabled = True
                        Else
                            btnDelete.Enabled = False
                        End If
                    End If
                    objclsSearch = Nothing
                    ' Refreshes the recycle bin icon after the deletes.
                    SetRecyclebinIcon(Nothing)

                End If

            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Burns the current selection. With the tree visible, it goes to the grid or tree popup
    ''' handler. On the Search tab, each selected item is copied into the temp Burn folder before
    ''' frmBurnToCD opens.
    ''' </summary>
    Private Sub miBurnCDDVD_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miBurnCDDVD.ItemClick
        Try
            If trvExplorer.Visible = True Then
                If blnClickOnGrid = True Then
                    imPopupGV_BurnCD_ItemClick(sender, e)
                Else
                    imPopup_BurnCD_ItemClick(sender, e)
                End If
            Else
                If tabcMain.SelectedTabPage.Text.Trim = "Search" Then
                    Dim ValuesCount As Integer
                    Dim objclsSearch As New clsSearch
                    Dim tableexport As New DataTable()
                    Dim rowItem(2)
                    Dim objFrm As frmBurnToCD
                    tableexport.Columns.Add("Name")
                    tableexport.Columns.Add("Path")
                    tableexport.Columns.Add("Size")
                    Dim folderDialog As New FolderBrowserDialog()
                    Dim objFrmprogress As New frmProgress(False)
                    objFrmprogress.lblMsg.Text = "Exporting..."
                    objclsSearch.gvSearch = gvActiveView
                    Dim records() As Integer
                    records = objclsSearch.gvSearch.GetSelectedRows()
                    If records Is Nothing Then
                        Exit Sub
                    Else
                        rowItem(0) = objclsSearch.gvSearch.GetRowCellValue(ValuesCount, "Name")
                        rowItem(1) = objclsSearch.gvSearch.GetRowCellValue(ValuesCount, "Path")
                        rowItem(2) = objclsSearch.gvSearch.GetRowCellValue(ValuesCount, "Size")
                        Dim objExport As New clsCheckinCheckout
                        blnChrLimit = False

                        ' Each selected row is added to tableexport before its existence check.
                        ' Rows.Add copies the values, so rowItem can be reused on each pass.
                        For ValuesCount = 0 To records.Length - 1
                            rowItem(0) = objclsSearch.gvSearch.GetRowCellValue(records(ValuesCount), "Name")
                            rowItem(1) = objclsSearch.gvSearch.GetRowCellValue(records(ValuesCount), "Path")
                            rowItem(2) = objclsSearch.gvSearch.GetRowCellValue(records(ValuesCount), "Size")
                            tableexport.Rows.Add(rowItem)
                            ' Here the whole last segment of Path is checked. If any selected item
                            ' is missing, the command stops with message A202 and no burn form is
                            ' shown.
                            If objclsSearch.FileExists(rowItem(1).ToString.Substring(rowItem(1).ToString.LastIndexOf("\") + 1)) = True Then

                                ' blnChrLimit is reset above and checked before each copy. Once it
                                ' is True, the remaining rows are skipped but the form still
                                ' opens.
                                If blnChrLimit = True Then
                                    Exit For
                                End If
                                objExport.PasteFolderFile((objclsSearch.gvSearch.GetDataRow(records(ValuesCount))), System.IO.Path.GetTempPath & "\Melranex\Burn\", True, Nothing, False, False)


                            Else
                                XtraMessageBox.Show(Message("A202"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            End If
                        Next
                        objExport = Nothing
                        objclsSearch = Nothing
                        ' The burn form opens modeless with the collected table.
                        objFrm = New frmBurnToCD(tableexport, False)
                        objFrm.Show()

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
    ''' Burns the rows selected in gvActiveView. Under the "LC" root, the rows, including their Tag,
    ''' go straight to a modal frmBurnToCD with nothing copied. Otherwise a counting pass sizes the
    ''' progress bar, then a copy pass fills the temp Burn folder.
    ''' </summary>
    Private Sub imPopupGV_BurnCD_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles imPopupGV_BurnCD.ItemClick
        Dim tableexport As New DataTable()
        Dim rowItem(2)
        Dim objFrm As frmBurnToCD
        Dim records() As Integer
        Dim objExportdata As DataRow
        Dim count As Integer
        Dim objExport As clsCheckinCheckout
        Dim folderDialog As FolderBrowserDialog
        Dim objFrmprogress As frmProgress
        Dim ValuesCount As Integer
        Dim strFolderId As String
        Dim intFileCount As Integer
        Try
            If trvExplorer.FocusedNode.RootNode.Tag = "LC" Then
                tableexport.Columns.Add("Name")
                tableexport.Columns.Add("Path")
                tableexport.Columns.Add("Size")
                tableexport.Columns.Add("Tag")
                records = gvActiveView.GetSelectedRows()


                For count = 0 To records.Length - 1
                    objExportdata = tableexport.NewRow()
                    objExportdata("Name") = gvActiveView.GetRowCellValue(records(count), "Name")
                    objExportdata("Path") = gvActiveView.GetRowCellValue(records(count), "Path")
                    objExportdata("Size") = gvActiveView.GetRowCellValue(records(count), "Size")
                    objExportdata("Tag") = gvActiveView.GetRowCellValue(records(count), "Tag")
                    tableexport.Rows.Add(objExportdata)

                Next
                objFrm = New frmBurnToCD(tableexport, True)
                objFrm.ShowDialog()
                objFrm.Dispose()
                Exit Sub
            End If


            tableexport.Columns.Add("Name")
            tableexport.Columns.Add("Path")
            tableexport.Columns.Add("Size")

            folderDialog = New FolderBrowserDialog()
            records = gvActiveView.GetSelectedRows()
            rowItem(0) = gvActiveView.GetRowCellValue(ValuesCount, "Name")
            rowItem(1) = gvActiveView.GetRowCellValue(ValuesCount, "Path")
            rowItem(2) = gvActiveView.GetRowCellValue(ValuesCount, "Size")
            objExport = New clsCheckinCheckout()

            objFrmprogress = New frmProgress(False)
            objFrmprogress.lblMsg.Text = "Exporting..."

            fileCount = 0
            ' Counting pass. Rows with a DBNull Path are skipped here and in the copy pass. A Path
            ' starting with "DR", or whose last segment starts with "FD", counts as a folder and
            ' is measured through GetFileCount. A last segment starting with "FL" adds one to
            ' intFileCount.
            For ValuesCount = 0 To records.Length - 1
                If gvActiveView.GetDataRow(records(ValuesCount))("Path") Is DBNull.Value Then
                Else
                    If (gvActiveView.GetDataRow(records(ValuesCount))("Path")).ToString.Substring(0, 2) = "DR" Or (gvActiveView.GetDataRow(records(ValuesCount))("Path")).ToString.Substring((gvActiveView.GetDataRow(records(ValuesCount))("Path")).ToString.LastIndexOf("\") + 1, 2) = "FD" Then
                        If (gvActiveView.GetDataRow(records(ValuesCount))("Path")).ToString.Substring(0, 2) = "DR" Then
                            ' A "DR" path is replaced in the grid's own data row with the result
                            ' of getFolderId. The id taken next, and the copy pass and burn table
                            ' later, all see the replaced path.
                            gvActiveView.GetDataRow(records(ValuesCount))("Path") = getFolderId(gvActiveView.GetDataRow(records(ValuesCount))("Path").ToString)
                        End If
                        strFolderId = (gvActiveView.GetDataRow(records(ValuesCount))("Path")).ToString.Substring((gvActiveView.GetDataRow(records(ValuesCount))("Path")).ToString.LastIndexOf("\") + 1)
                        GetFileCount(strFolderId)

                    ElseIf (gvActiveView.GetDataRow(records(ValuesCount))("Path")).ToString.Substring((gvActiveView.GetDataRow(records(ValuesCount))("Path")).ToString.LastIndexOf("\") + 1, 2) = "FL" Then
                        intFileCount = intFileCount + 1
                    End If
                End If
            Next

            ' The progress maximum is the directly selected files plus fileCount. fileCount is
            ' reset above and only changed here through GetFileCount, so 3 selected files and a
            ' fileCount of 12 give 15.
            objFrmprogress.pbcFile.Properties.Maximum = intFileCount + fileCount
            objFrmprogress.Show()

            blnChrLimit = False
            For ValuesCount = 0 To records.Length - 1
                If gvActiveView.GetDataRow(records(ValuesCount))("Path") Is DBNull.Value Then
                Else
                    rowItem(0) = gvActiveView.GetRowCellValue(records(ValuesCount), "Name")
                    rowItem(1) = gvActiveView.GetRowCellValue(records(ValuesCount), "Path")
                    rowItem(2) = gvActiveView.GetRowCellValue(records(ValuesCount), "Size")
                    tableexport.Rows.Add(rowItem)

                    If blnChrLimit = True Then
                        Exit For
                    End If
                    ' The progress form is passed in so the copy can report against the maximum
                    ' set above. The Search-tab copy passes Nothing instead.
                    objExport.PasteFolderFile((gvActiveView.GetDataRow(records(ValuesCount))), System.IO.Path.GetTempPath & "\Melranex\Burn\", False, objFrmprogress, False, False)


                End If
            Next
            objExport = Nothing
            objFrmprogress.Dispose()
            objFrm = New frmBurnToCD(tableexport, False)
            ' The burn form is modal, so it is disposed only after the user closes it.
            objFrm.ShowDialog()
            objFrm.Dispose()

        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        Finally
            ' Disposes the progress form if an exception came before the explicit Dispose above.
            If Not objFrmprogress Is Nothing Then
                objFrmprogress.Dispose()
            End If
        End Try
    End Sub


#End Region

    ''' <summary>
    ''' Routes Rename to the grid or tree handler by blnClickOnGrid, and sets blnRenaming afterwards
    ''' in both cases.
    ''' </summary>
    Private Sub miRename_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miRename.ItemClick
        Try
            If blnClickOnGrid = True Then
                imPopupGV_Rename_ItemClick(sender, e)
                blnRenaming = True
            Else
                imPopup_Rename_ItemClick(sender, e)
                blnRenaming = True
            End If

        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Puts the tree into in-place edit on column 0 for the focused node. Column 1 is kept
    ''' read-only.
    ''' </summary>
    Private Sub imPopup_Rename_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles imPopup_Rename.ItemClick
        Try
            trvExplorer.Select()
            trvExplorer.FocusedColumn = trvExplorer.Columns(0)
            trvExplorer.OptionsBehavior.Editable = True
            ' The focused node and its current text are stored in tempnode and strnodename before
            ' editing starts.
            tempnode = trvExplorer.FocusedNode
            strnodename = trvExplorer.FocusedNode.GetDisplayText(0)

            trvExplorer.Columns(1).OptionsColumn.AllowEdit = False
            trvExplorer.Columns(0).OptionsColumn.AllowEdit = True
            trvExplorer.OptionsSelection.InvertSelection = True
            blnRenaming = True

            ' The Enter keystroke is sent to the active window. After the Select call above, that
            ' is the tree, so editing starts on the focused cell.
            SendKeys.Send("{ENTER}")

        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes by the root tag of the focused node. Under "LC", the local computer branch is
    ''' reloaded. Under "SV", a node tagged "MI" is reloaded with RefreshSafevault alone, and the
    ''' tab page is not refilled. Every other case reloads the tree branch and refills the tab page.
    ''' </summary>
    Private Sub miRefresh_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miRefresh.ItemClick
        Try
            If trvExplorer.FocusedNode.RootNode.Tag = "LC" Then
                RefreshLocalComputer(trvExplorer.FocusedNode)
                FillTabPage()
            ElseIf trvExplorer.FocusedNode.RootNode.Tag = "SV" Then
                If (trvExplorer.FocusedNode.Tag) = "MI" Then
                    RefreshSafevault(trvExplorer.FocusedNode)
                Else
                    RefreshTree(trvExplorer.FocusedNode)
                    FillTabPage()
                End If
            Else
                RefreshTree(trvExplorer.FocusedNode)
                FillTabPage()
            End If

        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub


End Class
