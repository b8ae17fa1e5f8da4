' Sets up the document-scanning form and holds the helpers that turn its settings into TWAIN
' calls. On load it fills the mode, paper, quality and format lists, selects the values read
' through getXml, creates a temp folder, and puts the form into append or new-file mode before
' loading profiles and the batch dataset. The list positions act as a contract: SetScanMode,
' SetPageSize, SetFileExtension and SetcmbFileFormatText all work from SelectedIndex, so the order
' of items in AddComboItems decides pixel type, resolution, paper size and extension.
' OpenClearScanner and WIAScanner query the default source, and CheckData must pass before a scan
' is saved.
Imports System.Data
Imports System.IO.Directory
Imports System.IO
Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraGrid
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid.Views
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository

Partial Public Class frmScanner
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Local Variables"
    ''' <summary>
    ''' Declared WithEvents so methods of this class can handle the object's events through Handles
    ''' clauses once an instance is assigned.
    ''' </summary>
    Dim WithEvents frmOpVault As frmOpenVault
    Dim WithEvents lkpEdit As LookUpEdit
#End Region

    ''' <summary>
    ''' Order matters here: AddComboItems must run before the SelectedItem assignments below,
    ''' because selecting an item that is not yet in the list has no effect. Any exception stops the
    ''' remaining setup and is shown only when Show_Error is set.
    ''' </summary>
    Private Sub frmScanner_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        optimizeMemory()
        Me.Text = strDPETitle.Trim + " - Document Scanning"
        Try
            LoadApplicationIcon(Me)
            ' Lets the form repaint after the icon change, before the slower scanner and config
            ' work.
            Application.DoEvents()
            EZTwain.SetAppTitle("Melranex")
            EZTwain.SetApplicationKey(0)
            ' The library's own error dialogs are turned off, so failures show up only through
            ' return values such as the OpenDefaultSource check in OpenClearScanner.
            EZTwain.SuppressErrorMessages(True)
            AddComboItems()
            SetScanParams()
            Application.DoEvents()

            ' Cleared first so it holds a value only when the append branch below assigns strPTag
            ' to it.
            strApndFileId = Nothing
            'Set Mode from config file 
            strMode = getXml("scanmode")
            ' The config text must match an item's text exactly. The quality items contain padding
            ' spaces, so a value that differs only in spacing selects nothing.
            cmbScanMode.SelectedItem = strMode 'default scan mode from config file
            'Set Quality from config file 
            strQuality = getXml("scanquality")
            cmbQuality.SelectedItem = strQuality 'default quality from config file
            'Set Paper Size from config file 
            strPaperSize = getXml("scanpapersize")
            cmbPaperSize.SelectedItem = strPaperSize 'default  papersize from config file
            'Set File format from config file 
            strFileFormat = getXml("scanfileformat")
            cmbFileFormat.SelectedItem = strFileFormat 'default  file format from config file
            ' Only the text "false", in any case, unchecks the box. Any other value, including an
            ' empty one, checks it.
            If getXml("WIA").ToLower = "false" Then
                chkscanUI.Checked = False
            Else
                chkscanUI.Checked = True
            End If

            If getXml("multipagefile").ToLower = "false" Then
                chkMultiplePage.Checked = False
            Else
                chkMultiplePage.Checked = True
            End If
            ' The page count is read from config only when new-file splitting is on. Otherwise it
            ' is forced to 0, and a non-numeric "noofpages" value makes CInt throw into the Catch.
            If getXml("makenewfile").ToLower = "false" Then
                chkMakeNewFile.Checked = False
                spnNoOfPages.Value = 0
            Else
                chkMakeNewFile.Checked = True
                spnNoOfPages.Value = CInt(getXml("noofpages"))
            End If

            intBrightness = getXml("scanbright")
            intThreshold = getXml("scanthreashold")
            intContrast = getXml("scancontrast")
            If getXml("skipblankpages").ToLower = False Then
                blnchkSkipBlnkPg = False
            Else
                blnchkSkipBlnkPg = True
            End If
            If getXml("correctcrookedpages").ToLower = False Then
                blnChkDeskew = False
            Else
                blnChkDeskew = True
            End If
            If getXml("duplexscan").ToLower = False Then
                blnDuplex = False
            Else
                blnDuplex = True
            End If
            'Ink Coverage
            dblInkCoverage = 0.02
            ' A working folder under the user's temp path is created on first use and reused after
            ' that.
            If Not (Exists(System.IO.Path.GetTempPath + "Melranex")) Then
                CreateDirectory(System.IO.Path.GetTempPath + "Melranex")
            End If
            'If get AppendStatus flag is true or False ... 
            If blnApndflg Then
                ' In append mode strSaveto holds the existing file's path. The visible name is the
                ' part after the last backslash, so "C:\docs\scan.pdf" shows as "scan.pdf".
                strfladrs = getXml("CheckoutPath")
                strfladrs = strfladrs + "\" + strSaveto
                cmbProfile.Enabled = False
                strApndFileId = strPTag
                cmdFlName.Text = strSaveto.Substring(strSaveto.LastIndexOf("\") + 1)
                cmdFlName.Properties.ReadOnly = True
                cmdFlName.Enabled = False
                cmdsaveto.Text = strSaveto
                cmdsaveto.Properties.ReadOnly = False
                cmdsaveto.Enabled = False
                ' SetcmbFileFormatText runs after the name and path fields are filled. It rebuilds
                ' the format list from the existing file's extension before the lock-down below.
                SetScanDetails_Apnd()
                SetcmbFileFormatText(strSaveto)
                ' The extension is compared in lower case, as in SetcmbFileFormatText.
                If System.IO.Path.GetExtension(cmdsaveto.Text).ToLower = ".pdf" Then
                    cmbFileFormat.Properties.ReadOnly = True
                    cmbFileFormat.Enabled = False
                ElseIf System.IO.Path.GetExtension(cmdsaveto.Text).ToLower = ".tif" Or System.IO.Path.GetExtension(cmdsaveto.Text).ToLower = ".tiff" Then
                    cmbFileFormat.Properties.ReadOnly = False
                    cmbFileFormat.Enabled = True
                End If

                ' The description comes from the container row whose fileid equals strPTag. If no
                ' row matches, ExecuteScalar returns Nothing, ToString throws, and the Catch skips
                ' the rest of the load.
                Dim cmdGetDesc As New FbCommand("select filedesc from container where fileid=@fileid", fbcon)
                cmdGetDesc.Parameters.Add("@fileid", strPTag)
                txtdesc.Text = cmdGetDesc.ExecuteScalar.ToString
                cmdGetDesc.Dispose() : cmdGetDesc = Nothing
                txtdesc.Enabled = False
                ' When appending, the new-file and page-splitting options are forced off, so the
                ' scan can only be added to the existing file.
                chkMakeNewFile.Checked = False
                chkMakeNewFile.Enabled = False
                spnNoOfPages.Enabled = False
                chkApndToFile.Checked = True
                chkApndToFile.Properties.ReadOnly = True
                chkNewFile.Enabled = False
                chkNewFile.Checked = False
            Else
                ' New-file mode uses the free-text name box instead of the read-only name field
                ' used for appends.
                chkNewFile.Checked = True
                lblProfile.Enabled = True
                txtFlname.Visible = True
                cmdFlName.Visible = False
                cmdSave.Enabled = False
                txtdesc.Enabled = True
                gdprofile.Enabled = True
            End If
            'Populate the list of Scanner Profiles
            GetProfile()
            If blnApndflg Then
                ' Column 2 of the profile grid can be edited only when creating a new file.
                ' GetProfile runs first so the column exists.
                gvprofile.Columns(2).OptionsColumn.AllowEdit = False
            Else
                gvprofile.Columns(2).OptionsColumn.AllowEdit = True
                chkNewFile.Focus()
            End If
            ' Save stays disabled in both modes until later actions enable it, and the save-to
            ' field is made read-only here regardless of the branch taken above.
            cmdSave.Enabled = False
            cmdsaveto.Properties.ReadOnly = True
            gvprofile.FocusedRowHandle = -99999
            'Dataset for Batch scan

            dsfile = myDataset()
            Application.DoEvents()
        Catch ex As Exception
            If Show_Error Then MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub SetcmbFileFormatText(ByVal strflname As String)
        Try
            ' The extension is everything from the last dot. A name with no dot gives index -1,
            ' Substring throws, and the list is left as it was. Extensions other than tif, tiff
            ' and pdf also leave the list unchanged.
            If strflname.Substring(strflname.LastIndexOf(".")).ToLower = ".tif" Or strflname.Substring(strflname.LastIndexOf(".")).ToLower = ".tiff" Then
                cmbFileFormat.Properties.Items.Clear()
                cmbFileFormat.Properties.Items.Add("TIFF - Black & White (*.tif)")
                cmbFileFormat.Properties.Items.Add("TIFF- LZW (*.tif)")
                ' Black & White mode (index 0) picks the Black & White TIFF entry, and any other
                ' mode picks LZW. Both entries keep indexes 0 and 1, which SetFileExtension maps
                ' to ".tif".
                If cmbScanMode.SelectedIndex = 0 Then
                    cmbFileFormat.SelectedIndex = 0
                Else
                    cmbFileFormat.SelectedIndex = 1
                End If
            ElseIf strflname.Substring(strflname.LastIndexOf(".")).ToLower = ".pdf" Then
                cmbFileFormat.Properties.Items.Clear()
                cmbFileFormat.Properties.Items.Add("TIFF - Black & White (*.tif)")
                cmbFileFormat.Properties.Items.Add("TIFF- LZW (*.tif)")
                ' The full six-item list is rebuilt so that PDF sits at index 2, the index both
                ' SelectedIndex = 2 and SetFileExtension expect for PDF.
                cmbFileFormat.Properties.Items.Add("PDF File (*.pdf)")
                cmbFileFormat.Properties.Items.Add("JPEG (*.jpg)")
                cmbFileFormat.Properties.Items.Add("Windows Bitmap File (*.bmp)")
                cmbFileFormat.Properties.Items.Add("Portable Network Graphics (*.png)")
                cmbFileFormat.SelectedIndex = 2
                cmbFileFormat.Enabled = False
            End If
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

#Region "Combo Items"
    Private Sub AddComboItems()
        Try
            'Add Scan Modes
            cmbScanMode.Properties.Items.Add("Black & White")
            cmbScanMode.Properties.Items.Add("Gray Scale")
            cmbScanMode.Properties.Items.Add("Color")
            'Add Paper A4 Letter Size
            cmbPaperSize.Properties.Items.Add("Paper A4 Letter")
            cmbPaperSize.Properties.Items.Add("Paper B5 Letter")
            cmbPaperSize.Properties.Items.Add("Paper US Letter")
            cmbPaperSize.Properties.Items.Add("Paper US Legal")
            cmbPaperSize.Properties.Items.Add("Paper A5")
            cmbPaperSize.Properties.Items.Add("Paper B4")
            cmbPaperSize.Properties.Items.Add("Paper B6")
            cmbPaperSize.Properties.Items.Add("Paper US Ledger")
            cmbPaperSize.Properties.Items.Add("Paper US Executive")
            cmbPaperSize.Properties.Items.Add("Paper A3")
            'Add Quality Df Dpi'ss
            cmbQuality.Properties.Items.Add("Fast                        100 DPI")
            cmbQuality.Properties.Items.Add("Normal                    150 DPI")
            cmbQuality.Properties.Items.Add("Good                       200 DPI")
            cmbQuality.Properties.Items.Add("Better                     300 DPI")
            cmbQuality.Properties.Items.Add("Best                        600 DPI")
            'Add file formats
            cmbFileFormat.Properties.Items.Add("TIFF - Black & White (*.tif)")
            cmbFileFormat.Properties.Items.Add("TIFF- LZW (*.tif)")
            cmbFileFormat.Properties.Items.Add("PDF File (*.pdf)")
            cmbFileFormat.Properties.Items.Add("JPEG (*.jpg)")
            cmbFileFormat.Properties.Items.Add("Windows Bitmap File (*.bmp)")
            cmbFileFormat.Properties.Items.Add("Portable Network Graphics (*.png)")

        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
#End Region

#Region "Set TWAIN Params"
    Private Sub SetScanParams()
        Try
            ' Shows the name of the TWAIN default source without opening it.
            lblSource.Text = EZTwain.DefaultSourceName.ToString
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the default source name contains "WIA". An empty name or an exception
    ''' leaves the initial False.
    ''' </summary>
    Private Function WIAScanner() As Boolean
        Try
            WIAScanner = False
            Dim DSname As String = EZTwain.DefaultSourceName.ToString
            If DSname = "" Then Exit Function
            If InStr(DSname, "WIA") > 0 Then
                WIAScanner = True
                Exit Function
            End If
        Catch ex As Exception
            If Show_Error Then MsgBox(ex.ToString)
        End Try
    End Function

    Private Function OpenClearScanner() As Boolean
        OpenClearScanner = False
        Try
            ' The source manager is loaded once, and blnSourceLoaded prevents reloading on later
            ' calls. Opening the manager against this form's handle happens on every call.
            If blnSourceLoaded = False Then
                EZTwain.LoadSourceManager()
            End If
            EZTwain.OpenSourceManager(Me.Handle)
            EZTwain.OpenDefaultSource()
            Application.DoEvents()
            blnSourceLoaded = True
            ' OpenDefaultSource is called a second time here, and the result of this call decides
            ' success. On failure the user is told and the function returns False.
            If EZTwain.OpenDefaultSource = False Then
                OpenClearScanner = False
                XtraMessageBox.Show(Me, Message("A49"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function
            End If
            OpenClearScanner = True
        Catch ex As Exception
            If Show_Error Then MsgBox(ex.ToString)
        End Try
    End Function

    Private Sub SetScanMode()

        Try
            ' An index of -1, with nothing selected, matches no case, so the device keeps its
            ' current pixel type or resolution.
            Select Case cmbScanMode.SelectedIndex

                Case 0 ' Black & White
                    EZTwain.SetPixelType(EZTwain.TWPT_BW)
                Case 1 ' Gray Scale
                    EZTwain.SetPixelType(EZTwain.TWPT_GRAY)
                Case 2 'Color
                    EZTwain.SetPixelType(EZTwain.TWPT_RGB)
            End Select
            Select Case cmbQuality.SelectedIndex
                Case 0
                    EZTwain.SetCurrentResolution(100)
                Case 1
                    EZTwain.SetCurrentResolution(150)
                Case 2
                    EZTwain.SetCurrentResolution(200)
                Case 3
                    EZTwain.SetCurrentResolution(300)
                Case 4
                    EZTwain.SetCurrentResolution(600)
            End Select
        Catch ex As Exception
            If Show_Error Then MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub SetPageSize()
        Try
            ' The chosen constant is stored in the shared intPaperSize field before it is applied
            ' to the device.
            Select Case cmbPaperSize.SelectedIndex
                Case 0
                    intPaperSize = EZTwain.TWSS_A4LETTER
                Case 1
                    intPaperSize = EZTwain.TWSS_B5LETTER
                Case 2
                    intPaperSize = EZTwain.TWSS_USLETTER
                Case 3
                    intPaperSize = EZTwain.TWSS_USLEGAL
                Case 4
                    intPaperSize = EZTwain.TWSS_A5
                Case 5
                    intPaperSize = EZTwain.TWSS_B4
                Case 6
                    intPaperSize = EZTwain.TWSS_B6
                Case 7
                    intPaperSize = EZTwain.TWSS_USLEDGER
                Case 8
                    intPaperSize = EZTwain.TWSS_USEXECUTIVE
                Case 9
                    intPaperSize = EZTwain.TWSS_A3
                Case Else
                    ' With no paper size selected, neither the device nor intPaperSize is changed.
                    Exit Sub
            End Select
            EZTwain.SetPaperSize(intPaperSize)
        Catch ex As Exception
            If Show_Error Then MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only after every check passes. Each failure shows a message and returns False,
    ''' and the checks run in order: preview image, file name rules, save-to path, then profile.
    ''' </summary>
    Private Function CheckData() As Boolean
        CheckData = False
        Try
            If pbxImagePreview.Image Is Nothing Then
                XtraMessageBox.Show(Me, Message("A36"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                cmdFlName.Focus()
                Exit Function
            End If

            ' Append mode validates the read-only name field. New-file mode validates the
            ' free-text box and also rejects a leading dot.
            If blnApndflg Or chkApndToFile.Checked Then 'Appending to a file FileName = cmdFlName, Save to = cmdSaveTo
                If cmdFlName.Text = "" Then
                    XtraMessageBox.Show(Me, Message("A257"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Function
                Else
                    ' A True result from Checkstring against the reserved file-name characters
                    ' rejects the name.
                    If Checkstring(cmdFlName.Text.Trim, "/\:*?""<>|") Then
                        XtraMessageBox.Show(Message("A77") + vbCrLf + "\/:*?<>| ", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Function
                    End If
                    If cmdFlName.Text.Trim.Length > 50 Then
                        XtraMessageBox.Show(Me, Message("A33") + " File name should not be more than 50 characters", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False
                    End If
                    ' The limit applies to the trimmed name plus the trimmed save-to path. For
                    ' example, a 40-character name with a 215-character path totals 255 and is
                    ' rejected.
                    Dim strchk As String = cmdFlName.Text.Trim + cmdsaveto.Text.Trim
                    If strchk.Length > 250 Then
                        XtraMessageBox.Show(Message("A33") + " The 'Save To' path should not be more than 250 characters", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False
                    End If
                End If
            Else 'Appending is not true or check AppendtoFile is not checked
                If Trim(txtFlname.Text) = "" Then 'filename
                    XtraMessageBox.Show(Me, Message("A52"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Function
                Else
                    If Checkstring(txtFlname.Text.Trim, "/\:*?""<>|") Then
                        XtraMessageBox.Show(Message("A77") + vbCrLf + "\/:*?<>| ", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Function
                    End If
                    If txtFlname.Text.Trim.Length > 50 Then
                        XtraMessageBox.Show(Me, Message("A33") + " File name should not be more than 50 characters", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False
                    End If
                    If Trim(txtFlname.Text).StartsWith(".") Then
                        XtraMessageBox.Show(Me, Message("A258"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Function
                    End If
                    Dim strchk As String = txtFlname.Text.Trim + cmdsaveto.Text.Trim
                    If strchk.Length > 250 Then
                        XtraMessageBox.Show(Message("A33") + " The 'Save To' path should not be more than 250 characters", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False
                    End If
                End If
            End If

            ' This check runs for both modes, after the name checks.
            If Trim(cmdsaveto.Text) = "" Then 'Save to folder path
                XtraMessageBox.Show(Me, Message("A53"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function
            End If
            If cmbProfile.Text = "" Then
                XtraMessageBox.Show(Me, Message("A270"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function
            End If
            CheckData = True
        Catch ex As Exception
            If Show_Error Then MsgBox(ex.ToString)
            ' Any exception here leaves the function returning False.
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Mapping the File extensions based on the File Format
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetFileExtension()
        Try
            ' The extension is added only when it is missing, so "scan1" at index 2 becomes
            ' "scan1.pdf". At index 3, both ".jpeg" and ".jpg" endings are kept. With no format
            ' selected, the name is left unchanged.
            Select Case cmbFileFormat.SelectedIndex
                Case 0, 1 'Modified Huffman 
                    If Not strFiletosave.EndsWith(".tif") Then strFiletosave += ".tif"
                Case 2 'PDF
                    If Not strFiletosave.EndsWith(".pdf") Then strFiletosave += ".pdf"
                Case 3 'JPEG
                    If Not strFiletosave.EndsWith(".jpeg") And Not strFiletosave.EndsWith(".jpg") Then strFiletosave += ".jpg"
                Case 4 ' Windows Bitmap
                    If Not strFiletosave.EndsWith(".bmp") Then strFiletosave += ".bmp"
                Case 5 'PNG
                    If Not strFiletosave.EndsWith(".png") Then strFiletosave += ".png"
            End Select
            ' The page-count caption is cleared each time the target extension is set.
            barbtnpagecount.Caption = ""
        Catch ex As Exception
            If Show_Error Then MsgBox(ex.ToString)
        End Try
    End Sub
#End Region

End Class
