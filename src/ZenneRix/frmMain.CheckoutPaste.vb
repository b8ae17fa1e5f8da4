' Closes tabs in the main tab control, checks selected grid rows out to a checkout folder, and
' pastes or drag-drops items into the explorer tree or the active grid. Closing a tab removes its
' tag from TabPageCol, clears search state when a Search tab goes, and re-pads the remaining
' headers. Checkout first makes sure a folder is set through CheckCheckoutPath, which reads and
' writes it with getXml and editXml. It then hands each selected row to
' clsCheckinCheckout.EditFile and calls FillTabPage. Paste4all is steered by the shared flags
' blnFlagDragDrop, blnFlagDragCopy and cutCopyFlag: clipboard file drops go to frmAddFileFolder,
' and internal items are sent through dsDragDrop or dsCutCopy to clsFileFolder.CopyIn.
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.Utils
Imports Microsoft.VisualBasic.Compatibility
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid
Imports DevExpress.XtraBars
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports DevExpress.XtraTab
Imports DevExpress.XtraEditors
Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Global Decalration"

    'Variables to hold the Search query for trvSearch to refresh the tree

#End Region

    ''' <summary>
    ''' blnClosetab is set on entry and cleared after the Try block, so a second call made while a
    ''' close is in progress returns at once instead of removing another page.
    ''' </summary>
    Private Sub CloseTabClick()
        If blnClosetab = True Then Exit Sub
        blnClosetab = True
        Try
            ' The last page in the collection is never closed; Exit Try jumps past the removal
            ' straight to clearing the guard flag.
            If tabcMain.SelectedTabPage Is tabcMain.TabPages(tabcMain.TabPages.Count - 1) Then Exit Try
            If Not tabcMain.SelectedTabPage.Tag.ToString = "<Task>" And Not tabcMain.SelectedTabPage.Tag.ToString = "Search" And Not tabcMain.SelectedTabPage.Tag.ToString = "<New Tab>" Then
                ' Content tabs are pages whose tag is not "<Task>", "Search" or "<New Tab>". With
                ' tags "<Task>", "A", "Search", "<New Tab>" the count is 1, so closing tab "A" is
                ' refused.
                Dim bytSecCount As Byte = 0
                For Each x As DevExpress.XtraTab.XtraTabPage In tabcMain.TabPages
                    If Not x.Tag.ToString = "<Task>" And Not x.Tag.ToString = "Search" And Not x.Tag.ToString = "<New Tab>" Then
                        bytSecCount += 1
                    End If
                Next
                If bytSecCount = 1 Then
                    Exit Try
                End If
            End If
            Dim i As Short
            ' TabPageCol is a one-based VB collection. StrComp mode 0 is a binary, case-sensitive
            ' comparison, and only the first entry equal to the page tag is removed.
            For i = 1 To TabPageCol.Count
                If StrComp(CStr(TabPageCol(i)), CStr(tabcMain.SelectedTabPage.Tag), 0) = 0 Then
                    TabPageCol.Remove(i)
                    Exit For
                End If
            Next
            Dim j, k As Int16
            ' The index is saved before the page is removed so that its left neighbour can be
            ' selected afterwards; closing the page at index 3 selects index 2.
            j = tabcMain.SelectedTabPageIndex
            ' Closing a Search tab stops the running search by clearing blnThread and disabling
            ' the stop button. It deletes the dtSS row whose SearchIdx equals the page Name and
            ' empties dtSearch.
            If tabcMain.SelectedTabPage.Text.Trim = "Search" Then
                blnThread = False : btnstopSearch.Enabled = False

                For k = 1 To dtSS.Rows.Count - 1
                    If dtSS.Rows(k).Item("SearchIdx") = objMain.tabcMain.SelectedTabPage.Name Then
                        dtSS.Rows(k).Delete()
                        Exit For
                    End If
                Next

                dtSearch.Tables.Clear()
            End If
            tabcMain.TabPages.Remove(tabcMain.SelectedTabPage)
            Me.tabcMain.SelectedTabPageIndex = j - 1
            ' With four or fewer pages, auto-fill is turned off and every header except the last
            ' gets a 30-character text. "Report" is padded with 24 spaces, and a 40-character
            ' title becomes its first 27 characters plus "...".
            If tabcMain.TabPages.Count <= 4 Then
                tabcMain.HeaderAutoFill = DevExpress.Utils.DefaultBoolean.False
                For Each x As DevExpress.XtraTab.XtraTabPage In tabcMain.TabPages
                    If x IsNot tabcMain.TabPages(tabcMain.TabPages.Count - 1) Then
                        If x.Text.Length <= 30 Then
                            x.Text = x.Text.PadRight(30)
                        Else
                            x.Text = x.Text.Substring(0, 27) + "..."
                        End If
                    End If
                Next
            End If

        Catch excep As Exception
            ' Errors are shown only when Show_Error is set; otherwise they are swallowed, and the
            ' guard flag is still cleared below.
            If Show_Error Then
                MessageBox.Show(excep.ToString)
            End If
        End Try
        blnClosetab = False

    End Sub

    'Closes the Tab Page
    Private Sub tabcMain_CloseButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabcMain.CloseButtonClick
        Try
            CloseTabClick()
        Catch excep As Exception
            If Show_Error Then
                MessageBox.Show(excep.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Handles both the popup item and the menu item, so the two check out the same selection in
    ''' the same way.
    ''' </summary>
    Private Sub mi_PopCheckinOut_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles mi_PopCheckinOut.ItemClick, miCheckOutFile.ItemClick
        Try
            Dim objCheckinCheckout As New clsCheckinCheckout()
            Dim blnPath As Boolean = False
            blnChkoutFileOpen = False
            Dim anyselected As System.Array = gvActiveView.GetSelectedRows
            If anyselected Is Nothing Then Exit Sub
            ' CheckCheckoutPath reports through its ByRef argument. Without a usable folder the
            ' method returns before the progress window is created.
            Call CheckCheckoutPath(blnPath)
            If Not blnPath Then Exit Sub
            Dim i As Int16
            Dim strFilePath As String
            Dim strExt As String
            Dim intOpenFile As Int16
            Dim obj As frmProgress
            obj = New frmProgress(True)
            obj.lblMsg.Text = "Check out in process..."
            ' The bar moves one step for each selected row, including rows skipped because their
            ' Path is empty.
            obj.pbcFile.Properties.Maximum = anyselected.Length - 1
            obj.Show()
            For i = 0 To anyselected.Length - 1
                obj.pbcFile.Increment(1)
                obj.pbcFile.Update()
                strFilePath = gvActiveView.GetRowCellValue(anyselected(i), gvActiveView.Columns("Path")).ToString
                If strFilePath = "" Then Continue For
                ' Only the text after the last backslash of Path is examined. The counter grows
                ' for each row whose segment starts with "FL", so the fourth such row sets
                ' blnChkoutFileOpen.
                strFilePath = strFilePath.Substring(strFilePath.LastIndexOf("\") + 1)
                If strFilePath.Substring(0, 2) = "FL" Then
                    intOpenFile += 1
                End If
                If intOpenFile > 3 Then
                    blnChkoutFileOpen = True
                End If

                ' The extension is taken from the last dot of Name and appended to the Path value
                ' sent to EditFile: "plan.v2.docx" gives ".docx", and a name with no dot gives "".
                strExt = gvActiveView.GetRowCellValue(anyselected(i), "Name")
                If InStr(strExt, ".") > 0 Then
                    strExt = strExt.Substring(strExt.LastIndexOf("."))
                Else
                    strExt = ""
                End If

                objCheckinCheckout.EditFile(gvActiveView.GetRowCellValue(anyselected(i), gvActiveView.Columns("Path")).ToString + strExt, gvActiveView.GetRowCellValue(anyselected(i), gvActiveView.Columns("Name")).ToString, False)
            Next

            ' The progress window is disposed and the message queue pumped before FillTabPage
            ' reloads the tab, so the display is repainted between the two steps.
            obj.Dispose()
            Application.DoEvents()

            FillTabPage()
            Application.DoEvents()
            objCheckinCheckout = Nothing
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The result comes back through blnPath. A stored, non-blank folder that exists gives True. A
    ''' blank setting shows A267 and a folder picker, and a cancelled picker gives False.
    ''' </summary>
    Private Sub CheckCheckoutPath(ByRef blnPath As Boolean)
        Dim stCheckoutPath As String
        Try

            stCheckoutPath = getXml("CheckoutPath")

            ' Directory.GetFiles runs before Directory.Exists and throws for a missing or
            ' unreadable folder, so those cases end up in the Catch block rather than in the Else
            ' branch.
            If stCheckoutPath.ToString.Trim <> "" AndAlso Directory.GetFiles(stCheckoutPath.ToString).Length >= 0 Then
                If Directory.Exists(stCheckoutPath) Then
                    blnPath = True
                    Exit Sub
                Else
                    XtraMessageBox.Show(Message("A272"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Question)
                    blnPath = False
                    Exit Sub
                End If
            Else
                XtraMessageBox.Show(Message("A267"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Question)
                Dim objFolderDialog As New System.Windows.Forms.FolderBrowserDialog
                If objFolderDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    ' When the picker is accepted, the path built from the chosen folder is saved
                    ' with editXml, so later checkouts find it without asking again.
                    If objFolderDialog.SelectedPath Is Nothing Then Exit Sub
                    stCheckoutPath = objFolderDialog.SelectedPath
                    ' The chosen folder is not stored as is: picking C:\Work saves
                    ' C:\Work\Melranex Checked Out Files.
                    editXml("CheckoutPath", stCheckoutPath & "\Melranex Checked Out Files")
                    blnPath = True
                Else
                    blnPath = False
                End If
            End If
        Catch ex As Exception
            ' Access denial is recognised by matching the exception message against the text built
            ' from the path. The user then picks a new folder, which is saved the same way as in
            ' the blank-setting case.
            If ex.Message = "Access to the path " & """" & stCheckoutPath & """" & " is denied." Then
                XtraMessageBox.Show(Message("A160"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Question)
                Dim objFolderDialog As New System.Windows.Forms.FolderBrowserDialog
                If objFolderDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    If objFolderDialog.SelectedPath Is Nothing Then Exit Sub
                    stCheckoutPath = objFolderDialog.SelectedPath
                    editXml("CheckoutPath", stCheckoutPath & "\Melranex Checked Out Files")
                    blnPath = True
                Else
                    blnPath = False
                End If
            ElseIf Err.Number.ToString = "76" Then
                XtraMessageBox.Show(Message("A272"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Question)
                blnPath = False
                Exit Sub
            End If
        End Try
    End Sub

#Region "Paste Files from Clipboard or take files which are drag and dropped in TreeList Control"
    ''' <summary>
    ''' Paste Files from Clipboard or take files which are drag and dropped in TreeList Control
    ''' </summary>
    ''' <param name="intLoc">Task Pane or Tree Pane Gridview or Search Gridview</param>
    Public Sub Paste4all(ByVal intLoc As Integer)

        Dim objClipData As New DataObject()
        ' Moves, meaning a drag without the copy flag or a Cut, ask A183, and copies ask A184.
        ' Answering No returns before anything changes. With no drag and a cutCopyFlag other than
        ' Cut or Copy, no question is asked.
        If blnFlagDragDrop And Not blnFlagDragCopy Then
            If XtraMessageBox.Show(Me, Message("A183"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then Exit Sub

        ElseIf blnFlagDragDrop And blnFlagDragCopy Then
            If XtraMessageBox.Show(Me, Message("A184"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then Exit Sub

        ElseIf Not blnFlagDragDrop And cutCopyFlag = "Cut" Then
            If XtraMessageBox.Show(Me, Message("A183"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then Exit Sub

        ElseIf Not blnFlagDragDrop And cutCopyFlag = "Copy" Then
            If XtraMessageBox.Show(Me, Message("A184"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then Exit Sub

        End If
        Dim objFileFolder As clsFileFolder
        Dim strParentTag As String
        ' Tree destinations use the focused node's Tag, resolved through getFolderId when it
        ' starts with "DR". Grid destinations use the ten characters after the last backslash of
        ' the focused row's Path.
        If intLoc = 0 Then
            If trvExplorer.FocusedNode.Tag.substring(0, 2) = "DR" Then
                strParentTag = getFolderId(trvExplorer.FocusedNode.Tag)
            Else
                strParentTag = trvExplorer.FocusedNode.Tag
            End If
        ElseIf intLoc = 1 Then
            strParentTag = gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns("Path"))
            If strParentTag.Substring(0, 2) = "DR" Then
                strParentTag = getFolderId(strParentTag)
            Else
                strParentTag = strParentTag.Substring(strParentTag.LastIndexOf("\") + 1, 10)
            End If
        End If
        Dim strPCFilePath As String
        Dim strPCFileTag As String
        Try

            ' External files on the clipboard are only handled when no drag is in progress. They
            ' go to frmAddFileFolder, and blnPastDone is set only when that dialog returns OK.
            objClipData = ClipboardData()
            If objClipData.GetDataPresent(DataFormats.FileDrop) And Not blnFlagDragDrop Then
                If intLoc = 0 Then
                    fobjFile = New frmAddFileFolder(trvExplorer.FocusedNode(1), True)
                    fobjFile.blnCancelProg = True
                    fobjFile.fillList(objClipData)
                    ' From the tree, a list with no files, no folders and a zero firstFileCount
                    ' disposes the form and returns without showing it.
                    If fobjFile.intFileCount = 0 And fobjFile.intFldCount = 0 And fobjFile.firstFileCount = 0 Then
                        fobjFile.Dispose()
                        Exit Sub
                    End If
                    If fobjFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        blnPastDone = True
                    End If
                ElseIf intLoc = 1 Then
                    ' The grid branch passes the Path column's caption as the column name and
                    ' shows the dialog without the empty-list check used for the tree.
                    fobjFile = New frmAddFileFolder(gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns("Path").Caption), True)
                    fobjFile.blnCancelProg = True
                    fobjFile.fillList(objClipData)
                    If fobjFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        blnPastDone = True
                    End If
                End If
            Else
                ' Internal items use the tree node's second column value as the destination. In
                ' the grid they use the focused Path, resolved through getFolderId when it starts
                ' with "DR".
                Dim blnParentFld As Boolean = False
                If intLoc = 0 Then
                ElseIf intLoc = 1 Then
                    strPCFilePath = gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns("Path").Caption)
                    If strPCFilePath.ToString.Substring(0, 2) = "DR" Then
                        strPCFilePath = getFolderId(strPCFilePath)
                    End If
                End If
                Dim intTagCount As Int32
                If blnFlagDragDrop Then
                    ' Every dragged row gets the same destination in Dfilepath. Its parentTag is
                    ' Dfilepath itself when that is exactly 10 characters long, otherwise the text
                    ' after the last backslash.
                    For intTagCount = 0 To dsDragDrop.Tables("Container").Rows.Count - 1
                        If intLoc = 0 Then
                            dsDragDrop.Tables("Container").Rows(intTagCount)("Dfilepath") = trvExplorer.FocusedNode(1)
                        ElseIf intLoc = 1 Then
                            dsDragDrop.Tables("Container").Rows(intTagCount)("Dfilepath") = strPCFilePath
                        End If

                        strPCFileTag = dsDragDrop.Tables("Container").Rows(intTagCount)("Dfilepath")
                        If strPCFileTag.Length <> 10 Then
                            strPCFileTag = strPCFileTag.Substring(strPCFileTag.LastIndexOf("\") + 1)
                        End If
                        dsDragDrop.Tables("Container").Rows(intTagCount)("parentTag") = strPCFileTag
                    Next

                    ' strEmpFldParentTag is set to the destination before clsFileFolder is built
                    ' from the dataset.
                    If intLoc = 0 Then
                        strEmpFldParentTag = trvExplorer.FocusedNode(1)
                    ElseIf intLoc = 1 Then
                        strEmpFldParentTag = strPCFilePath
                    End If

                    objFileFolder = New clsFileFolder(dsDragDrop)
                Else
                    ' Pasting onto the tree node held in refreshNode is refused with A59 before
                    ' any row is touched.
                    If refreshNode Is trvExplorer.FocusedNode And intLoc = 0 Then
                        XtraMessageBox.Show(Message("A59"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        Exit Sub
                    End If
                    ' Each Cut or Copy row gets the destination and parentTag, as in the drag
                    ' case, and is then checked. The first row that fails a check shows A59 and
                    ' aborts the whole paste.
                    For intTagCount = 0 To dsCutCopy.Tables("Container").Rows.Count - 1
                        If intLoc = 0 Then
                            dsCutCopy.Tables("Container").Rows(intTagCount)("Dfilepath") = trvExplorer.FocusedNode(1)
                        ElseIf intLoc = 1 Then
                            dsCutCopy.Tables("Container").Rows(intTagCount)("Dfilepath") = strPCFilePath
                        End If

                        strPCFileTag = dsCutCopy.Tables("Container").Rows(intTagCount)("Dfilepath")
                        If strPCFileTag.Length <> 10 Then
                            strPCFileTag = strPCFileTag.Substring(strPCFileTag.LastIndexOf("\") + 1)
                        End If
                        dsCutCopy.Tables("Container").Rows(intTagCount)("parentTag") = strPCFileTag
                        ' The source type is read from the two characters after the source's last
                        ' backslash. A folder is refused when the destination path contains the
                        ' source's path (the folder itself or one below it) or is its parent's path.
                        If dsCutCopy.Tables("Container").Rows(intTagCount)("SFilepath").ToString.Substring(dsCutCopy.Tables("Container").Rows(intTagCount)("SFilepath").ToString.LastIndexOf("\") + 1, 2) = "FD" Then
                            If InStr(dsCutCopy.Tables("Container").Rows(intTagCount)("Dfilepath"), dsCutCopy.Tables("Container").Rows(intTagCount)("Sfilepath").ToString) <> 0 OrElse dsCutCopy.Tables("Container").Rows(intTagCount)("Dfilepath").ToString = dsCutCopy.Tables("Container").Rows(intTagCount)("Sfilepath").ToString.Substring(0, dsCutCopy.Tables("Container").Rows(intTagCount)("Sfilepath").ToString.LastIndexOf("\")) Then
                                XtraMessageBox.Show(Message("A59"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                                Exit Sub
                            End If
                        ElseIf dsCutCopy.Tables("Container").Rows(intTagCount)("SFilepath").ToString.Substring(dsCutCopy.Tables("Container").Rows(intTagCount)("SFilepath").ToString.LastIndexOf("\") + 1, 2) = "FL" Then
                            ' For a file whose ParentPath is "\File", the paste is refused when
                            ' the ten characters before the source's last backslash contain the
                            ' destination's ten-character final segment. Case is ignored here. Not
                            ' applies to the whole "= 0" comparison.
                            If Not InStr(dsCutCopy.Tables("Container").Rows(intTagCount)("SFilepath").ToString.Substring(dsCutCopy.Tables("Container").Rows(intTagCount)("SFilepath").ToString.LastIndexOf("\") - 10, 10), dsCutCopy.Tables("Container").Rows(intTagCount)("DFilepath").ToString.Substring(dsCutCopy.Tables("Container").Rows(intTagCount)("DFilepath").ToString.LastIndexOf("\") + 1, 10), CompareMethod.Text) = 0 And dsCutCopy.Tables("Container").Rows(intTagCount)("ParentPath") = "\File" Then
                                XtraMessageBox.Show(Message("A59"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                                Exit Sub
                            End If
                            'incase of file in folder 
                            'It will not copy if it is in same folder
                            If dsCutCopy.Tables("Container").Rows(intTagCount)("ParentPath") <> "\File" Then
                                ' For a file inside a folder, the paste is refused when the ten
                                ' characters starting 21 characters before the source's last
                                ' backslash equal the destination segment. It is also refused when
                                ' the destination path contains the source's parent path.
                                If dsCutCopy.Tables("Container").Rows(intTagCount)("Sfilepath").ToString.Substring(dsCutCopy.Tables("Container").Rows(intTagCount)("SFilepath").ToString.LastIndexOf("\") - 21, 10) = dsCutCopy.Tables("Container").Rows(intTagCount)("DFilepath").ToString.Substring(dsCutCopy.Tables("Container").Rows(intTagCount)("DFilepath").ToString.LastIndexOf("\") + 1, 10) OrElse _
                                    InStr(dsCutCopy.Tables("Container").Rows(intTagCount)("Dfilepath"), dsCutCopy.Tables("Container").Rows(intTagCount)("Sfilepath").ToString.Substring(0, dsCutCopy.Tables("Container").Rows(intTagCount)("Sfilepath").ToString.LastIndexOf("\"))) <> 0 Then
                                    XtraMessageBox.Show(Message("A59"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                                    Exit Sub
                                End If
                            End If
                        End If
                    Next

                    If intLoc = 0 Then
                        strEmpFldParentTag = trvExplorer.FocusedNode(1)
                    ElseIf intLoc = 1 Then
                        strEmpFldParentTag = strPCFilePath
                    End If
                    objFileFolder = New clsFileFolder(dsCutCopy)
                End If
                ' CopyIn(True) is used for moves and CopyIn(False) for copies. After a drag,
                ' strEmpFld takes strEmpFldTemp.
                If blnFlagDragDrop Then
                    If blnFlagDragCopy = False Then
                        objFileFolder.CopyIn(True)
                    Else
                        objFileFolder.CopyIn(False)
                    End If
                    strEmpFld = strEmpFldTemp
                Else
                    ' After a Cut, the rows are cleared and Paste is disabled, so moved items
                    ' cannot be pasted twice. Copied rows stay in dsCutCopy for further pastes.
                    If cutCopyFlag = "Cut" Then
                        objFileFolder.CopyIn(True)
                        dsCutCopy.Tables(0).Rows.Clear()
                        btnPaste.Enabled = False
                    ElseIf cutCopyFlag = "Copy" Then
                        objFileFolder.CopyIn(False)
                    End If
                End If
            End If

        Catch excep As Exception
            ' Failures after the confirmation are shown only when Show_Error is set. Work already
            ' done by CopyIn is not rolled back here.
            If Show_Error Then
                MessageBox.Show(excep.ToString)
            End If
        End Try
    End Sub

#End Region

End Class
