' Handles the main form's tree and grid context-menu commands: sending search results to a chosen
' folder, burning a node to disc, tab handling, refresh, cut, copy and paste. Most handlers branch
' on the focused tree node's root Tag ("LC", "SV", "DV") or on blnClickOnGrid, and then hand off
' to other handlers of the form. Paste on an "LC" node takes one of two paths. If the clipboard
' holds file-drop data, PastLC copies it and, for a cut, DeleteLC removes the sources. Otherwise
' the rows of copyTable are exported through clsCheckinCheckout.PasteFolderFile, and a cut then
' removes them with DeletePermanent and by deleting the stored files under strMainPath. The
' handlers share form state such as cutCopyFlag, copyTable, Show_Error and blnChrLimit, and a True
' blnChrLimit ends each export loop.
Imports System.Data
Imports System.Management
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.IO
Imports System.Drawing.Printing
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTab
Imports DevExpress.XtraReports
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.Utils
Imports DevExpress.XtraNavBar
Imports FirebirdSql.Data.Firebird
Imports System.Configuration.Install
Imports System.Drawing
Imports AxMSMAPI
Imports System.Security.Cryptography

Partial Public Class frmMain
    Inherits XtraForm

#Region "Treenode Menu Event Procedure"


    ''' <summary>
    ''' With the explorer tree visible, blnClickOnGrid picks the tree or the grid handler. With the
    ''' tree hidden, only the "Search" tab does anything: the selected search rows are exported to a
    ''' folder chosen in a browse dialog.
    ''' </summary>
    Private Sub miSenttoFolder_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miSenttoFolder.ItemClick
        Dim arrSelectedRows As Array
        Dim blnFolder As Boolean
        Dim dataClass1 As clsSearch
        Dim row As DataRow
        Dim stbFile1 As DataTable
        Dim FB1 As FolderBrowserDialog
        Dim frmPB As frmProgress
        ' k is still 0 when the single-selection branch below reads arrSelectedRows(k), so that
        ' branch reads the first selected row.
        Dim k As Int16
        Dim strFPath As String

        Try
            If trvExplorer.Visible = True Then
                If blnClickOnGrid = False Then
                    miPopup_SentToFolder_ItemClick(sender, e)
                ElseIf blnClickOnGrid = True Then
                    mi_popFolderDlg_ItemClick(sender, e)
                End If
            ElseIf tabcMain.SelectedTabPage.Text.Trim = "Search" Then
                FB1 = New FolderBrowserDialog
                stbFile1 = New DataTable
                dataClass1 = New clsSearch
                ' stbFile1 only gives row its Path, Name and Size columns. row is reused for every
                ' selected item and is never added to the table.
                stbFile1.TableName = "Temp_Table"
                stbFile1.Columns.Add("Path")
                stbFile1.Columns.Add("Name")
                stbFile1.Columns.Add("Size")

                row = stbFile1.NewRow
                dataClass1.gvSearch = gvActiveView
                ' GetSelectedRows returns view row handles, and each one is turned into a DataRow
                ' through GetDataRow.
                arrSelectedRows = dataClass1.gvSearch.GetSelectedRows()
                If arrSelectedRows Is Nothing Then Exit Sub

                If arrSelectedRows.Length = 1 Then
                    Dim strPath As String = dataClass1.gvSearch.GetDataRow(arrSelectedRows(k))("Path").ToString()
                    ' Takes the text after the last backslash, so "X\Y\item7" gives "item7". With
                    ' no backslash, LastIndexOf returns -1 and the whole string is kept.
                    strFPath = strPath.Substring(dataClass1.gvSearch.GetDataRow(arrSelectedRows(k))("Path").ToString().LastIndexOf("\") + 1)
                End If

                If Not blnFolder Then
                    Dim hwndOwner As Integer
                    Dim strDestFolder As String
                    hwndOwner = objMain.Handle.ToInt32
                    ' A Nothing result means the browse dialog was cancelled, so the sub leaves
                    ' before any progress form is created.
                    strDestFolder = modBrowseFolder.BrowseForFolder(hwndOwner, strDPETitle, True, False)
                    If strDestFolder Is Nothing Then Exit Sub

                    Dim clsCheck As New clsCheckinCheckout
                    frmPB = New frmProgress(True)
                    frmPB.lblMsg.Text = "Exporting..."
                    ' With one row, the bar's Maximum is 10 and it is advanced by 5 before the
                    ' paste and 5 after it, so it fills. With several rows, it is advanced by 1
                    ' per exported row and reaches Maximum once all have gone.
                    If arrSelectedRows.Length = 1 Then
                        frmPB.pbcFile.Properties.Maximum = 10
                    Else
                        frmPB.pbcFile.Properties.Maximum = arrSelectedRows.Length
                    End If
                    If Not arrSelectedRows Is Nothing Then
                        frmPB.Show()
                        ' Reset before the loop so that a value left from an earlier export does
                        ' not stop this one at once.
                        blnChrLimit = False

                        For k = 0 To arrSelectedRows.Length - 1
                            ' Only rows with a Path value are exported. Other rows are skipped and
                            ' do not move the bar.
                            If dataClass1.gvSearch.GetDataRow(arrSelectedRows(k))("Path") <> Nothing Then
                                If arrSelectedRows.Length = 1 Then
                                    frmPB.pbcFile.Increment(5)
                                    frmPB.pbcFile.Update()
                                End If

                                row("Path") = dataClass1.gvSearch.GetDataRow(arrSelectedRows(k))("Path").ToString()
                                row("Name") = dataClass1.gvSearch.GetDataRow(arrSelectedRows(k))("Name").ToString()
                                row("Size") = dataClass1.gvSearch.GetDataRow(arrSelectedRows(k))("Size").ToString()
                                Dim strPath As String = dataClass1.gvSearch.GetDataRow(arrSelectedRows(k))("Path").ToString()
                                strFPath = strPath.Substring(dataClass1.gvSearch.GetDataRow(arrSelectedRows(k))("Path").ToString().LastIndexOf("\") + 1)

                                ' FileExists is given the last path segment. The first missing
                                ' item shows A202 and ends the loop, and rows exported before it
                                ' stay exported.
                                If dataClass1.FileExists(strFPath) = True Then
                                    ' The flag is checked before each paste, so a value set during
                                    ' one paste stops all later rows.
                                    If blnChrLimit = True Then Exit For

                                    ' Nothing is passed as the progress argument because this
                                    ' handler advances the bar itself.
                                    clsCheck.PasteFolderFile(row, strDestFolder.ToString, False, Nothing, False, False)

                                    If arrSelectedRows.Length = 1 Then
                                        frmPB.pbcFile.Increment(5)
                                        frmPB.pbcFile.Update()
                                    Else
                                        frmPB.pbcFile.Increment(1)
                                        frmPB.pbcFile.Update()
                                    End If

                                Else
                                    XtraMessageBox.Show(Message("A202"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                    frmPB.Dispose()
                    clsCheck = Nothing
                    dataClass1 = Nothing
                End If
            End If

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
            ' frmPB can still be Nothing if the error came before it was created, so it is
            ' disposed only when it exists.
            If frmPB IsNot Nothing Then frmPB.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Local computer nodes go to the burn form by their own path, tagged "b". Vault items are
    ''' first exported to a Melranex\Burn folder under the temp path, and the burn form then gets
    ''' the table with False.
    ''' </summary>
    Private Sub imPopup_BurnCD_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles imPopup_BurnCD.ItemClick
        Dim dt As New DataTable
        Dim dr As DataRow
        Dim arrType() As Object

        Try
            ' FocusedNode(0) and FocusedNode(1) are the node's name and path column values.
            If trvExplorer.FocusedNode.RootNode.Tag = "LC" Then
                ReDim arrType(2)
                dt.Columns.Add("Name")
                dt.Columns.Add("Path")
                dt.Columns.Add("Tag")

                dr = dt.NewRow
                dr("Name") = trvExplorer.FocusedNode(0)
                dr("Path") = trvExplorer.FocusedNode(1)
                dr("Tag") = "b"
                dt.Rows.Add(dr)
                Dim frmFB As New frmBurnToCD(dt, True)
                frmFB.ShowDialog()
                frmFB.Dispose()
            Else
                dt.Columns.Add("Name")
                dt.Columns.Add("Path")
                dt.Columns.Add("Size")
                dr = dt.NewRow
                dr("Name") = trvExplorer.FocusedNode(0)
                dr("Path") = trvExplorer.FocusedNode(1)
                dt.Rows.Add(dr)
                Dim frmPB As New frmProgress(False)
                frmPB.lblMsg.Text = "Exporting..."
                fileCount = 0
                ' fileCount is reset before GetFileCount, so the bar's Maximum is counted for this
                ' item only.
                GetFileCount(dr("Path").ToString.Substring(dr("Path").ToString.LastIndexOf("\") + 1))
                frmPB.pbcFile.Properties.Maximum = fileCount
                frmPB.Show()
                Dim objCheckCheckout As New clsCheckinCheckout
                blnChrLimit = False
                ' Unlike the search export, the progress form is passed to PasteFolderFile instead
                ' of being advanced here.
                objCheckCheckout.PasteFolderFile(dr, System.IO.Path.GetTempPath & "\Melranex\Burn\", False, frmPB, False, False)
                objCheckCheckout = Nothing
                frmPB.Dispose()

                Dim frmFB As New frmBurnToCD(dt, False)
                frmFB.ShowDialog()
                frmFB.Dispose()
            End If

            ' After the dialogs close, focus goes back to preNode.
            trvExplorer.SetFocusedNode(preNode)

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub


#End Region

#Region "Treelist Context Menu Event Procedure"
    Private Sub mi_NewTab_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles mi_NewTab.ItemClick
        Try
            ' The last tab page is the one mi_CloseAll never removes, and this command selects it
            ' as the new tab.
            tabcMain.SelectedTabPage = tabcMain.TabPages(tabcMain.TabPages.Count - 1)

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub mi_CloseTab_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles mi_CloseTab.ItemClick
        Try
            CloseTabClick()

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' "LC" nodes and nodes under any other root are refilled with FillTabPage after their refresh,
    ''' but "SV" nodes are not.
    ''' </summary>
    Private Sub mi_Refresh_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles mi_Refresh.ItemClick
        Try
            If trvExplorer.FocusedNode.RootNode.Tag = "LC" Then
                RefreshLocalComputer(trvExplorer.FocusedNode)
                FillTabPage()
            ElseIf trvExplorer.FocusedNode.RootNode.Tag = "SV" Then
                RefreshSafevault(trvExplorer.FocusedNode)
            Else
                RefreshTree(trvExplorer.FocusedNode)
                FillTabPage()
            End If

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub mi_CloseAll_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles mi_CloseAll.ItemClick
        Dim intCount As Int16
        Dim intValue As Int16

        Try
            ' Counting down from Count - 2 keeps the last page and removes pages from the end, so
            ' the indexes of pages not yet removed do not shift.
            For intCount = tabcMain.TabPages.Count - 2 To 0 Step -1
                tabcMain.TabPages.RemoveAt(intCount)
            Next
            ' TabPageCol is indexed from 1, and the loop bound is read once. Removing item 1 Count
            ' times empties it, so three items take three calls to Remove(1).
            For intValue = 1 To TabPageCol.Count
                TabPageCol.Remove(1)
            Next
            Dim strValue As String = trvExplorer.FocusedNode.RootNode.Tag.ToString
            ' Focus goes back to the matching root node (Nodes(2) for "DV", Nodes(1) for "SV",
            ' Nodes(0) for "LC") and that root's menu state is reset.
            If strValue = "DV" Then
                trvExplorer.SetFocusedNode(trvExplorer.Nodes(2))
                MenuEnableDisable(trvExplorer.Nodes(2).Tag, "0")
            ElseIf strValue = "SV" Then
                trvExplorer.SetFocusedNode(trvExplorer.Nodes(1))
                MenuEnableDisable("SV", "0")
            ElseIf strValue = "LC" Then
                trvExplorer.SetFocusedNode(trvExplorer.Nodes(0))
                LCMenuEnableDisable(2, "")
            End If
            Call setModuleContext("Explorer")
            FillTabPage()
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' blnClickOnGrid routes the cut to the grid handler or to the tree handler.
    ''' </summary>
    Private Sub miCut_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miCut.ItemClick, btnCut.ItemClick
        Try
            If blnClickOnGrid = True Then
                mi_btnCut_ItemClick(sender, e)
            Else
                imPopup_Cut_ItemClick(sender, e)
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' blnClickOnGrid routes the copy to the grid handler or to the tree handler.
    ''' </summary>
    Private Sub miCopy_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miCopy.ItemClick, btnCopy.ItemClick
        Try
            If blnClickOnGrid = True Then
                mi_btnCopy_ItemClick(sender, e)
            Else
                imPopup_Copy_ItemClick(sender, e)
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub


#End Region

#Region "Function for doing Paste"
    ''' <summary>
    ''' Copies clipboard files and folders into strDestPath. Returning True is what lets a cut go on
    ''' to delete its sources. Any early exit or exception returns False, so the sources are kept.
    ''' Items the user declines to overwrite are taken out of copyObject, so a cut keeps them too.
    ''' </summary>
    Public Function PastLC(ByRef strDestPath As String, ByRef copyObject As DataObject) As Boolean
        Dim MyStringCollection() As String
        Dim Path As String
        Dim strMsg() As String
        Dim lstSkipped As New List(Of String)
        Try
            ' The FileDrop format holds the full paths of the copied items as a string array.
            MyStringCollection = copyObject.GetData(DataFormats.FileDrop)

            For Each Path In MyStringCollection
                ' Pasting into the folder a source came from shows A59 and returns False. Items
                ' earlier in the list have already been copied by then.
                If strDestPath = IO.Path.GetDirectoryName(Path) Then
                    XtraMessageBox.Show(Message("A59"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Function
                End If
                ' When FolderPosition returns 1 for the destination and the source, A60 is shown
                ' and the paste stops with False.
                If FolderPosition(strDestPath, Path) = 1 Then
                    XtraMessageBox.Show(Message("A60"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Function
                End If


                If IO.Directory.Exists(Path) Then
                    If IO.Directory.Exists(strDestPath & "\" & IO.Path.GetFileName(Path)) Then
                        ' Builds the prompt from the quoted item name followed by messages A9 and
                        ' A177.
                        strMsg = {"'", IO.Path.GetFileName(Path), "' ", Message("A9"), ". ", Message("A177")}
                        If XtraMessageBox.Show(String.Concat(strMsg), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            copyDirectory(Path, strDestPath & "\" & IO.Path.GetFileName(Path))
                        Else
                            lstSkipped.Add(Path)
                        End If
                    Else
                        copyDirectory(Path, strDestPath & "\" & IO.Path.GetFileName(Path))
                    End If
                ElseIf IO.File.Exists(Path) Then
                    If IO.File.Exists(strDestPath & "\" & IO.Path.GetFileName(Path)) Then
                        strMsg = {"'", IO.Path.GetFileName(Path), "' ", Message("A9"), ". ", Message("A177")}
                        If XtraMessageBox.Show(String.Concat(strMsg), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            ' The target's attributes are set to Normal first, because File.Copy
                            ' cannot overwrite a read-only file.
                            IO.File.SetAttributes(strDestPath & "\" & IO.Path.GetFileName(Path), IO.FileAttributes.Normal)
                            IO.File.Copy(Path, strDestPath & "\" & IO.Path.GetFileName(Path), True)
                        Else
                            lstSkipped.Add(Path)
                        End If
                    Else
                        IO.File.Copy(Path, strDestPath & "\" & IO.Path.GetFileName(Path), True)
                    End If
                Else
                    ' A path that is now neither a folder nor a file shows A47, and the method
                    ' returns False.
                    XtraMessageBox.Show(Me, Message("A47"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return False
                End If
            Next
            ' copyObject is ByRef, so the caller's DeleteLC sees the filtered list. If the sources
            ' are a, b and c and b is declined, only a and c stay listed.
            If lstSkipped.Count > 0 Then copyObject = New DataObject(DataFormats.FileDrop, Array.FindAll(MyStringCollection, Function(s) Not lstSkipped.Contains(s)))
            Return True
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Deletes every path still listed in copyObject, and errors are swallowed. The Finally block
    ''' always empties the clipboard and disables both paste items, so a cut can be pasted only
    ''' once.
    ''' </summary>
    Private Sub DeleteLC(ByRef copyObject As DataObject)
        Dim MyStringCollection() As String
        Dim Path As String
        Try
            MyStringCollection = copyObject.GetData(DataFormats.FileDrop)
            For Each Path In MyStringCollection
                If IO.Directory.Exists(Path) Then
                    DeleteFolder(Path)
                ElseIf IO.File.Exists(Path) Then
                    ' Attributes are set to Normal first, because File.Delete fails on a read-only
                    ' file.
                    IO.File.SetAttributes(Path, IO.FileAttributes.Normal)
                    IO.File.Delete(Path)
                End If
            Next
        Catch ex As Exception
        Finally
            Dim newDataObject As New DataObject
            Clipboard.SetDataObject(newDataObject)
            newDataObject = Nothing
            btnPaste.Enabled = False
            miPaste.Enabled = False
        End Try
    End Sub

    Private Sub miPaste_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miPaste.ItemClick, btnPaste.ItemClick
        Try
            ' The first two characters of the root node's Tag pick the paste path.
            Select Case Mid(trvExplorer.FocusedNode.RootNode.Tag, 1, 2)
                Case "LC"
                    Dim copyObject As New DataObject
                    ' The empty DataObject is replaced by whatever ClipboardData returns.
                    copyObject = ClipboardData()
                    Me.Cursor = Cursors.WaitCursor
                    If copyObject.GetDataPresent(DataFormats.FileDrop) Then
                        Dim strPath As String = trvExplorer.FocusedNode(1)
                        ' If the focused node's path is not an existing folder, nothing is copied,
                        ' and the same check below also skips deleting the sources of a cut.
                        If IO.Directory.Exists(strPath) Then
                            ' A False result leaves the sources of a cut in place. The tree is
                            ' refreshed and the sub ends.
                            If PastLC(strPath, copyObject) = False Then
                                Me.Cursor = Cursors.Default
                                RefreshLocalComputer(trvExplorer.FocusedNode)
                                Exit Sub
                            End If
                        End If
                        If cutCopyFlag = "Cut" AndAlso IO.Directory.Exists(strPath) Then
                            DeleteLC(copyObject)
                            ' parentNode is refreshed so the place the sources were removed from
                            ' is shown again.
                            RefreshLocalComputer(parentNode)
                        End If
                    Else
                        ' With no file-drop data on the clipboard, the copyTable rows are exported
                        ' into the focused node's path instead.
                        Try
                            Dim clsCheck As New clsCheckinCheckout
                            blnChrLimit = False
                            For i As Integer = 0 To copyTable.Rows.Count - 1
                                If blnChrLimit = True Then Exit For
                                clsCheck.PasteFolderFile(copyTable.Rows(i), trvExplorer.FocusedNode(1), False, Nothing, False, False)
                            Next
                            clsCheck = Nothing

                            ' Sources of a cut are removed only when no paste set blnChrLimit.
                            ' Otherwise every row stays where it was.
                            If cutCopyFlag = "Cut" AndAlso blnChrLimit = False Then
                                Dim dt As New DataTable
                                Dim strItemPath As String
                                Dim strFDID As String
                                Dim row As DataRow
                                Try
                                    dt.Columns.Add("Path")
                                    dt.Columns.Add("Name")
                                    For i As Integer = 0 To copyTable.Rows.Count - 1
                                        strItemPath = copyTable.Rows(i)(0)
                                        ' The last path segment is the item's ID, and its first
                                        ' two characters pick the case. A segment shorter than two
                                        ' characters throws, and the inner Catch shows the error.
                                        strFDID = strItemPath.Substring(strItemPath.LastIndexOf("\") + 1)
                                        Select Case strFDID.Substring(0, 2)
                                            Case "FD"
                                                ' For "FD" items, GetFolderFiles fills dt first,
                                                ' then DeletePermanent runs, and then the folder
                                                ' under strMainPath is deleted if it exists.
                                                GetFolderFiles(strItemPath, strFDID, dt)
                                                DeletePermanent(strFDID)
                                                If IO.Directory.Exists(strMainPath & "\" & strItemPath) Then
                                                    DeleteFolder(strMainPath & "\" & strItemPath)
                                                End If
                                            Case "FL"
                                                row = dt.NewRow
                                                ' The stored file name is the item path plus the
                                                ' extension of the Name column. Path "X\item7" with
                                                ' name "report.pdf" gives "X\item7.pdf" under
                                                ' strMainPath.
                                                row(0) = strItemPath & Path.GetExtension(copyTable.Rows(i)(1).ToString)
                                                row(1) = copyTable.Rows(i)(1)
                                                dt.Rows.Add(row)
                                                DeletePermanent(strFDID)
                                                ' DeletePermanent runs before this, and it rethrows
                                                ' on error, so the inner Catch is reached and the
                                                ' stored file is kept.
                                                Dim fi As New FileInfo(strMainPath & "\" & row(0))
                                                fi.Attributes = FileAttributes.Normal
                                                fi.Delete()
                                                fi = Nothing
                                        End Select
                                    Next
                                    RefreshTree(refreshNode)
                                    ' Disables the item that was clicked and clears dsCutCopy, so
                                    ' the same cut cannot be pasted again.
                                    e.Item.Enabled = False
                                    dsCutCopy.Clear()
                                Catch ex As Exception
                                    XtraMessageBox.Show(ex.Message, strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                End Try
                            End If
                        Catch ex As Exception
                            If Show_Error = True Then MessageBox.Show(ex.ToString)
                        End Try
                    End If
                    ' Runs after either paste path, so the target node always shows what is now
                    ' there.
                    RefreshLocalComputer(trvExplorer.FocusedNode)
                    Me.Cursor = Cursors.Default
                    FillTabPage()
                Case "DV", "SV"
                    Call imPopup_Paste_ItemClick(sender, e)
            End Select
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

#End Region

    Public Shared Sub DeletePermanent(ByVal FDID As String)
        Dim fbcToDel As FirebirdSql.Data.Firebird.FbCommand
        Try
            fbcToDel = New FirebirdSql.Data.Firebird.FbCommand
            With fbcToDel
                .CommandType = CommandType.StoredProcedure
                .Connection = fbcon
                .CommandText = "DELETE_PERMANENT"
                .Parameters.Clear()

                Select Case UCase(Mid(FDID, 1, 2))
                    Case "FD"
                        .Parameters.Add("@INTID", 1)
                        .Parameters.Add("@FDID", FDID)
                    Case "FL"
                        .Parameters.Add("@INTID", 2)
                        .Parameters.Add("@FDID", FDID)
                End Select
                .ExecuteNonQuery()
            End With
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
            ' The cut stops before the stored files are deleted.
            Throw
        Finally
            ' The command is disposed in Finally whether or not it failed, and the error still
            ' reaches the caller.
            If fbcToDel IsNot Nothing Then fbcToDel.Dispose()
        End Try
    End Sub

End Class
