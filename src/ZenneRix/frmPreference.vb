' Preferences dialog backed by a Firebird connection (fbcon) and an XML settings store reached
' through getXml and editXml. It deletes and edits property and profile records through grids, and
' reloads the shared datasets fbdstprop and fbdstprof after each change so the bound grids stay
' current. setcheckcontrol builds the check-out and check-in controls at run time, so
' SetOptionCheckinout and SaveCheckinout only work after it has run; otherwise the control fields
' are Nothing and the access fails inside their Try blocks. On OK, btnok_Click saves only the
' sections whose flags are set, and a changed check-out folder makes TransferFile move every
' checked-out file to the new folder. Exceptions are caught in each method and shown only when
' Show_Error is set.
Imports System.IO
Imports System.Management
Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Columns
Imports System.Configuration.Install
Imports System.ServiceProcess

Partial Public Class frmPref
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Global declaration"
#End Region


#Region "Property section"


    ''' <summary>
    ''' Following procedure is used to delete the property if it is not available
    ''' in any cabinet
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDelPrur_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelPrur.Click
        Try
            ' The delete only goes ahead when the button's Tag equals 1; any other Tag makes the
            ' click do nothing.
            If btnDelPrur.Tag = 1 Then
                If dgridViewPrur.SelectedRowsCount > 0 Then
                    Dim intpropid As Integer
                    ' Column 0 of the focused row holds the property id, converted to Integer
                    ' before it is put into the SQL text.
                    intpropid = CInt(dgridViewPrur.GetRowCellValue(dgridViewPrur.FocusedRowHandle, dgridViewPrur.Columns(0)))
                    Dim result As Integer
                    ' Counts how many profile links still use this property, so a property in use
                    ' by a profile is never deleted.
                    Dim command As New FbCommand("select count(PROPERTYID) from  Profileproperties where propertyid= " & intpropid, fbcon)
                    Try
                        ' A DBNull result is mapped to 0, which is then treated as "not used by
                        ' any profile".
                        result = IIf(IsDBNull(command.ExecuteScalar), 0, command.ExecuteScalar)
                        ' Any non-zero count, for example 2 profile links, shows the warning and
                        ' leaves the property in place.
                        If Not result = 0 Then
                            XtraMessageBox.Show(Message("A39"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            command.Dispose()
                            Exit Sub
                        Else
                            ' The default button is No (Button2), so pressing Enter on the prompt
                            ' does not delete.
                            If XtraMessageBox.Show(Message("A37") & " Property?", strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                                Dim cmd As New FbCommand("Delete from Properties where PROPERTYID=" & intpropid, fbcon)
                                cmd.ExecuteNonQuery()
                                cmd.Dispose()
                                ' The dataset is cleared before Fill so the reload replaces the
                                ' grid's rows instead of adding duplicates next to the old ones.
                                fbdapprop = New FbDataAdapter("Select PROPERTYID,PROPERTYNAME, PROPERTYDESC,DATATYPE from PROPERTIES", fbcon)
                                fbdstprop.Clear()
                                fbdapprop.Fill(fbdstprop, "PROPERTIES")
                                fbdapprop.Dispose()
                            End If
                        End If
                    Catch ex As Exception
                        If Show_Error Then MessageBox.Show(ex.ToString)
                    End Try
                    command.Dispose()
                End If
            End If
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Following procedure is used to edit properties to each cabinet  and cabinets
    ''' property list 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgridPfgr_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgridPfgr.DoubleClick
        Try

            Dim aHitInfo As New DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo
            ' Converts the current mouse position into the grid's client coordinates so the hit
            ' test finds what was double-clicked; sender is expected to be the grid control.
            aHitInfo = dgridViewPfgr.CalcHitInfo(IIf(TypeOf sender Is Control, CType(sender, Control), Nothing).PointToClient(Control.MousePosition))
            ' Only a double-click on a data cell opens the editor; headers, blank space and row
            ' indicators are ignored.
            If aHitInfo.HitTest.ToString = "RowCell" Then
                If Me.dgridPfgr.Tag = 1 Then
                    If dgridViewPfgr.SelectedRowsCount > 0 Then
                        ' The profile dialog receives the value 2 and the id taken from column 0
                        ' of the focused row.
                        Dim ofrmProfile As New frmAddProfile(2, dgridViewPfgr.GetRowCellValue(dgridViewPfgr.FocusedRowHandle, dgridViewPfgr.Columns(0)))
                        ofrmProfile.Text = strDPETitle & " - Edit Profile"
                        ' The dialog result is not used; the profile list is reloaded whatever the
                        ' user chose.
                        If ofrmProfile.ShowDialog = Windows.Forms.DialogResult.OK Then
                        End If
                        ofrmProfile.Dispose()
                        fbdapprof = New FbDataAdapter("Select PROFILEID,PROFILENAME,PROFILEDESC from PROFILE", fbcon)
                        fbdstprof.Clear()
                        fbdapprof.Fill(fbdstprof, "PROFILE")
                        fbdapprof.Dispose()
                    End If
                End If
            End If
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Following procedure is used to edit property
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgridPrur_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgridPrur.DoubleClick
        Try
            Dim aHitInfo As New DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo
            aHitInfo = dgridViewPrur.CalcHitInfo(IIf(TypeOf sender Is Control, CType(sender, Control), Nothing).PointToClient(Control.MousePosition))
            If aHitInfo.HitTest.ToString = "RowCell" Then
                If Me.dgridPrur.Tag = 1 Then
                    If dgridViewPrur.SelectedRowsCount > 0 Then
                        ' Both buttons are disabled while the edit dialog is open and enabled
                        ' again after the property list has been reloaded.
                        btnEditPrur.Enabled = False
                        btnDelPrur.Enabled = False
                        Dim ofrmProp As New frmAddProperties(2, dgridViewPrur.GetRowCellValue(dgridViewPrur.FocusedRowHandle, dgridViewPrur.Columns(0)))
                        ofrmProp.Text = strDPETitle & " - Edit Property"
                        If ofrmProp.ShowDialog = Windows.Forms.DialogResult.OK Then
                        End If
                        ofrmProp.Dispose()
                        ' The property list is reloaded the same way as after a delete, so changes
                        ' made in the dialog appear in the grid.
                        fbdapprop = New FbDataAdapter("Select PROPERTYID,PROPERTYNAME, PROPERTYDESC,DATATYPE from PROPERTIES", fbcon)
                        fbdstprop.Clear()
                        fbdapprop.Fill(fbdstprop, "PROPERTIES")
                        fbdapprop.Dispose()
                        btnEditPrur.Enabled = True
                        btnDelPrur.Enabled = True
                    End If
                End If
            End If
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
#End Region

