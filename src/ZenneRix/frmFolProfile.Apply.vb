Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraEditors

Imports FirebirdSql.Data.Firebird
Imports Microsoft.VisualBasic


Partial Public Class frmFolProfile
    Inherits DevExpress.XtraEditors.XtraForm


#Region " Apply changes "

    ''' <summary>
    ''' Saves every pending change on the form in one Firebird transaction, myTrans on fbcon. Each
    ''' part runs only when its flag is set: bolGenaral for name, description and icon, bolProfile
    ''' for profiles, bolSecurity and bolAudit for audit data. Each validation failure rolls back
    ''' and leaves. The tree, tabs and icons are refreshed only after Commit.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        Dim k As Integer
        Cursor = Cursors.WaitCursor
        Dim IsProfileUpdate As Boolean = False
        Dim cm As FbCommand
        Dim blnInTrans As Boolean = False
        Try

            If strTag.StartsWith("FD") Then
                Asgn_def_Prof(strTag)
            End If
            ' myTrans is a form field, and changeProfile and CheckPropertyExists also use it.
            ' blnInTrans tells the catch below whether a rollback is still owed.
            myTrans = fbcon.BeginTransaction
            blnInTrans = True
            Do While k < GridViewProp.RowCount
                k += 1
            Loop


            If bolGenaral Then
                btnApply.Enabled = False
                ' Every refusal below follows the same order: show a message, restore the cursor,
                ' roll back, set blnExit, then leave.
                If txtName.Text.Trim = "" Then

                    XtraMessageBox.Show(Me, Message("A15"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    txtName.Focus()

                    Cursor = Cursors.Default
                    myTrans.Rollback()
                    blnExit = True


                    Exit Sub
                End If
                If txtName.Text.Substring(0, 1) = "." Then
                    XtraMessageBox.Show(Me, Message("A212"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    txtName.Focus()

                    Cursor = Cursors.Default
                    myTrans.Rollback()
                    blnExit = True
                    Exit Sub
                End If
                ' The list of characters in the message matches the set passed to Checkstring.
                If Checkstring(txtName.Text.Trim(), "/\:*?<>|""") Then
                    XtraMessageBox.Show(Me, ("\/:*?<>|"" ") + Message("A191"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Cursor = Cursors.Default
                    myTrans.Rollback()
                    blnExit = True
                    Exit Sub
                End If

                ' Trailing dots are stripped after the checks, so "Report.." is saved as "Report".
                If txtName.Text.Trim().EndsWith(".") Then
                    txtName.Text = txtName.Text.Trim().TrimEnd(".")
                End If


                ' The kind of item picks the table to update. A strpath starting with "DR" is a
                ' drawer, a strTag starting with "FD" is a folder, and anything else is a file.
                If strpath.StartsWith("DR") Then

                    ' If the drawer row no longer exists, the form closes instead of saving.
                    cm = New FbCommand("select count(*) from drawer where drawerid = @drawerid", fbcon, myTrans)
                    cm.Parameters.Add("@drawerid", strpath.Trim)

                    If cm.ExecuteScalar = 0 Then
                        XtraMessageBox.Show(Message("A199"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        myTrans.Rollback()
                        Cursor = Cursors.Default
                        Me.Close()
                        Exit Sub

                    End If
                    'use this query in multiuser enviroment due to the case senstive query for the Firebird
                    cm = New FbCommand("select drawername from drawer where upper(drawername) = @name and drawerid <> @drawerid", fbcon, myTrans)
                    ' Both sides are upper-cased, so "Docs" and "DOCS" count as the same name. The
                    ' drawer's own row is left out by its id, so keeping the current name passes.
                    cm.Parameters.Add("@name", UCase(txtName.Text.Trim))
                    cm.Parameters.Add("@drawerid", strpath.Trim)
                    ' A null or Nothing scalar means no other drawer has the name. The drawer row
                    ' and its folderstructure row, keyed by strTag, are then both renamed.
                    If cm.ExecuteScalar() Is DBNull.Value = True Or cm.ExecuteScalar Is Nothing Then

                        cm = New FbCommand("update drawer set drawername = @name, drawerdesc = @desc where drawerid = @drawerid", fbcon, myTrans)
                        cm.Parameters.Add("@name", txtName.Text.Trim)
                        cm.Parameters.Add("@desc", txtDescr.Text.Trim)
                        cm.Parameters.Add("@drawerid", strpath.Trim)
                        cm.ExecuteNonQuery()

                        cm = New FbCommand("update folderstructure set foldername = @name, folderdesc = @desc where folderid = @folderid", fbcon, myTrans)
                        cm.Parameters.Add("@name", txtName.Text.Trim)
                        cm.Parameters.Add("@desc", txtDescr.Text.Trim)
                        cm.Parameters.Add("@folderid", strTag.Trim)
                        cm.ExecuteNonQuery()
                        ' AddEvent gets myTrans, so the Renamed event belongs to this Apply.
                        AddEvent(fileFolderid, AuditEvent.Renamed, myTrans, False)
                    Else
                        XtraMessageBox.Show(Me, (Message("A8")) & Message("A9"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Cursor = Cursors.Default
                        myTrans.Rollback()
                        blnExit = True

                        Exit Sub

                    End If
                ElseIf strTag.StartsWith("FD") Then
                    ' s holds the 10 characters just before the last backslash, which is the
                    ' parent id. For a path "DR00000001\FD00000002\FD00000003", the last backslash
                    ' is at 21, so s = Substring(11, 10) = "FD00000002". With fewer than 10
                    ' characters before it, Substring throws and the catch rolls back.
                    Dim s As String = strpath.Substring(strpath.ToString.LastIndexOf("\") - 10, 10)
                    ' The folder must still exist under that parent. If it doesn't, the form
                    ' closes without saving.
                    cm = New FbCommand("select count(*) from folderstructure where folderid = @folderid and folderheader = @header", fbcon, myTrans)
                    cm.Parameters.Add("@folderid", strTag.Trim)
                    cm.Parameters.Add("@header", s)
                    If cm.ExecuteScalar = 0 Then
                        XtraMessageBox.Show(Message("A199"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Cursor = Cursors.Default
                        myTrans.Rollback()
                        Me.Close()
                        Exit Sub

                    End If

                    ' Names must be unique among folders with the same parent, ignoring case, not
                    ' counting the folder itself.
                    cm = New FbCommand("select foldername from folderstructure where upper(foldername) = @name and folderid <> @folderid and folderheader = @header", fbcon, myTrans)
                    cm.Parameters.Add("@name", UCase(txtName.Text.Trim))
                    cm.Parameters.Add("@folderid", strTag.Trim)
                    cm.Parameters.Add("@header", s)
                    If cm.ExecuteScalar() Is DBNull.Value = True Or cm.ExecuteScalar Is Nothing Then
                        cm = New FbCommand("update folderstructure set foldername = @name, folderdesc = @desc where folderid = @folderid", fbcon, myTrans)
                        cm.Parameters.Add("@name", txtName.Text.Trim)
                        cm.Parameters.Add("@desc", txtDescr.Text.Trim)
                        cm.Parameters.Add("@folderid", strTag.Trim)
                        cm.ExecuteNonQuery()
                        AddEvent(fileFolderid, AuditEvent.Renamed, myTrans, False)
                    Else
                        XtraMessageBox.Show(Me, Message("A10") & Message("A9"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Cursor = Cursors.Default
                        myTrans.Rollback()
                        blnExit = True
                        Exit Sub

                    End If
                Else
                    btnApply.Enabled = False
                    ' In the file branch, s is the id of the folder holding the file.
                    Dim s As String = strpath.Substring(strpath.ToString.LastIndexOf("\") - 10, 10)
                    cm = New FbCommand("select filename from container where upper(filename) = @name and fileid <> @fileid and folderid = @folderid", fbcon, myTrans)
                    ' strext is added so the check compares full names with their extension,
                    ' ignoring case, within the folder.
                    cm.Parameters.Add("@name", UCase(txtName.Text.Trim & strext))
                    cm.Parameters.Add("@fileid", strTag.Trim)
                    cm.Parameters.Add("@folderid", s)
                    If cm.ExecuteScalar() Is DBNull.Value = True Or cm.ExecuteScalar Is Nothing Then
                        cm = New FbCommand("update container set filename = @name, filedesc = @desc, versionnote = @note where fileid = @fileid", fbcon, myTrans)
                        cm.Parameters.Add("@name", txtName.Text.Trim & strext)
                        cm.Parameters.Add("@desc", txtDescr.Text.Trim)
                        cm.Parameters.Add("@note", txtVer.Text.Trim)
                        cm.Parameters.Add("@fileid", strTag.Trim)
                        cm.ExecuteNonQuery()
                        AddEvent(fileFolderid, AuditEvent.Renamed, myTrans, False)
                        ' With the database updated, the index is rebuilt through clsFileServer.
                        ' It is called twice: first with the row holding the old name strFName and
                        ' False, then with the new name and True.
                        Dim odt As DataSet = myDataset()
                        myDataRow = odt.Tables("Container").NewRow()
                        ' The file id is the 10 characters after the last backslash in strpath.
                        myDataRow(odt.Tables("Container").Columns("fileid")) = strpath.Substring(strpath.LastIndexOf("\") + 1, 10)
                        myDataRow(odt.Tables("Container").Columns("filename")) = strFName
                        myDataRow(odt.Tables("Container").Columns("fileDesc")) = txtDescr.Text.Trim
                        myDataRow(odt.Tables("Container").Columns("versionNotes")) = txtVer.Text.Trim
                        myDataRow(odt.Tables("Container").Columns("CREATEDDATE")) = lblCrt.Text
                        myDataRow(odt.Tables("Container").Columns("MODIFIEDDATE")) = lblmod.Text
                        myDataRow(odt.Tables("Container").Columns("ACCESSEDDATE")) = lblacd.Text
                        Dim cls As New clsFileServer
                        cls.dtFileRow = myDataRow
                        ' The folder on disk is strMainPath plus strpath up to its last backslash.
                        ' The stored file is named after the file id plus the extension of
                        ' strFName, for example "FL00000005.pdf".
                        cls.CreateIndexing(strMainPath & "\" & strpath.Substring(0, strpath.LastIndexOf("\")), strpath.Substring(strpath.LastIndexOf("\") + 1, 10) & GetFileExt(strFName), False)
                        ' The new display name keeps the old extension taken from strFName.
                        myDataRow(odt.Tables("Container").Columns("filename")) = txtName.Text & GetFileExt(strFName)
                        cls.dtFileRow = myDataRow
                        cls.strVersionNote = txtVer.Text.Trim
                        cls.intAction = clsFileServer.Action.Download
                        cls.CreateIndexing(strMainPath & "\" & strpath.Substring(0, strpath.LastIndexOf("\")), strpath.Substring(strpath.LastIndexOf("\") + 1, 10) & GetFileExt(strFName), True)
                        cls = Nothing
                    Else
                        cm.Dispose()
                        XtraMessageBox.Show(Me, Message("A5") & Message("A9"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Cursor = Cursors.Default
                        myTrans.Rollback()
                        blnExit = True

                        Exit Sub

                    End If

                End If

                If cmbIcon.Visible Or blnChangeIcon Then
                    ' The stored iconid is the combo index plus 25, so index 3 is saved as 28. The
                    ' picture comes from imglist2 at the same index.
                    cm = New FbCommand("Update drawer set iconid=" & cmbIcon.SelectedIndex + 25 & " where drawerid = @drawerid", fbcon, myTrans)
                    cm.Parameters.Add("@drawerid", strpath)
                    cm.ExecuteNonQuery()
                    pictFolfil.Image = imglist2.Images(cmbIcon.SelectedIndex)
                End If

            End If
            If bolProfile Then

                If Me.cmbtemp3.Visible = True Then
                    ' The value in cmbtemp3 is copied into the focused row's DEFAULTVALUE first,
                    ' so an edit still open in that editor is included in the save.
                    Me.GridViewProp.SetRowCellValue(Me.GridViewProp.FocusedRowHandle, Me.GridViewProp.Columns("DEFAULTVALUE"), Me.cmbtemp3.EditValue)
                End If

                ' If changeProfile fails, the whole Apply is rolled back and bolProfile stays set,
                ' so a later Apply tries again.
                If changeProfile() = True Then
                    bolprof = False

                    If Not strTag.StartsWith("FD") Then
                        ' ProfileChanged is logged only for files, and only when the profile name
                        ' differs from strOrgProfile, ignoring case.
                        If StrComp(strOrgProfile.ToString.Trim, cmbProfile.Text.Trim, CompareMethod.Text) <> 0 Then
                            AddEvent(fileFolderid, AuditEvent.ProfileChanged, myTrans, False)
                        End If
                    End If
                Else
                    bolprof = True
                    Cursor = Cursors.Default
                    myTrans.Rollback()
                    Exit Sub

                End If
            End If

            If bolSecurity Then
                AddEvent(fileFolderid, AuditEvent.ChangedSecurity, myTrans, False)
            End If

            If bolAudit Then

                ' SaveAuditTrail passes on its errors, so a failed audit save lands in the catch
                ' and rolls back everything above.
                SaveAuditTrail(1, fileFolderid, myTrans)

                AddEvent(fileFolderid, AuditEvent.AuditTrail, myTrans, False)
            End If


            ' The pending-change flags are reset only after every write has succeeded, just before
            ' Commit.
            bolProfile = False
            bolSecurity = False
            bolAudit = False
            btnApply.Enabled = False

            myTrans.Commit()
            blnInTrans = False

            ' The tree icons are refreshed only after the commit, so they show the saved iconid.
            If cmbIcon.Visible Or blnChangeIcon Then
                objMain.Tree_IconChange()
            End If


            If bolGenaral Then
                ' For drawers and folders, the tree node text and the tab whose Tag equals the
                ' node Id are renamed. The loop stops at Count - 2, so the last tab page is never
                ' checked.
                If (strpath.StartsWith("DR") OrElse strTag.StartsWith("FD")) AndAlso SetNode Is Nothing = False Then
                    SetNode.SetValue(0, txtName.Text.Trim)
                    Dim tnode As DevExpress.XtraTreeList.Nodes.TreeListNode = SetNode
                    For shTabIndex As Short = 0 To objMain.tabcMain.TabPages.Count - 2
                        If Trim(CType(objMain.tabcMain.TabPages(shTabIndex).Tag, String)).ToString = tnode.Id.ToString Then
                            objMain.tabcMain.TabPages(shTabIndex).Text = txtName.Text.Trim
                            Exit For
                        End If
                    Next
                End If

                ' The current tab is refilled unless it shows search results.
                If objMain.tabcMain.SelectedTabPage.Tag.ToString <> "Search" Then
                    objMain.FillTabPage()

                End If

                Me.TopMost = True
                bolGenaral = False


            End If


        Catch ex As Exception

            ' The early exits above roll back on their own and leave without an exception, so they
            ' never reach this rollback. blnInTrans is False once Commit has succeeded.
            If Show_Error Then MessageBox.Show(ex.ToString) Else XtraMessageBox.Show(Me, ex.Message, strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            If blnInTrans Then myTrans.Rollback()

        Finally

            ' Finally also runs on each Exit Sub, so the cursor is restored on every path.
            Cursor = Cursors.Default
        End Try

        Cursor = Cursors.Default


    End Sub

    ''' <summary>
    ''' Returns the text from the last dot, dot included. "a.b.pdf" gives ".pdf", and a name with no
    ''' dot gives "".
    ''' </summary>
    Private Function GetFileExt(ByVal strFile As String) As String
        If strFile.LastIndexOf(".") < 0 Then Return ""
        Return strFile.Substring(strFile.LastIndexOf("."))
    End Function

#End Region

#Region "Profile Tab Events"

    Private Sub deffield_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles deffield.Click

        Dim j As Integer
        Dim inti As Integer
        Try

            ' j stops at the first row whose Default is "1". If no row has one, inti stays 0 and j
            ' is not used.
            For j = 0 To dgridviewprof.RowCount - 1
                If dgridviewprof.GetRowCellValue(j, "Default") = "1" Then
                    inti += 1
                    Exit For
                End If
            Next
            ' When a default already exists, the focused row is marked first and row j is cleared
            ' after it, so the grid ends with a single default.
            If inti > 0 Then
                If dgridviewprof.GetRowCellValue(dgridviewprof.FocusedRowHandle, "Add") = "1" Then
                    If dgridviewprof.GetRowCellValue(dgridviewprof.FocusedRowHandle, "Default") = "1" Then
                        dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Default", "1")
                        ' AcceptChanges marks the edited profTable rows as unchanged after each
                        ' change.
                        profTable.AcceptChanges()
                    Else
                        dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Default", "1")
                        dgridviewprof.SetRowCellValue(j, "Default", "0")
                        profTable.AcceptChanges()
                    End If
                Else
                    dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Default", "1")

                    dgridviewprof.SetRowCellValue(j, "Default", "0")
                    profTable.AcceptChanges()
                End If
            Else

                ' With no default anywhere, the focused row becomes the default.
                If dgridviewprof.GetRowCellValue(dgridviewprof.FocusedRowHandle, "Default") = "0" Then
                    dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Default", "1")
                    profTable.AcceptChanges()
                End If
            End If


            ' bolProfile makes the next Apply call changeProfile.
            btnApply.Enabled = True
            bolProfile = True
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Toggles Add on the focused row. Unticking a row also clears its Default, and if exactly one
    ''' row is then left with Add, that row becomes the default. For example, with A and B ticked
    ''' and A the default, unticking A makes B the default.
    ''' </summary>
    Private Sub chkreqfield_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkreqfield.Click
        Dim k As Short
        Dim i As Short
        Dim j As Short
        Try
            For k = 0 To dgridviewprof.RowCount - 1
                If dgridviewprof.GetRowCellValue(k, "Default") = "1" Then
                    i += 1
                    Exit For
                End If
            Next
            If i > 0 Then
                If dgridviewprof.GetRowCellValue(dgridviewprof.FocusedRowHandle, "Add") = "0" Then
                    deffield.Enabled = True
                    dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Add", "1")
                    profTable.AcceptChanges()
                Else
                    ' i held 1 from the search above; it is reset to count the rows still ticked
                    ' Add.
                    i = 0
                    dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Default", "0")
                    dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Add", "0")
                    profTable.AcceptChanges()

                    For k = 0 To dgridviewprof.RowCount - 1
                        If dgridviewprof.GetRowCellValue(k, "Add") = "1" Then
                            i += 1
                            j = k
                        End If
                    Next
                    If i = 1 Then
                        dgridviewprof.SetRowCellValue(j, "Default", "1")
                        profTable.AcceptChanges()
                    End If
                End If
            Else
                ' No default exists here, so ticking a row also makes it the default.
                If dgridviewprof.GetRowCellValue(dgridviewprof.FocusedRowHandle, "Add") = "0" Then
                    deffield.Enabled = True
                    dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Add", "1")
                    dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Default", "1")
                    profTable.AcceptChanges()
                Else
                    dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Default", "0")
                    dgridviewprof.SetRowCellValue(dgridviewprof.FocusedRowHandle, "Add", "0")
                    profTable.AcceptChanges()
                End If
                ' i is still 0 from the failed search, so it counts only the Add rows.
                For k = 0 To dgridviewprof.RowCount - 1
                    If dgridviewprof.GetRowCellValue(k, "Add") = "1" Then
                        i += 1
                        j = k
                    End If
                Next
                If i = 1 Then
                    dgridviewprof.SetRowCellValue(j, "Default", "1")
                    profTable.AcceptChanges()
                End If
            End If

            btnApply.Enabled = True
            bolProfile = True
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try

    End Sub

