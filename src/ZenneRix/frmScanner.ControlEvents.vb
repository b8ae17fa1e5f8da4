' Event handlers for a scanning form cover two modes: scanning into a new file, or appending to a
' PDF or TIFF already in the vault. Picking an append target runs a fixed order: release any
' earlier checkout, set CHECKOUTFLG on the container row, call EditFile, test-load the first page,
' then fill the form and reload the profile. Switching back to new-file mode undoes that checkout
' through strApndFileId and restores strPTag from strptag_org. The new-file and append checkboxes
' drive each other so that one of them stays checked. The profile grid gets formatted display text
' and a floating combo (cmbtemp) for editing text-type defaults.
#Region "Imports"
Imports Microsoft.VisualBasic.Compatibility
Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraGrid
Imports System.Data
Imports System.IO
Imports DevExpress.XtraGrid.Views
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports System.Drawing.Printing
Imports System.Configuration
Imports DevExpress.XtraEditors
Imports System.Reflection
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
#End Region

Partial Public Class frmScanner
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Common file for Scanner"

#Region "Text Box"
    ''' <summary>
    ''' Rejects typed characters that are not allowed in a file name: / \ : ? * &lt; &gt; % # | ~
    ''' and the double quote. Each matching Case body is empty, so control falls through to
    ''' e.Handled = True, which swallows the key. Any other character leaves through Case Else with
    ''' Handled left False, so the textbox accepts it.
    ''' </summary>
    Private Sub txtFileName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        Try
            Select Case Asc(e.KeyChar)
                Case 47, 92
                Case 58, 63
                Case 42, 60, 62
                Case 37, 35, 124, 126, 34
                    ' % # 
                Case Else
                    e.Handled = False
                    Exit Sub
            End Select
            e.Handled = True

        Catch Exp As Exception
            If Show_Error = True Then
                MessageBox.Show(Exp.ToString)
            End If
        End Try
    End Sub
#End Region