#Region "Preference Option creation"
    ''' <summary>
    ''' Following procedure is used to set the controls for check in out only available in the professional version
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setcheckcontrol()
        Try
            ' The two groups are placed at fixed coordinates inside pnlPref: Check Out at y=8 with
            ' height 160, and Check In at y=175, just below it (8 + 160 leaves a gap of 7).
            grpCout = New DevExpress.XtraEditors.GroupControl
            grpCout.Size = New System.Drawing.Size(400, 160)
            grpCout.Location = New System.Drawing.Point(8, 8)
            grpCout.Text = "Check Out"
            Me.pnlPref.Controls.Add(grpCout)

            Dim lblcout As New Label
            lblcout.Location = New System.Drawing.Point(8, 24)
            lblcout.Size = New System.Drawing.Size(192, 16)
            lblcout.Text = "User following as defaults:"
            grpCout.Controls.Add(lblcout)

            ' The check boxes, text box and Browse button are stored in form fields because
            ' SetOptionCheckinout, SaveCheckinout and the event handlers use them later.
            chkDont = New DevExpress.XtraEditors.CheckEdit
            chkDont.Location = New System.Drawing.Point(8, 136)
            chkDont.Properties.Caption = "Don't show dialog box upon check out"
            chkDont.Size = New System.Drawing.Size(232, 18)
            grpCout.Controls.Add(chkDont)

            btnBrowse = New DevExpress.XtraEditors.SimpleButton
            btnBrowse.Location = New System.Drawing.Point(208, 109)
            btnBrowse.Size = New System.Drawing.Size(75, 25)
            btnBrowse.Text = "Browse"
            grpCout.Controls.Add(btnBrowse)

            Dim lblout As New Label
            lblout.Location = New System.Drawing.Point(10, 88)
            lblout.Size = New System.Drawing.Size(192, 16)
            lblout.Text = "Check out to folder:"
            grpCout.Controls.Add(lblout)

            txtPath = New DevExpress.XtraEditors.TextEdit
            txtPath.Location = New System.Drawing.Point(15, 109)
            txtPath.Size = New System.Drawing.Size(184, 22)
            grpCout.Controls.Add(txtPath)

            chkOfile = New DevExpress.XtraEditors.CheckEdit
            chkOfile.Location = New System.Drawing.Point(8, 42)
            chkOfile.Properties.Caption = "Open file in associated program"
            chkOfile.Size = New System.Drawing.Size(192, 18)
            grpCout.Controls.Add(chkOfile)

            chkSub = New DevExpress.XtraEditors.CheckEdit
            chkSub.Location = New System.Drawing.Point(8, 65)
            chkSub.Properties.Caption = "Include files in subfolders when checking out folders"
            chkSub.Size = New System.Drawing.Size(272, 18)
            grpCout.Controls.Add(chkSub)

            grpCin = New DevExpress.XtraEditors.GroupControl
            grpCin.Location = New System.Drawing.Point(8, 175)
            grpCin.Size = New System.Drawing.Size(400, 120)
            grpCin.Text = "Check In"
            Me.pnlPref.Controls.Add(grpCin)

            chkUpdate = New DevExpress.XtraEditors.CheckEdit
            chkUpdate.Location = New System.Drawing.Point(8, 83)
            chkUpdate.Properties.Appearance.Options.UseTextOptions = True
            chkUpdate.Properties.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            chkUpdate.Properties.AutoHeight = False
            chkUpdate.Properties.Caption = "Keep files checked out (Updates files to repository without checking them in)"
            chkUpdate.Size = New System.Drawing.Size(336, 32)
            grpCin.Controls.Add(chkUpdate)

            chkVersion = New DevExpress.XtraEditors.CheckEdit
            chkVersion.Location = New System.Drawing.Point(8, 42)
            chkVersion.Properties.Caption = "Create new version upon check in"
            chkVersion.Size = New System.Drawing.Size(192, 18)
            grpCin.Controls.Add(chkVersion)

            chkDelete = New DevExpress.XtraEditors.CheckEdit
            chkDelete.Location = New System.Drawing.Point(8, 65)
            chkDelete.Properties.Caption = "Delete files from check out folders when checking out folder"
            chkDelete.Size = New System.Drawing.Size(272, 18)
            grpCin.Controls.Add(chkDelete)

            Dim lblin As New Label
            lblin.Location = New System.Drawing.Point(8, 24)
            lblin.Size = New System.Drawing.Size(192, 16)
            lblin.Text = "User following as defaults:"
            grpCin.Controls.Add(lblin)
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
#End Region