#End Region

#Region "Function for getting Audit trail flags"

    ''' <summary>
    ''' Builds 15 "1"/"0" flags joined by "-" in a fixed order: Add, CheckedIn, CheckedOut, Copy,
    ''' Move, Moved2Trash, PerDeleted, Profile, Rename, Restore, Scanned, Version, View,
    ''' Subsettings, Audit. With everything ticked except Copy, it gives
    ''' "1-1-1-0-1-1-1-1-1-1-1-1-1-1-1". SaveAuditTrail passes this string to Save_AuditTrail. If
    ''' anything throws, the function returns Nothing.
    ''' </summary>
    Private Function GetAuditFlags() As String
        Dim strFlags As String
        Try
            If chkAdd.Checked() = True Then
                strFlags = "1" & "-"
            Else
                strFlags = "0" & "-"
            End If


            If chkCheckedin.Checked() = True Then
                strFlags = strFlags & "1" & "-"
            Else
                strFlags = strFlags & "0" & "-"
            End If

            If chkCheckedout.Checked() = True Then
                strFlags = strFlags & "1" & "-"
            Else
                strFlags = strFlags & "0" & "-"
            End If

            If chkCopy.Checked() = True Then
                strFlags = strFlags & "1" & "-"
            Else
                strFlags = strFlags & "0" & "-"
            End If

            If chkMove.Checked() = True Then
                strFlags = strFlags & "1" & "-"
            Else
                strFlags = strFlags & "0" & "-"
            End If

            If chkMoved2Trash.Checked() = True Then
                strFlags = strFlags & "1" & "-"
            Else
                strFlags = strFlags & "0" & "-"
            End If

            If chkPerDeleted.Checked() = True Then
                strFlags = strFlags & "1" & "-"
            Else
                strFlags = strFlags & "0" & "-"
            End If

            If chkProfile.Checked() = True Then
                strFlags = strFlags & "1" & "-"
            Else
                strFlags = strFlags & "0" & "-"
            End If

            If chkRename.Checked() = True Then
                strFlags = strFlags & "1" & "-"
            Else
                strFlags = strFlags & "0" & "-"
            End If

            If chkRestore.Checked() = True Then
                strFlags = strFlags & "1" & "-"
            Else
                strFlags = strFlags & "0" & "-"
            End If

            If chkScanned.Checked() = True Then
                strFlags = strFlags & "1" & "-"
            Else
                strFlags = strFlags & "0" & "-"
            End If

            If chkVersion.Checked() = True Then
                strFlags = strFlags & "1" & "-"
            Else
                strFlags = strFlags & "0" & "-"
            End If

            If chkView.Checked() = True Then
                strFlags = strFlags & "1" & "-"
            Else
                strFlags = strFlags & "0" & "-"
            End If

            If chkSubsettings.Checked() = True Then
                strFlags = strFlags & "1" & "-"
            Else
                strFlags = strFlags & "0" & "-"
            End If
            ' The last flag has no trailing dash, so the string is always 29 characters.
            If ChkAudit.Checked() = True Then
                strFlags = strFlags & "1"
            Else
                strFlags = strFlags & "0"
            End If


            Return strFlags
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Function

#End Region

End Class
