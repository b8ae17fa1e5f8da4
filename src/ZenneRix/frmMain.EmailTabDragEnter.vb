' Two form actions live here: one sends the grid's selected rows as email attachments, and one
' decides the drag effect shown over the main tab strip. The email action empties a temporary
' folder, exports each selected row into it, and then attaches the exported files to a message
' composed through AxMAPIMessages1. If that path raises error 32011 or 32002, it builds an Outlook
' mail item instead. The drag handler compares two-letter tag prefixes, node levels, root tags and
' the key state of the dragged tree node and the folder node behind the target tab. Both actions
' read gvActiveView, trvExplorer and Show_Error from the rest of the form.
Imports DevExpress.XtraEditors
Imports System.IO
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraGrid.Views.Grid

Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Form Variables"
#End Region

#Region "Item Clicks"

    ''' <summary>
    ''' Handles both menu items. The order matters: the folder is cleared before export, export
    ''' finishes before attachments are set, and sign-off runs in the Finally block whether sending
    ''' succeeded or not.
    ''' </summary>
    Private Sub mi_popEmailDlg_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles mi_popEmailDlg.ItemClick, miAttachment.ItemClick
        Dim strEmailFolder As String = Nothing
        Dim frm As frmProgress = Nothing
        Try
            Dim objCheckinCheckout As clsCheckinCheckout
            Dim intRowIndex() As Integer
            Dim files As System.IO.FileInfo()
            Dim i As Integer
            Dim ex As System.Exception
            Dim di As DirectoryInfo
            Dim z As Integer
            Try
                ' All exports go to one fixed folder under the user's temp path, so every run
                ' reuses and overwrites the same location.
                strEmailFolder = System.IO.Path.GetTempPath & "Melranex\Email"

                ' Existing files are deleted so that the folder holds only this run's exports,
                ' which the Outlook fallback relies on because it attaches every file found there.
                If Not System.IO.Directory.Exists(strEmailFolder) Then
                    System.IO.Directory.CreateDirectory(strEmailFolder)
                Else
                    di = New DirectoryInfo(strEmailFolder)
                    ' The directory's attributes are reset to Normal before its files are
                    ' enumerated and deleted.
                    di.Attributes = FileAttributes.Normal
                    files = di.GetFiles()
                    For i = 0 To files.Length - 1
                        files(i).Delete()
                    Next
                End If
                ' Any sign-on exception is swallowed here, so errors from the later message calls
                ' are what reach the outer handler and its Err.Number checks.
                Try
                    AxMAPISession1.SignOn()
                    System.Windows.Forms.Application.DoEvents()
                Catch ex
                End Try

                ' The message control is bound to the session just opened before Compose starts a
                ' new message.
                AxMAPIMessages1.SessionID = AxMAPISession1.SessionID
                AxMAPIMessages1.Compose()

                frm = New frmProgress(False)
                frm.lblMsg.Text = "Exporting..."
                ' The bar's maximum is the selected row count, and it advances once for each row
                ' with a non-negative handle, so negative handles leave it short of full.
                frm.pbcFile.Properties.Maximum = gvActiveView.GetSelectedRows.Length
                frm.Show()

                intRowIndex = gvActiveView.GetSelectedRows
                ' Exit Sub inside the Try still runs the Finally, so the session is signed off
                ' even on this early return.
                If intRowIndex Is Nothing Then
                    XtraMessageBox.Show("There are no rows selected")
                    Exit Sub
                End If

                ' The flag is reset before the loop because the loop stops as soon as it is True;
                ' a value left from an earlier run would otherwise end the export before the first
                ' row.
                blnChrLimit = False

                ' A new clsCheckinCheckout is created for each row, and each non-negative row
                ' handle is exported into strEmailFolder.
                For z = 0 To intRowIndex.Length - 1
                    objCheckinCheckout = New clsCheckinCheckout
                    If intRowIndex(z) >= 0 Then
                        If blnChrLimit Then Exit For
                        ' When the focused tree node's root is tagged "LC", the export call passes
                        ' True as its fifth argument; every other root uses the defaults.
                        If trvExplorer.FocusedNode.RootNode.Tag <> "LC" Then
                            Call objCheckinCheckout.PasteFolderFile(gvActiveView.GetDataRow(intRowIndex(z)), strEmailFolder)
                        Else
                            Call objCheckinCheckout.PasteFolderFile(gvActiveView.GetDataRow(intRowIndex(z)), strEmailFolder, , , True)
                        End If
                        frm.pbcFile.Increment(1)
                        Call frm.pbcFile.Update()
                    End If
                Next
                ' The progress form is closed once export ends, before the attachments are set.
                frm.Close()

                ' A second pass over the same row handles sets one attachment per non-negative
                ' row, using the loop index as the attachment index.
                For i = 0 To intRowIndex.Length - 1

                    If intRowIndex(i) >= 0 Then
                        AxMAPIMessages1.AttachmentType = 0
                        AxMAPIMessages1.AttachmentIndex = i
                        ' The attachment path joins the email folder and the row's Name cell, so
                        ' it must match the file name the export step wrote for that row.
                        AxMAPIMessages1.AttachmentPathName = strEmailFolder & "\" & gvActiveView.GetRowCellValue(intRowIndex(i), "Name")
                    End If
                Next
                ' Send(True) passes True to the control's Send method before the session is signed
                ' off in Finally.
                AxMAPIMessages1.Send(True)
            Catch ex
                ' Error number 5 is rethrown to the caller, so the Finally still signs off, but
                ' the memory and progress-form cleanup after the Try does not run.
                If Err.Number = 5 Then Throw ex
                Select Case Err.Number
                    ' For these two error numbers, a new Outlook mail item is created in place of
                    ' the MAPI message, and the files already exported are attached to it.
                    Case 32011, 32002
                        Dim oApp As New Microsoft.Office.Interop.Outlook.ApplicationClass
                        Dim mail As Microsoft.Office.Interop.Outlook.MailItem
                        mail = oApp.CreateItem(Microsoft.Office.Interop.Outlook.OlItemType.olMailItem)
                        Dim dirEmail As New DirectoryInfo(strEmailFolder)
                        'Gets a FileInfo array containing the files in the directory.
                        Dim h As Integer
                        ' Every file in the folder is attached, not just the selected row names;
                        ' this is correct only because the folder was emptied at the start of the
                        ' run.
                        Dim emailFiles() As FileInfo = dirEmail.GetFiles() 'Getting file list.
                        For h = 0 To emailFiles.Length - 1
                            mail.Attachments.Add(emailFiles(h).FullName)
                        Next

                        ' Display opens the mail item for the user instead of sending it.
                        mail.Display()
                End Select
                ' The exception text is shown only when Show_Error is set; for any other error
                ' number, the failure is otherwise silent.
                If Show_Error Then MessageBox.Show(ex.ToString)
            End Try
        Finally
            ' SignOff is called only when a session ID was assigned, so a failed sign-on does not
            ' lead to a second failure here.
            If AxMAPISession1.SessionID <> 0 Then
                AxMAPISession1.SignOff()
            End If
        End Try
        Call optimizeMemory()
        ' The progress form may already be closed, but it is closed and disposed here so that
        ' every normal exit releases it.
        If Not frm Is Nothing Then
            frm.Close()
            frm.Dispose()
        End If
    End Sub

#End Region

#Region "Drag and Drop"

    ''' <summary>
    ''' Runs for both DragEnter and DragOver, so the effect is recomputed as the pointer moves
    ''' between tabs. Each path sets e.Effect to None, Copy or Move.
    ''' </summary>
    Private Sub tabcMain_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tabcMain.DragOver, tabcMain.DragEnter
        Try
            Dim nodFolder As DevExpress.XtraTreeList.Nodes.TreeListNode
            Dim strParentTag As String
            Dim ht As DevExpress.XtraTab.ViewInfo.XtraTabHitInfo
            Dim draggedNode As TreeListNode
            Dim dragRootFolder As TreeListNode

            ' e.X and e.Y are screen coordinates, so they are converted to the tab control's
            ' client space before hit-testing the tab under the pointer.
            ht = Me.tabcMain.CalcHitInfo(Me.tabcMain.PointToClient(New System.Drawing.Point(e.X, e.Y)))
            If Not ht.Page Is Nothing Then
                ' Tabs tagged "<New Tab>", "<Task>" or "Search" never accept a drop; the
                ' comparison ignores case.
                If StrComp(ht.Page.Tag.ToString, "<New Tab>", CompareMethod.Text) = 0 Or StrComp(ht.Page.Tag.ToString, "<Task>", CompareMethod.Text) = 0 Or StrComp(ht.Page.Tag.ToString, "Search", CompareMethod.Text) = 0 Then
                    e.Effect = DragDropEffects.None
                    Exit Sub
                End If
                ' For every other tab, the page tag is used as a tree node ID, and the folder node
                ' it finds is the drop target for all the rules below.
                nodFolder = Me.trvExplorer.FindNodeByID(ht.Page.Tag)
                ' Three kinds of drag data are handled in turn: a tree node, files from the shell,
                ' and anything else, which is read as rows dragged from the grid.
                If e.Data.GetDataPresent(GetType(DevExpress.XtraTreeList.Nodes.TreeListNode)) Then
                    draggedNode = CType(e.Data.GetData(GetType(DevExpress.XtraTreeList.Nodes.TreeListNode)), DevExpress.XtraTreeList.Nodes.TreeListNode)
                    ' A node dropped on its own tab, or onto a folder tagged exactly "MI" or "SV",
                    ' is refused.
                    If draggedNode.Id = nodFolder.Id Or nodFolder.Tag = "MI" Or nodFolder.Tag = "SV" Then
                        e.Effect = DragDropEffects.None
                    Else
                        ' Only the first two letters of the dragged node's tag, in upper case,
                        ' choose the rule; for example, a tag starting "mc" is treated as "MC".
                        Select Case UCase(Mid(draggedNode.Tag, 1, 2))
                            Case "DV", "LC", "DR", "MW", "MN", "SV", "MI"
                                e.Effect = DragDropEffects.None
                            Case "MC", "DT", "MD"
                                ' Nodes with these prefixes cannot be dragged from level 1, and
                                ' "MC" nodes also cannot be dragged from level 2.
                                If draggedNode.Level = 1 Then
                                    e.Effect = DragDropEffects.None
                                    Exit Sub
                                End If
                                If (draggedNode.Tag).ToString.Substring(0, 2) = "MC" Then
                                    If draggedNode.Level = 2 Then
                                        e.Effect = DragDropEffects.None
                                        Exit Sub
                                    End If
                                    ' An "MC" node cannot be dropped on "DV", "MN", "MW" or "LC"
                                    ' targets, or on an "MC" folder at level 1.
                                    Select Case UCase(Mid(nodFolder.Tag, 1, 2))
                                        Case "DV", "MN", "MW", "LC"
                                            e.Effect = DragDropEffects.None
                                        Case "MC"
                                            If nodFolder.Level = 1 Then
                                                e.Effect = DragDropEffects.None
                                            Else
                                                ' A KeyState of exactly 9 is the left mouse button
                                                ' plus Ctrl, which forces Copy. Any other extra key
                                                ' or button falls through to the Move rules.
                                                If e.KeyState = 9 Then
                                                    e.Effect = DragDropEffects.Copy
                                                Else
                                                    ' Between two "MC" nodes, the first two characters
                                                    ' of each node's column 1 value are compared. For
                                                    ' example, "ab…" dragged onto "ac…" does not match,
                                                    ' so the effect is Copy; matching prefixes give
                                                    ' Move.
                                                    If Not draggedNode(1).ToString.StartsWith(Mid(nodFolder(1).ToString, 1, 2)) Then
                                                        e.Effect = DragDropEffects.Copy
                                                    Else
                                                        e.Effect = DragDropEffects.Move
                                                    End If
                                                End If
                                            End If
                                        Case Else
                                            If e.KeyState = 9 Then
                                                e.Effect = DragDropEffects.Copy
                                            Else
                                                ' An "MC" node dropped under a "DV" or "SV" root is
                                                ' copied rather than moved.
                                                If nodFolder.RootNode.Tag = "DV" OrElse nodFolder.RootNode.Tag = "SV" Then
                                                    e.Effect = DragDropEffects.Copy
                                                Else
                                                    e.Effect = DragDropEffects.Move
                                                End If
                                            End If
                                    End Select
                                Else
                                    ' "DT" and "MD" nodes follow the same target checks as "MC",
                                    ' but Copy or Move depends on the roots of both nodes.
                                    Select Case UCase(Mid(nodFolder.Tag, 1, 2))
                                        Case "DV", "MN", "MW", "LC"
                                            e.Effect = DragDropEffects.None
                                        Case "MC"
                                            If nodFolder.Level = 1 Then
                                                e.Effect = DragDropEffects.None
                                            Else
                                                If e.KeyState = 9 Then
                                                    e.Effect = DragDropEffects.Copy
                                                Else
                                                    ' For a dragged node under a "DV" or "SV" root, the
                                                    ' effect onto an "MC" target is always Copy. Under
                                                    ' an "LC" root, the column 1 prefix test decides.
                                                    If draggedNode.RootNode.Tag = "DV" OrElse draggedNode.RootNode.Tag = "SV" Then
                                                        e.Effect = DragDropEffects.Copy
                                                    ElseIf draggedNode.RootNode.Tag = "LC" Then
                                                        If Not draggedNode(1).ToString.StartsWith(Mid(nodFolder(1).ToString, 1, 2)) Then
                                                            e.Effect = DragDropEffects.Copy
                                                        Else
                                                            e.Effect = DragDropEffects.Move
                                                        End If
                                                    Else
                                                        e.Effect = DragDropEffects.Move
                                                    End If
                                                End If
                                            End If
                                        Case Else
                                            If e.KeyState = 9 Then
                                                e.Effect = DragDropEffects.Copy
                                            Else
                                                ' The cross-root rule: "SV" or "DV" to "LC" copies,
                                                ' "LC" to "SV" or "DV" copies, and every other
                                                ' pairing moves.
                                                If draggedNode.RootNode.Tag = "SV" OrElse draggedNode.RootNode.Tag = "DV" Then
                                                    If nodFolder.RootNode.Tag = "LC" Then
                                                        e.Effect = DragDropEffects.Copy
                                                    Else
                                                        e.Effect = DragDropEffects.Move
                                                    End If
                                                ElseIf draggedNode.RootNode.Tag = "LC" Then
                                                    If nodFolder.RootNode.Tag = "SV" OrElse nodFolder.RootNode.Tag = "DV" Then
                                                        e.Effect = DragDropEffects.Copy
                                                    Else
                                                        e.Effect = DragDropEffects.Move
                                                    End If
                                                Else
                                                    e.Effect = DragDropEffects.Move
                                                End If
                                            End If
                                    End Select
                                End If
                            Case Else
                                ' Nodes with any other prefix skip the level checks and use the
                                ' same target and root rules as "DT" and "MD".
                                Select Case UCase(Mid(nodFolder.Tag, 1, 2))
                                    Case "DV", "MN", "MW", "LC"
                                        e.Effect = DragDropEffects.None
                                    Case "MC"
                                        If nodFolder.Level = 1 Then
                                            e.Effect = DragDropEffects.None
                                        Else
                                            If e.KeyState = 9 Then
                                                e.Effect = DragDropEffects.Copy
                                            Else
                                                ' Here, a dragged node from a "DV" or "SV" root
                                                ' always copies into an "MC" folder. Unlike the "DT"
                                                ' branch, there is no separate "LC" prefix test.
                                                If draggedNode.RootNode.Tag = "SV" OrElse draggedNode.RootNode.Tag = "DV" Then
                                                    e.Effect = DragDropEffects.Copy
                                                Else
                                                    e.Effect = DragDropEffects.Move
                                                End If
                                            End If
                                        End If
                                    Case Else
                                        If e.KeyState = 9 Then
                                            e.Effect = DragDropEffects.Copy
                                        Else
                                            If draggedNode.RootNode.Tag = "SV" OrElse draggedNode.RootNode.Tag = "DV" Then
                                                If nodFolder.RootNode.Tag = "LC" Then
                                                    e.Effect = DragDropEffects.Copy
                                                Else
                                                    e.Effect = DragDropEffects.Move
                                                End If
                                            ElseIf draggedNode.RootNode.Tag = "LC" Then
                                                If nodFolder.RootNode.Tag = "SV" OrElse nodFolder.RootNode.Tag = "DV" Then
                                                    e.Effect = DragDropEffects.Copy
                                                Else
                                                    e.Effect = DragDropEffects.Move
                                                End If
                                            Else
                                                e.Effect = DragDropEffects.Move
                                            End If
                                        End If
                                End Select
                        End Select
                    End If
                ElseIf e.Data.GetDataPresent(DataFormats.FileDrop) Then
                    ' A file drop is refused when the tab's ID matches no tree node.
                    If Not nodFolder Is Nothing Then
                        strParentTag = UCase(Mid(nodFolder.Tag, 1, 2))
                        Select Case strParentTag
                            ' Dropped files are refused by these target prefixes and by "MC" at
                            ' level 1. Everywhere else, Ctrl gives Copy and any other key state
                            ' gives Move.
                            Case "DV", "MN", "MW", "LC", "SV", "MI"
                                e.Effect = DragDropEffects.None
                            Case "MC"
                                If nodFolder.Level = 1 Then
                                    e.Effect = DragDropEffects.None
                                Else
                                    If e.KeyState = 9 Then
                                        e.Effect = DragDropEffects.Copy
                                    Else
                                        e.Effect = DragDropEffects.Move
                                    End If
                                End If
                            Case Else
                                If e.KeyState = 9 Then
                                    e.Effect = DragDropEffects.Copy
                                Else
                                    e.Effect = DragDropEffects.Move
                                End If
                        End Select
                    Else
                        e.Effect = DragDropEffects.None
                    End If
                Else
                    ' For grid-row drags, the rows' source is taken to be the focused tree node,
                    ' so its root decides the cross-root rule below.
                    dragRootFolder = Me.trvExplorer.FocusedNode
                    ' This Select compares the whole focused tag rather than its first two
                    ' letters, so "MWN" must match exactly.
                    Select Case trvExplorer.FocusedNode.Tag
                        Case "DV", "MN", "MWN", "LC"
                            e.Effect = DragDropEffects.None
                        Case Else
                            ' The comparison is against the node's first display column, so rows
                            ' shown under a node captioned "My Computer" cannot be dragged.
                            If trvExplorer.FocusedNode.GetDisplayText(0) = "My Computer" Then
                                e.Effect = DragDropEffects.None
                            ElseIf nodFolder IsNot Nothing Then
                                ' A drag is refused when exactly one row is selected and its Path
                                ' cell is DBNull. And does not short-circuit, so the Path lookup
                                ' runs even when more rows are selected.
                                If Not (gvActiveView.SelectedRowsCount = 1 And gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns("Path")) Is System.DBNull.Value) Then
                                    strParentTag = UCase(Mid(nodFolder.Tag, 1, 2))
                                    Select Case strParentTag
                                        Case "DV", "MN", "MW", "LC", "MI", "SV"
                                            ' These targets jump to Blk1, which sets the effect to
                                            ' None.
                                            GoTo Blk1
                                        Case "MC"
                                            If nodFolder.Level = 1 Then
                                                e.Effect = DragDropEffects.None
                                            ElseIf (e.KeyState = 9) Then
                                                e.Effect = DragDropEffects.Copy
                                            Else
                                                ' Rows from a "SV" or "DV" root are copied into an
                                                ' "MC" folder; rows from any other root are moved.
                                                If dragRootFolder.RootNode.Tag = "SV" OrElse dragRootFolder.RootNode.Tag = "DV" Then
                                                    e.Effect = DragDropEffects.Copy
                                                Else
                                                    e.Effect = DragDropEffects.Move
                                                End If
                                            End If
                                        Case Else
                                            If (e.KeyState = 9) Then
                                                e.Effect = DragDropEffects.Copy
                                            Else
                                                ' This is the same cross-root rule as for tree
                                                ' nodes, applied to the focused node's root instead
                                                ' of a dragged node's root.
                                                If dragRootFolder.RootNode.Tag = "SV" OrElse dragRootFolder.RootNode.Tag = "DV" Then
                                                    If nodFolder.RootNode.Tag = "LC" Then
                                                        e.Effect = DragDropEffects.Copy
                                                    Else
                                                        e.Effect = DragDropEffects.Move
                                                    End If
                                                ElseIf dragRootFolder.RootNode.Tag = "LC" Then
                                                    If nodFolder.RootNode.Tag = "DV" OrElse nodFolder.RootNode.Tag = "SV" Then
                                                        e.Effect = DragDropEffects.Copy
                                                    Else
                                                        e.Effect = DragDropEffects.Move
                                                    End If
                                                Else
                                                    e.Effect = DragDropEffects.Move
                                                End If
                                            End If
                                    End Select
                                Else
                                    ' The single row with no Path value gets None.
                                    e.Effect = DragDropEffects.None
                                End If
                            Else
                                e.Effect = DragDropEffects.None
                            End If
                    End Select
                End If
            Else
                e.Effect = DragDropEffects.None
            End If
            ' Exit Sub keeps the normal path from reaching Blk1, so that label runs only through
            ' the GoTo.
            Exit Sub
Blk1:
            e.Effect = DragDropEffects.None

        Catch ex As Exception
            ' Errors are shown only when Show_Error is set. Otherwise e.Effect keeps whatever
            ' value it had when the exception was thrown.
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

#End Region

End Class
