' Builds the search form's field-prefixed query string and handles the events of its criteria
' controls. SetSearchQuery reads strSearchText and the criteria check boxes. It joins the
' filename, description, content and version-note clauses with OR, then ANDs a date range onto the
' result, leaving it in strSearchQuery. SetSaveSearch switches the main form's search panel
' between its running and finished layouts and reports an empty result grid. The event handlers
' store the chosen folder, owner, check-out user, date field and version mode in form-level
' fields, keep the two date radio groups mutually exclusive, and turn btnResult on or off.
Imports System.Data.OleDb
Imports DevExpress.XtraBars
Imports DevExpress.Utils
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports System.Data.SqlClient
Imports System.Management
Imports Microsoft.Win32

Partial Public Class frmSearch
    Inherits DevExpress.XtraEditors.XtraForm

    Sub SetSearchQuery()
        Try
            ' Returns early when objMain.blnThread is False, so strSearchQuery keeps whatever it
            ' held before.
            If objMain.blnThread = False Then Exit Sub
            ' Replacing Nothing with "" lets the later ToString and Replace calls run without a
            ' null reference.
            If strSearchText = Nothing Then strSearchText = ""
            strSearchQuery = ""
            ' The filename clause uses the typed text as is, with no operator rewriting. For
            ' example, "report" gives "(filename:report)".
            If cbkFileName.Checked = True And strSearchText.ToString <> "" Then
                strSearchQuery = "(filename:" + strSearchText.ToString + ")"
            End If
            ' Each later clause is appended with " OR ((field:...))" when an earlier clause
            ' exists, and otherwise starts the query in single parentheses.
            If cbkDescription.Checked = True And strSearchText.ToString <> "" Then
                If strSearchQuery.ToString <> "" Then
                    ' When the text contains " AND ", each term after " AND " gets the field prefix;
                    ' otherwise terms after " OR " do. For example, "report AND budget" becomes
                    ' "desc:report AND desc:budget". A term joined by the other operator keeps no
                    ' prefix.
                    If InStr(strSearchText, " AND ") Then
                        strSearchQuery = strSearchQuery.ToString + " OR ((desc:" + strSearchText.ToString.Replace(" AND ", " AND desc:") + "))"
                    Else
                        strSearchQuery = strSearchQuery.ToString + " OR ((desc:" + strSearchText.ToString.Replace(" OR ", " OR desc:") + "))"
                    End If
                Else
                    If InStr(strSearchText, " AND ") Then
                        strSearchQuery = "(desc:" + strSearchText.ToString.Replace(" AND ", " AND desc:") + ")"
                    Else
                        strSearchQuery = "(desc:" + strSearchText.ToString.Replace(" OR ", " OR desc:") + ")"
                    End If
                End If
            End If

            ' Every "*" is removed before the text: prefix is added, so "rep* AND budget" becomes
            ' "(text:rep AND text:budget)". The other fields keep their asterisks.
            If cbkContent.Checked = True And strSearchText.ToString <> "" Then
                If strSearchQuery.ToString <> "" Then
                    If InStr(strSearchText, " AND ") Then
                        strSearchQuery = strSearchQuery.ToString + " OR ((text:" + Replace(strSearchText.ToString, "*", "").Replace(" AND ", " AND text:") + "))"
                    Else
                        strSearchQuery = strSearchQuery.ToString + " OR ((text:" + Replace(strSearchText.ToString, "*", "").Replace(" OR ", " OR text:") + "))"
                    End If
                Else
                    If InStr(strSearchText, " AND ") Then
                        strSearchQuery = "(text:" + Replace(strSearchText.ToString, "*", "").Replace(" AND ", " AND text:") + ")"
                    Else
                        strSearchQuery = "(text:" + Replace(strSearchText.ToString, "*", "").Replace(" OR ", " OR text:") + ")"
                    End If
                End If
            End If
            ' Follows the same AND-or-OR prefixing as the description clause, with the
            ' versionnote: field.
            If cbkVersionNote.Checked = True And strSearchText.ToString <> "" Then
                If strSearchQuery.ToString <> "" Then
                    If InStr(strSearchText, " AND ") Then
                        strSearchQuery = strSearchQuery.ToString + " OR ((versionnote:" + strSearchText.ToString.Replace(" AND ", " AND versionnote:") + "))"
                    Else
                        strSearchQuery = strSearchQuery.ToString + " OR ((versionnote:" + strSearchText.ToString.Replace(" OR ", " OR versionnote:") + "))"
                    End If
                Else
                    If InStr(strSearchText, " AND ") Then
                        strSearchQuery = "(versionnote:" + strSearchText.ToString.Replace(" AND ", " AND versionnote:") + ")"
                    Else
                        strSearchQuery = "(versionnote:" + strSearchText.ToString.Replace(" OR ", " OR versionnote:") + ")"
                    End If
                End If
            End If
            ' Maps the combo text to lower-case query field names. Any other text leaves
            ' strDateCon as it was, including an upper-case value set by
            ' cmbDate_SelectedIndexChanged.
            If cbkDate.Checked = True Then
                If cmbDate.Text = "Access Date" Then
                    strDateCon = "accessdate"
                    strDateConFld = "ACCESSEDDATE"
                ElseIf cmbDate.Text = "Modified Date" Then
                    strDateCon = "modifydate"
                    strDateConFld = "FOLDERMODIFIEDDATE"
                ElseIf cmbDate.Text = "Created Date" Then
                    strDateCon = "createddate"
                    strDateConFld = "FOLDERCREATEDATE"
                End If
                ' For an explicit range, the From day is taken at 00:00:01 and the Through day at
                ' 23:59:00, and both are formatted as yyyyMMddHHmmss.
                If rbtnDate.SelectedIndex = 0 Then
                    If strSearchQuery.ToString <> "" Then
                        strSearchQuery = "(" + strSearchQuery.ToString + ")" + " AND (" + strDateCon.ToString + ":[" + Format(CDate(dtpFrom.Text + " 00:00:01"), "yyyyMMddHHmmss") + " TO " + Format(CDate(dtpThrough.Text + " 23:59:00"), "yyyyMMddHHmmss") + "])"
                    Else
                        ' With no text clause, the range alone makes up the query and is written
                        ' with a leading "+" instead of being ANDed.
                        strSearchQuery = "+(" + strDateCon.ToString + ":[" + Format(CDate(dtpFrom.Text + " 00:00:01"), "yyyyMMddHHmmss") + " TO " + Format(CDate(dtpThrough.Text + " 23:59:00"), "yyyyMMddHHmmss") + "])"
                    End If
                End If
                ' This relative range runs from spnDays days before today to the end of today. For
                ' example, a value of 7 starts at 00:00:01 seven days back. The radio handlers
                ' clear rbtnDate when this group is chosen, so normally only one range is added.
                If rbtnDays.SelectedIndex = 0 Then
                    If strSearchQuery.ToString <> "" Then
                        strSearchQuery = "(" + strSearchQuery.ToString + ")" + " AND (" + strDateCon.ToString + ":[" + Format(CDate(CStr(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date)) + " 00:00:01"), "yyyyMMddHHmmss") + " TO " + Format(CDate(CStr(Today.Date) + " 23:59:00"), "yyyyMMddHHmmss") + "])"
                    Else
                        strSearchQuery = "+(" + strDateCon.ToString + ":[" + Format(CDate(CStr(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date)) + " 00:00:01"), "yyyyMMddHHmmss") + " TO " + Format(CDate(CStr(Today.Date) + " 23:59:00"), "yyyyMMddHHmmss") + "])"
                    End If
                End If
            End If

        Catch ex As Exception
            ' Errors are shown only when Show_Error is set; otherwise they are silently ignored.
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    Sub SetSaveSearch()
        Try
            ' While a search is running, the progress box and stop button are shown, and the
            ' search tree and search button are disabled so a second search cannot start.
            If blnSearchCont = True Then
                objMain.gbxSearch.Visible = True
                objMain.pbxSearch.Visible = True
                objMain.btnstopSearch.Visible = True
                objMain.lblSaveSearch.Visible = False
                objMain.tbxSaveSearch.Visible = False
                objMain.btnSaveSearch.Visible = False
                objMain.trvSearch.Enabled = False
                objMain.btnSearch.Enabled = False
            ElseIf blnSearchCont = False Then
                objMain.gbxSearch.Visible = True
                objMain.pbxSearch.Visible = False
                objMain.btnstopSearch.Visible = False
                objMain.lblSaveSearch.Visible = True
                objMain.tbxSaveSearch.Visible = False
                objMain.btnSaveSearch.Visible = False
                objMain.trvSearch.Enabled = True
                ' gbxSearch is made visible above and then hidden here, so after completion the
                ' panel ends up hidden with the "Search completed" label text set.
                objMain.gbxSearch.Visible = False
                objMain.lblSaveSearch.Text = "Search completed"
                If objMain.btnSearch.Enabled = False Then objMain.btnSearch.Enabled = True
            End If

            ' The row count string is compared with 0 through VB's implicit conversion. The "No
            ' object found" bar item appears only when the grid is empty and objMain.blnThread is
            ' True.
            If clsSr.gvSearch.RowCount.ToString = 0 And objMain.blnThread = True Then
                objMain.btnObject.Caption = "No object found "
                objMain.btnObject.Visibility = BarItemVisibility.Always
            Else
                objMain.btnObject.Caption = ""
                objMain.btnObject.Visibility = BarItemVisibility.Never
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub btnClose_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Opens frmOpenVault as a folder picker. The display path goes into btnEditPath, and the
    ''' folder id goes into strPath.
    ''' </summary>
    Private Sub btnEditPath_ButtonClick1(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles btnEditPath.ButtonClick
        Try
            Dim fm As New frmOpenVault(False)
            Dim strPrevPathText As String
            strPrevPathText = Me.btnEditPath.Text
            fm.blnfile = False
            fm.blnopsafe = True
            fm.Text = "Search in"
            fm.btnOk.Text = "Select"
            fm.ShowDialog()
            Me.btnEditPath.Text = fm.strnamepath
            strPath = fm.strfolid
            ' Both comparisons treat Nothing and "" alike in VB, so this branch is taken for any
            ' non-empty id.
            If strPath <> "" Or strPath <> Nothing Then
                ' The id "0" clears the folder filter.
                If strPath <> "0" Then
                    ' Takes the 10 characters after the last backslash. If fewer remain, Substring
                    ' throws, and the error goes to the catch block.
                    strFolPath = strPath.Substring(strPath.LastIndexOf("\") + 1, 10)
                Else
                    strFolPath = ""
                End If
            Else
                ' An empty selection clears the folder filter and restores the path text shown
                ' before the dialog opened.
                If strPath = "" Then
                    strFolPath = ""
                    Me.btnEditPath.Text = strPrevPathText.ToString.Trim
                End If
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        Finally

        End Try
    End Sub

    Private Sub rbtnDate_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtnDate.SelectedIndexChanged
        ' Choosing the explicit range enables the date pickers and deselects rbtnDays, which
        ' disables spnDays through its own handler.
        If rbtnDate.SelectedIndex = 0 Then
            dtpFrom.Enabled = True
            dtpThrough.Enabled = True
            rbtnDays.SelectedIndex = -1
        Else
            dtpFrom.Enabled = False
            dtpThrough.Enabled = False
        End If
    End Sub

    Private Sub rbtnDays_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtnDays.SelectedIndexChanged
        ' This mirrors rbtnDate: choosing a day count clears the explicit-range group.
        If rbtnDays.SelectedIndex = 0 Then
            rbtnDate.SelectedIndex = -1
            spnDays.Enabled = True
        Else
            spnDays.Enabled = False
        End If
    End Sub

    Private Sub rbtnDays_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtnDays.Click
        ' Clicking anywhere on the group selects its first item, which fires SelectedIndexChanged
        ' and re-enables spnDays.
        rbtnDays.SelectedIndex = 0
    End Sub

    Private Sub rbtnDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtnDate.Click
        ' Clicking the group reselects its first item, so the pickers come back after rbtnDays
        ' cleared it.
        rbtnDate.SelectedIndex = 0
    End Sub

    Private Sub cmbDate_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDate.SelectedIndexChanged
        Try
            ' Stores upper-case column names. SetSearchQuery later overwrites strDateCon with
            ' lower-case query fields for the three known texts, while strDateConFld ends up the
            ' same either way. "Access Date" is not handled here.
            If cmbDate.Text = "Modified Date" Then
                strDateCon = "FILEMODIFIEDDATE"
                strDateConFld = "FOLDERMODIFIEDDATE"
            ElseIf cmbDate.Text = "Created Date" Then
                strDateCon = "FILECREATEDDATE"
                strDateConFld = "FOLDERCREATEDATE"
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmbOwner_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbOwner.SelectedIndexChanged
        Try
            ' A non-empty owner stores the selected DataItem's GetData value as strUID and enables
            ' btnResult.
            If cmbOwner.Text.Trim() <> "" Then
                strUID = CType(cmbOwner.SelectedItem, DataItem).GetData
                blnOwner = True
                btnResult.Enabled = True
            Else
                blnOwner = False
                strUID = ""
                ' When the owner is cleared, btnResult stays enabled only while a check-out user,
                ' the date filter or the size filter is still set.
                If cmbCheckOut.Text <> "" Or cbkDate.Checked = True Or cbkSize.Checked = True Then
                    btnResult.Enabled = True
                Else
                    btnResult.Enabled = False
                End If

            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub cmbCheckOut_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbCheckOut.SelectedIndexChanged
        Try
            ' Mirrors the owner handler, storing the check-out user id in strCkby and setting
            ' blnChkby.
            If cmbCheckOut.Text.Trim() <> "" Then
                strCkby = CType(cmbCheckOut.SelectedItem, DataItem).GetData
                blnChkby = True
                btnResult.Enabled = True
            Else
                blnChkby = False
                strCkby = ""
                If cmbOwner.Text <> "" Or cbkDate.Checked = True Or cbkSize.Checked = True Then
                    btnResult.Enabled = True
                Else
                    btnResult.Enabled = False
                End If


            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub rbtnVersion_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtnVersion.SelectedIndexChanged
        Try
            ' Index 0 clears blnVer and index 1 sets it. Any other index, such as -1, leaves
            ' blnVer unchanged.
            If rbtnVersion.SelectedIndex = 0 Then
                blnVer = False
            ElseIf rbtnVersion.SelectedIndex = 1 Then
                blnVer = True
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

End Class
