' Handles the explorer tree's inline rename and a few popup-menu commands on the main form. A
' rename is checked against forbidden characters, a leading dot, a 150-character limit and
' case-insensitive clashes with sibling names. A rejected name is replaced by the text held in
' strnodename. An accepted name is written to the Firebird Folderstructure table (and to Drawer
' for short IDs), audited, and shown in the open tab. The popup handlers send Close Tab and
' Properties to the grid, tree or search-result handlers, depending on which tab and control are
' active, and a separate routine shows a progress form going from empty to full.
Imports System.Data.SqlTypes
Imports System.IO
Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.Data.Filtering
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid
Imports System.Security.Principal
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.Data.Odbc

Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Variables"

#Region "Treelist Nodes Global Variables"
#End Region

#End Region

#Region "Treelist Node Edit"
    ''' <summary>
    ''' Runs after an in-place edit commits. tempnode and strnodename must already hold the node
    ''' being renamed and its previous text, because each rejection writes strnodename back. Every
    ''' path that does not throw ends by turning editing off.
    ''' </summary>
    Private Sub trvExplorer_CellValueChanged(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.CellValueChangedEventArgs) Handles trvExplorer.CellValueChanged
        Try
            blnRenaming = False
            ' The name is read from the node's display text in column 0, not from e.Value, while
            ' the character and leading-dot checks below use e.Value.
            Dim strName As String = tempnode.GetDisplayText(0)

            If strName.Trim <> "" Then
                ' Checkstring gets the new value and the forbidden file-name characters, including
                ' the double quote from Chr(34), and a True result rejects the name.
                If Checkstring(e.Value.ToString, "/\:*?<>|" & Chr(34)) Then
                    trvExplorer.SetFocusedNode(tempnode)
                    trvExplorer.FocusedNode.SetValue(0, strnodename)
                    trvExplorer.OptionsBehavior.Editable = False

                    DevExpress.XtraEditors.XtraMessageBox.Show("\/:*?<>|" & Chr(34) & " " & Message("A191"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                ElseIf e.Value.ToString.Trim.Substring(0, 1) = "." Then
                    trvExplorer.SetFocusedNode(tempnode)
                    trvExplorer.FocusedNode.SetValue(0, strnodename)
                    trvExplorer.OptionsBehavior.Editable = False

                    DevExpress.XtraEditors.XtraMessageBox.Show(Message("A212"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                ElseIf strName.ToString.Length > 150 Then
                    trvExplorer.SetFocusedNode(tempnode)
                    trvExplorer.FocusedNode.SetValue(0, strnodename)
                    trvExplorer.OptionsBehavior.Editable = False

                    DevExpress.XtraEditors.XtraMessageBox.Show(Message("A33"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Else
                    ' Trailing dots are stripped, so "Budget.." is stored and shown as "Budget".
                    If strName.ToString.Trim.EndsWith(".") = True Then
                        strName = strName.ToString.TrimEnd("."c)

                        trvExplorer.FocusedNode.SetValue(0, strName)
                    End If
                    ' Focus moves to the parent so its child list can be scanned, and nodeParent
                    ' keeps that parent for the tab refresh further down.
                    trvExplorer.SetFocusedNode(trvExplorer.FocusedNode.ParentNode)

                    Dim nodeParent As TreeListNode = trvExplorer.FocusedNode
                    Dim CNT As Int16
                    CNT = 0
                    ' Siblings are compared trimmed and upper-cased. The renamed node is itself
                    ' one of the children, so a unique name gives CNT = 1. Renaming to "Reports"
                    ' beside an existing "REPORTS " gives CNT = 2, and the rename is refused.
                    For i As Int16 = 0 To trvExplorer.FocusedNode.Nodes.Count - 1
                        If Trim(trvExplorer.FocusedNode.Nodes(i).GetDisplayText(0).ToUpper) = Trim(strName.ToUpper) Then
                            CNT += 1
                        End If
                    Next

                    Dim strNodeID As String = tempnode.GetDisplayText(1)

                    If CNT <= 1 Then

                        ' Column 1 holds the node ID. An ID longer than 10 characters is cut to
                        ' the text after its last backslash, and only Folderstructure is updated.
                        ' A shorter ID also renames the matching Drawer row, so both tables carry
                        ' the same name.
                        If strNodeID.Length > 10 Then
                            strNodeID = strNodeID.Substring(strNodeID.LastIndexOf("\") + 1)
                            Using fbcmd As New FbCommand("Update Folderstructure set Foldername=@Foldername where Folderid = @Folderid", fbcon)
                                fbcmd.Parameters.Add("@Foldername", Trim(strName))
                                fbcmd.Parameters.Add("@Folderid", strNodeID)
                                fbcmd.ExecuteNonQuery()
                            End Using
                            ' The database always receives the trimmed name, but the node text is
                            ' rewritten only when the name had leading or trailing spaces.
                            If strName.StartsWith(" ") = True Or strName.EndsWith(" ") = True Then
                                tempnode.SetValue(0, Trim(strName))
                            End If
                        Else

                            Using fbcmd As New FbCommand("Update Drawer set Drawername=@Drawername where folderid = @Folderid", fbcon)
                                fbcmd.Parameters.Add("@Drawername", Trim(strName))
                                fbcmd.Parameters.Add("@Folderid", strNodeID)
                                fbcmd.ExecuteNonQuery()
                            End Using

                            Using fbcmdStruct As New FbCommand("Update Folderstructure set Foldername=@Foldername where Folderid = @Folderid", fbcon)
                                fbcmdStruct.Parameters.Add("@Foldername", Trim(strName))
                                fbcmdStruct.Parameters.Add("@Folderid", strNodeID)
                                fbcmdStruct.ExecuteNonQuery()
                            End Using

                            If strName.StartsWith(" ") = True Or strName.EndsWith(" ") = True Then
                                tempnode.SetValue(0, Trim(strName))
                            End If
                        End If

                        ' The rename is recorded in the audit log against the stored folder ID.
                        AddEvent(strNodeID, AuditEvent.ModifyFolderName, Nothing, False)

                        ' A selected tab tagged with the renamed node's Id takes the new name, and
                        ' a selected tab showing the parent is refilled so its listing reflects
                        ' the change.
                        If Trim(objMain.tabcMain.SelectedTabPage.Tag.ToString) = tempnode.Id.ToString Then
                            objMain.tabcMain.SelectedTabPage.Text = strName

                        End If

                        If Trim(objMain.tabcMain.SelectedTabPage.Tag.ToString) = nodeParent.Id.ToString Then

                            FillTabPage()
                        End If
                        trvExplorer.SetFocusedNode(tempnode)
                        trvExplorer.OptionsBehavior.Editable = False
                    Else
                        ' In the duplicate message, IDs starting with "FL" are called a file and
                        ' all others a cabinet or folder.
                        If strNodeID.StartsWith("FL") Then
                            DevExpress.XtraEditors.XtraMessageBox.Show("File " & Message("A9") & ". Specify a different name.", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        Else
                            DevExpress.XtraEditors.XtraMessageBox.Show("Cabinet/Folder " & Message("A9") & ". Specify a different name.", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        End If
                        trvExplorer.SetFocusedNode(tempnode)
                        trvExplorer.FocusedNode.SetValue(0, strnodename)
                        trvExplorer.OptionsBehavior.Editable = False
                    End If

                End If
            Else

                ' A blank or all-space name is discarded and the old text is restored.
                trvExplorer.SetFocusedNode(tempnode)
                trvExplorer.FocusedNode.SetValue(0, strnodename)
                trvExplorer.OptionsBehavior.Editable = False

            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

        ' This line sits outside the Try, so preNode is updated even after an exception was
        ' caught.
        Me.preNode = trvExplorer.FocusedNode

    End Sub
#End Region

#Region "Popup Events"
    ''' <summary>
    ''' Both the grid popup and the main-menu Close Tab items forward to the tab control's
    ''' close-button handler, passing their own sender and arguments.
    ''' </summary>
    Private Sub miPopupGVB_CloseTab_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miPopupGVB_CloseTab.ItemClick, miCloseTab.ItemClick
        Try
            tabcMain_CloseButtonClick(sender, e)
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

#Region "Explorer Popup/Menu_Events"

#Region "Treelist Pupup Events"

#Region "Popup Security Item Click"
    Private Sub miSecurity_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miSecurity.ItemClick

    End Sub
#End Region

#Region "Popup Properties Item Click"
    Private Sub miProfile_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miProfile.ItemClick
        Try
            ' On the Search tab, the properties come from the focused search-result row. On any
            ' other tab, blnClickOnGrid decides whether the grid or the tree property handler
            ' runs.
            If tabcMain.SelectedTabPage.Text.Trim = "Search" Then
                Dim strFULName, strFULPath, strFULPathId As String

                Dim objClsSearch As New clsSearch
                objClsSearch.gvSearch = gvActiveView
                ' Negative row handles, used for group and new-item rows in a DevExpress grid,
                ' have no data row, so only a focused data row with a Path value is used.
                If objClsSearch.gvSearch.FocusedRowHandle >= 0 AndAlso Not objClsSearch.gvSearch.GetDataRow(objClsSearch.gvSearch.FocusedRowHandle)("Path") Is Nothing Then
                    If Not objClsSearch.gvSearch.GetDataRow(objClsSearch.gvSearch.FocusedRowHandle)("Path") Is Nothing Then


                        strFULPath = objClsSearch.gvSearch.GetDataRow(objClsSearch.gvSearch.FocusedRowHandle)("Path")
                        strFULPathId = objClsSearch.gvSearch.GetDataRow(objClsSearch.gvSearch.FocusedRowHandle)("PathID")
                        strFULName = objClsSearch.gvSearch.GetDataRow(objClsSearch.gvSearch.FocusedRowHandle)("Name")
                        ' Path, PathID and Name from the row are passed to the properties object,
                        ' and folderexists(3) is then called on it. The reference is dropped right
                        ' afterwards.
                        Dim objclProperty As New clsfolproperties(strFULPath, strFULPathId, strFULName, Nothing, Nothing)
                        objclProperty.folderexists(3)
                        objclProperty = Nothing
                    End If
                End If
            Else
                If blnClickOnGrid Then

                    imPopupGV_Property_ItemClick(sender, e)


                Else
                    miPopup_Property_ItemClick(sender, e)

                End If

            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
#End Region

#Region "Unused Popup Item Click"
    ''Open Search Item
    Private Sub miOpen_Search_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miOpen_Search.ItemClick
        Try

        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

#End Region

#End Region

#End Region

#End Region

#Region "IAImport ProgressBar, Used for Progress Object Creation"
    ''' <summary>
    ''' Shows a progress form, moves its bar from 0 to its maximum of 10 in two steps of 5, then
    ''' disposes the form.
    ''' </summary>
    Public Sub ProgObjectCreation()
        Try
            Dim frmProg_Time As New frmProgress(True)
            frmProg_Time.pbcFile.Properties.Maximum = 10
            frmProg_Time.Show()
            frmProg_Time.pbcFile.Increment(5)
            ' Update repaints the bar at once, since no messages are processed between the
            ' increments.
            frmProg_Time.pbcFile.Update()
            frmProg_Time.pbcFile.Increment(5)
            frmProg_Time.pbcFile.Update()
            frmProg_Time.Dispose()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
#End Region


End Class
