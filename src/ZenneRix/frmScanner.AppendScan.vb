' Scans pages from a TWAIN source through EZTwain and appends them to the existing file at
' strfladrs, showing each page in pbxImagePreview, and fills the container and profile data sets
' for saving. ApndToFile drives the scan: setCompression, setbrithrescontra and SetScanMode
' configure the driver, BeginMultipageFile opens the target, Acquire is called in a loop, and each
' page is written or set aside as blank before EndMultipageFile closes the file. setbrithrescontra
' stores the values it sends to the driver in intbright, intContr and intThresh, and the acquire
' loop reapplies them to each image in software. Fill_FilesInfo uses CheckPropertyExists on the
' shared fbcon connection, inserting a text property value only when no case-insensitive match
' exists. The check-box handlers keep the page-count controls consistent with the multipage and
' append options.
Imports System
Imports System.Drawing
Imports System.Data.OleDb
Imports System.IO
Imports Microsoft.Win32
Imports System.Drawing.Imaging
Imports System.Drawing.Color
Imports System.Collections
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList.Columns
Imports System.Drawing.Drawing2D
Imports DevExpress.XtraEditors
Imports System.ServiceProcess
Imports DevExpress.XtraGrid
Imports DevExpress.Utils
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraPrintingLinks
Imports DevExpress.XtraGrid.Columns
Imports System.Runtime.InteropServices
Imports FirebirdSql.Data.Firebird