#Region "-- TextBox With Button --"

    ''' <summary>
    ''' Opens the vault picker and, when it returns OK with a .pdf, .tif or .tiff file, makes that
    ''' file the append target. It works out the local checkout path, marks the container row as
    ''' checked out and calls EditFile. It then checks that EZTwain can read the file before
    ''' changing the form. A failed load and an exception after the flag is set both undo the
    ''' checkout, so a failed pick does not leave the row locked.
    ''' </summary>
    Private Sub cmdflname_ButtonClick(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles cmdFlName.ButtonClick
        Dim objCheck As New clsCheckinCheckout
        Dim strSource As String
        ' Becomes True only after the CHECKOUTFLG update has run, so the Catch block rolls back
        ' only a checkout made by this click.
        Dim blnFlagged As Boolean = False
        Try
            frmOpVault = New frmOpenVault(True) ' Initialize Open Vault Form
            frmOpVault.blnfile = True           ' Set Nested Form Property
            If frmOpVault.ShowDialog() = DialogResult.OK Then
                If frmOpVault.strnamepath.ToLower.EndsWith(".pdf") Or frmOpVault.strnamepath.ToLower.EndsWith(".tif") Or frmOpVault.strnamepath.ToLower.EndsWith(".tiff") Then
                    strflnm = frmOpVault.strnamepath
                    ' Keeps only the text after the last backslash; for example
                    ' "Root\Docs\scan.pdf" becomes "scan.pdf", which is later shown in cmdFlName.
                    strflnm = strflnm.Substring(strflnm.LastIndexOf("\") + 1)
                    strFlNamePath = frmOpVault.strnamepath.ToString
                    strFullParentIDPath = frmOpVault.strfolid.ToString
                    cmdsaveto.Text = strFlNamePath
                    strfladrs = getXml("CheckoutPath")  'Find Checkout Path
                    ' With no CheckoutPath configured, a message is shown and the method returns
                    ' before any database or checkout change is made.
                    If strfladrs = "" Then
                        XtraMessageBox.Show(Me, Message("A260"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    Else
                        ' When the parent ID path, read from its second character, begins with
                        ' FD00000001, the full vault path is appended to the checkout folder
                        ' unchanged.
                        If strFullParentIDPath.Substring(1).StartsWith("FD00000001") Then
                            strfladrs = strfladrs & "\" & strFlNamePath
                        Else
                            ' The repository's root name (up to the first backslash) is not part of the checked-out path.
                            strfladrs = strfladrs & "\" & strFlNamePath.Substring(strFlNamePath.IndexOf("\") + 1)
                        End If

                    End If

                    ' A checkout held by an earlier pick in this form is released first, so that
                    ' at most one append file stays checked out by this form.
                    If strApndFileId IsNot Nothing Then
                        If IsCheckOut(strApndFileId, False) = True Then
                            UndoCheckout_fromScanner(strApndFileId, "")
                            strApndFileId = Nothing
                        End If
                    End If

                    ' The last segment of the parent ID path serves both as the append file id
                    ' and, below, as the new profile tag.
                    strApndFileId = Path.GetFileName(strFullParentIDPath)
                    strSource = strMainPath & strFullParentIDPath & IO.Path.GetExtension(strfladrs)

                    frmOpVault.Dispose()

                    ' If the file is already checked out, it is not flagged again; the Else branch
                    ' clears the selection and shows a message.
                    If IsCheckOut(strApndFileId, False) = False Then
                        Dim fbcommand As New FbCommand
                        fbcommand.CommandText = "Update container set CHECKOUTFLG='1' where fileid =@fileid"
                        ' The key is the 10 characters right after the last backslash of the
                        ' parent ID path, so that segment must be at least 10 characters long, or
                        ' Substring throws and the Catch runs with nothing flagged yet.
                        fbcommand.Parameters.Add("@fileid", strFullParentIDPath.Substring((strFullParentIDPath.LastIndexOf("\") + 1), 10))
                        fbcommand.Connection = fbcon
                        fbcommand.ExecuteNonQuery()
                        blnFlagged = True
                        fbcommand.Dispose()
                        ' The vault location is the parent ID path plus the extension taken from
                        ' the checkout path, e.g. "...\X" plus ".pdf".
                        objCheck.EditFile(strFullParentIDPath & Path.GetExtension(strfladrs), Path.GetFileName(strFlNamePath), True)
                        Application.DoEvents()
                        ' Test-loads page 0 of the checked-out file. A zero DIB handle means
                        ' EZTwain could not read it, so the checkout is undone and the method
                        ' returns with the form unchanged.
                        If strfladrs.ToLower.EndsWith(".pdf") Or strfladrs.ToLower.EndsWith(".tif") Or strfladrs.ToLower.EndsWith(".dcx") Or strfladrs.ToLower.EndsWith(".tiff") Then
                            EZTwain.DIB_SelectPageToLoad(0)
                            Hdib = EZTwain.DIB_LoadFromFilename(strfladrs)
                            If Hdib.Equals(IntPtr.Zero) Then
                                If strfladrs.ToLower.EndsWith(".pdf") Then
                                    XtraMessageBox.Show(Me, Message("A261"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Else
                                    XtraMessageBox.Show(Me, Message("A259"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If

                                UndoCheckout_fromScanner(Path.GetFileName(strFullParentIDPath), "")
                                strApndFileId = Nothing
                                EZTwain.DIB_Free(Hdib)
                                Exit Sub
                            End If
                            ' The handle was only needed for the readability test, so it is freed
                            ' straight away.
                            EZTwain.DIB_Free(Hdib)
                        End If
                        cmdFlName.Text = strflnm
                        cmdsaveto.Text = strFlNamePath
                        cmdsaveto.Enabled = False
                        SetScanDetails_Apnd()
                        SetcmbFileFormatText(cmdFlName.Text.Trim)
                        chkMultiplePage.Enabled = True
                        ' The previous profile tag is saved so that ChkNewFile_CheckedChanged can
                        ' restore it when the user goes back to new-file mode.
                        strptag_org = strPTag
                        strPTag = Path.GetFileName(strFullParentIDPath)
                        GetProfile()

                        ' The description is read for the same id that strPTag now holds. If no
                        ' row is found, ExecuteScalar returns Nothing and ToString throws, which
                        ' sends control to the Catch and rolls the checkout back.
                        fbcommand = New FbCommand("select filedesc from container where fileid=@fileid", fbcon)
                        fbcommand.Parameters.Add("@fileid", strPTag)


                        txtdesc.Text = fbcommand.ExecuteScalar.ToString
                        txtdesc.Enabled = False

                        fbcommand.Dispose()

                    Else
                        strApndFileId = Nothing
                        cmdFlName.Text = ""
                        XtraMessageBox.Show("File" & Message("A63"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    XtraMessageBox.Show(Message("A266"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

        Catch exp As Exception
            ' A checkout set by this click is undone, as the load-failure branch does.
            If blnFlagged = True Then
                UndoCheckout_fromScanner(Path.GetFileName(strFullParentIDPath), "")
                strApndFileId = Nothing
            End If
            If Show_Error = True Then
                MsgBox(exp.ToString)
            End If
        Finally
            ' Runs on every path, including the early Exit Sub branches, so the picker form is
            ' always disposed.
            If frmOpVault IsNot Nothing Then
                frmOpVault.Dispose()
            End If
        End Try
    End Sub

#End Region

#Region "-- DataGridview --"

    ''' <summary>
    ''' Formats two grid columns for display only; the underlying cell values are left unchanged.
    ''' </summary>
    Private Sub gvProfile_CustomColumnDisplayText(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventArgs) Handles gvprofile.CustomColumnDisplayText
        Try
            If e.Column Is gvprofile.Columns.ColumnByName("colValue") Then
                Dim strFieldType As String = gvprofile.GetRowCellValue(e.RowHandle, gvprofile.Columns("DATATYPE"))
                Dim TDate As Date = New Date
                ' Date-typed values are shown in the short date format of the current culture.
                ' Null or empty values keep their raw text because the method exits early.
                If strFieldType = "Date" Then
                    If Not IsDBNull(gvprofile.GetRowCellValue(e.RowHandle, e.Column)) AndAlso gvprofile.GetRowCellValue(e.RowHandle, e.Column) <> "" Then
                        TDate = gvprofile.GetRowCellValue(e.RowHandle, e.Column)
                    Else
                        Exit Sub
                    End If
                    e.DisplayText = TDate.ToShortDateString
                End If
            End If

            ' REQUIREDFIELD shows "Yes" only for the exact string "1". Any other value, including
            ' a null cell that converts to Nothing, shows "No".
            If e.Column Is gvprofile.Columns("REQUIREDFIELD") Then
                Dim ContStat As String = CType(gvprofile.GetRowCellValue(e.RowHandle, gvprofile.Columns("REQUIREDFIELD")), String)
                If ContStat = "1" Then
                    e.DisplayText = "Yes"
                Else
                    e.DisplayText = "No"
                End If
            End If

        Catch exp As Exception
            If Show_Error = True Then
                MsgBox(exp.ToString)
            End If
        End Try
    End Sub

