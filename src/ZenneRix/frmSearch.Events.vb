' Event handlers keep the search form's controls consistent and hand state back to the main form.
' The search text and the owner, check-out, date and size criteria decide whether the result
' button can be used. The version-note checkbox drives the version radio group and the blnVer
' flag. Brackets, braces and double quotes are swallowed as they are typed. On closing, the main
' form's tab page, buttons, focused tree node and menus are reset through objMain, and errors are
' shown only when Show_Error is True.
Partial Public Class frmSearch
    Inherits DevExpress.XtraEditors.XtraForm

#Region "**Declaration**"

    Private Delegate Sub Display()
    Private Delegate Sub DisplayIcon()
#End Region

#Region "Public Variables"

#End Region

#Region "Private Variables"


#End Region

#Region "Controls"
#End Region

#Region "Events"
    Private Sub tbxSearchText_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbxSearchText.EditValueChanged
        Try
            ' Whitespace-only text counts as empty, so "   " with no other criterion leaves the
            ' button disabled, while empty text with cbkDate checked enables it.
            If tbxSearchText.Text.Trim <> "" Then
                Me.btnResult.Enabled = True
            Else
                If Not (cmbOwner.Text = "") Or Not (cmbCheckOut.Text = "") Or cbkDate.Checked = True Or cbkSize.Checked = True Then
                    Me.btnResult.Enabled = True
                Else
                    Me.btnResult.Enabled = False
                End If
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub
    Private Sub cbkFileName_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbkFileName.CheckedChanged
        Try
            ' Unchecking file name disables the version group only when version note is also
            ' unchecked.
            If cbkFileName.Checked = False And cbkVersionNote.Checked = False Then
                Me.rbtnVersion.Enabled = False
                Me.blnVer = False
            ElseIf cbkFileName.Checked = True And cbkVersionNote.Checked = False Then
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Private Sub cbkVersionNote_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbkVersionNote.CheckedChanged

        Try
            If cbkVersionNote.Checked = False Then
                Me.rbtnVersion.Enabled = False
                ' Going through -1 before 0 leaves the group on its first item whatever was
                ' selected before.
                Me.rbtnVersion.SelectedIndex = -1
                Me.rbtnVersion.SelectedIndex = 0
                Me.blnVer = False
            ElseIf cbkVersionNote.Checked = True Then
                Me.rbtnVersion.Enabled = True
                ' Re-enabling keeps an existing choice and only defaults to the first item,
                ' clearing blnVer, when nothing is selected.
                If Me.rbtnVersion.SelectedIndex = -1 Then
                    Me.rbtnVersion.SelectedIndex = 0
                    Me.blnVer = False
                End If
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Private Sub tbxSearchText_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxSearchText.KeyPress
        Try
            If e.KeyChar = "(" Or e.KeyChar = ")" Or e.KeyChar = "{" Or e.KeyChar = "}" Or e.KeyChar = "[" Or e.KeyChar = "]" Or e.KeyChar = """" Then
                ' Marking the key handled stops the character from being inserted into the text
                ' box.
                e.Handled = True
            End If

        Catch ex As Exception
        End Try
    End Sub
    Private Sub frmSearch_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        Try
            ' When blnFillTabPage is False and selectTabPage("Search") returns False, the last tab
            ' page of tabcMain is made current and filled.
            If Me.blnFillTabPage = False Then
                If objMain.selectTabPage("Search") = False Then
                    objMain.tabcMain.SelectedTabPage = objMain.tabcMain.TabPages(objMain.tabcMain.TabPages.Count - 1)
                    objMain.FillTabPage()
                End If
            End If
            objMain.btnDelete.Enabled = False
            ' The search button is enabled only when the current tab page is tagged "Search" and
            ' holds at least one control, and the first node of trvSearch then gets focus.
            If objMain.tabcMain.SelectedTabPage.Tag.ToString <> "Search" Then
                objMain.btnSS.Enabled = False
            Else
                If objMain.tabcMain.SelectedTabPage.Controls.Count.ToString <> "0" Then
                    objMain.btnSS.Enabled = True
                    objMain.trvSearch.SetFocusedNode(objMain.trvSearch.Nodes.Item(0))
                Else
                    objMain.btnSS.Enabled = False
                End If
            End If

            ' With rows selected in the active grid view the search menu state is applied,
            ' otherwise LCMenuEnableDisable is called with 2 and "S".
            If objMain.gvActiveView.SelectedRowsCount > 0 Then
                objMain.SearchMenuEnableDisable()
            Else
                objMain.LCMenuEnableDisable(2, "S")
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

#End Region
End Class
