' Drives the scanner form's scan and cancel cycle, the enabled state of the scan settings, the
' release of the TWAIN source, and the loading of document profiles into a combo and a property
' grid. Most decisions depend on shared state: whether the form is appending to an existing file
' (blnApndflg or chkApndToFile), and which file or folder strPTag points at. cmdScan_Click is the
' hub. It starts a scan through ApndToFile or Scanning_Document, or it cancels by closing the
' scanner, undoing any checkout and resetting the form. GetProfile picks a profile id into strPFID
' and then calls FillProfileGrid_Data. The combo's own selection handler calls
' FillProfileGrid_Data as well.
Option Strict Off
Option Explicit On
Imports System.IO
Imports DevExpress.XtraEditors

Partial Public Class frmScanner
    Inherits DevExpress.XtraEditors.XtraForm

    'To Enable/Disable menu items based on mode
    Private Sub EnableDisableItems(ByVal mode As Integer)
        Try

            ' A mode of 1 locks every scan setting and both the new-file and append choices while
            ' a scan is in progress. Any other value leaves the new-file and append choices alone
            ' and rebuilds the enabled state of the other settings from the current file format,
            ' the chkscanUI check and the append mode.
            If mode = 1 Then
                cmbScanMode.Enabled = False
                cmbQuality.Enabled = False
                cmbFileFormat.Enabled = False
                cmbPaperSize.Enabled = False
                Me.chkNewFile.Enabled = False
                Me.chkApndToFile.Enabled = False
            Else
                ' File format index 0 forces scan mode to index 0 and locks it. Otherwise scan
                ' mode is editable only while chkscanUI is unchecked.
                If cmbFileFormat.SelectedIndex = 0 Then
                    cmbScanMode.SelectedIndex = 0
                    cmbScanMode.Enabled = False
                Else
                    If chkscanUI.Checked = False Then
                        cmbScanMode.Enabled = True
                    End If
                End If
                ' Formats above index 2 turn off and clear both multi-page and make-new-file and
                ' disable the page count. For example, index 3 clears both checks, while index 2
                ' keeps multi-page available.
                If cmbFileFormat.SelectedIndex > 2 Then
                    chkMultiplePage.Enabled = False
                    chkMultiplePage.Checked = False
                    chkMakeNewFile.Enabled = False
                    chkMakeNewFile.Checked = False

                    Me.spnNoOfPages.Enabled = False
                    Me.lblpages.Enabled = False
                Else

                    chkMultiplePage.Enabled = True
                    ' In append mode, make-new-file and the page count stay disabled. Otherwise
                    ' make-new-file follows the multi-page check, and the page spinner is enabled
                    ' only when make-new-file is already checked.
                    If blnApndflg = False And chkApndToFile.Checked = False Then
                        If chkMultiplePage.Checked = True Then
                            Me.chkMakeNewFile.Enabled = True
                            If Me.chkMakeNewFile.Checked = True Then
                                Me.spnNoOfPages.Enabled = True
                                Me.lblpages.Enabled = True
                            End If
                        Else
                            Me.chkMakeNewFile.Enabled = False
                        End If
                    Else
                        Me.chkMakeNewFile.Enabled = False
                        Me.spnNoOfPages.Enabled = False
                        Me.lblpages.Enabled = False
                    End If
                End If

                ' Quality and paper size come back only when chkscanUI is unchecked, while file
                ' format is always re-enabled in this branch.
                If chkscanUI.Checked = False Then

                    cmbQuality.Enabled = True
                    cmbPaperSize.Enabled = True
                End If
                cmbFileFormat.Enabled = True
            End If

        Catch ex As Exception
            ' Exceptions are reported only when Show_Error is set. Otherwise they are swallowed
            ' and the method simply stops at the failing step.
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Sub

    'To close the current scan device if any
    Private Sub CloseClearScanner()
        Try
            ' Teardown runs in TWAIN order: the data source is closed first, then the source
            ' manager tied to this form's window handle, then the manager is unloaded. DoEvents
            ' lets pending window messages from the driver be processed before the caller
            ' continues.
            EZTwain.CloseSource()
            EZTwain.CloseSourceManager(Me.Handle)
            EZTwain.UnloadSourceManager()
            Application.DoEvents()
        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Try

            ' On_Closing decides whether the close goes ahead, and its answer is kept in the
            ' form-level blnclose field.
            optimizeMemory()
            blnclose = On_Closing()

            If blnclose = True Then
                Me.Close()
            End If

        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    '===================================================================

    Private Sub UndoCheckout_fromScanner(ByVal strObjID As String, Optional ByVal strtemp As String = "")
        ' Declared outside the Try so the Finally block can dispose it even when an earlier step
        ' throws.
        Dim fbcmd1 As FirebirdSql.Data.Firebird.FbCommand
        Try
            Dim fbcmd As FirebirdSql.Data.Firebird.FbCommand


            ' Any value passed in strtemp is overwritten by the container filename for this file
            ' id. An unknown id makes ExecuteScalar return Nothing, and the resulting exception is
            ' caught below before any update runs.
            fbcmd = New FirebirdSql.Data.Firebird.FbCommand("select filename from container where fileid=@FILEID", fbcon)
            fbcmd.Parameters.Add(New FirebirdSql.Data.Firebird.FbParameter("@FILEID", strObjID))
            strtemp = fbcmd.ExecuteScalar.ToString
            fbcmd.Dispose()

            Dim strfilepath As String = GetPath(strObjID, strtemp, 0, Nothing)
            Dim arr As String() = strfilepath.Split(">")

            ' Clears the checkout flag for the file id, so IsCheckOut should no longer report this
            ' file as checked out.
            fbcmd1 = New FirebirdSql.Data.Firebird.FbCommand("Update container set CHECKOUTFLG='0'" & _
                                     "where fileid =@FILEID", fbcon)
            fbcmd1.Parameters.Add(New FirebirdSql.Data.Firebird.FbParameter("@FILEID", strObjID))
            fbcmd1.ExecuteNonQuery()

            ' The file deleted is the one named by the form-level strfladrs. The database update
            ' has already run by this point, so a failed delete leaves the flag cleared and the
            ' file in place.
            Dim targetFile As New FileInfo(strfladrs)

            targetFile.Delete()

        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
            If fbcmd1 IsNot Nothing Then
                fbcmd1.Dispose()
            End If
        End Try

    End Sub


    Private Sub cmdScan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdScan.Click


        Try
            ' The button works as a toggle keyed on its exact caption, ampersand included. "&Scan"
            ' starts a scan, and any other caption (set to "Ca&ncel" below) runs the cancel and
            ' reset path.
            If cmdScan.Text = "&Scan" Then
                WaitCursor()
                Application.DoEvents()
                ' Appending needs a target chosen in cmdFlName. With none, message A257 is shown,
                ' the settings are unlocked again and the handler exits before scanning. Otherwise
                ' the picker is locked so the target cannot change mid-scan.
                If blnApndflg = True Or chkApndToFile.Checked = True Then
                    If cmdFlName.Text = "" Then
                        XtraMessageBox.Show(Me, Message("A257"), strDPETitle, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                        EnableDisableItems(0)
                        cmdScan.Enabled = True
                        Exit Sub
                    Else
                        cmdFlName.Enabled = False
                    End If


                    ApndToFile()
                    ' Save is offered only if the append produced a preview image.
                    If pbxImagePreview.Image Is Nothing Then
                        cmdSave.Enabled = False
                    Else
                        cmdSave.Enabled = True
                    End If
                Else
                    ' A new file is scanned as multi-page or single-page according to
                    ' chkMultiplePage.
                    If chkMultiplePage.Checked = True Then
                        Scanning_Document(True) 'Multiple pages
                    Else
                        Scanning_Document(False)
                    End If

                End If
                ' After either scan path, the options are locked and the caption switches to
                ' cancel mode. With Option Strict Off, an unset Tag compares unequal to "blank",
                ' so Save is enabled unless the preview was explicitly tagged "blank".
                grpOptions.Enabled = False
                cmdScan.Text = "Ca&ncel"
                EnableDisableItems(1)
                If (pbxImagePreview.Tag = "blank") = False Then
                    cmdSave.Enabled = True
                End If
                ' Focus goes to Save when it can be used, so Enter saves. Otherwise it stays on
                ' Scan.
                If cmdSave.Enabled = True Then
                    cmdSave.Select()
                    cmdSave.Focus()
                Else
                    cmdScan.Focus()
                    cmdScan.Select()
                End If

            Else
                'Scanner cancelled
                grpOptions.Enabled = True
                ' Cancel path: the page count label is reset to 0, settings are unlocked with mode
                ' 0, and Save is disabled until the next scan.
                cmdScan.Text = "&Scan"
                Me.barbtnpagecount.Caption = "Total Page(s) scanned: " & 0
                EnableDisableItems(0)
                cmdSave.Enabled = False

                chkNewFile.Enabled = True
                chkApndToFile.Enabled = True
                chkApndToFile.Properties.ReadOnly = False
                ' The scanner is released before any checkout is undone, so the device is freed
                ' even if the database step fails.
                CloseClearScanner()

                ' In append mode, the last path segment of strFullParentIDPath is used as the file
                ' id. If IsCheckOut reports it as checked out, UndoCheckout_fromScanner clears the
                ' flag and deletes the local copy.
                If blnApndflg = True Or chkApndToFile.Checked = True Then
                    Dim strfile As String = Path.GetFileName(strFullParentIDPath)
                    Dim blnUndo As Boolean = False
                    If IsCheckOut(strfile, blnUndo) Then
                        UndoCheckout_fromScanner(Path.GetFileName(strFullParentIDPath))
                    End If
                    cmdFlName.Enabled = True

                End If
                cmbProfile.Enabled = True
                gdprofile.Enabled = True
                gvprofile.Columns(2).OptionsColumn.AllowEdit = True
                ' Multi-page, make-new-file and the page spinner are rebuilt directly from the
                ' format and the checks. The format index above 2 still rules out multi-page.
                If cmbFileFormat.SelectedIndex > 2 Then
                    chkMultiplePage.Enabled = False
                Else
                    chkMultiplePage.Enabled = True
                End If
                If chkMultiplePage.Checked = True Then
                    chkMakeNewFile.Enabled = True
                Else
                    chkMakeNewFile.Enabled = False
                End If
                If chkMakeNewFile.Enabled = True And chkMakeNewFile.Checked = True Then
                    spnNoOfPages.Enabled = True
                    lblpages.Enabled = True
                Else
                    spnNoOfPages.Enabled = False
                    lblpages.Enabled = False
                End If
                Application.DoEvents()
                ' The preview is always cleared. In append mode, the target, description, name,
                ' destination, profile list and grid are also emptied so no stale file data
                ' remains.
                pbxImagePreview.Image = Nothing
                pbxImagePreview.Refresh()
                If blnApndflg = True Or chkApndToFile.Checked = True Then
                    cmdFlName.Text = ""
                    txtdesc.Text = ""
                    txtFlname.Text = ""
                    cmdsaveto.Text = ""
                    cmbProfile.Properties.Items.Clear()
                    gdprofile.DataSource = DBNull.Value
                    gdprofile.Refresh()

                End If
                ' The form returns to new-file mode. The preview goes back to its fixed 12,12
                ' position and 368 by 585 size, and blnfstpg is set to True, ready for the next
                ' scan.
                chkNewFile.Checked = True
                blnApndflg = False

                pbxImagePreview.Location = New Point(12, 12)
                pbxImagePreview.Size = New Size(368, 585)
                blnfstpg = True
                ' Removes the temporary scan file kept in the Melranex folder under the user's
                ' application data, if one was written.
                If System.IO.File.Exists(System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & "\Melranex\" & strFiletosave) Then
                    Kill(System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & "\Melranex\" & strFiletosave)
                End If


            End If
        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
        End Try

    End Sub


    Private Sub GetProfile()
        Try

            Dim sel_Profname As String
            Dim fbcmd As FirebirdSql.Data.Firebird.FbCommand
            Dim fbcmd1 As FirebirdSql.Data.Firebird.FbCommand
            Dim fbrd As FirebirdSql.Data.Firebird.FbDataReader


            ' Append mode with a target: only the profiles linked to the file whose id follows the
            ' last backslash in strPTag are added to the combo. When several rows come back, the
            ' last row read supplies sel_Profname and strPFID.
            If blnApndflg = True Or chkApndToFile.Checked = True Then

                If strPTag <> "" Then

                    fbcmd = New FirebirdSql.Data.Firebird.FbCommand("select distinct pf.profileid, pf.profilename from profile pf, fileprofile fp where pf.profileid=fp.profileid and fp.fileid=@FILEID", fbcon)
                    fbcmd.Parameters.Add(New FirebirdSql.Data.Firebird.FbParameter("@FILEID", strPTag.Substring(strPTag.LastIndexOf("\") + 1)))
                    fbrd = fbcmd.ExecuteReader()
                    While (fbrd.Read())
                        sel_Profname = fbrd("PROFILENAME")
                        strPFID = fbrd("PROFILEID")
                        cmbProfile.Properties.Items.Add(New DataItem(fbrd("PROFILENAME"), fbrd("PROFILEID"), Nothing))

                    End While
                    fbrd.Close()
                    fbcmd.Dispose()
                Else
                    ' Append mode with no target: all profiles are listed and the first one is
                    ' selected. An empty profile table makes Items.Item(0) throw, which is caught
                    ' below.
                    fbcmd1 = New FirebirdSql.Data.Firebird.FbCommand("Select Profileid,Profilename from Profile ", fbcon)
                    fbrd = fbcmd1.ExecuteReader()
                    cmbProfile.Properties.Items.Clear()
                    While fbrd.Read()
                        cmbProfile.Properties.Items.Add(New DataItem(fbrd("PROFILENAME"), fbrd("PROFILEID"), Nothing))
                    End While

                    fbrd.Close()
                    fbcmd1.Dispose()

                    Dim _DataItem As DataItem = cmbProfile.Properties.Items.Item(0)
                    sel_Profname = _DataItem.ToString()
                    strPFID = _DataItem.GetData()


                End If
            Else
                If strPTag <> "" Then 'if inside folder or manage link 
                    'Refine and get the default profile
                    If InStr(strPTag, "\") Then
                        Asgn_def_Prof(strPTag.Substring(strPTag.LastIndexOf("\") + 1))
                        fbcmd = New FirebirdSql.Data.Firebird.FbCommand("select PF.profileid,PF.profilename from PROFILE PF, FOLDERPROFILE FP where PF.profileid = FP.PROFILEID AND FP.FOLDERID =@FOLDERID ORDER BY  FP.DEFAULTPROFILE ", fbcon)
                        fbcmd.Parameters.Add(New FirebirdSql.Data.Firebird.FbParameter("@FOLDERID", strPTag.Substring(strPTag.LastIndexOf("\") + 1)))
                    Else
                        Asgn_def_Prof(strPTag)
                        fbcmd = New FirebirdSql.Data.Firebird.FbCommand("select PF.profileid,PF.profilename from PROFILE PF, FOLDERPROFILE FP where PF.profileid = FP.PROFILEID AND FP.FOLDERID =@FOLDERID ORDER BY  FP.DEFAULTPROFILE ", fbcon)
                        fbcmd.Parameters.Add(New FirebirdSql.Data.Firebird.FbParameter("@FOLDERID", strPTag))
                    End If
                    ' Rows are sorted ascending by DEFAULTPROFILE and the loop keeps the last one,
                    ' so the profile with the highest DEFAULTPROFILE value wins. For example, rows
                    ' marked 0, 0 and 1 select the profile marked 1.
                    fbrd = fbcmd.ExecuteReader
                    While (fbrd.Read())
                        sel_Profname = fbrd("PROFILENAME")
                        strPFID = fbrd("PROFILEID")
                    End While
                    fbrd.Close()
                    fbcmd.Dispose()
                    ' The combo is then refilled with every profile, while the selection chosen
                    ' from the folder is kept.
                    fbcmd = New FirebirdSql.Data.Firebird.FbCommand("Select Profileid,Profilename from Profile ", fbcon)
                    fbrd = fbcmd.ExecuteReader
                    cmbProfile.Properties.Items.Clear()
                    While fbrd.Read()
                        cmbProfile.Properties.Items.Add(New DataItem(fbrd("PROFILENAME"), fbrd("PROFILEID"), Nothing))
                    End While

                    fbrd.Close()
                    fbcmd.Dispose()

                Else
                    ' With no folder or file tag, all profiles are listed and the first becomes
                    ' the selection.
                    fbcmd = New FirebirdSql.Data.Firebird.FbCommand("Select Profileid,Profilename from Profile ", fbcon)
                    fbrd = fbcmd.ExecuteReader
                    cmbProfile.Properties.Items.Clear()
                    While fbrd.Read()
                        cmbProfile.Properties.Items.Add(New DataItem(fbrd("PROFILENAME"), fbrd("PROFILEID"), Nothing))
                    End While

                    fbrd.Close()
                    fbcmd.Dispose()
                    Dim _DataItem As DataItem = cmbProfile.Properties.Items.Item(0)
                    sel_Profname = _DataItem.ToString()
                    strPFID = _DataItem.GetData()
                End If
            End If
            ' The combo text and the grid both use the selection made in whichever branch ran.
            ' FillProfileGrid_Data may also overwrite strPFID with the same id.
            cmbProfile.Text = sel_Profname
            FillProfileGrid_Data(strPFID)

        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
        End Try

    End Sub



    Private Sub cmbProfile_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbProfile.Leave


        Try

            ' Leaving the combo moves the grid's focus to the value column and sets the focused
            ' row handle to -99999, the same handle used after a profile is reloaded.
            gvprofile.FocusedColumn = gvprofile.Columns("DEFAULTVALUE")
            gvprofile.FocusedRowHandle = -99999
        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub cmbProfile_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbProfile.SelectedIndexChanged
        ' Declared outside the Try so the Finally block can dispose it. The early Exit Sub also
        ' passes through Finally, where the command is still Nothing and nothing is disposed.
        Dim fbcmd As FirebirdSql.Data.Firebird.FbCommand
        Dim strProfID As String
        Try
            ' Append to File clears the value (EditValue ""), which leaves no profile to fill.
            If cmbProfile.SelectedIndex < 0 Then Exit Sub

            ' The profile id is looked up by the selected name, with apostrophes doubled so the
            ' name stays a valid SQL literal. A name that matches no row makes ExecuteScalar
            ' return Nothing, and the resulting exception is caught below.
            fbcmd = New FirebirdSql.Data.Firebird.FbCommand("select profileid from profile where profilename='" & Replace(cmbProfile.SelectedItem.ToString, "'", "''") & "'", fbcon)

            strProfID = fbcmd.ExecuteScalar.ToString
            FillProfileGrid_Data(strProfID)
            gvprofile.FocusedRowHandle = -99999
            cmbtemp.Properties.Items.Clear()
        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
        Finally
            If fbcmd IsNot Nothing Then
                fbcmd.Dispose()
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds the "Prof" table in dsprofile and rebinds the grid. In append mode with a target,
    ''' it shows the values stored for that file, read-only. Otherwise it shows the chosen profile's
    ''' default values, editable, and records the profile id in strPFID.
    ''' </summary>
    Private Sub FillProfileGrid_Data(ByVal strProfID As String)

        ' The grid is unbound and the dataset cleared before the refill, and the grid is rebound
        ' to the new table afterwards.
        gdprofile.DataSource = Nothing

        Dim da As FirebirdSql.Data.Firebird.FbDataAdapter
        Dim strqry As String = ""
        Dim strParam As String = ""
        Dim fbCmd As New FirebirdSql.Data.Firebird.FbCommand()

        dsprofile.Clear()
        gdprofile.Refresh()
        Dim row As DataRow
        Try

            If blnApndflg = True Or chkApndToFile.Checked = True Then
                If strPTag <> "" Then
                    strqry = "select pr.PROPERTYID, pr.PROPERTYNAME, fp.PROPERTYVALUE, pr.DATATYPE from fileprofile fp, properties pr, profileproperties pp where fp.fileid= @ID and fp.propertyid=pr.propertyid and (pp.profileid=fp.profileid and pp.propertyid=fp.propertyid)"
                    strParam = strPTag.Substring(strPTag.LastIndexOf("\") + 1)
                Else
                    strqry = "select pr.PROPERTYID,pr.PROPERTYNAME, pp.DEFAULTVALUE, pr.DATATYPE from properties pr, profileproperties pp where pp.profileid=@ID and pp.propertyid = pr.propertyid"
                    strParam = strProfID
                    strPFID = strProfID

                End If
            Else
                strqry = "select pr.PROPERTYID,pr.PROPERTYNAME, pp.DEFAULTVALUE, pr.DATATYPE from properties pr, profileproperties pp where pp.profileid=@ID and pp.propertyid = pr.propertyid"
                strParam = strProfID
                strPFID = strProfID

            End If
            fbCmd.CommandText = strqry
            ' A single @ID parameter carries either the file id or the profile id, depending on
            ' which query was chosen above.
            fbCmd.Parameters.Add(New FirebirdSql.Data.Firebird.FbParameter("@ID", strParam))
            fbCmd.Connection = fbcon
            da = New FirebirdSql.Data.Firebird.FbDataAdapter(fbCmd)
            da.Fill(dsprofile, "Prof")

            For Each row In dsprofile.Tables("Prof").Rows
                ' For Date properties, the value in column 2 is passed through formatdate and
                ' reduced to its date part. Empty values are left as they are, since there is
                ' nothing to convert.
                If row("DATATYPE") = "Date" Then
                    If Not ((row(2).ToString Is Nothing) Or row(2).ToString = "") Then
                        row(2) = formatdate(row(2)).Date()
                    End If
                End If
            Next

            gdprofile.DataSource = dsprofile.Tables("Prof")
            ' Grid columns are mapped by position: 0 is the property id, 1 the name, 2 the value
            ' and 3 the data type. Only the value column's source field changes with the mode.
            gvprofile.Columns(0).FieldName = "PROPERTYID"
            gvprofile.Columns(1).FieldName = "PROPERTYNAME"
            If blnApndflg = True Or chkApndToFile.Checked = True Then
                If strPTag <> "" Then
                    With gvprofile
                        ' Naming column 2 "colValue" lets the code below address it the same way
                        ' whether it is bound to PROPERTYVALUE or DEFAULTVALUE.
                        .Columns(2).FieldName = "PROPERTYVALUE"
                        .Columns(2).Visible = True
                        .Columns(2).Caption = "Value"
                        .Columns(2).Name = "colValue"
                    End With
                Else
                    With gvprofile
                        .Columns(2).FieldName = "DEFAULTVALUE"
                        .Columns(2).Visible = True
                        .Columns(2).Caption = "Value"
                        .Columns(2).Name = "colValue"
                    End With
                End If
            Else
                With gvprofile
                    .Columns(2).FieldName = "DEFAULTVALUE"
                    .Columns(2).Visible = True
                    .Columns(2).Caption = "Value"
                    .Columns(2).Name = "colValue"
                End With
            End If
            gvprofile.Columns(3).FieldName = "DATATYPE"
            gvprofile.Columns("PROPERTYID").Visible = False
            gvprofile.Columns("DATATYPE").Visible = False
            gvprofile.Columns("PROPERTYNAME").Caption = "Property"

            If blnApndflg = True Or chkApndToFile.Checked = True Then
                If strPTag <> "" Then
                    ' Stored file values are shown read-only. Because the view-level Editable
                    ' setting is False here, the column-level AllowEdit on colValue below does not
                    ' make them editable.
                    gvprofile.OptionsBehavior.Editable = False
                Else
                    gvprofile.OptionsBehavior.Editable = True
                End If
            Else
                gvprofile.OptionsBehavior.Editable = True
            End If

            gvprofile.OptionsCustomization.AllowColumnMoving = False
            gvprofile.OptionsCustomization.AllowFilter = False

            'For appended profile properties the property name column
            'allowed the user to select, focus and resize it, distorting its display.
            gvprofile.Columns("PROPERTYNAME").OptionsColumn.AllowEdit = False
            gvprofile.Columns("PROPERTYNAME").OptionsColumn.AllowSize = True
            gvprofile.Columns("PROPERTYNAME").OptionsColumn.AllowFocus = False
            gvprofile.Columns.ColumnByName("colValue").OptionsColumn.AllowEdit = True
            gvprofile.Columns.ColumnByName("colValue").OptionsColumn.AllowFocus = True

            ' The name and value columns are given fixed widths of 42 and 85.
            gvprofile.Columns("PROPERTYNAME").Width = 42
            gvprofile.Columns.ColumnByName("colValue").Width = 85

            gdprofile.Refresh()
            gvprofile.RefreshData()
        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
        Finally
            'Earlier Connections and Commands were not disposed properly.
            dsprofile.Dispose()
            fbCmd.Dispose()
            da.Dispose()
        End Try
    End Sub

    Private Sub cmbFileFormat_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFileFormat.SelectedIndexChanged
        Try
            ' Applies the same scan-mode rule as EnableDisableItems: format index 0 locks scan
            ' mode at index 0.
            If cmbFileFormat.SelectedIndex = 0 Then
                cmbScanMode.SelectedIndex = 0
                cmbScanMode.Enabled = False
            Else
                If chkscanUI.Checked = False Then
                    cmbScanMode.Enabled = True
                End If
            End If
            ' Outside append mode, a format above index 2 clears and disables the multi-page
            ' options. Lower formats enable multi-page and make-new-file whether or not multi-page
            ' is checked, and enable the page spinner when make-new-file is checked.
            If blnApndflg = False And chkApndToFile.Checked = False Then
                If cmbFileFormat.SelectedIndex > 2 Then
                    chkMultiplePage.Enabled = False
                    chkMultiplePage.Checked = False
                    chkMakeNewFile.Enabled = False
                    chkMakeNewFile.Checked = False

                    spnNoOfPages.Enabled = False
                    lblpages.Enabled = False
                Else
                    chkMultiplePage.Enabled = True
                    If blnApndflg = False And chkApndToFile.Checked = False Then
                        chkMakeNewFile.Enabled = True
                        If chkMakeNewFile.Checked = True Then
                            spnNoOfPages.Enabled = True
                            lblpages.Enabled = True
                        End If
                    Else
                        chkMakeNewFile.Enabled = False
                        spnNoOfPages.Enabled = False
                        lblpages.Enabled = False
                    End If
                    If chkMakeNewFile.Checked = True Then
                        spnNoOfPages.Enabled = True
                        lblpages.Enabled = True
                    End If
                End If
            Else
                ' In append mode, only the two TIFF captions change anything, and they must match
                ' character for character, spacing included. LZW re-enables scan mode unless
                ' chkscanUI is checked, and Black & White locks it.
                If cmbFileFormat.SelectedItem.ToString = "TIFF- LZW (*.tif)" Then
                    If chkscanUI.Checked = True Then
                        Exit Sub
                    Else
                        cmbScanMode.Enabled = True
                    End If
                ElseIf cmbFileFormat.SelectedItem.ToString = "TIFF - Black & White (*.tif)" Then
                    cmbScanMode.Enabled = False
                End If
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
        End Try

    End Sub
End Class
