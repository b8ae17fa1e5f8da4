' Handles mouse-up on the explorer tree list: it finds the node under the cursor, focuses it, and
' on a right-click shows either the Windows shell context menu (nodes under a root tagged "LC") or
' one of the form's own popups, whose items are shown, hidden or enabled by the node's tag and
' level. A left-click on a node instead makes it the current node and refills the tab page. Both
' paths then reach lblSelect, which recalculates the main menu state through LCMenuEnableDisable
' or MenuEnableDisable, chosen by the root's tag. Form-level state links this handler to the rest
' of the form: preNode, cutCopyFlag, refreshNode, dsCutCopy, strEmpFld and passPhrase. Nodes under
' a root tagged "SV" must pass SafeLogin before the tab is filled; on failure focus goes back to
' preNode. SearchMenuEnableDisable sets a fixed menu and toolbar state.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices
Imports DVShellContext
Imports Microsoft.VisualBasic.Compatibility
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList
Imports System.Data.OleDb
Imports XComp = DevelopDotNet.Compression
Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm
#Region "Treelist events"

    Private Sub trvExplorer_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trvExplorer.MouseUp
        Dim hitInfo As TreeListHitInfo

        ' Hit testing uses e.X and e.Y, which are client coordinates of the tree list.
        hitInfo = Me.trvExplorer.CalcHitInfo(New System.Drawing.Point(e.X, e.Y))
        Try
            ' Get the selected node from cursor point when user right click on it
            If hitInfo.HitInfoType.ToString() = "Cell" Or hitInfo.HitInfoType.ToString() = "StateImage" Then
                ' Only a hit on a cell or state image moves focus, compared by the enum value's
                ' name as a string; a click on empty space leaves the earlier focused node, so the
                ' right-click branches below act on that node.
                Me.trvExplorer.SetFocusedNode(hitInfo.Node)
            End If

            If e.Button = Windows.Forms.MouseButtons.Right Then
                ' Right-click: the root's tag is checked first, then the node's own tag, and only
                ' the first matching branch runs.
                If trvExplorer.FocusedNode.RootNode.Tag = "LC" Then

                    ' Level 0 is the root node itself, which gets no shell menu; exiting here also
                    ' skips the menu recalculation at lblSelect.
                    If trvExplorer.FocusedNode.Level = 0 Then
                        Exit Sub
                    End If
                    Dim strFileNames(0) As String

                    ' Column 1 of a node under this root holds the shell path, sent as a one-entry
                    ' file list.
                    strFileNames(0) = trvExplorer.FocusedNode(1).ToString

                    Try
                        Dim Flag As Boolean
                        ' Flag ends True only for nodes below level 1 whose parent's column 1
                        ' differs from the literal path shown and whose own tag is not "LC"; it is
                        ' passed as the sixth argument of ShellContextMenu.
                        If trvExplorer.FocusedNode.ParentNode(1) = "::{20D04FE0-3AEA-1069-A2D8-08002B30309D}" Then
                            Flag = False
                        ElseIf trvExplorer.FocusedNode.Tag = "LC" Then
                            Flag = False
                        ElseIf trvExplorer.FocusedNode.Level = 1 Then
                            Flag = False
                        Else
                            Flag = True
                        End If

                        Dim objDV As New ShellContextClass
                        ' The position is converted from pixels to twips with the VB6
                        ' compatibility helpers, and the tree's window handle is passed as a
                        ' 64-bit integer; after the call, the object's Click properties tell which
                        ' command was chosen, tested below in a fixed order so at most one branch
                        ' runs.
                        objDV.ShellContextMenu(strFileNames, VB6.PixelsToTwipsX(e.X), VB6.PixelsToTwipsY(e.Y), trvExplorer.Handle.ToInt64, True, Flag, "SHELL-CONTEXT-LICENSE-KEY")
                        If objDV.NewTabClick = True Then

                            ' Selects the last page of objMain.tabcMain and fills it.
                            objMain.tabcMain.SelectedTabPage = objMain.tabcMain.TabPages(objMain.tabcMain.TabPages.Count - 1)
                            objMain.FillTabPage()

                        ElseIf objDV.CutClick = True Then
                            ' Cut records the mode and keeps the parent node in refreshNode; Copy
                            ' below sets only the mode.
                            cutCopyFlag = "Cut"
                            refreshNode = trvExplorer.FocusedNode.ParentNode
                        ElseIf objDV.CopyClick = True Then
                            cutCopyFlag = "Copy"
                        ElseIf objDV.PasteClick = True Then
                            ' Paste and Delete take the same steps: reload the parent's children
                            ' with RefreshLocalComputer, make the parent objMain.prevNode, then
                            ' refill the tab page for it.
                            RefreshLocalComputer(trvExplorer.FocusedNode.ParentNode)
                            objMain.prevNode = trvExplorer.FocusedNode.ParentNode

                            objMain.FillTabPage()

                        ElseIf objDV.DeleteClick = True Then
                            RefreshLocalComputer(trvExplorer.FocusedNode.ParentNode)
                            objMain.prevNode = trvExplorer.FocusedNode.ParentNode

                            objMain.FillTabPage()
                        ElseIf objDV.BurnCDClick = True Then

                            ' Builds a one-row table with Name, Path and Tag columns, holding the
                            ' display text of columns 0 and 1 and the literal "b", and hands it to
                            ' frmBurnToCD, which is shown modally and disposed once it closes.
                            Dim arrBurnList As Object() = CType(Array.CreateInstance(GetType(Object), 3), Object())
                            Dim dtBurnList As New DataTable
                            dtBurnList.Columns.Add("Name")
                            dtBurnList.Columns.Add("Path")
                            dtBurnList.Columns.Add("Tag")
                            arrBurnList(0) = trvExplorer.FocusedNode.GetDisplayText(0)
                            arrBurnList(1) = trvExplorer.FocusedNode.GetDisplayText(1)
                            arrBurnList(2) = "b"
                            dtBurnList.Rows.Add(arrBurnList)
                            Dim objBurnToCD As New frmBurnToCD(dtBurnList, True)
                            objBurnToCD.ShowDialog()
                            objBurnToCD.Dispose()
                        End If
                        If objDV.NewTabClick = False Then
                            ' Unless a new tab was opened, focus returns to preNode, the node that
                            ' was current before the right-click, so the shell menu does not
                            ' change the node shown in the tab.
                            Me.trvExplorer.SetFocusedNode(preNode)
                        End If
                        objDV = Nothing
                        ' Skips the left-click branch and goes straight to the menu recalculation.
                        GoTo lblSelect
                    Catch X As Exception
                        ' Any failure in the shell menu step shows message A78 with the node's
                        ' name and leaves without recalculating menus.
                        XtraMessageBox.Show(Message("A78") & "'" & trvExplorer.FocusedNode(0) & "'.", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub

                    End Try

                ElseIf trvExplorer.FocusedNode.Tag = "MI" Then
                    'check the login permission
                    If SafeLogin() = False Then
                        ' A node tagged "MI" must pass SafeLogin before any popup; on failure
                        ' focus goes back to preNode, the tab is refilled for it and the handler
                        ' returns.
                        Me.trvExplorer.SetFocusedNode(preNode)
                        FillTabPage()
                        Return
                    End If
                    ' Level 1 offers New Category, level 2 New Item plus Edit and Delete, and
                    ' level 3 only Edit and Delete; the New caption is not reset at level 3, and
                    ' other levels keep whatever state the items had.
                    If trvExplorer.FocusedNode.Level = 1 Then
                        misvNew.Caption = "&New Category"
                        misvNew.Enabled = True
                        misvEdit.Enabled = False
                        misvDelete.Enabled = False
                        misvCloseSV.Enabled = False
                        misvRefresh.Enabled = True
                    ElseIf trvExplorer.FocusedNode.Level = 2 Then
                        misvNew.Caption = "&New Item"
                        misvNew.Enabled = True
                        misvEdit.Enabled = True
                        misvDelete.Enabled = True
                        misvCloseSV.Enabled = False
                        misvRefresh.Enabled = True

                    ElseIf trvExplorer.FocusedNode.Level = 3 Then
                        misvNew.Enabled = False
                        misvEdit.Enabled = True
                        misvDelete.Enabled = True
                        misvCloseSV.Enabled = False
                        misvRefresh.Enabled = False
                    End If
                    ' The popup uses Control.MousePosition, which is in screen coordinates, not
                    ' the client coordinates in e.
                    SvPopTree.ShowPopup(Control.MousePosition)

                    ' After the popup, a hit on a cell makes the node preNode and fills its tab;
                    ' under an "SV" root this needs a second SafeLogin.
                    If hitInfo.HitInfoType.ToString() = "Cell" Or hitInfo.HitInfoType.ToString() = "StateImage" Then
                        If trvExplorer.FocusedNode.RootNode.Tag = "SV" Then
                            'check the login permission
                            If SafeLogin() = False Then
                                Me.trvExplorer.SetFocusedNode(preNode)
                                FillTabPage()
                                Return
                            End If
                        End If
                        preNode = trvExplorer.FocusedNode
                        FillTabPage()
                    Else : Exit Sub

                    End If

                ElseIf trvExplorer.FocusedNode.Tag = "SV" Then

                    ' For a node tagged "SV" every item command is off; Close is enabled only once
                    ' passPhrase holds a non-empty value.
                    misvNew.Enabled = False
                    misvEdit.Enabled = False
                    misvDelete.Enabled = False
                    misvRefresh.Enabled = False

                    If passPhrase = "" Then
                        misvCloseSV.Enabled = False
                    Else : misvCloseSV.Enabled = True
                    End If
                    SvPopTree.ShowPopup(Control.MousePosition)
                Else
                    'check the login permission
                    If trvExplorer.FocusedNode.RootNode.Tag = "SV" Then
                        ' For any other node under an "SV" root, SafeLogin is checked before the
                        ' popup is built.
                        If SafeLogin() = False Then
                            Me.trvExplorer.SetFocusedNode(preNode)
                            FillTabPage()
                            Return
                        End If
                    End If

                    ' This popup appears only when the click hit a cell or state image; otherwise
                    ' nothing is shown.
                    If hitInfo.HitInfoType.ToString() = "Cell" Or hitInfo.HitInfoType.ToString() = "StateImage" Then

                        ' A node tagged "DV" offers New Cabinet and hides every command that acts
                        ' on documents or the clipboard; miPopup_Email is left as it was.
                        If trvExplorer.FocusedNode.Tag = "DV" Then
                            miPopup_NewCabFolder.Caption = "New &Cabinet"
                            imPopup_BurnCD.Visibility = BarItemVisibility.Never
                            miPopup_AddDocs.Visibility = BarItemVisibility.Never
                            miPopup_Scan.Visibility = BarItemVisibility.Never
                            miPopup_SentTo.Visibility = BarItemVisibility.Never
                            imPopup_Cut.Visibility = BarItemVisibility.Never
                            imPopup_Copy.Visibility = BarItemVisibility.Never
                            imPopup_Paste.Visibility = BarItemVisibility.Never
                            miPop_Delete.Visibility = BarItemVisibility.Never
                            imPopup_Rename.Visibility = BarItemVisibility.Never
                            miPopup_Property.Visibility = BarItemVisibility.Never

                        ElseIf trvExplorer.FocusedNode(1) = "FD00000001" Then
                            ' A node whose column 1 equals "FD00000001" shows folder-level items
                            ' and Paste but hides Delete, Rename, Cut, Copy and Search.
                            miPopup_NewCabFolder.Caption = "New &Folder"
                            imPopup_BurnCD.Visibility = BarItemVisibility.Always
                            miPopup_AddDocs.Visibility = BarItemVisibility.Always
                            miPopup_Scan.Visibility = BarItemVisibility.Always
                            miPopup_SentTo.Visibility = BarItemVisibility.Always
                            imPopup_Paste.Visibility = BarItemVisibility.Always
                            miPopup_Property.Visibility = BarItemVisibility.Always
                            miPopup_Email.Enabled = False

                            ' Paste is enabled when the Container table of dsCutCopy has rows or
                            ' the first element of strEmpFld is non-empty; otherwise only when the
                            ' clipboard holds a file drop list. For example, with no rows,
                            ' strEmpFld Nothing and files copied in Windows Explorer, Paste is
                            ' enabled. AndAlso keeps strEmpFld(0) from being read when the array
                            ' is Nothing.
                            If dsCutCopy.Tables("Container").Rows.Count > 0 Or (strEmpFld IsNot Nothing AndAlso strEmpFld(0) <> "") Then
                                imPopup_Paste.Enabled = True
                            Else
                                Dim clip As DataObject = New DataObject
                                ' The DataObject from ClipboardData replaces the one just created.
                                clip = ClipboardData()
                                If clip.GetDataPresent(DataFormats.FileDrop) Then
                                    imPopup_Paste.Enabled = True
                                Else : imPopup_Paste.Enabled = False
                                End If

                            End If

                            miSearch.Visibility = BarItemVisibility.Never
                            miPop_Delete.Visibility = BarItemVisibility.Never
                            imPopup_Rename.Visibility = BarItemVisibility.Never
                            imPopup_Cut.Visibility = BarItemVisibility.Never
                            imPopup_Copy.Visibility = BarItemVisibility.Never


                        ElseIf trvExplorer.FocusedNode.Tag.ToString.Substring(0, 2) = "DR" Then
                            miPopup_NewCabFolder.Caption = "New &Folder"
                            imPopup_BurnCD.Visibility = BarItemVisibility.Always
                            miPopup_AddDocs.Visibility = BarItemVisibility.Always
                            miPopup_Scan.Visibility = BarItemVisibility.Always
                            miPopup_SentTo.Visibility = BarItemVisibility.Always
                            miPopup_Email.Enabled = False
                            imPopup_Paste.Visibility = BarItemVisibility.Always
                            miPop_Delete.Visibility = BarItemVisibility.Always
                            imPopup_Rename.Visibility = BarItemVisibility.Always
                            miPopup_Property.Visibility = BarItemVisibility.Always
                            imPopup_Cut.Visibility = BarItemVisibility.Never
                            imPopup_Copy.Visibility = BarItemVisibility.Never

                            If dsCutCopy.Tables("Container").Rows.Count > 0 Or (strEmpFld IsNot Nothing AndAlso strEmpFld(0) <> "") Then
                                imPopup_Paste.Enabled = True
                            Else
                                Dim clip As DataObject = New DataObject
                                clip = ClipboardData()
                                If clip.GetDataPresent(DataFormats.FileDrop) Then
                                    imPopup_Paste.Enabled = True
                                Else : imPopup_Paste.Enabled = False
                                End If

                            End If

                        Else
                            ' Any other node gets the full set, including Cut and Copy.
                            miPopup_NewCabFolder.Caption = "New &Folder"
                            imPopup_BurnCD.Visibility = BarItemVisibility.Always
                            miPopup_AddDocs.Visibility = BarItemVisibility.Always
                            miPopup_Scan.Visibility = BarItemVisibility.Always
                            miPopup_SentTo.Visibility = BarItemVisibility.Always
                            miPopup_Email.Enabled = False
                            imPopup_Cut.Visibility = BarItemVisibility.Always
                            imPopup_Copy.Visibility = BarItemVisibility.Always
                            imPopup_Paste.Visibility = BarItemVisibility.Always
                            miPop_Delete.Visibility = BarItemVisibility.Always
                            imPopup_Rename.Visibility = BarItemVisibility.Always
                            miPopup_Property.Visibility = BarItemVisibility.Always

                            If dsCutCopy.Tables("Container").Rows.Count > 0 Or (strEmpFld IsNot Nothing AndAlso strEmpFld(0) <> "") Then
                                imPopup_Paste.Enabled = True
                            Else
                                Dim clip As DataObject = New DataObject
                                clip = ClipboardData()
                                If clip.GetDataPresent(DataFormats.FileDrop) Then
                                    imPopup_Paste.Enabled = True
                                Else : imPopup_Paste.Enabled = False
                                End If

                            End If
                        End If
                        ' All three cases above share this popup, shown at the screen position of
                        ' the mouse.
                        PopupTreeList.ShowPopup(Control.MousePosition)

                    End If
                End If

            ElseIf hitInfo.HitInfoType.ToString() = "Cell" Or hitInfo.HitInfoType.ToString() = "StateImage" Then
                ' Any button other than the right one on a cell: an "SV" root needs SafeLogin,
                ' then the node becomes preNode and its tab is filled.
                If trvExplorer.FocusedNode.RootNode.Tag = "SV" Then
                    'check the login permission
                    If SafeLogin() = False Then
                        Me.trvExplorer.SetFocusedNode(preNode)
                        FillTabPage()
                        Return
                    End If
                End If
                preNode = trvExplorer.FocusedNode
                FillTabPage()
            Else : Exit Sub

            End If

' Reached after the shell menu or after any branch above that did not return; menus are
' recalculated only when the click hit a cell or state image.
lblSelect:

            ' LC Tree menu Enable/Disable

            If hitInfo.HitInfoType.ToString() = "Cell" Or hitInfo.HitInfoType.ToString() = "StateImage" Then
                If trvExplorer.FocusedNode.RootNode.Tag = "LC" Then
                    ' Under an "LC" root the node's tag and level pick a code (2, 4 or 5) for
                    ' LCMenuEnableDisable; for example, tag "MC" at level 2 gives 4, and at level
                    ' 3 gives 5.
                    Select Case trvExplorer.FocusedNode.Tag.ToString
                        Case "LC", "MWN"
                            LCMenuEnableDisable(2, "")
                        Case "DT", "MD"
                            If trvExplorer.FocusedNode.Level = 1 Then
                                LCMenuEnableDisable(4, "")
                            Else : LCMenuEnableDisable(5, "")
                            End If
                        Case "MC"
                            If trvExplorer.FocusedNode.Level = 1 Then
                                LCMenuEnableDisable(2, "")
                            ElseIf trvExplorer.FocusedNode.Level = 2 Then
                                LCMenuEnableDisable(4, "")
                            Else : LCMenuEnableDisable(5, "")
                            End If
                        Case "MN"
                            If trvExplorer.FocusedNode.Level = 1 Then
                                LCMenuEnableDisable(2, "")
                            ElseIf trvExplorer.FocusedNode.Level = 2 Then
                                ' The node named "Computers Near Me" gets code 2 at level 2, and
                                ' its direct children get 4 at level 3.
                                If trvExplorer.FocusedNode(0) = "Computers Near Me" Then
                                    LCMenuEnableDisable(2, "")
                                Else : LCMenuEnableDisable(4, "")
                                End If
                            ElseIf trvExplorer.FocusedNode.Level = 3 Then
                                If trvExplorer.FocusedNode.ParentNode(0) = "Computers Near Me" Then
                                    LCMenuEnableDisable(4, "")
                                Else : LCMenuEnableDisable(5, "")
                                End If
                            ElseIf trvExplorer.FocusedNode.Level = 5 AndAlso trvExplorer.FocusedNode.ParentNode.Tag = "MWN" Then
                                LCMenuEnableDisable(4, "")
                            Else : LCMenuEnableDisable(5, "")
                            End If
                    End Select


                ElseIf trvExplorer.FocusedNode.RootNode.Tag = "DV" Then
                    ' Under a "DV" root the node's own tag selects the menu profile, always with
                    ' "0".
                    MenuEnableDisable(trvExplorer.FocusedNode.Tag.ToString, "0")

                ElseIf trvExplorer.FocusedNode.RootNode.Tag = "SV" Then
                    ' Nodes tagged "SV" or "MI", and the node whose column 1 is "FD00000001",
                    ' share the "SV" profile; other nodes use their own tag.
                    If trvExplorer.FocusedNode.Tag = "SV" OrElse trvExplorer.FocusedNode.Tag = "MI" OrElse trvExplorer.FocusedNode(1) = "FD00000001" Then
                        MenuEnableDisable("SV", "0")
                    Else
                        MenuEnableDisable(trvExplorer.FocusedNode.Tag.ToString, "0")
                    End If
                End If
            End If
            ' Focus goes back to the tree list once the menus are shown or the tab is refilled.
            Me.trvExplorer.Focus()
        Catch ex As Exception
            ' Errors are shown only when Show_Error is set; otherwise they are ignored.
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub
#End Region

#Region "Menu enable/disable for treelist right click"
    ''' <summary>
    ''' Sets one fixed state for the main menu and toolbar: only Burn CD, Send To, Delete, Profile
    ''' and the recycle bin stay available, plus Arrange Icons and Refresh depending on strModule;
    ''' check-in, check-out and undo checkout are hidden.
    ''' </summary>
    Sub SearchMenuEnableDisable()
        Try
            'Open in new tab
            miOpenInNewTab.Enabled = False

            'New folder
            miNewCabFolder.Caption = "New &Cabinet"
            miNewCabFolder.Enabled = False

            'Burn CD
            miBurnCDDVD.Enabled = True

            'Scan
            miScanDocs.Enabled = False

            'Import 
            miImportDoc.Enabled = False

            ' Check in
            miCheckInFile.Visibility = BarItemVisibility.Never

            ' Check out
            miCheckOutFile.Visibility = BarItemVisibility.Never

            ' Undo checkout
            miUndocheckOut.Visibility = BarItemVisibility.Never

            'SentTo
            miSendTo.Enabled = True

            'security
            miSecurity.Enabled = False

            ' miProfile is disabled here and enabled again below, so it ends enabled.
            miProfile.Enabled = False
            miCut.Enabled = False
            miCopy.Enabled = False
            miPaste.Enabled = False

            ' Delete and Profile stay usable in both the menu and the toolbar.
            miDeletefile.Enabled = True
            miProfile.Enabled = True
            btnDelete.Enabled = True
            btnProfile.Enabled = True

            'Rename
            miRename.Enabled = False

            'Select All
            miSelectAll.Enabled = False

            miVersionHistory.Enabled = False
            miCustomField.Enabled = False
            ' strModule "T" or "S" turns off Arrange Icons and Refresh; miCustomField ends
            ' disabled in either case, since it is turned off just above.
            If strModule = "T" Or strModule = "S" Then
                miArrangeIcon.Enabled = False
                miCustomField.Enabled = False
                miRefresh.Enabled = False
            Else
                miArrangeIcon.Enabled = True
                miRefresh.Enabled = True
            End If

            ' To enable or disable toolbar button
            btnNew.Enabled = False

            ' Every toolbar button that creates or adds items or uses the clipboard is turned off,
            ' and the recycle bin stays on.
            btnAddDocs.Enabled = False

            btnScanner.Enabled = False

            btnCut.Enabled = False

            btnCopy.Enabled = False

            btnPaste.Enabled = False

            btnRecyclebin.Enabled = True


        Catch ex As Exception
            ' Errors are shown only when Show_Error is set.
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub
#End Region

End Class