#End Region

#Region "-- Check Changes --"
    ''' <summary>
    ''' Entering new-file mode unchecks append mode, swaps the file-name editor for the plain
    ''' textbox, and re-enables the description and format settings. Unchecking this box does not
    ''' leave both boxes off, because the Else branch checks append mode again.
    ''' </summary>
    Private Sub ChkNewFile_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkNewFile.CheckedChanged
        Try
            If chkNewFile.Checked = True Then
                chkApndToFile.Checked = False
                cmdFlName.Visible = False
                cmdFlName.Text = ""
                txtdesc.Text = ""
                cmdsaveto.Enabled = True

                txtFlname.Visible = True
                txtdesc.Enabled = True
                cmbFileFormat.Enabled = True
                ' Index 0 is the first format in the list built in ChkApndToFile_CheckedChanged,
                ' "TIFF - Black & White". For that format, scan mode is pinned to its first entry
                ' and locked.
                If cmbFileFormat.SelectedIndex = 0 Then
                    cmbScanMode.SelectedIndex = 0
                    cmbScanMode.Enabled = False
                Else
                    If chkscanUI.Checked = False Then
                        cmbScanMode.Enabled = True
                    End If
                End If

                If chkscanUI.Checked = False Then 'App is single System wide so Profile can be enabled only in Apnd mode Only
                    cmbPaperSize.Enabled = True
                    cmbQuality.Enabled = True
                End If
                ' Leaving append mode releases the file this form checked out when the append
                ' target was picked.
                If strApndFileId IsNot Nothing Then
                    If IsCheckOut(strApndFileId, False) = True Then
                        UndoCheckout_fromScanner(strApndFileId, "")
                        strApndFileId = Nothing
                    End If
                End If
                If strptag_org <> Nothing Then
                    strPTag = strptag_org
                End If
                ' With blnApndflg set, the save target and profile are cleared and reloaded from
                ' scratch. Otherwise strSaveto is restored only when a profile tag remains.
                If blnApndflg = True Then
                    cmdsaveto.Text = ""
                    strPTag = ""
                    cmbProfile.Properties.Items.Clear()
                    cmbProfile.Text = ""
                    dsprofile.Clear()
                    gvprofile.RefreshData()
                    GetProfile()
                Else
                    If strPTag <> "" Then
                        cmdsaveto.Text = strSaveto
                    Else
                        cmdsaveto.Text = ""
                    End If
                    GetProfile()
                End If

            Else
                chkApndToFile.Checked = True
            End If
        Catch exp As Exception
            If Show_Error = True Then
                MessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors ChkNewFile_CheckedChanged. Unchecking append forces new-file mode and rebuilds the
    ''' format list; checking it locks the profile, grid and save target so that only an existing
    ''' file can be chosen. Setting chkNewFile.Checked to False here re-enters the other handler,
    ''' whose Else branch sets this box to True again; since it is already True, no further event
    ''' fires.
    ''' </summary>
    Private Sub ChkApndToFile_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkApndToFile.CheckedChanged
        Try
            If chkApndToFile.Checked = False Then
                chkNewFile.Checked = True
                gvProfile.OptionsBehavior.Editable = True

                cmbFileFormat.Properties.Items.Clear()
                cmbFileFormat.Properties.Items.Add("TIFF - Black & White (*.tif)")
                cmbFileFormat.Properties.Items.Add("TIFF- LZW (*.tif)")
                cmbFileFormat.Properties.Items.Add("PDF File (*.pdf)")
                cmbFileFormat.Properties.Items.Add("JPEG (*.jpg)")
                cmbFileFormat.Properties.Items.Add("Windows Bitmap File (*.bmp)")
                cmbFileFormat.Properties.Items.Add("Portable Network Graphics (*.png)")
                ' The list is rebuilt each time, so the stored strFileFormat is selected again
                ' only if it matches one of these exact item strings.
                cmbFileFormat.SelectedItem = strFileFormat
                cmdsaveto.Properties.ReadOnly = False
                cmbFileFormat.Enabled = True
                cmbProfile.Properties.ReadOnly = False
                cmbProfile.Enabled = True
                chkMultiplePage.Enabled = True
                If chkMultiplePage.Checked = True Then
                    chkMakeNewFile.Enabled = True

                Else
                    chkMakeNewFile.Enabled = False
                End If
                If chkMakeNewFile.Checked = True Then
                    spnNoOfPages.Enabled = True
                    lblpages.Enabled = True
                    ' The page count comes from the "noofpages" setting; CInt throws if that value
                    ' is not numeric, and the Catch then reports the error.
                    spnNoOfPages.Value = CInt(getXml("noofpages"))
                End If
            Else
                chkApndToFile.Checked = True
                chkNewFile.Checked = False
                gvProfile.OptionsBehavior.Editable = False

                ' Profile rows are cleared because append mode uses the profile of the chosen
                ' file, which is loaded later through GetProfile.
                dsprofile.Clear()

                gvprofile.RefreshData()
                gdprofile.RefreshDataSource()

                cmdsaveto.Properties.ReadOnly = True
                If blnApndflg = False Then
                    cmdsaveto.Text = ""
                Else
                    cmdsaveto.Text = strSaveto
                End If
                cmbProfile.Properties.ReadOnly = True
                cmbProfile.Enabled = False
                cmbProfile.EditValue = ""

                cmdsaveto.Properties.ReadOnly = True
                cmdsaveto.Enabled = False
                cmdFlName.Visible = True
                cmdFlName.Properties.ReadOnly = True
                cmdFlName.Enabled = True
                txtFlname.Visible = False
                txtdesc.Enabled = False
                chkMakeNewFile.Checked = False
                chkMakeNewFile.Enabled = False
                spnNoOfPages.Enabled = False
                lblpages.Enabled = False
            End If

        Catch exp As Exception
            If Show_Error = True Then
                MessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub
