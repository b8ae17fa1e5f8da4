' Drives the Edit and File menus of the main explorer form and handles a few of their commands.
' The two Enhance routines first turn menu items on or make them visible, then switch some off
' again based on the current focus. That focus is either a grid row, when blnClickOnGrid is set,
' or a node of trvExplorer, judged by its root tag ("LC", "DV", "SV") and by the two-letter prefix
' of a key such as "FL". EnhanceFileMenu also sets the caption of miNewCabFolder, and
' miNewCabFolder_ItemClick reads that caption back to choose between adding a cabinet and adding a
' folder. RemoveSafeDocFile uses SafeVaultFilecheckout to decide whether to ask the user before
' clearing the Melranex subfolder of the temp path.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraBars
Imports DevExpress.XtraTabbedMdi
Imports System.io
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports DevelopDotNet.Compression
Imports System.Data.OleDb
Imports DevExpress.XtraReports
Imports DevExpress.XtraReports.UI
Imports System.Drawing.Printing
Imports System.Management
Imports System.Drawing
Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Declaration"

    'Enable Disable menu

#End Region

    'Delete the safe docvault file  
    Private Function RemoveSafeDocFile(ByVal intStage As Int16) As Boolean
        ' Returns True when the Melranex temp folder was deleted or did not exist, and False when
        ' deleting it failed. If SafeVaultFilecheckout reports a checked-out safe-vault file, the
        ' user must answer Yes first. Answering No reaches no Return statement, so the function
        ' yields the Boolean default False, and so does any exception swallowed by the empty
        ' Catch.
        Try
            ' OpenConnection is called before SafeVaultFilecheckout, which runs its query through
            ' fbcon.
            OpenConnection()
            If SafeVaultFilecheckout(intStage) = False Then
                If XtraMessageBox.Show(Message("A166") & Message("A167"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                    ' GetTempPath ends with a backslash, so appending "Melranex\" gives the vault
                    ' subfolder. A missing folder counts as already cleared and returns True.
                    If System.IO.Directory.Exists(System.IO.Path.GetTempPath() & "Melranex\") = True Then
                        ' blnException is cleared just before DeleteSafeDocFile is called, in both
                        ' branches.
                        blnException = False
                        If DeleteSafeDocFile(System.IO.Path.GetTempPath() & "Melranex\") = False Then
                            XtraMessageBox.Show(Message("A139"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Return False
                        End If
                        Return True
                    Else
                        Return True
                    End If
                End If
            Else
                ' Nothing is checked out on this path, so the folder is cleared without asking the
                ' user.
                If System.IO.Directory.Exists(System.IO.Path.GetTempPath() & "Melranex\") = True Then
                    blnException = False
                    If DeleteSafeDocFile(System.IO.Path.GetTempPath() & "Melranex\") = False Then
                        ' Only stage 1 reports a failed delete to the user; other stages just
                        ' return False without a message.
                        If intStage = 1 Then
                            XtraMessageBox.Show(Message("A139"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                        Return False
                    End If
                    Return True
                Else
                    Return True
                End If
            End If
        Catch ex As Exception
        End Try
    End Function
    'Check Vault file is open or not
    Private Function SafeVaultFilecheckout(ByVal intStage As Int16) As Boolean
        ' Returns False as soon as a checked-out CONTAINER row resolves through GetPath to a path
        ' whose first ">"-separated segment starts with "FD00000001", and True otherwise. Only
        ' stage 1 queries the database. Every other stage returns True at once, which makes
        ' RemoveSafeDocFile skip its confirmation prompt.
        Dim fbCmd As FirebirdSql.Data.Firebird.FbCommand = Nothing
        Dim fbdr As FirebirdSql.Data.Firebird.FbDataReader = Nothing
        Dim strFile(1) As String
        Try
            If intStage = 1 Then
                fbCmd = New FirebirdSql.Data.Firebird.FbCommand
                fbCmd.Connection = fbcon
                fbCmd.CommandText = "Select FileID,Filename from CONTAINER where CHECKOUTFLG='1'"
                fbdr = fbCmd.ExecuteReader
                While fbdr.Read
                    ' Example: a GetPath result of "FD00000001>A>B" splits so that element 0 is
                    ' "FD00000001", and the loop ends with False.
                    strFile = GetPath(fbdr("FileID"), fbdr("Filename"), 0, Nothing).Split(">")
                    If strFile(0).StartsWith("FD00000001") = True Then
                        Return False
                    End If
                End While
                Return True
            Else
                Return True
            End If
        Catch ex As Exception
            ' A query or path failure is treated as a checked-out file, so the caller asks before
            ' deleting.
            Return False
        Finally
            ' The reader is closed and the command disposed on every exit, including the early
            ' Return False inside the loop.
            If fbdr IsNot Nothing Then fbdr.Close()
            If fbCmd IsNot Nothing Then fbCmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Sets the Edit menu for the current focus. Delete, rename, select all and paste start
    ''' enabled, paste is then rechecked against the cut/copy buffers and the clipboard, and finally
    ''' items are disabled according to where the focus is. An exception, such as a missing focused
    ''' node or a short key, leaves the menu in whatever state it had reached; the error is shown
    ''' only when Show_Error is set.
    ''' </summary>
    Private Sub EnhanceEditMenu()
        Try
            'Enable and disable 'Edit' menu items
            'Delete file menu
            If gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns("Name")) = ".." Then Exit Sub
            miDeletefile.Enabled = True
            'Rename menu
            miRename.Enabled = True
            'Select All menu
            miSelectAll.Enabled = True
            'Paste menu 
            miPaste.Enabled = True
            ' Paste is available when dsCutCopy's Container table holds cut or copied rows, or
            ' when strEmpFld has a non-empty first entry. Otherwise only a file-drop list on the
            ' clipboard enables it.
            If (dsCutCopy.Tables("Container").Rows.Count > 0) Or (strEmpFld IsNot Nothing AndAlso strEmpFld(0) <> "") Then
                miPaste.Enabled = True
            Else
                Dim objDataObject As DataObject = New DataObject
                objDataObject = ClipboardData()
                If objDataObject.GetDataPresent(DataFormats.FileDrop) Then
                    miPaste.Enabled = True
                Else
                    miPaste.Enabled = False
                End If
            End If
            If blnClickOnGrid = True Then
                Dim selectedNode As TreeListNode
                ' Looking the focused node up by its own Id gives back that same node, and its
                ' root's Tag identifies the tree section.
                selectedNode = trvExplorer.FindNodeByID(trvExplorer.FocusedNode.Id)
                If selectedNode.RootNode.Tag = "LC" Then
                    miDeletefile.Enabled = False
                    miRename.Enabled = False
                    miPaste.Enabled = False
                End If
                ' Column 6 holds a backslash-separated key path, and the first two letters after
                ' the last backslash give the row type. Example: "DR00000002\FL00000007" gives
                ' "FL00000007" and type "FL", which disables paste. A last segment shorter than
                ' two characters throws and is caught below.
                Dim strPath As String = CType(gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns.Item(6)), String)
                Dim strType As String = strPath.Substring(strPath.LastIndexOf("\") + 1)
                strType = strType.Substring(0, 2)
                If strType = "FL" Then
                    miPaste.Enabled = False
                End If
            Else
                ' With the tree focused, the "LC" section blocks delete and rename but leaves
                ' paste as computed above, while a node tagged "DV" blocks all three.
                If trvExplorer.FocusedNode.RootNode.Tag = "LC" Then
                    miDeletefile.Enabled = False
                    miRename.Enabled = False
                ElseIf trvExplorer.FocusedNode.Tag = "DV" Then
                    miPaste.Enabled = False
                    miDeletefile.Enabled = False
                    miRename.Enabled = False
                End If
                'Select All menu
                miSelectAll.Enabled = False
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    'Enable or Disable File menu
    Private Sub EnhanceFileMenu()
        ' Rebuilds the File menu for the current focus. Under a root tagged "LC" it returns before
        ' making any change, so the items keep their previous visibility and state. Otherwise
        ' every item is first made visible and enabled, and then the branch for the focus type
        ' hides or disables what does not apply. The miNewCabFolder caption chosen here is what
        ' miNewCabFolder_ItemClick later tests.
        Try
            If trvExplorer.FocusedNode Is Nothing Then Exit Sub
            If blnClickOnGrid = True Then
                Dim selectedNode As TreeListNode
                selectedNode = trvExplorer.FindNodeByID(trvExplorer.FocusedNode.Id)
                If selectedNode.RootNode.Tag = "LC" Then
                    Exit Sub

                End If
            Else
                If trvExplorer.FocusedNode.RootNode.Tag = "LC" Then
                    Exit Sub
                End If
            End If
            ' Reset step: without it, items hidden or disabled for an earlier selection would stay
            ' that way. miExitApp is only made visible, and miBurnCDDVD is only enabled.
            miOpenInNewTab.Visibility = BarItemVisibility.Always
            miNewCabFolder.Visibility = BarItemVisibility.Always
            miImportDoc.Visibility = BarItemVisibility.Always
            miScanDocs.Visibility = BarItemVisibility.Always
            miCheckInFile.Visibility = BarItemVisibility.Always
            miCheckOutFile.Visibility = BarItemVisibility.Always
            miUndocheckOut.Visibility = BarItemVisibility.Always
            miSendTo.Visibility = BarItemVisibility.Always
            miPrint.Visibility = BarItemVisibility.Always
            miCloseTab.Visibility = BarItemVisibility.Always
            miExitApp.Visibility = BarItemVisibility.Always
            miOpenInNewTab.Enabled = True
            miNewCabFolder.Enabled = True
            miBurnCDDVD.Enabled = True
            miImportDoc.Enabled = True
            miScanDocs.Enabled = True
            miCheckInFile.Enabled = True
            miCheckOutFile.Enabled = True
            miUndocheckOut.Enabled = True
            miSendTo.Enabled = True
            miPrint.Enabled = True
            miCloseTab.Enabled = True
            Dim strType As String
            Dim blnFlag As Boolean
            If blnClickOnGrid = True Then
                Dim selectedNode As TreeListNode
                selectedNode = trvExplorer.FindNodeByID(trvExplorer.FocusedNode.Id)
                If selectedNode.RootNode.Tag = "LC" Then
                    Exit Sub
                End If
                ' As in EnhanceEditMenu, the first two letters after the last backslash of column
                ' 6 give the row type.
                Dim strPath As String = CType(gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns.Item(6)), String)
                strType = strPath.Substring(strPath.LastIndexOf("\") + 1)
                strType = strType.Substring(0, 2)

                'Check-In, Check-Out, Undo Check-Out Menu Visibility
                If strType = "FL" Then
                    miOpenInNewTab.Enabled = False
                    miNewCabFolder.Enabled = False
                    miImportDoc.Enabled = False
                    miScanDocs.Enabled = False
                    Dim strNodeKey As String = strPath.Substring(strPath.LastIndexOf("\") + 1)
                    'Selected file is checkout file or not
                    If IsCheckOut(strNodeKey, blnFlag) Then
                        miCheckOutFile.Visibility = BarItemVisibility.Never
                        miCheckInFile.Visibility = BarItemVisibility.Always
                        miUndocheckOut.Enabled = True
                    Else
                        miCheckInFile.Visibility = BarItemVisibility.Never
                        miCheckOutFile.Visibility = BarItemVisibility.Always
                        miUndocheckOut.Enabled = False
                    End If
                ElseIf strPath.Length = 10 Then
                    miCheckOutFile.Visibility = BarItemVisibility.Never
                    miCheckInFile.Visibility = BarItemVisibility.Never
                    miUndocheckOut.Enabled = False
                    miPrint.Enabled = False
                    miNewCabFolder.Caption = "New &Folder"
                Else
                    ' Other rows disable Undo Check-Out and Print first; the IsCheckOut result
                    ' below can enable Undo Check-Out again.
                    miUndocheckOut.Enabled = False
                    miPrint.Enabled = False
                    miNewCabFolder.Caption = "New &Folder"
                    Dim strNodeKey As String = strPath.Substring(strPath.LastIndexOf("\") + 1)
                    'Selected file is checkout file or not
                    If IsCheckOut(strNodeKey, blnFlag) Then
                        miCheckOutFile.Visibility = BarItemVisibility.Never
                        miCheckInFile.Visibility = BarItemVisibility.Always
                        miUndocheckOut.Enabled = True
                    Else
                        miCheckInFile.Visibility = BarItemVisibility.Never
                        miCheckOutFile.Visibility = BarItemVisibility.Always
                        miUndocheckOut.Enabled = False
                    End If
                End If
            Else
                If trvExplorer.FocusedNode.RootNode.Tag = "LC" Then
                    Exit Sub
                End If
                ' With the tree focused, a node tagged "DV" offers cabinet creation: the caption
                ' becomes "New &Cabinet" and the document commands are disabled.
                If trvExplorer.FocusedNode.Tag = "DV" Then
                    miNewCabFolder.Caption = "New &Cabinet"
                    miImportDoc.Enabled = False
                    miScanDocs.Enabled = False
                    miCheckInFile.Enabled = False
                    miCheckOutFile.Enabled = False
                    miUndocheckOut.Enabled = False
                    miPrint.Enabled = False
                    miCloseTab.Enabled = False
                ElseIf trvExplorer.FocusedNode.Tag.ToString.Length = 10 Then
                    miNewCabFolder.Caption = "New &Folder"
                    miCheckOutFile.Visibility = BarItemVisibility.Never
                    miCheckInFile.Visibility = BarItemVisibility.Never
                    miUndocheckOut.Enabled = False
                    miPrint.Enabled = False
                    miCloseTab.Enabled = False
                Else
                    miNewCabFolder.Caption = "New &Folder"
                    ' Here the key comes from the node's second column value rather than its Tag,
                    ' taking the text after its last backslash.
                    Dim strNodeKey As String = trvExplorer.FocusedNode(1).Substring(trvExplorer.FocusedNode(1).LastIndexOf("\") + 1)
                    'Selected file is checkout file or not
                    If IsCheckOut(strNodeKey, blnFlag) Then
                        miCheckOutFile.Visibility = BarItemVisibility.Never
                        miCheckInFile.Visibility = BarItemVisibility.Always
                        miUndocheckOut.Enabled = True
                    Else
                        miCheckInFile.Visibility = BarItemVisibility.Never
                        miCheckOutFile.Visibility = BarItemVisibility.Always
                        miUndocheckOut.Enabled = False
                    End If
                    miPrint.Enabled = False
                    miCloseTab.Enabled = False
                End If
                ' Open in New Tab is offered only when the grid has focus; every tree-focus branch
                ' disables it here.
                miOpenInNewTab.Enabled = False
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

#Region "Form Control Events"

    Private Sub mmEdit_ItemPress(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles mmEdit.ItemPress

    End Sub

    ''' <summary>
    ''' The toolbar's visibility follows miToolbar's Checked state.
    ''' </summary>
    Private Sub miToolbar_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miToolbar.ItemClick
        Try
            If miToolbar.Checked = True Then
                tlbMain.Visible = True
            Else
                tlbMain.Visible = False
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The status bar is found by its bar name "Status Bar" in BarMain; a failure to find it is
    ''' caught below.
    ''' </summary>
    Private Sub miStatusbar_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miStatusbar.ItemClick
        Try
            If miStatusbar.Checked = True Then
                BarMain.Bars.Item("Status Bar").Visible = True
            Else
                BarMain.Bars.Item("Status Bar").Visible = False
            End If

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Log out closes objMain and then disposes it.
    ''' </summary>
    Private Sub BarButtonItem16_ItemClick_1(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BtnLogOut.ItemClick
        Try
            objMain.Close()
            objMain.Dispose()
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The caption set by EnhanceFileMenu selects the mode: "New &amp;Cabinet" adds a cabinet under
    ''' a "DV" root, and any other caption adds a folder. Both modes show frmCanbinet_Folder
    ''' modally. On cancel, focus goes back to preNode and the tab page is refilled; on OK, the new
    ''' item's tag is taken from strmaxTag.
    ''' </summary>
    Private Sub miNewCabFolder_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miNewCabFolder.ItemClick
        If miNewCabFolder.Caption = "New &Cabinet" Then
            Try
                If trvExplorer.FocusedNode.RootNode.Tag = "DV" Then
                    Dim fobjAdd As New frmCanbinet_Folder(True, trvExplorer.FocusedNode)
                    fobjAdd.Tag = "Add New"
                    If fobjAdd.ShowDialog <> DialogResult.OK Then
                        fobjAdd.Dispose()
                        trvExplorer.SetFocusedNode(preNode)
                        FillTabPage()
                        Exit Sub
                    Else
                        ' strmaxTag is read from the dialog before it is disposed, and is then
                        ' used to find and focus the new child node.
                        strmaxTag = fobjAdd.strmaxTag
                        fobjAdd.Dispose()
                        ' The tree is reloaded, the new node focused and the menus updated only
                        ' when blnRefreshFlag is set.
                        If blnRefreshFlag = True Then
                            RefreshTree(trvExplorer.FocusedNode)
                            For Each popNode As TreeListNode In trvExplorer.FocusedNode.Nodes
                                If popNode.Tag = strmaxTag Then
                                    trvExplorer.SetFocusedNode(popNode)
                                    Exit For
                                End If
                            Next
                            FillTabPage()
                            ' Menu state follows the new node's root. Under "DV", the node's own
                            ' tag is passed. Under "SV", nodes tagged "SV" or "MI", or whose
                            ' second column is "FD00000001", share the "SV" menu set, and others
                            ' pass their own tag. The GoTo labels act as an if/else, and the Exit
                            ' Sub after the shared case keeps it from falling into SafeVaultOther.
                            If trvExplorer.FocusedNode.RootNode.Tag = "DV" Then
                                MenuEnableDisable(trvExplorer.FocusedNode.Tag.ToString, "0")
                            ElseIf trvExplorer.FocusedNode.RootNode.Tag = "SV" Then
                                If trvExplorer.FocusedNode.Tag = "SV" Then GoTo SafeVault
                                If trvExplorer.FocusedNode.Tag = "MI" Then GoTo SafeVault
                                If trvExplorer.FocusedNode(1) = "FD00000001" Then GoTo SafeVault Else GoTo SafeVaultOther
SafeVault:
                                MenuEnableDisable("SV", "0")
                                Exit Sub
SafeVaultOther:
                                If trvExplorer.FocusedNode.RootNode.Tag <> "LC" Then
                                    MenuEnableDisable(trvExplorer.FocusedNode.Tag.ToString, "0")
                                End If
                            End If
                        End If

                    End If

                End If
            Catch ex As Exception
                If Show_Error = True Then MessageBox.Show(ex.ToString)
            End Try
        Else
            Dim strFoldId As String
            Dim fobjAdd As frmCanbinet_Folder
            ' Tags starting with "DR" are mapped to a folder id through getFolderId; any other tag
            ' is used as the id directly.
            If trvExplorer.FocusedNode.Tag.substring(0, 2) = "DR" Then
                strFoldId = getFolderId(trvExplorer.FocusedNode.Tag)
            Else
                strFoldId = trvExplorer.FocusedNode.Tag
            End If
            fobjAdd = New frmCanbinet_Folder(False, trvExplorer.FocusedNode)
            Try
                fobjAdd.Tag = "Add New"
                If fobjAdd.ShowDialog <> DialogResult.OK Then
                    fobjAdd.Dispose()
                    trvExplorer.SetFocusedNode(preNode)
                    FillTabPage()
                    Exit Sub
                Else
                    strmaxTag = fobjAdd.strmaxTag
                    fobjAdd.Dispose()
                    If blnRefreshFlag = True Then
                        RefreshTree(trvExplorer.FocusedNode)
                        For Each popNode As TreeListNode In trvExplorer.FocusedNode.Nodes
                            If popNode.Tag = strmaxTag Then
                                trvExplorer.SetFocusedNode(popNode)
                                Exit For
                            End If
                        Next
                        FillTabPage()
                    End If
                    ' Unlike the cabinet path, this menu update runs even when blnRefreshFlag is
                    ' False, using whichever node is focused at that point.
                    If trvExplorer.FocusedNode.RootNode.Tag = "DV" Then
                        MenuEnableDisable(trvExplorer.FocusedNode.Tag.ToString, "0")
                    ElseIf trvExplorer.FocusedNode.RootNode.Tag = "SV" Then
                        If trvExplorer.FocusedNode.Tag = "SV" Then GoTo SafeVaultFolder
                        If trvExplorer.FocusedNode.Tag = "MI" Then GoTo SafeVaultFolder
                        If trvExplorer.FocusedNode(1) = "FD00000001" Then GoTo SafeVaultFolder Else GoTo SafeVaultFolderOther
SafeVaultFolder:
                        MenuEnableDisable("SV", "0")
                        Exit Sub
SafeVaultFolderOther:
                        If trvExplorer.FocusedNode.RootNode.Tag <> "LC" Then
                            MenuEnableDisable(trvExplorer.FocusedNode.Tag.ToString, "0")
                        End If
                    End If
                End If


            Catch ex As Exception
                If Show_Error = True Then MessageBox.Show(ex.ToString)
            End Try
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Switches objMain to its last tab page, then opens frmSearch for the focused tree node,
    ''' passing the node's display path and its second column value. strModuleName and the "Search"
    ''' module context are set before ShowDialog, which blocks until the search form closes.
    ''' </summary>
    Private Sub miNSearch_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miPopupGVB_Search.ItemClick
        Try
            objMain.tabcMain.SelectedTabPage = objMain.tabcMain.TabPages(objMain.tabcMain.TabPages.Count - 1)
            fobjSearch = New frmSearch(GetDisplayTextPath(trvExplorer.FocusedNode), False, trvExplorer.FocusedNode(1), 0)

            fobjSearch.strModuleName = strModule
            setModuleContext("Search")

            fobjSearch.ShowDialog()
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
End Class