Partial Public Class frmScanner
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Every exit returns False: the explicit Return statements, Exit Function and the Catch all
    ''' leave the default value, so callers learn nothing from the result. The Finally block runs on
    ''' each of those exits, so controls, cursor and the TWAIN source manager are always restored
    ''' there and not at each return point.
    ''' </summary>
    Private Function ApndToFile() As Boolean
        Try
            Dim strFileFormat As String
            Dim intImageType As Integer
            Dim BlbError As Long
            Dim hbmDib As IntPtr
            Dim oldImage As Image
            If blnApndflg = False Then
                Dim intNoOfpages As Integer
                ' Outside append mode the target file is probed first; -1 means EZTwain could not
                ' read a page count from it, so the user is told, any checkout IsCheckOut reports
                ' on that file is undone, and no scan starts.
                intNoOfpages = EZTwain.DIB_GetFilePageCount(strfladrs)
                If intNoOfpages = -1 Then
                    DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A259"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Dim CheckedFile As String = Path.GetFileName(strFullParentIDPath)
                    Dim CheckedOut As Boolean = False
                    Dim userName As String
                    If IsCheckOut(CheckedFile, CheckedOut) = True Then

                        UndoCheckout_fromScanner(System.IO.Path.GetFileName(strFullParentIDPath), "")

                    End If
                    Return False
                End If
            End If

            ' EnableDisableItems(1) puts the form into its scanning state; the
            ' EnableDisableItems(0) in Finally reverses it on every exit.
            EnableDisableItems(1)
            BarbtnStatusbar.Caption = "Scanning ..."
            WaitCursor()
            ' Lets the new caption and wait cursor paint before the TWAIN calls block the UI
            ' thread.
            System.Windows.Forms.Application.DoEvents()
            EZTwain.LogFile(1)
            ' nScanState is 4 when the driver's own UI is shown and 5 when it is hidden, the TWAIN
            ' states for an open and an enabled source. The acquire loop keeps going while
            ' EZTwain.State is above this value, meaning more transfers are pending.
            nScanState = CShort(IIf(chkscanUI.Checked, 4, 5))
            EZTwain.SetHideUI(chkscanUI.Checked = False)

            ' With the append flag set, pages written by DibWritePage are added to the existing
            ' content of strfladrs. The flag is set again after each source opens.
            EZTwain.SetFileAppendFlag(True)

            If chkMultiplePage.Checked = True Then
                EZTwain.SetMultiTransfer(True)
            Else
                EZTwain.SetMultiTransfer(False)
            End If
            EZTwain.DIB_SelectPageToLoad(0)
            ' Compression is chosen from the file-format and scan-mode combos before any source is
            ' opened; see setCompression for the mapping.
            setCompression()

            If chkscanUI.Checked = False Then
                setbrithrescontra()
                SetScanMode()
            End If
            '//Check what format the current file is (TIFF vs PDF singlepdf etc)
            intImageType = EZTwain.FormatOfFile(strfladrs)

            ' Maps the file-format combo index to a temporary file suffix, for single-page scans
            ' only; index 3 also sets JPEG quality to 75.
            If chkMultiplePage.Checked = False Then

                If cmbFileFormat.SelectedIndex = 0 Or cmbFileFormat.SelectedIndex = 1 Then
                    strFileFormat = "_tmpScan.tif"
                Else
                    If cmbFileFormat.SelectedIndex = 2 Then
                        strFileFormat = "_tmpScan.pdf"
                    Else
                        If cmbFileFormat.SelectedIndex = 3 Then
                            strFileFormat = "_tmpScan.jpg"
                            EZTwain.SetJpegQuality(75)
                        Else
                            If cmbFileFormat.SelectedIndex = 4 Then
                                strFileFormat = "_tmpScan.bmp"
                            Else
                                If cmbFileFormat.SelectedIndex = 5 Then
                                    strFileFormat = "_tmpscan.png"

                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' Each pass opens the default source and begins the multipage file again. A second
            ' pass happens only through GoTo OpenSource, after the user asks to scan another batch
            ' and the source has been closed. When OpenDefaultSource returns False the loop ends
            ' and message A49 is shown.
            While EZTwain.OpenDefaultSource() = True
                lblSource.Text = EZTwain.DefaultSourceName().ToString

                EZTwain.SetFileAppendFlag(True)
                '//start the scan
                intptrScan = EZTwain.BeginMultipageFile(strfladrs)
                ' Multipage mode asks for an unlimited transfer count (-1) with automatic feeding
                ' from the document feeder; single-page mode asks for exactly one transfer with
                ' the feeder off.
                If chkMultiplePage.Checked = True Then
                    EZTwain.SetMultiTransfer(True)

                    EZTwain.SetXferCount(-1)
                    EZTwain.SetAutoFeed(True)
                    EZTwain.SelectFeeder(True)
                    EZTwain.SetAutoScan(True)
                Else
                    EZTwain.SetMultiTransfer(False)
                    EZTwain.SetXferCount(1)
                    EZTwain.SetAutoFeed(False)
                    EZTwain.SelectFeeder(False)
                    EZTwain.SetAutoScan(False)
                End If

                ' The capability settings are sent again here because a source is now open.
                If chkscanUI.Checked = False Then
                    SetScanMode()
                    SetPageSize()
                End If

                If chkscanUI.Checked = False Then
                    setbrithrescontra()
                    SetScanMode()
                End If

                If blnChkDeskew = True Then
                    EZTwain.SetAutoDeskew(1)
                Else
                    EZTwain.SetAutoDeskew(0)
                End If

                If blnChkDuplex = True Then
                    EZTwain.EnableDuplex(True)
                Else
                    EZTwain.EnableDuplex(False)
                End If
                System.Windows.Forms.Application.DoEvents()

                Dim rs As System.Drawing.Rectangle
                Dim myValue As String
                Do
                    ' //SWITCH BACK TO Bitonal colors for TIFF
                    If cmbFileFormat.SelectedIndex = 0 Then
                        EZTwain.SetCurrentPixelType(EZTwain.TWPT_BW)
                    End If
                    ' Acquire returns a DIB handle, or IntPtr.Zero when nothing was transferred,
                    ' in which case the page is neither written nor previewed.
                    Hdib = EZTwain.Acquire(Me.Handle)

                    ' When the driver UI is hidden, the stored settings are applied to the image
                    ' in software: scan mode 0 uses intThresh, the other modes use intbright and
                    ' intContr.
                    If chkscanUI.Checked = False Then
                        If cmbScanMode.SelectedIndex = 0 Then
                            EZTwain.DIB_SimpleThreshold(Hdib, intThresh)
                        Else
                            EZTwain.DIB_AdjustBC(Hdib, intbright, intContr)
                        End If
                    End If

                    ' In single-page mode the source is disabled right after its one transfer.
                    If chkMultiplePage.Checked = False Then EZTwain.DisableSource()

                    If Hdib.Equals(IntPtr.Zero) = False Then
                        blnvarFlg = False

                        If Not (pbxImagePreview.Image Is Nothing) Then
                            pbxImagePreview.Image.Dispose()
                        End If

                        ' With blank-page skipping on, only pages that DIB_IsBlank judges
                        ' non-blank at dblInkCoverage are written and counted. A blank page is
                        ' still previewed with a marker from ImglstScan1 drawn over it, and
                        ' blnBlnkPg is set so later steps can replace the marker.
                        If blnchkSkipBlnkPg = True Then

                            If EZTwain.DIB_IsBlank(Hdib, dblInkCoverage) = False Then
                                WritePageResult = EZTwain.DibWritePage(Hdib)

                                intPageCount += 1

                                BarbtnPagecount.Caption = "Total Page" + "(s)" + " " + intPageCount.ToString

                                ' FromHbitmap copies the GDI bitmap into a managed image, so the
                                ' DIB section can be deleted straight away.
                                Dim hdibdisp As System.IntPtr = EZTwain.DIB_ToDibSection(Hdib)
                                pbxImagePreview.Image = System.Drawing.Image.FromHbitmap(hdibdisp)
                                DeleteObject(hdibdisp)
                                DeleteObject(Hdib)

                            Else

                                blnBlnkPg = True
                                Dim hdibdisp As System.IntPtr = EZTwain.DIB_ToDibSection(Hdib)
                                Dim drawImage As Image = Image.FromHbitmap(hdibdisp)
                                ' oldImage keeps the blank page's bitmap so the closing steps can
                                ' draw the second marker from Imglstscan2 onto the same image.
                                oldImage = drawImage
                                Try
                                    Dim gr As Graphics = Graphics.FromImage(drawImage)
                                    gr.DrawImage(ImglstScan1.Images(0), New Rectangle(50, 50, 1100, 130))

                                    pbxImagePreview.Image = drawImage

                                    gr.Dispose()
                                Catch ex As Exception
                                    If Show_Error = True Then MsgBox(ex.ToString)
                                    ' If drawing the marker fails, the preview shows the unmarked
                                    ' blank page instead.
                                    pbxImagePreview.Image = oldImage
                                Finally
                                    DeleteObject(hdibdisp)
                                    DeleteObject(Hdib)
                                End Try
                            End If
                        Else

                            ' With skipping off, every acquired page is written and counted.
                            WritePageResult = EZTwain.DibWritePage(Hdib)
                            intPageCount += 1
                            BarbtnPagecount.Caption = "Total Page" + "(s)" + " " + intPageCount.ToString
                            Dim hdibdisp As System.IntPtr = EZTwain.DIB_ToDibSection(Hdib)
                            pbxImagePreview.Image = System.Drawing.Image.FromHbitmap(hdibdisp)
                            DeleteObject(hdibdisp)
                            DeleteObject(Hdib)
                        End If

                    End If
                    '//if we are only scanning 1 page, close the datasource now
                    '//otherwise just leave it running
                    If chkMultiplePage.Checked = False Then
                        EZTwain.EndMultipageFile()
                        Try

                            If blnBlnkPg = True Then
                                Dim gr1 As Graphics = Graphics.FromImage(oldImage)
                                gr1.DrawImage(Imglstscan2.Images(0), New Rectangle(50, 50, 1200, 180))
                                pbxImagePreview.Image = oldImage

                                blnBlnkPg = False
                                gr1.Dispose()
                            End If
                        Catch ex As Exception
                            If Show_Error = True Then MsgBox(ex.ToString)
                        End Try

                        System.Windows.Forms.Application.DoEvents()

                        optimizeMemory()
                        intptrScan = 0
                        EZTwain.CloseSource()

                        Return False
                    Else
                        ' Once State falls to nScanState the feeder has no more transfers; with
                        ' the UI hidden that is state 5. The user then chooses between finishing
                        ' (No) and another batch (Yes). Yes closes the source and jumps to the end
                        ' of the While, which reopens the default source and resumes appending to
                        ' the same file.
                        If EZTwain.State <= nScanState Then
                            'prompt the user to scan another page
                            If DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A50"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                                Exit Do
                            Else
                                'IF THE USERS PRESSES "YES"
                                'if another datasource is available, use it...
                                EZTwain.CloseSource()
                                GoTo OpenSource
                            End If
                        End If
                    End If

                Loop While EZTwain.State > nScanState

                ' The preview Tag is "blank" only when intPageCount is exactly 1 and the last page
                ' was set aside as blank.
                EZTwain.EndMultipageFile()
                If intPageCount = 1 And blnBlnkPg = True Then
                    pbxImagePreview.Tag = "blank"
                Else
                    pbxImagePreview.Tag = "notblank"
                End If

                Try
                    If blnBlnkPg = True Then
                        Dim gr2 As Graphics = Graphics.FromImage(oldImage)
                        gr2.DrawImage(Imglstscan2.Images(0), New Rectangle(50, 50, 100, 10))
                        pbxImagePreview.Image = oldImage

                        blnBlnkPg = False
                        gr2.Dispose()
                    End If
                Catch ex As Exception
                    If Show_Error = True Then MsgBox(ex.ToString)
                End Try
                System.Windows.Forms.Application.DoEvents()

                optimizeMemory()
                intptrScan = 0
                Exit Function