#End Region


#Region "-- Change Scanneer / Advanced Setting Link--"

    ''' <summary>
    ''' Opens the TWAIN source picker and then shows whichever source is now the default.
    ''' </summary>
    Private Sub LnkChngScanner_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkChngScanner.Click
        Try
            EZTwain.SelectImageSource(Me.Handle)
            lblSource.Text = EZTwain.DefaultSourceName().ToString

            lnkChngScanner.Focus()

        Catch exp As Exception
            If Show_Error = True Then
                MsgBox(exp.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Passes the current image settings into the advanced settings dialog and copies them back
    ''' only when it closes with OK. Cancel leaves every field unchanged.
    ''' </summary>
    Private Sub lnkAdvSetting_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkAdvSetting.Click
        Try
            '\/============  TAKE IMAGE SETTINGS IF NEEDED USING EZTWAIN  ============\/
            objfrmAdvancedSettings = New frmAdvancedScanSettings(blnApndflg, intBrightness, intContrast, intThreshold, blnDuplex, blnchkSkipBlnkPg, blnChkDeskew, dblInkCoverage, cmbFileFormat.SelectedIndex)
            objfrmAdvancedSettings.ShowDialog()
            If objfrmAdvancedSettings.DialogResult = Windows.Forms.DialogResult.OK Then
                ' CheckState is combined with a Boolean using bitwise And, so any non-unchecked
                ' duplex state turns on multi-page, but only while that checkbox is enabled.
                If objfrmAdvancedSettings.chkduplex.CheckState And chkMultiplePage.Enabled Then
                    chkMultiplePage.Checked = True
                End If
                intBrightness = Convert.ToInt32(objfrmAdvancedSettings.spnBright.Value)
                intContrast = Convert.ToInt32(objfrmAdvancedSettings.spnContrast.Value)
                intThreshold = Convert.ToInt32(objfrmAdvancedSettings.spnThreshold.Value)
                blnDuplex = objfrmAdvancedSettings.chkduplex.Checked
                blnchkSkipBlnkPg = objfrmAdvancedSettings.chkSkipBlnkPg.Checked
                blnChkDeskew = objfrmAdvancedSettings.chkdeskew.Checked
                If blnchkSkipBlnkPg = True Then
                    ' The spinner holds a percentage, e.g. 5 becomes 0.05. When blank-page
                    ' skipping is off, the earlier coverage value is kept.
                    dblInkCoverage = Convert.ToDouble(objfrmAdvancedSettings.spnInkCoverage.Value / 100)
                End If

            End If
            objfrmAdvancedSettings.Dispose()

        Catch exp As Exception
            If Show_Error = True Then
                MsgBox(exp.ToString)
            End If
        End Try
    End Sub

#End Region


    ''' <summary>
    ''' Returns whether the form may close. Only a pending scan (the scan button reading
    ''' "Ca&amp;ncel" while Save is enabled) asks the user to confirm. If an exception occurs, the
    ''' function ends without a Return and yields False.
    ''' </summary>
    Private Function On_Closing() As Boolean
        Try
            If cmdScan.Text = "Ca&ncel" And cmdSave.Enabled = True Then

                If XtraMessageBox.Show(Me, Message("A262"), strDPETitle, _
                                        MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return True
            End If
        Catch exp As Exception
            If Show_Error = True Then
                MessageBox.Show(exp.ToString)
            End If
        End Try
    End Function


    ''' <summary>
    ''' KeyData must equal Enter exactly, so Enter pressed with a modifier key does not trigger the
    ''' link.
    ''' </summary>
    Private Sub LnkChngScanner_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lnkChngScanner.KeyDown
        Try
            If e.KeyData = Keys.Enter Then
                LnkChngScanner_Click(sender, e)
            End If
        Catch exp As Exception
            If Show_Error = True Then
                MessageBox.Show(exp.ToString)
            End If
        End Try

    End Sub

    Private Sub lnkAdvSetting_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lnkAdvSetting.KeyDown
        Try
            If e.KeyData = Keys.Enter Then
                lnkAdvSetting_Click(sender, e)
            End If
        Catch exp As Exception
            If Show_Error = True Then
                MessageBox.Show(exp.ToString)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' cmbtemp is placed over a grid cell at fixed coordinates, so it is hidden whenever the grid
    ''' scrolls and the cell moves.
    ''' </summary>
    Private Sub gvprofile_TopRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gvprofile.TopRowChanged
        Try
            cmbtemp.Visible = False

        Catch exp As Exception
            If Show_Error = True Then
                MessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub

    Private Sub gvprofile_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gvprofile.MouseWheel
        Try
            cmbtemp.Visible = False
        Catch exp As Exception
            If Show_Error = True Then
                MessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' When the focused row is a Text property and the DEFAULTVALUE column has focus, a combo is
    ''' filled with that property's allowed values and placed over the cell. Any other focus hides
    ''' the combo.
    ''' </summary>
    Private Sub gvprofile_FocusedRowChanged(ByVal sender As Object, ByVal e As FocusedRowChangedEventArgs) Handles gvprofile.FocusedRowChanged
        Try
            If gvprofile.Columns.Count = 0 Then
                Exit Sub
            Else
                If gvprofile.FocusedColumn Is gvprofile.Columns("DEFAULTVALUE") And gvprofile.GetRowCellValue(gvprofile.FocusedRowHandle, gvprofile.Columns("DATATYPE")) = "Text" Then
                    Dim proname As String = gvprofile.GetRowCellValue(gvprofile.FocusedRowHandle, gvprofile.Columns("PROPERTYNAME"))
                    Dim ssql As String
                    Dim data As System.Data.DataSet
                    Dim da As FirebirdSql.Data.Firebird.FbDataAdapter
                    Dim fire_cmd As FbCommand
                    cmbtemp.Properties.Items.Clear()
                    ' Single quotes in the property name are doubled so that the name stays inside
                    ' the SQL string literal.
                    ssql = "select  pid,propertyvalue from propertyvalue where propertyid= (select propertyid from properties where propertyname='" & Replace(proname, "'", "''") & "')"
                    fire_cmd = New FbCommand(ssql, fbcon)
                    da = New FbDataAdapter(fire_cmd)
                    data = New DataSet("ProValue")
                    da.Fill(data, "ProValue")
                    For i As Integer = 0 To data.Tables(0).Rows.Count - 1
                        cmbtemp.Properties.Items.Add(data.Tables(0).Rows(i)(1))
                    Next
                    ssql = "select propertyid, defaultvalue from profileproperties where propertyid= (select propertyid from properties where propertyname='" & Replace(proname, "'", "''") & "')order by defaultvalue"
                    Dim fire_cmdP As FbCommand
                    Dim daP As FbDataAdapter
                    fire_cmdP = New FbCommand(ssql, fbcon)
                    daP = New FbDataAdapter(fire_cmdP)
                    data = New DataSet("ProValueDef")
                    daP.Fill(data, "ProValueDef")
                    For i As Integer = 0 To data.Tables("ProValueDef").Rows.Count - 1
                        ' Null or empty defaults are skipped. The inner loop can only exit through
                        ' Continue For, so it depends on ChkExists returning True once the value
                        ' has been added. This also stops duplicates of values already in the
                        ' list.
                        Do While Not ((data.Tables("ProValueDef").Rows(i)(1) Is DBNull.Value) Or data.Tables("ProValueDef").Rows(i)(1).ToString = "")
                            If ChkExists(data.Tables("ProValueDef").Rows(i)(1).ToString) Then
                                Continue For
                            End If
                            cmbtemp.Properties.Items.Add(data.Tables("ProValueDef").Rows(i)(1))
                        Loop
                    Next
                    data.Dispose()

                    fire_cmd.Dispose()
                    da.Dispose()
                    daP.Dispose()
                    ' The combo starts with the cell's current default, and its width matches the
                    ' visible width of the DEFAULTVALUE column.
                    cmbtemp.EditValue = gvprofile.GetRowCellValue(gvprofile.FocusedRowHandle, gvprofile.Columns("DEFAULTVALUE")).ToString
                    cmbtemp.Width = gvprofile.Columns("DEFAULTVALUE").VisibleWidth
                    Dim _Info As GridViewInfo = GetGridViewInfo(gvprofile)
                    ' The cell at column index 2 of the focused row gives the bounds. Its
                    ' coordinates are relative to the grid, so the grid control's location is
                    ' added to place the combo on the form.
                    Dim r As Rectangle = _Info.GetGridCellInfo(gvprofile.FocusedRowHandle, 2).Bounds
                    cmbtemp.Location = _
                        New Point(r.X + gdprofile.Location.X, _
                                  r.Y + gdprofile.Location.Y)
                    cmbtemp.Visible = True
                    cmbtemp.Focus()
                Else
                    cmbtemp.Visible = False
                    Exit Sub
                End If
            End If
        Catch exp As Exception
            If Show_Error = True Then
                MessageBox.Show(exp.ToString)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Reads the non-public fViewInfo field of GridView through reflection to get the layout
    ''' information used to position cmbtemp. If the field is missing or the read fails, the
    ''' exception is caught and the function returns Nothing.
    ''' </summary>
    Public Function GetGridViewInfo(ByVal view As GridView) As GridViewInfo
        Try
            Dim pi As FieldInfo = GetType(GridView).GetField("fViewInfo", BindingFlags.NonPublic Or BindingFlags.Instance)
            Return DirectCast(pi.GetValue(view), GridViewInfo)
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function


#End Region

End Class
