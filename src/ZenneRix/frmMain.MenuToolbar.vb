' Menu, toolbar, tree and tab handlers of the main form, all sharing the explorer tree, the active
' grid view and the tab control. Most work turns on the Tag of the focused node's root ("DV",
' "SV", "LC"), which decides whether a file is opened from the local main path or downloaded
' first, and which tabs are closed. Panel visibility set from the toolbar or labels is written
' back with editXml and read with getXml, so it survives between sessions. Most handlers catch
' every exception and show its full text only when Show_Error is set.
Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraEditors
Imports DevExpress.Utils

Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

#Region "  Menu  "

    ''' <summary>
    ''' Opens the focused grid row with the shell "Open With" dialog. On a root node the row drills
    ''' into a folder, row 0 of a child view navigates up to the parent, and any other row whose id
    ''' starts with "FL" is opened if CheckoutFileCheck returns False.
    ''' </summary>
    Private Sub btnOpenwith_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnOpenwith.ItemClick
        Dim objCur As Cursor
        Dim trnLoop As DevExpress.XtraTreeList.Nodes.TreeListNode
        Dim pt As New Point
        Try
            trnLoop = Me.trvExplorer.FocusedNode
            Select Case trnLoop.RootNode.Tag.ToString
                Case "DV", "SV"
                    ' Column 0 holds the id used for folder navigation, and column 6 a backslash
                    ' path whose last segment is the item id.
                    Dim strFileId As String = gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns(0)).ToString()
                    Dim strRowPath As String = gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns(6)).ToString
                    ' At root level the row is treated as a folder: FolderGV loads it into the
                    ' grid and setObject refreshes the view, with a wait cursor shown meanwhile.
                    If trnLoop.Level = 0 Then
                        objCur = Cursor.Current
                        Cursor.Current = Cursors.WaitCursor
                        objExplorer.FolderGV(trnLoop, strFileId)
                        objExplorer.setObject()
                        Cursor.Current = objCur
                    Else
                        ' In a child view the first row acts as the entry back to the parent
                        ' folder, so the tree focus moves up one level instead of opening
                        ' anything.
                        If gvActiveView.FocusedRowHandle = 0 Then
                            trvExplorer.SetFocusedNode(trnLoop.ParentNode)
                            objExplorer.setObject()
                            trnLoop = Me.trvExplorer.FocusedNode
                        Else
                            objCur = Cursor.Current
                            Cursor.Current = Cursors.WaitCursor
                            ' Only file items are opened. For a path ending "\FL00012" the two
                            ' characters after the last backslash are "FL", and the full id passed
                            ' on is "FL00012".
                            If strRowPath.Substring(strRowPath.LastIndexOf("\") + 1, 2) = "FL" Then
                                If objExplorer.CheckoutFileCheck(strRowPath.Substring(strRowPath.LastIndexOf("\") + 1)) = False Then
                                    Dim s(), strName As String
                                    ' GetPath returns a ">"-separated string, and only its first
                                    ' segment is used as the stored file name on disk.
                                    s = GetPath(strRowPath.Substring(strRowPath.LastIndexOf("\") + 1), CStr(gvActiveView.GetDataRow(gvActiveView.FocusedRowHandle)("Name")), 0, Nothing).Split(">"c)
                                    strName = CStr(gvActiveView.GetDataRow(gvActiveView.FocusedRowHandle)("Name"))
                                    Dim strExt As String = ""
                                    ' The extension is taken from the last dot, so
                                    ' "Report.v2.docx" gives ".docx"; a name with no dot gets an
                                    ' empty extension and the file is looked up by its bare stored
                                    ' name.
                                    If InStr(strName, ".") > 0 Then
                                        strExt = strName.Substring(strName.LastIndexOf("."))
                                    Else
                                        strExt = ""
                                    End If
                                    ' If the stored file is missing, message A93 is shown and
                                    ' nothing is opened, logged or updated.
                                    If System.IO.File.Exists(strMainPath & "\" & s(0) & strExt) = False Then
                                        XtraMessageBox.Show(Message("A93"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                                        Exit Sub
                                    End If
                                    ' Files under the "DV" root open straight from strMainPath.
                                    ' The file is set read-only first, so the application chosen
                                    ' in the dialog cannot save changes over the stored copy.
                                    If trnLoop.RootNode.Tag = "DV" Then
                                        System.IO.File.SetAttributes(strMainPath & "\" & s(0) & strExt, IO.FileAttributes.ReadOnly)
                                        ' With Wait set to True, Shell blocks until the rundll32
                                        ' process ends, so the audit event and the access date are
                                        ' written only after the dialog closes.
                                        Shell("rundll32.exe shell32.dll,OpenAs_RunDLL " & strMainPath & "\" & s(0) & strExt, AppWinStyle.NormalFocus, True)
                                        AddEvent(strRowPath.Substring(strRowPath.LastIndexOf("\") + 1), AuditEvent.ViewFile, Nothing, False)
                                        Using fbcom As New FbCommand
                                            fbcom.Connection = fbcon
                                            ' The access date comes from the server's clock, not
                                            ' the local one, and is formatted month-first with a
                                            ' 24-hour time. File name and id are bound as
                                            ' parameters, and both must match for the row to
                                            ' change.
                                            fbcom.CommandText = "update container set FILEACCESSEDDATE = '" & Format(GetServerDateTime(Nothing), "MM/dd/yyyy H:mm:ss") & "' where FILENAME = @FileName AND FILEID = @FileId"
                                            fbcom.Parameters.Add("@FileName", CStr(gvActiveView.GetDataRow(gvActiveView.FocusedRowHandle)("Name")))
                                            fbcom.Parameters.Add("@FileId", strRowPath.Substring(strRowPath.LastIndexOf("\") + 1))
                                            fbcom.ExecuteNonQuery()
                                        End Using
                                    ElseIf trnLoop.RootNode.Tag = "SV" Then
                                        ' A new file-server object is made for each open, with the
                                        ' overwrite prompt turned off so a copy already in the
                                        ' temp folder is replaced without asking.
                                        clsFS = New clsFileServer
                                        clsFS.blnAskOWMsg = False
                                        ' Safe vault files are first downloaded to the Melranex
                                        ' folder under the user's temp path. A failed download
                                        ' exits without a message.
                                        If clsFS.DoAction(clsFileServer.Action.Download, s(0) & strExt, System.IO.Path.GetTempPath & "Melranex\" & s(0) & strExt, Nothing) = False Then
                                            Exit Sub
                                        Else
                                            ' A successful download is still checked on disk
                                            ' before opening. A missing file gives the same A93
                                            ' message as the "DV" branch.
                                            If System.IO.File.Exists(System.IO.Path.GetTempPath & "Melranex\" & s(0) & strExt) Then
                                                Shell("rundll32.exe shell32.dll,OpenAs_RunDLL " & System.IO.Path.GetTempPath & "Melranex\" & s(0) & strExt, AppWinStyle.NormalFocus, True)
                                                AddEvent(strRowPath.Substring(strRowPath.LastIndexOf("\") + 1), AuditEvent.ViewFile, Nothing, False)
                                                Using fbcom As New FbCommand
                                                    fbcom.Connection = fbcon
                                                    fbcom.CommandText = "update container set FILEACCESSEDDATE = '" & Format(GetServerDateTime(Nothing), "MM/dd/yyyy H:mm:ss") & "' where FILENAME = @FileName AND " & "FILEID = @FileId"
                                                    fbcom.Parameters.Add("@FileName", CStr(gvActiveView.GetDataRow(gvActiveView.FocusedRowHandle)("Name")))
                                                    fbcom.Parameters.Add("@FileId", strRowPath.Substring(strRowPath.LastIndexOf("\") + 1))
                                                    fbcom.ExecuteNonQuery()
                                                End Using
                                            Else
                                                XtraMessageBox.Show(Message("A93"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                                                Exit Sub
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            Cursor.Current = objCur
                        End If
                    End If
            End Select
        Catch ex As Exception
            ' Errors are shown with the full exception text only when Show_Error is on; otherwise
            ' they are swallowed.
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the status bar menu item's check mark matching the bar's real visibility, however the
    ''' bar was shown or hidden.
    ''' </summary>
    Private Sub Bar3_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BarStatusbar.VisibleChanged
        miStatusbar.Checked = BarStatusbar.Visible
    End Sub

    ''' <summary>
    ''' Same sync for the main toolbar and its menu item.
    ''' </summary>
    Private Sub tlbMain_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tlbMain.VisibleChanged
        miToolbar.Checked = tlbMain.Visible
    End Sub

    ''' <summary>
    ''' Closes every document tab belonging to the "SV" tree, then falls back to the explorer if no
    ''' document tabs remain, and resizes the tab headers when few tabs are left.
    ''' </summary>
    Private Sub CloseSafevault()
        Dim bytDocTabs As Byte
        Dim tmpInt As Short
        Dim strTag As String
        Try
            ' Walks backwards from the second-to-last tab, so the last tab is never removed and
            ' removing a page does not shift the indexes still to be visited.
            For tmpInt = tabcMain.TabPages.Count - 2 To 0 Step -1
                strTag = tabcMain.TabPages(tmpInt).Tag
                ' Only tabs whose Tag is a number are document tabs. The number is a tree node id,
                ' used here to find which root the document belongs to.
                If (IsNumeric(strTag)) Then
                    If (trvExplorer.FindNodeByID(CInt(strTag)).RootNode.Tag = "SV") Then
                        tabcMain.TabPages.Remove(tabcMain.TabPages(tmpInt))
                        ' TabPageCol is indexed from 1, so tab position tmpInt matches entry
                        ' tmpInt + 1 and the two lists stay aligned.
                        TabPageCol.Remove(tmpInt + 1)
                    End If
                End If
            Next
            For Each xtp As DevExpress.XtraTab.XtraTabPage In tabcMain.TabPages
                ' Task, Search and "<New Tab>" pages are not counted as documents.
                If xtp.Tag.ToString <> "<Task>" And xtp.Tag.ToString <> "Search" And xtp.Tag.ToString <> "<New Tab>" Then
                    bytDocTabs = bytDocTabs + 1
                End If
            Next
            ' With no document tab left, the last tab is selected and the tree focus moves off the
            ' vault: to the third top-level node from "DV" or "SV", or to the first from "LC".
            ' preNode and the module context are then reset to match.
            If bytDocTabs = 0 Then
                objMain.tabcMain.SelectedTabPage = objMain.tabcMain.TabPages(objMain.tabcMain.TabPages.Count - 1)
                Select Case trvExplorer.FocusedNode.RootNode.Tag.ToString
                    Case "DV", "SV"
                        trvExplorer.SetFocusedNode(trvExplorer.Nodes(2))
                    Case "LC"
                        trvExplorer.SetFocusedNode(trvExplorer.Nodes(0))
                End Select
                preNode = trvExplorer.FocusedNode
                setModuleContext("Explorer")
                FillTabPage()
            End If
            ' With four or fewer tabs, auto-fill is turned off and every header except the last is
            ' set to exactly 30 characters. "Budget" is padded with spaces to 30, and a
            ' 40-character title becomes its first 27 characters plus "...".
            If tabcMain.TabPages.Count <= 4 Then
                tabcMain.HeaderAutoFill = DefaultBoolean.False
                For Each xtp As DevExpress.XtraTab.XtraTabPage In tabcMain.TabPages
                    If xtp IsNot tabcMain.TabPages(tabcMain.TabPages.Count - 1) Then
                        If xtp.Text.Length <= 30 Then
                            xtp.Text = xtp.Text.PadRight(30)
                        Else
                            xtp.Text = xtp.Text.Substring(0, 27) & "..."
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Opens a web page with the system's default handler. If that fails for any reason, message
    ''' A170 is shown instead of the exception.
    ''' </summary>
    Private Sub miMelranexonWeb_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miMelranexonWeb.ItemClick
        Try
            Process.Start("http://www.vendor.example/redir/online.html")
        Catch ex As Exception
            XtraMessageBox.Show(Message("A170"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the handler above, for a different page.
    ''' </summary>
    Private Sub miSuggetion_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miSuggetion.ItemClick
        Try
            Process.Start("http://www.vendor.example/redir/suggestions.html")
        Catch ex As Exception
            XtraMessageBox.Show(Message("A170"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the handlers above, for a different page.
    ''' </summary>
    Private Sub miReportBug_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miReportBug.ItemClick
        Try
            Process.Start("http://www.vendor.example/redir/bugs.html")
        Catch ex As Exception
            XtraMessageBox.Show(Message("A170"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End Try
    End Sub
#End Region

#Region "  Tree and Grid Events  "

    ''' <summary>
    ''' Reruns a saved search when its node is clicked. Nodes with no Tag or an empty Tag are
    ''' ignored.
    ''' </summary>
    Private Sub trvSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles trvSearch.Click
        Try
            If trvSearch.FocusedNode Is Nothing Then Exit Sub
            If trvSearch.FocusedNode.Tag = Nothing Then Exit Sub
            If trvSearch.FocusedNode.Tag.ToString = "" Then Exit Sub
            ' blnButtonClick set to True stops the click from starting a search. Otherwise the
            ' search buttons are disabled, the Search module is activated, the saved criteria for
            ' the node's Tag are loaded and the search form's result handler is called directly.
            If blnButtonClick = False Then
                btnstopSearch.Enabled = False
                btnSearch.Enabled = False
                setModuleContext("Search")
                GetSaveSearchDet(CStr(trvSearch.FocusedNode.Tag))
                fobjSearch.btnResult_Click_1(sender, e)
                btnDelete.Enabled = False
                ' The focused node is set again after the search runs so the same saved search
                ' stays selected in the tree.
                trvSearch.SetFocusedNode(trvSearch.FocusedNode)
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub trvSearch_FocusedNodeChanged(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.FocusedNodeChangedEventArgs) Handles trvSearch.FocusedNodeChanged
    End Sub

    ''' <summary>
    ''' Arrow keys are handled on key-up, after the tree has already moved focus. Up and Down
    ''' refresh the tab content and menu state for the new node, while Right and Left expand or
    ''' collapse the focused node.
    ''' </summary>
    Private Sub trvExplorer_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles trvExplorer.KeyUp
        Try
            If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down Then
                Me.FillTabPage()
                Me.MenuEnableDisable(CStr(Me.trvExplorer.FocusedNode.Tag), "0")
            ElseIf e.KeyCode = Keys.Right Then
                Me.trvExplorer.FocusedNode.Expanded = True
            ElseIf e.KeyCode = Keys.Left Then
                Me.trvExplorer.FocusedNode.Expanded = False
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

#End Region

#Region " Toolbar "

    ''' <summary>
    ''' When the toggle is checked, the profile panel is shown only if the focused node's own Tag is
    ''' neither "SV" nor "MI"; unchecking always hides the panel and its splitter. Either way the
    ''' choice is saved to the "ShowProfile" setting.
    ''' </summary>
    Private Sub btnProfilePanel_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnProfilePanel.ItemClick
        Try
            If Me.btnProfilePanel.Checked = False Then
                GrpProfile.Visible = False
                SplitterControl2.Visible = False
                editXml("ShowProfile", "False")
            Else
                If Not trvExplorer.FocusedNode.Tag = "SV" Then
                    If Not trvExplorer.FocusedNode.Tag = "MI" Then
                        GrpProfile.Visible = True
                        editXml("ShowProfile", "True")
                        ' The preview image panel and its button are restored from the saved
                        ' "PreviewImage" setting, compared without regard to case.
                        If getXml("PreviewImage").ToLower = "false" Then
                            PanelControl1.Visible = False
                            Me.btnPrevImg.Checked = False
                        Else
                            PanelControl1.Visible = True
                            btnPrevImg.Checked = True
                        End If
                    End If
                End If
            End If

            ' The preview button can only be used while the profile panel toggle is checked.
            If Me.btnProfilePanel.Checked = True Then
                btnPrevImg.Enabled = True
            Else
                btnPrevImg.Enabled = False
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The preview panel is visible only when both the profile toggle and the preview toggle are
    ''' checked. Any other combination hides it and saves "False".
    ''' </summary>
    Private Sub btnPrevImg_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnPrevImg.ItemClick
        Try
            If Me.btnProfilePanel.Checked = True Then
                If Me.btnPrevImg.Checked = False Then
                    PanelControl1.Visible = False
                    editXml("PreviewImage", "False")
                Else
                    PanelControl1.Visible = True
                    editXml("PreviewImage", "True")
                End If
            Else
                PanelControl1.Visible = False
                editXml("PreviewImage", "False")
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub


#End Region

#Region "  miBakupRestore Click  "

    ''' <summary>
    ''' The backup and restore dialog is shown modally and disposed explicitly afterwards, because a
    ''' form shown with ShowDialog is not disposed when it closes.
    ''' </summary>
    Private Sub miBakupRestore_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miBakupRestore.ItemClick
        Try
            Dim fobjbackuprestore As New frmBackupRestore
            fobjbackuprestore.ShowDialog()
            fobjbackuprestore.Dispose()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Acts as a close button for the preview. Because the preview toggle is cleared first, every
    ''' path below hides the panel and saves "False" to "PreviewImage".
    ''' </summary>
    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click
        btnPrevImg.Checked = False
        If btnProfilePanel.Checked = True Then
            If Me.btnPrevImg.Checked = False Then
                PanelControl1.Visible = False
                editXml("PreviewImage", "False")
            Else
                PanelControl1.Visible = True
                editXml("PreviewImage", "True")
            End If
        Else
            PanelControl1.Visible = False
            editXml("PreviewImage", "False")
        End If
    End Sub

    ''' <summary>
    ''' Acts as a close button for the profile panel. The toggle is cleared before the test, so the
    ''' first branch always runs: the panel and splitter are hidden, "False" is saved and the
    ''' preview button is unchecked and disabled.
    ''' </summary>
    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lblx1.Click
        Try
            btnProfilePanel.Checked = False
            If Me.btnProfilePanel.Checked = False Then
                GrpProfile.Visible = False
                SplitterControl2.Visible = False
                editXml("ShowProfile", "False")
                Me.btnPrevImg.Checked = False
            Else
                GrpProfile.Visible = True
                editXml("ShowProfile", "True")
                If trvExplorer.FocusedNode.RootNode.Tag = "SV" AndAlso trvExplorer.FocusedNode(1).ToString.Substring(0, 10) = "FD00000001" Then
                    PanelControl1.Visible = False
                    btnPrevImg.Enabled = False
                    Exit Sub
                End If
                If getXml("PreviewImage").ToLower = "false" Then
                    PanelControl1.Visible = False
                    Me.btnPrevImg.Checked = False
                Else
                    PanelControl1.Visible = True
                    btnPrevImg.Checked = True
                End If
            End If

            If Me.btnProfilePanel.Checked = True Then
                btnPrevImg.Enabled = True
            Else
                btnPrevImg.Enabled = False
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Closes the safe vault. Nothing happens unless RemoveSafeDocFile(1) returns True.
    ''' </summary>
    Private Sub misvCloseSV_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles misvCloseSV.ItemClick
        Dim trvNode1 As DevExpress.XtraTreeList.Nodes.TreeListNode
        Try

            If RemoveSafeDocFile(1) = False Then Exit Sub
            ' Clearing the passphrase and the login flags means the next use of the vault has to
            ' log in again.
            passPhrase = ""
            blnLoginFlag = False
            blnSafeFirst = False
            CloseSafevault()

            ' Every child of the node with id 5 is collapsed and marked as having no children, so
            ' the tree stops showing expand buttons for vault content that is now closed.
            trvNode1 = trvExplorer.FindNodeByID(5)
            For Each trvNode As DevExpress.XtraTreeList.Nodes.TreeListNode In trvNode1.Nodes
                trvNode.Expanded = False
                trvNode.HasChildren = False
            Next
            ' preNode may have been reset by CloseSafevault when no document tabs were left, so
            ' focus returns either to the previous node or to the fallback chosen there.
            trvExplorer.SetFocusedNode(preNode)
            trvNode1.Expanded = False
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

#Region "    tabcMain Events    "

    Private Sub tabcMain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tabcMain.Click
        Try
            ' When the "<New Tab>" page is clicked, the LC menu items are disabled, along with the
            ' buttons of the Task or Search module if that module is active.
            If tabcMain.SelectedTabPage.Tag.ToString = "<New Tab>" Then

                LCMenuEnableDisable(2, "N")

                If strModule = "Task" Then
                    btnNewTask.Enabled = False
                    btnEditTask.Enabled = False
                    btnDeleteTask.Enabled = False
                    btnMarkDone.Enabled = False
                    btnPriority.Enabled = False
                    btnFileTask.Enabled = False
                ElseIf strModule = "Search" Then
                    btnSS.Enabled = False
                End If
            End If

        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Enter behaves like a double-click on the saved-search tree. The KeyEventArgs is passed on as
    ''' the double-click's EventArgs.
    ''' </summary>
    Private Sub trvSearch_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles trvSearch.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                trvSearch_DoubleClick(sender, e)
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Stores the mouse-down position in the form-level pt for other task-tree handlers on this
    ''' form to read.
    ''' </summary>
    Private Sub trvTask_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trvTask.MouseDown
        pt.X = e.X
        pt.Y = e.Y
    End Sub

#Region "Sorting of TreeList"

    ''' <summary>
    ''' Changes the tree's sort comparison. Each pair listed below is reported as equal, so the sort
    ''' does not reorder those nodes by value, and every other pair keeps its default result.
    ''' </summary>
    Private Sub trvExplorer_CompareNodeValues(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.CompareNodeValuesEventArgs) Handles trvExplorer.CompareNodeValues
        Try
            ' Three ordered root pairs are covered: LC before SV, LC before DV, and SV before DV.
            ' Only these directions are checked, not their reverses.
            If (e.Node1.RootNode.Tag = "LC" And e.Node2.RootNode.Tag = "SV") OrElse (e.Node1.RootNode.Tag = "LC" And e.Node2.RootNode.Tag = "DV") OrElse (e.Node1.RootNode.Tag = "SV" And e.Node2.RootNode.Tag = "DV") Then
                e.Result = 0
            End If
            ' Two nodes whose parents are both tagged "LC", or both tagged "SV", are also reported
            ' as equal. Root nodes have no parent and are skipped by the null checks.
            If Not e.Node1.ParentNode Is Nothing And Not e.Node2.ParentNode Is Nothing Then
                If (e.Node1.ParentNode.Tag = "LC" And e.Node2.ParentNode.Tag = "LC") Or (e.Node1.ParentNode.Tag = "SV" And e.Node2.ParentNode.Tag = "SV") Then
                    e.Result = 0
                End If
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

#End Region

End Class