#Region "Save click"
    ''' <summary>
    ''' Following procedure is used to save the settings 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnok.Click
        Try
            ' Each flag decides whether one section is saved, so a section whose flag is not set
            ' keeps its stored values.
            If blngen = True Then
                setgensetting()
            End If
            If blncheck = True Then
                SaveCheckinout()
            End If
            If blnrep = True Then
                setrepsetting()
            End If
            If blnCDBurning = True Then
                SaveCDBurningPreferences()
            End If
            ' The form closes after the save calls; the save routines catch their own errors, so a
            ' failed save does not keep the dialog open.
            Me.Close()
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

#End Region

#Region "Checkout&Checkin preference"
    Private Sub SaveCheckinout()
        Try
            ' Each check box is saved as "Y" or "N" under its own key, the format that
            ' SetOptionCheckinout reads back.
            If chkOfile.Checked = True Then
                editXml("CheckoutOpen", "Y")
            Else
                editXml("CheckoutOpen", "N")
            End If
            If chkSub.Checked = True Then
                editXml("CheckoutSubFld", "Y")
            Else
                editXml("CheckoutSubFld", "N")
            End If
            ' The old path is read before it is overwritten so that TransferFile can still find
            ' the files in the old folder.
            Dim strPrevPath As String = getXml("CheckoutPath")
            editXml("CheckoutPath", txtPath.Text.Trim)
            ' The comparison ignores case, so "C:\Out" and "c:\out" count as the same folder and
            ' no files are moved.
            If StrComp(strPrevPath, txtPath.Text.Trim, CompareMethod.Text) <> 0 Then
                TransferFile(strPrevPath)
            End If
            ' A checked chkDont is stored as ShowCheckout "Y".
            If chkDont.Checked = True Then
                editXml("ShowCheckout", "Y")
            Else
                editXml("ShowCheckout", "N")
            End If
            If chkVersion.Checked = True Then
                editXml("CheckinNewVersion", "Y")
            Else
                editXml("CheckinNewVersion", "N")
            End If
            ' Delete and Update exclude each other. If both are checked, the Update block runs
            ' last and wins: CheckinDelete is first set to Y with Update N, then Update is set to
            ' Y and Delete to N.
            If chkDelete.Checked = True Then
                editXml("CheckinDelete", "Y")
                editXml("CheckinUpdate", "N")
            Else
                editXml("CheckinDelete", "N")
            End If
            If chkUpdate.Checked = True Then
                editXml("CheckinUpdate", "Y")
                editXml("CheckinDelete", "N")
            Else
                editXml("CheckinUpdate", "N")
            End If
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    Private Sub TransferFile(ByVal strPrevPath As String)
        Dim fbCmd As New FbCommand
        Dim fbdr As FbDataReader = Nothing
        Try
            fbCmd.Connection = fbcon
            ' Only rows whose CHECKOUTFLG is '1' are visited, so only files that are currently
            ' checked out are moved.
            fbCmd.CommandText = "SELECT FILENAME,FILEID from CONTAINER where CHECKOUTFLG ='1' "
            fbdr = fbCmd.ExecuteReader
            While fbdr.Read
                ' A NULL FILENAME ends the whole transfer, not just this row; the Finally block
                ' still closes the reader.
                If IsDBNull(fbdr("FILENAME")) Then Exit Sub
                ' The path returned by GetPath is split on ">" and the second part is used as the
                ' relative location under both folders. For example, "Docs\a.txt" moves from
                ' old\Docs\a.txt to new\Docs\a.txt.
                Dim strSplit() As String = Split(GetPath(fbdr("FILEID"), fbdr("FILENAME"), 0, Nothing), ">")
                If strSplit.Length > 0 Then
                    ' The part before the last backslash is the file's subfolder. It is created
                    ' under the new folder first, because File.Move does not create missing
                    ' directories.
                    If Not Directory.Exists(txtPath.Text & "\" & strSplit(1).Trim.Substring(0, strSplit(1).LastIndexOf("\"))) Then
                        Directory.CreateDirectory(txtPath.Text & "\" & strSplit(1).Trim.Substring(0, strSplit(1).LastIndexOf("\")))
                    End If
                    ' File.Move throws when the source file is missing or the target already
                    ' exists; that exception leaves the loop, so the remaining files stay in the
                    ' old folder.
                    File.Move(strPrevPath & "\" & strSplit(1), txtPath.Text.Trim & "\" & strSplit(1))
                End If

            End While
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        Finally
            ' Closing the reader here also covers the early Exit Sub and any exception thrown
            ' during the loop.
            If fbdr IsNot Nothing Then fbdr.Close()
            fbCmd.Dispose()
        End Try
    End Sub
    'set prefenence for check in and possibilities of the user selection
    Private Sub SetOptionCheckinout()
        Try
            Dim strVal As String
            strVal = getXml("CheckoutOpen")
            ' An empty value, Nothing or "n" in any case unchecks the box, and "y" checks it; any
            ' other stored value leaves the check box as it was.
            If strVal = "" Or strVal Is Nothing Or StrComp(strVal, "n", CompareMethod.Text) = 0 Then
                chkOfile.Checked = False
            ElseIf StrComp(strVal, "y", CompareMethod.Text) = 0 Then
                chkOfile.Checked = True
            End If
            strVal = getXml("CheckoutSubFld")
            If strVal = "" Or strVal Is Nothing Or StrComp(strVal, "n", CompareMethod.Text) = 0 Then
                chkSub.Checked = False
            ElseIf StrComp(strVal, "y", CompareMethod.Text) = 0 Then
                chkSub.Checked = True
            End If
            strVal = getXml("CheckoutPath")
            ' A stored path of "n" is treated the same as no path and clears the text box.
            If strVal = "" Or strVal Is Nothing Or StrComp(strVal, "n", CompareMethod.Text) = 0 Then
                txtPath.Text = ""
            Else
                txtPath.Text = strVal.Trim
            End If
            strVal = getXml("ShowCheckout")
            If strVal = "" Or strVal Is Nothing Or StrComp(strVal, "n", CompareMethod.Text) = 0 Then
                chkDont.Checked = False
            ElseIf StrComp(strVal, "y", CompareMethod.Text) = 0 Then
                chkDont.Checked = True
            End If
            strVal = getXml("CheckinNewVersion")
            If strVal = "" Or strVal Is Nothing Or StrComp(strVal, "n", CompareMethod.Text) = 0 Then
                chkVersion.Checked = False
            ElseIf StrComp(strVal, "y", CompareMethod.Text) = 0 Then
                chkVersion.Checked = True
            End If
            strVal = getXml("CheckinDelete")
            ' For CheckinDelete and CheckinUpdate, any value other than empty or "n" checks the
            ' box, unlike the earlier keys, which need "y".
            If strVal = "" Or strVal Is Nothing Or StrComp(strVal, "n", CompareMethod.Text) = 0 Then
                chkDelete.Checked = False
            Else
                chkDelete.Checked = True
            End If
            strVal = getXml("CheckinUpdate")
            If strVal = "" Or strVal Is Nothing Or StrComp(strVal, "n", CompareMethod.Text) = 0 Then
                chkUpdate.Checked = False
            Else
                ' Setting Checked raises the CheckedChanged handlers. If both delete and update
                ' are stored as set, checking chkUpdate here unchecks chkDelete, so at most one
                ' ends up checked.
                chkUpdate.Checked = True
            End If
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Following procedure is used to brows the folder to  check outs
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim ofolderbrows As New FolderBrowserDialog
        Try
            If ofolderbrows.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' If the dialog is cancelled, the text box keeps its current path; any exception
                ' from the dialog is swallowed without a message.
                If ofolderbrows.SelectedPath Is Nothing Then
                    Exit Sub
                Else
                    Me.txtPath.Text = ofolderbrows.SelectedPath.Trim
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Checking Delete clears Update so the two options cannot both be selected in the dialog;
    ''' unchecking it does not change Update.
    ''' </summary>
    Private Sub chkDelete_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDelete.CheckedChanged
        Try
            If chkDelete.Checked = True Then
                chkUpdate.Checked = False
            End If
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' This mirrors the Delete handler. Checking Update clears Delete, which matches the rule
    ''' SaveCheckinout applies when it writes the two keys.
    ''' </summary>
    Private Sub chkUpdate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUpdate.CheckedChanged
        Try
            If chkUpdate.Checked = True Then
                chkDelete.Checked = False
            End If
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

#End Region

End Class