OpenSource:
            End While

            ' Reached only when OpenDefaultSource returns False.
            DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A49"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            EZTwain.EndMultipageFile()

            System.Windows.Forms.Application.DoEvents()

            optimizeMemory()
            EnableDisableItems(0)
            intptrScan = 0
        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
        Finally
            ' Runs after every Return and Exit Function as well as after errors. Save is enabled
            ' only if some page reached the preview, and the source, source manager and its
            ' library are closed and unloaded in that order.
            EnableDisableItems(0)
            Me.Cursor = System.Windows.Forms.Cursors.Default
            If pbxImagePreview.Image Is Nothing = False Then cmdSave.Enabled = True
            EZTwain.CloseSource()
            EZTwain.CloseSourceManager(Me.Handle)

            EZTwain.UnloadSourceManager()

            optimizeMemory()
        End Try
    End Function


    ''' <summary>
    ''' Scan modes 1 and 2 use brightness and contrast, each scaled by 20, so a setting of 3 becomes
    ''' 60. Other modes use a threshold of intThreshold * 5.1 + 50, so 10 becomes 101. The same
    ''' values are kept for the software pass in ApndToFile.
    ''' </summary>
    Private Sub setbrithrescontra()
        Try
            '*****//If other scan  mode is color then set brightness & contrast
            '*****//Else set threshold
            If (cmbScanMode.SelectedIndex = 1 Or cmbScanMode.SelectedIndex = 2) Then
                EZTwain.SetBrightness(intBrightness * 20)
                intbright = intBrightness * 20
                EZTwain.SetContrast(intContrast * 20)
                intContr = intContrast * 20
            Else
                EZTwain.SetThreshold(intThreshold * 5.1 + 50)
                intThresh = intThreshold * 5.1 + 50
            End If
            '*****
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Format index 1 chooses compression 5 for the pixel type matching the scan mode (mode 2 RGB,
    ''' 0 black-and-white, 1 gray). Format index 0 always uses black-and-white with compression 4,
    ''' and other formats set no TIFF compression.
    ''' </summary>
    Private Sub setCompression()
        Try
            If (cmbFileFormat.SelectedIndex = 1) Then
                If (cmbScanMode.SelectedIndex = 2) Then
                    EZTwain.SetTiffCompression(EZTwain.TWPT_RGB, 5)
                Else
                    If (cmbScanMode.SelectedIndex = 0) Then
                        EZTwain.SetTiffCompression(EZTwain.TWPT_BW, 5)
                    Else
                        If (cmbScanMode.SelectedIndex = 1) Then
                            EZTwain.SetTiffCompression(EZTwain.TWPT_GRAY, 5)
                        End If
                    End If
                End If
            End If
            If (cmbFileFormat.SelectedIndex = 0) Then
                EZTwain.SetTiffCompression(EZTwain.TWPT_BW, 4)
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the Container table, then adds one profile entry per row of gvprofile. With a file
    ''' list, each name is resolved under the Melranex folder in the temp path and gets its list
    ''' index as file ID. Without one, the single file strFiletosave is added with the current
    ''' intFileid.
    ''' </summary>
    Private Sub Fill_FilesInfo(Optional ByVal lstFiles As System.Collections.ArrayList = Nothing)
        Try
            Dim cmdinsPro As FbCommand
            Dim strDay As String
            Dim strMonth As String
            Dim datVal As Date
            Dim strYear As String
            Dim nID As Integer
            dsfile.Tables("Container").Rows.Clear()
            If Not lstFiles Is Nothing Then
                For intLoop = 0 To lstFiles.Count - 1
                    strFName = lstFiles(intLoop)
                    strFPath = (Path.GetTempPath & "Melranex") & "\" & lstFiles(intLoop)
                    strFName = strFPath.Substring(strFPath.LastIndexOf("\") + 1)
                    ' FileLen throws if the file is missing; the Catch then ends the whole method,
                    ' so later files and all profile rows are skipped.
                    strFsize = FileLen((Path.GetTempPath & "Melranex") & "\" & lstFiles(intLoop))
                    intFileid = intLoop
                    FillContainer(intFileid, strFName, strFPath, strFsize, "\File")
                Next
            Else
                strFName = cmdFlName.Text.Trim
                strFPath = Path.GetTempPath & "Melranex\" & strFiletosave
                strFName = strFPath.Substring(strFPath.LastIndexOf("\") + 1)
                strFsize = FileLen(Path.GetTempPath & "Melranex\" & strFiletosave)
                FillContainer(intFileid, strFName, strFPath, strFsize, "\File")
            End If

            intLoop = 0
            ' Date defaults are rewritten as MM/dd/yyyy, with single-digit months and days given a
            ' leading zero. Non-empty text defaults that are not yet in PROPERTYVALUE are
            ' inserted, and other data types pass their display text through unchanged.
            For intLoop = 0 To gvprofile.RowCount - 1
                strColProfileID = gvprofile.GetRowCellValue(intLoop, gvprofile.Columns("PROPERTYID"))
                If gvprofile.GetRowCellValue(intLoop, gvprofile.Columns("DATATYPE")) = "Date" Then
                    If IsDBNull(gvprofile.GetRowCellValue(intLoop, gvprofile.Columns("DEFAULTVALUE"))) Then
                        strPFVal = ""
                    Else
                        If gvprofile.GetRowCellValue(intLoop, gvprofile.Columns("DEFAULTVALUE")) = "" Then
                            strPFVal = ""
                        Else
                            strPFVal = gvprofile.GetRowCellValue(intLoop, gvprofile.Columns("DEFAULTVALUE"))
                            datVal = New Date()
                            datVal = strPFVal
                            strMonth = (datVal.Month).ToString
                            strYear = (datVal.Year).ToString
                            strDay = (datVal.Day).ToString

                            If (datVal.Month) < 10 Then
                                strMonth = "0" & CStr(datVal.Month)
                            End If
                            If (datVal.Day) < 10 Then
                                strDay = "0" & CStr(datVal.Day)
                            End If
                            strPFVal = (strMonth & "/" & strDay & "/" & strYear)
                        End If
                    End If
                Else
                    If gvprofile.GetRowCellValue(intLoop, gvprofile.Columns("DATATYPE")) = "Text" Then
                        If IsDBNull(gvprofile.GetRowCellDisplayText(intLoop, gvprofile.Columns("DEFAULTVALUE"))) Then
                            strPFVal = ""
                        Else
                            If gvprofile.GetRowCellDisplayText(intLoop, gvprofile.Columns("DEFAULTVALUE")) = "" Then
                                strPFVal = ""
                            Else
                                strPFVal = gvprofile.GetRowCellDisplayText(intLoop, gvprofile.Columns("DEFAULTVALUE"))
                                If (CheckPropertyExists(strPFVal, strColProfileID) = True) Then
                                    strPFVal = gvprofile.GetRowCellDisplayText(intLoop, gvprofile.Columns("DEFAULTVALUE"))
                                Else
                                    ' The new row takes its PID from MainModule.Max_ID and is
                                    ' stored with PROPERTYFLAG '1', so the next
                                    ' CheckPropertyExists call finds it.
                                    nID = MainModule.Max_ID("PID", "PROPERTYVALUE", Nothing)
                                    strSql = "Insert into PROPERTYVALUE(PID,PROPERTYID,PROPERTYVALUE,PROPERTYFLAG) values(@PID,@PROPERTYID,@PROPERTYVALUE,'1')"
                                    cmdinsPro = New FbCommand(strSql, fbcon)
                                    cmdinsPro.Parameters.Add("@PID", CStr(nID))
                                    cmdinsPro.Parameters.Add("@PROPERTYID", strColProfileID)
                                    cmdinsPro.Parameters.Add("@PROPERTYVALUE", strPFVal)
                                    cmdinsPro.ExecuteNonQuery()
                                    cmdinsPro.Dispose()
                                End If


                            End If
                        End If

                    Else
                        strPFVal = gvprofile.GetRowCellDisplayText(intLoop, gvprofile.Columns("DEFAULTVALUE"))
                    End If

                End If
                FillProfile(strColProfileID, strPFVal)
            Next

        Catch ex As Exception
            If Show_Error = True Then MsgBox(ex.ToString)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Matches case-insensitively, comparing the trimmed, upper-cased input with
    ''' Upper(PROPERTYVALUE) for the given property ID, so "abc " matches a stored "ABC". A missing
    ''' row, DBNull or "-1" gives False, and so does an exception once it has been reported. The
    ''' command is disposed in Finally.
    ''' </summary>
    Private Function CheckPropertyExists(ByVal strPropValue As String, ByVal strPropID As String) As Boolean
        Dim strOutput As String
        Dim cmd As FbCommand
        Try


            cmd = New FbCommand("select PROPERTYVALUE from PROPERTYVALUE where PROPERTYID=@PROPERTYID and  Upper(PROPERTYVALUE) = @PROPERTYVALUE", fbcon)
            cmd.Parameters.Add("@PROPERTYID", strPropID)
            cmd.Parameters.Add("@PROPERTYVALUE", UCase(Trim(strPropValue)))
            strOutput = cmd.ExecuteScalar()
            If (((strOutput Is DBNull.Value) Or (strOutput Is Nothing)) Or (strOutput = "-1")) Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            If Show_Error = True Then MsgBox(ex.ToString)
        Finally
            If Not (cmd Is Nothing) Then
                cmd.Dispose()
            End If

        End Try
    End Function

    ''' <summary>
    ''' After the vault dialog returns OK, the box shows the last segment of strnamepath.
    ''' strFullParentIDPath drops everything up to the first backslash of strfolid, and strPTag is
    ''' the 10 characters after its last backslash. For "X\Y\ABCDEFGHIJ" that gives "Y\ABCDEFGHIJ"
    ''' and "ABCDEFGHIJ", and the tag selects the default profile. A final segment shorter than 10
    ''' characters throws, and the Catch reports it.
    ''' </summary>
    Private Sub cmdSaveTo_ButtonClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles cmdsaveto.ButtonClick
        Try

            strPTag = ""

            Dim frmRepDoc As New frmOpenVault(False)
            frmRepDoc.blnfile = False
            frmRepDoc.blnscan = True
            If frmRepDoc.ShowDialog() = DialogResult.OK Then
                cmdsaveto.Text = frmRepDoc.strnamepath.Substring(frmRepDoc.strnamepath.LastIndexOf("\") + 1)
                strFullParentIDPath = frmRepDoc.strfolid.Substring(frmRepDoc.strfolid.IndexOf("\") + 1)
                strPTag = frmRepDoc.strfolid
                strPTag = strPTag.Substring(strPTag.LastIndexOf("\") + 1, 10)
                Call Asgn_def_Prof(strPTag)
            End If
        Catch ex As Exception
            If Show_Error = True Then MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The make-new-file option is offered only for multipage scans that are not appending. Its
    ''' page-count controls are re-enabled only if that option is already checked, and unchecking
    ''' multipage disables all three.
    ''' </summary>
    Private Sub chkMultiplePage_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMultiplePage.CheckStateChanged
        Try
            If chkMultiplePage.Checked = True Then

                If Not (blnApndflg = True Or chkApndToFile.Checked = True) Then

                    chkMakeNewFile.Enabled = True
                    If chkMakeNewFile.Checked = True Then
                        spnNoOfPages.Enabled = True
                        lblpages.Enabled = True
                    End If
                End If
            Else

                chkMakeNewFile.Enabled = False
                spnNoOfPages.Enabled = False
                lblpages.Enabled = False
            End If

        Catch ex As Exception
            If Show_Error = True Then MsgBox(ex.ToString)
        End Try


    End Sub

    ''' <summary>
    ''' Turning the new-file option on enables the page spinner and raises a value of 0 to 2.
    ''' </summary>
    Private Sub chkMakeNewFile_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMakeNewFile.CheckStateChanged
        Try


            If chkMakeNewFile.Checked = True Then

                spnNoOfPages.Enabled = True
                If spnNoOfPages.Value = 0 Then spnNoOfPages.Value = 2
                lblpages.Enabled = True
            Else
                spnNoOfPages.Enabled = False
                lblpages.Enabled = False
            End If
        Catch ex As Exception
            If Show_Error = True Then MsgBox(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' When blnhandle is set, the DEFAULTVALUE of row inthandle is cut to its first space-separated
    ''' word, so "ABC 123" becomes "ABC". blnhandle is cleared before SetRowCellValue, which raises
    ''' this event again, so the nested call skips this step. Any edited value that
    ''' CheckPropertyValue flags is then cleared and message A33 shown.
    ''' </summary>
    Private Sub gvprofile_CellValueChanged(ByVal sender As System.Object, ByVal e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles gvprofile.CellValueChanged
        Dim strPropValues() As String
        Try


            If blnhandle = True Then
                If Not IsDBNull(gvprofile.GetRowCellValue(inthandle, "DEFAULTVALUE")) Then

                    Dim Value As String = gvprofile.GetRowCellValue(inthandle, "DEFAULTVALUE")

                    If Value <> Nothing Then

                        ReDim strPropValues(2)
                        strPropValues = Value.Split(" ")
                        blnhandle = False
                        gvprofile.SetRowCellValue(inthandle, "DEFAULTVALUE", strPropValues(0).ToString())
                    End If
                    blnhandle = False
                Else

                End If
                blnhandle = False
            End If
            If CheckPropertyValue(gvprofile.GetRowCellValue(e.RowHandle, "DEFAULTVALUE").ToString) Then
                gvprofile.SetRowCellValue(e.RowHandle, "DEFAULTVALUE", "")
                DevExpress.XtraEditors.XtraMessageBox.Show(Me, MainModule.Message("A33"), MainModule.strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            If Show_Error = True Then MsgBox(ex.ToString)
        End Try


    End Sub

    ''' <summary>
    ''' Takes ownership of hdibNew: a different, non-zero Hdib is freed first, and the preview is
    ''' then rebuilt from the new handle. Passing IntPtr.Zero frees the current DIB and leaves the
    ''' preview empty, and passing the current handle only refreshes the preview.
    ''' </summary>
    Private Sub RefreshPicImage(ByVal hdibNew As IntPtr)
        Try


            If Hdib.Equals(hdibNew) = False Then
                If Hdib.Equals(IntPtr.Zero) = False Then
                    EZTwain.DIB_Free(Hdib)
                    Hdib = System.IntPtr.Zero
                End If
                Hdib = hdibNew
            End If

            If pbxImagePreview.Image Is Nothing = False Then
                pbxImagePreview.Image.Dispose()
                pbxImagePreview.Image = Nothing
            End If

            If Hdib.Equals(IntPtr.Zero) = False Then
                pbxImagePreview.Image = EZTwain.DibToImage(Hdib)
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub


End Class
