' Manages the main form's tab pages and the explorer tree's context-menu actions.
' FillTabPageCollection keeps TabPageCol, a key-to-node map, in step with the focused tree node,
' while AddTabPage builds blank hint tabs and enables tab closing once a second tab exists. The
' menu handlers act on trvExplorer.FocusedNode and reuse the shared Show_Error flag to decide
' whether exceptions are shown. Deletion depends on the node's level, and the cabinet/folder popup
' forwards to the main menu item's handler.
Imports System.Data.OleDb
Imports Lucene.Net
Imports Shell32
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraNavBar
Imports System.Windows.Forms
Imports System.ComponentModel.Component
Imports Microsoft.Win32

Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Drops the entry tied to the selected tab, then records the focused node's Id under a string
    ''' key.
    ''' </summary>
    Sub FillTabPageCollection()
        Try
            Dim iCount As Int16
            ' TabPageCol is a one-based VB Collection, so the loop runs from 1 to Count. Exiting
            ' after the first match avoids indexing past the shrunken collection.
            For iCount = 1 To TabPageCol.Count
                If StrComp(TabPageCol(iCount), tabcMain.SelectedTabPage.Tag) = 0 Then
                    TabPageCol.Remove(iCount)
                    Exit For
                End If
            Next
            ' Collection.Add throws when the key is already present. The catch block then removes
            ' the old entry and adds it again, so each key holds only the latest node Id.
            Try
                ' Nodes tagged "MI" are keyed by the text of their second column, and every other
                ' node by its Tag.
                If trvExplorer.FocusedNode.Tag = "MI" Then
                    TabPageCol.Add(trvExplorer.FocusedNode.Id, trvExplorer.FocusedNode(1).ToString)
                Else
                    TabPageCol.Add(trvExplorer.FocusedNode.Id, trvExplorer.FocusedNode.Tag)
                End If
            Catch ex As Exception
                If trvExplorer.FocusedNode.Tag = "MI" Then
                    TabPageCol.Remove(trvExplorer.FocusedNode(1).ToString)
                    TabPageCol.Add(trvExplorer.FocusedNode.Id, trvExplorer.FocusedNode(1).ToString)
                Else
                    TabPageCol.Remove(trvExplorer.FocusedNode.Tag)
                    TabPageCol.Add(trvExplorer.FocusedNode.Id, trvExplorer.FocusedNode.Tag)
                End If
            End Try
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Sub AddTabPage()
        Dim lblNewTabHint As New Label
        Try
            ' The tag "<New Tab>" marks a page that has not yet been bound to a cabinet or folder.
            Dim tPgA As New DevExpress.XtraTab.XtraTabPage
            tPgA.Text = "New Tab"
            tPgA.Tag = "<New Tab>"
            lblNewTabHint.TextAlign = ContentAlignment.MiddleCenter
            lblNewTabHint.Font = New Font(Font.ToString(), 10, FontStyle.Regular, GraphicsUnit.Point)
            lblNewTabHint.Dock = DockStyle.Fill
            lblNewTabHint.Text = "Select a cabinet/folder in the folder-tree list on the left to view its contents in this tab. " & _
                                "You can also start a new search or view tasks by clicking on the appropriate icons above"
            tPgA.Controls.Add(lblNewTabHint)
            tabcMain.Controls.Add(tPgA)
            tabcMain.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {tPgA})
            '--- Enable close button on the tab page if more than 1 tab
            If tabcMain.TabPages.Count = 2 Then
                miCloseTab.Enabled = True
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub miOpenvault_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        ' Shows the vault dialog modally and disposes it afterwards. Any exception here is dropped
        ' without being displayed.
        Try
            Dim frmOV As New frmOpenVault(False)
            frmOV.ShowDialog()
            frmOV.Dispose()
        Catch ex As Exception
        End Try
    End Sub


    Private Sub miTreelistDelete_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miTreelistDelete.ItemClick
        Try
            ' Root nodes (level 0) are refused with message A22. Level-1 nodes are refused when
            ' they still have children.
            If trvExplorer.FocusedNode.Level = 0 Then
                XtraMessageBox.Show(Message("A22"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            ElseIf trvExplorer.FocusedNode.Level = 1 Then
                If trvExplorer.FocusedNode.HasChildren = True Then
                    XtraMessageBox.Show(Message("A22"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                Else
                    If XtraMessageBox.Show(Message("A12") & trvExplorer.FocusedNode(0).ToString & "?", strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        Exit Sub
                    End If
                End If
            Else
                ' On nodes below level 1, a Yes answer deletes the item and then closes the
                ' connection before leaving.
                If XtraMessageBox.Show(Message("A12") & "'" & trvExplorer.FocusedNode(0).ToString & "'?", strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    Dim clsDFF As New clsDeleteFileFolders(trvExplorer.FocusedNode(1).ToString)
                    ' The fourth argument is the ten characters just before the last backslash in
                    ' the node's column-1 path. The fifth is the first ten characters of that
                    ' path. For example, "ABCDEFGHIJKLMNOPQRST\x" gives "KLMNOPQRST" and
                    ' "ABCDEFGHIJ".
                    clsDFF.DeleteFileFolder(trvExplorer.FocusedNode.Tag, trvExplorer.FocusedNode(0).ToString, 1, trvExplorer.FocusedNode(1).substring(trvExplorer.FocusedNode(1).lastindexof("\") - 10).substring(0, 10), trvExplorer.FocusedNode(1).Substring(0, 10), "0")
                    Call clsDFF.Connection(False)
                    clsDFF = Nothing
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub miPopup_AddDocs_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miPopup_AddDocs.ItemClick
        Try
            Call ExpTreeList_Add_Docs()
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub miPopup_NewCabFolder_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miPopup_NewCabFolder.ItemClick
        Try
            ' Copies the popup's choice into miNewCabFolder's caption. That handler is then called
            ' with the same sender and arguments.
            If e.Item.Caption = "New &Cabinet" Then
                miNewCabFolder.Caption = "New &Cabinet"
            Else
                miNewCabFolder.Caption = "New &Folder"
            End If
            Call miNewCabFolder_ItemClick(sender, e)
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

End Class
