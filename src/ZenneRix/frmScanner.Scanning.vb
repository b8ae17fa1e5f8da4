' Runs TWAIN scans through EZTwain for the scanner form and turns acquired pages into temp files
' under the Melranex folder of the system temp path, plus a preview in pbxImagePreview.
' Scanning_Document is the entry point. It resets the page counter and preview tag and applies
' compression, then either hands off to single_page_scan or runs one of two feeder loops: one
' splits pages into numbered files, the other appends every batch to a single file. Every path
' repeats the same per-page sequence: push settings, Acquire a DIB, threshold or adjust it, test
' for blankness, write or mark the page, convert it for the preview and free the native handles.
' The form fields strFilename, Hdib, intPageCount, intptrScan, blnBlnkPg and the preview's Tag
' carry state between these steps and across calls. ShowScanImage_InPicturebox is a separate path
' that acquires straight to strFilename and loads its first page back for display.
Imports DevExpress.XtraEditors
Imports System.IO
Imports System.Drawing.Imaging
Imports DevExpress.XtraBars
Imports DevExpress.XtraNavBar

Partial Public Class frmScanner
    Inherits DevExpress.XtraEditors.XtraForm

#Region " variables "

#End Region

    ''' <summary>
    ''' Scans one page into a temp file named by the chosen format and shows it. Index 0 and 1 both
    ''' map to TIFF, 2 to PDF, 3 to JPEG, 4 to BMP and 5 to PNG. The caller's Finally closes the
    ''' scanner and restores the UI, so the early exit below does not have to release the source.
    ''' </summary>
    Private Sub single_page_scan()
        Try
            ' There is no Else, so an index outside 0 to 5 leaves strFilename as an earlier scan
            ' set it.
            If cmbFileFormat.SelectedIndex = 0 Or cmbFileFormat.SelectedIndex = 1 Then
                strFilename = "_tmpScan.tif"
            ElseIf cmbFileFormat.SelectedIndex = 2 Then
                strFilename = "_tmpScan.pdf"
            ElseIf cmbFileFormat.SelectedIndex = 3 Then
                strFilename = "_tmpScan.jpg"
                EZTwain.SetJpegQuality(75)
            ElseIf cmbFileFormat.SelectedIndex = 4 Then
                strFilename = "_tmpScan.bmp"
            ElseIf cmbFileFormat.SelectedIndex = 5 Then
                strFilename = "_tmpScan.png"
            End If
            ' If the scanner cannot be opened and cleared, the UI is re-enabled and intptrScan
            ' reset before returning. No file has been begun yet, so no temp file is left behind.
            If Not OpenClearScanner() Then
                Application.DoEvents()
                optimizeMemory()
                EnableDisableItems(0)
                intptrScan = 0
                Exit Sub
            End If
            ' Multi transfer, the feeder and auto-scan are all turned off and the transfer count
            ' is capped at 1, so the single Acquire below returns one page.
            EZTwain.SetMultiTransfer(False)
            EZTwain.SetAutoFeed(False)
            EZTwain.SelectFeeder(False)
            EZTwain.SetAutoScan(False)
            EZTwain.SetXferCount(1)
            EZTwain.SetHideUI(Not (chkscanUI.Checked))
            ' Index 0 is the black-and-white TIFF choice, so the source is asked for the TWAIN
            ' black-and-white pixel type.
            If cmbFileFormat.SelectedIndex = 0 Then
                EZTwain.SetPixelType(EZTwain.TWPT_BW)
            End If
            ' When the scanner's own dialog is shown, mode, page size and brightness are left to
            ' the user there; otherwise the form's settings are pushed to the source here.
            If chkscanUI.Checked = False Then
                SetScanMode()
                SetPageSize()
            End If
            If chkscanUI.Checked = False Then
                setbrithrescontra()
            End If
            If blnChkDeskew = True Then
                EZTwain.SetAutoDeskew(1)
            Else
                EZTwain.SetAutoDeskew(0)
            End If
            ' The page goes through a multipage file even when there is only one, so DibWritePage
            ' below has a target. EndMultipageFile closes the file whatever the outcome, and the
            ' file is then kept, replaced or deleted.
            EZTwain.BeginMultipageFile(System.IO.Path.GetTempPath() & "Melranex\" & strFilename)
            Application.DoEvents()
            Hdib = EZTwain.Acquire(Me.Handle)

            ' Post-processing mirrors the settings pushed above: scan mode 0 is thresholded with
            ' intThresh, and every other mode gets brightness and contrast from intbright and
            ' intContr. It is skipped when the scanner UI was shown, because the user chose those
            ' values there.
            If chkscanUI.Checked = False Then
                If cmbScanMode.SelectedIndex = 0 Then
                    EZTwain.DIB_SimpleThreshold(Hdib, intThresh)
                Else
                    EZTwain.DIB_AdjustBC(Hdib, intbright, intContr)
                End If
            End If
            EZTwain.DisableSource()
            Application.DoEvents()
            ' A zero handle means no image came back. In that case the counter, the preview and
            ' the file are left untouched, and the file is deleted further down.
            If Hdib.Equals(System.IntPtr.Zero) = False Then
                blnvarFlg = True
                ' The old preview image is disposed before either branch assigns a new one, so its
                ' GDI+ bitmap is released.
                If Not pbxImagePreview.Image Is Nothing Then pbxImagePreview.Image.Dispose()
                ' With blank skipping on, DIB_IsBlank judges the page against dblInkCoverage. Only
                ' a page judged not blank is counted and written to the file.
                If blnchkSkipBlnkPg = True Then
                    If EZTwain.DIB_IsBlank(Hdib, dblInkCoverage) = False Then
                        pbxImagePreview.Tag = "notblank"
                        intPageCount = intPageCount + 1
                        barbtnpagecount.Caption = "Total Page(s) " & intPageCount.ToString
                        EZTwain.DibWritePage(Hdib)
                        ' The DIB is turned into a GDI bitmap for Image.FromHbitmap, which builds
                        ' a managed copy. Both native handles are then freed, so after this Hdib
                        ' is only compared with zero, never used as an image.
                        Dim Hbmp2 As IntPtr = EZTwain.DIB_ToDibSection(Hdib)
                        pbxImagePreview.Image = System.Drawing.Image.FromHbitmap(Hbmp2)
                        DeleteObject(Hbmp2)
                        DeleteObject(Hdib)
                    Else
                        ' A blank page is not written. It is shown with the first ImglstScan1
                        ' image drawn over it at 50,50, sized 1100 by 130. The Tag is set to blank
                        ' and saving is disabled.
                        blnBlnkPg = True
                        pbxImagePreview.Tag = "blank"
                        Dim Hbmp2 As IntPtr = EZTwain.DIB_ToDibSection(Hdib)
                        Dim image As System.Drawing.Image = System.Drawing.Image.FromHbitmap(Hbmp2)
                        Try
                            Dim graphic As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(image)
                            Dim sourceImg As System.Drawing.Image = Me.ImglstScan1.Images(0)
                            Dim targetRect As New System.Drawing.Rectangle(50, 50, 1100, 130)
                            graphic.DrawImage(sourceImg, targetRect)
                            pbxImagePreview.Image = image
                            graphic.Dispose()
                        Catch ex As Exception
                            If Show_Error = True Then MsgBox(ex.ToString)
                            pbxImagePreview.Image = image
                        Finally
                            DeleteObject(Hbmp2)
                            DeleteObject(Hdib)
                        End Try
                        cmdSave.Enabled = False
                    End If
                Else
                    ' With blank skipping off, every acquired page is counted and written with no
                    ' blank test.
                    pbxImagePreview.Tag = "notblank"
                    intPageCount = intPageCount + 1
                    barbtnpagecount.Caption = "Total Page(s) " & intPageCount.ToString
                    EZTwain.DibWritePage(Hdib)
                    Dim Hbmp2 As IntPtr = EZTwain.DIB_ToDibSection(Hdib)
                    pbxImagePreview.Image = System.Drawing.Image.FromHbitmap(Hbmp2)
                    DeleteObject(Hbmp2)
                    DeleteObject(Hdib)
                End If
            End If
            EZTwain.EndMultipageFile()
            Application.DoEvents()
            ' The Tag set above decides what happens to the temp file. A blank page or no page at
            ' all deletes it, because the file begun earlier received no page.
            If Not pbxImagePreview.Tag = "blank" AndAlso Not Hdib.Equals(System.IntPtr.Zero) Then
                ' For JPEG, BMP and PNG, the file EZTwain wrote is deleted and rewritten from the
                ' preview bitmap using the matching GDI+ ImageFormat. What ends up on disk is
                ' therefore the preview image, not EZTwain's own encoding.
                If cmbFileFormat.SelectedIndex = 3 Then
                    Dim fi As FileInfo = New FileInfo(System.IO.Path.GetTempPath() & "Melranex\" & strFilename)
                    fi.Delete()
                    pbxImagePreview.Image.Save(System.IO.Path.GetTempPath() & "Melranex\" & strFilename, ImageFormat.Jpeg)
                ElseIf cmbFileFormat.SelectedIndex = 4 Then
                    Dim fi As FileInfo = New FileInfo(System.IO.Path.GetTempPath() & "Melranex\" & strFilename)
                    fi.Delete()
                    pbxImagePreview.Image.Save(System.IO.Path.GetTempPath() & "Melranex\" & strFilename, ImageFormat.Bmp)
                ElseIf cmbFileFormat.SelectedIndex = 5 Then
                    Dim fi As FileInfo = New FileInfo(System.IO.Path.GetTempPath() & "Melranex\" & strFilename)
                    fi.Delete()
                    pbxImagePreview.Image.Save(System.IO.Path.GetTempPath() & "Melranex\" & strFilename, ImageFormat.Png)
                End If
            Else
                Dim fi As FileInfo = New FileInfo(System.IO.Path.GetTempPath() & "Melranex\" & strFilename)
                fi.Delete()
            End If
            Application.DoEvents()
            optimizeMemory()
        Catch ex As Exception
            If Show_Error = True Then MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Entry point for a scan. blnIsMultiPage False delegates to single_page_scan. True runs the
    ''' feeder in one of two modes chosen by chkMultiplePage and chkMakeNewFile: split into numbered
    ''' files of spnNoOfPages pages each, or append everything to one _tmpScan file. An Exit Sub
    ''' inside the Try still runs the Finally.
    ''' </summary>
    Private Sub Scanning_Document(ByVal blnIsMultiPage As Boolean)
        Try
            EnableDisableItems(1)
            BarbtnStatusbar.Caption = "Scanning ..."
            WaitCursor()
            Application.DoEvents()
            ' Application.DoEvents is called throughout, so the scan button is disabled to stop a
            ' second click from starting a nested scan while this one is still pumping messages.
            cmdScan.Enabled = False
            ' The counter and the Tag are reset for every scan, so the totals and the blank
            ' decision reflect only this run.
            intPageCount = 0
            pbxImagePreview.Tag = "notblank"
            EZTwain.LogFile(1)
            ' With append off, BeginMultipageFile starts a fresh file instead of adding to an
            ' existing temp file of the same name.
            EZTwain.SetFileAppendFlag(False)
            setCompression()
            If blnIsMultiPage = False Then
                Call single_page_scan()
                Exit Sub
            End If

            ' Split mode. i numbers the output files and intCount counts pages written to the
            ' current one; pages skipped as blank do not count. Example with spnNoOfPages = 3 and
            ' seven non-blank pages: pages 1 to 3 go to _tmpScan0, pages 4 to 6 to _tmpScan1, and
            ' page 7 to _tmpScan2.
            If chkMultiplePage.Checked = True And chkMakeNewFile.Checked = True Then
                Dim i As Integer = 0
                Dim intCount As Integer = 0
                ' nScanState is the TWAIN state the acquire loops run down to: 4 (source open)
                ' when the scanner UI is shown, 5 (source enabled) when it is hidden. The page
                ' loops continue while EZTwain.State is above it. With the UI they run until the
                ' source is disabled; without it they run until no transfer is pending.
                nScanState = CShort(IIf(chkscanUI.Checked, 4, 5))
                EZTwain.SetHideUI(Not (chkscanUI.Checked))
                ' A transfer count of -1 asks the source for as many pages as it can deliver, and
                ' multi transfer hands them over one per Acquire.
                EZTwain.SetXferCount(-1)
                EZTwain.SetMultiTransfer(True)
                ' Only TIFF (index 0 and 1) and PDF (index 2) are begun as multipage files here.
                ' Any other index begins no file.
                If cmbFileFormat.SelectedIndex = 0 Or cmbFileFormat.SelectedIndex = 1 Then
                    strFilename = String.Format("_tmpScan{0}.tif", i)
                    intptrScan = EZTwain.BeginMultipageFile(System.IO.Path.GetTempPath() & "Melranex\" & strFilename)
                ElseIf cmbFileFormat.SelectedIndex = 2 Then
                    strFilename = String.Format("_tmpScan{0}.pdf", i)
                    intptrScan = EZTwain.BeginMultipageFile(System.IO.Path.GetTempPath() & "Melranex\" & strFilename)
                End If
                If EZTwain.OpenDefaultSource() = True Then
                    lblSource.Text = (EZTwain.DefaultSourceName()).ToString
                    If cmbFileFormat.SelectedIndex = 0 Then
                        EZTwain.SetPixelType(EZTwain.TWPT_BW)
                    End If
                    If chkscanUI.Checked = False Then
                        SetScanMode()
                        SetPageSize()
                    End If
                    If chkscanUI.Checked = False Then
                        setbrithrescontra()
                    End If
                    ' The transfer and feeder settings are repeated now that the source is open,
                    ' because the calls at the top of this branch ran before OpenDefaultSource.
                    EZTwain.SetXferCount(-1)
                    EZTwain.SetMultiTransfer(True)
                    EZTwain.SelectFeeder(True)
                    EZTwain.SetAutoFeed(True)
                    If blnChkDuplex = True Then
                        EZTwain.EnableDuplex(True)
                    Else
                        EZTwain.EnableDuplex(False)
                    End If
                    If blnChkDeskew = True Then
                        EZTwain.SetAutoDeskew(1)
                    Else
                        EZTwain.SetAutoDeskew(0)
                    End If
                    EZTwain.EnableSource(Me.Handle)
                    Application.DoEvents()
                    ' The outer loop makes one pass per batch the user feeds. The inner loop makes
                    ' one Acquire per page while the source stays above nScanState. Scan mode,
                    ' page size, duplex, brightness and deskew are pushed again before each
                    ' Acquire, so every page is taken with the form's current settings.
                    Do
                        If cmbFileFormat.SelectedIndex = 0 Then
                            EZTwain.SetPixelType(EZTwain.TWPT_BW)
                        End If
                        Do
                            If chkscanUI.Checked = False Then
                                SetScanMode()
                                SetPageSize()
                            End If
                            If blnChkDuplex = True Then
                                EZTwain.EnableDuplex(True)
                            Else
                                EZTwain.EnableDuplex(False)
                            End If
                            If chkscanUI.Checked = False Then
                                setbrithrescontra()
                            End If
                            If blnChkDeskew = True Then
                                EZTwain.SetAutoDeskew(1)
                            Else
                                EZTwain.SetAutoDeskew(0)
                            End If
                            Hdib = EZTwain.Acquire(Me.Handle)

                            If chkscanUI.Checked = False Then
                                If cmbScanMode.SelectedIndex = 0 Then
                                    EZTwain.DIB_SimpleThreshold(Hdib, intThresh)
                                Else
                                    EZTwain.DIB_AdjustBC(Hdib, intbright, intContr)
                                End If
                            End If
                            ' blnvarFlg becomes False when a page arrives and True when Acquire
                            ' returns no image.
                            If Hdib.Equals(System.IntPtr.Zero) = False Then
                                blnvarFlg = False
                                If Not pbxImagePreview.Image Is Nothing Then pbxImagePreview.Image.Dispose()
                                If blnchkSkipBlnkPg = True Then
                                    ' intCount and intPageCount rise together, and only for pages
                                    ' written. A blank page is shown with the overlay and left out
                                    ' of the file.
                                    If EZTwain.DIB_IsBlank(Hdib, dblInkCoverage) = False Then
                                        WritePageResult = EZTwain.DibWritePage(Hdib)
                                        intCount = intCount + 1
                                        intPageCount = intPageCount + 1
                                        barbtnpagecount.Caption = "Total Page(s) " & intPageCount.ToString
                                        Dim Hbmp2 As IntPtr = EZTwain.DIB_ToDibSection(Hdib)
                                        pbxImagePreview.Image = System.Drawing.Image.FromHbitmap(Hbmp2)
                                        DeleteObject(Hbmp2)
                                        DeleteObject(Hdib)
                                    Else
                                        ' Here blnBlnkPg is set inside the Try, so it stays
                                        ' unchanged if drawing the marker throws. The handles are
                                        ' freed after the Try on both outcomes.
                                        Dim Hbmp2 As IntPtr = EZTwain.DIB_ToDibSection(Hdib)
                                        Dim image As System.Drawing.Image = System.Drawing.Image.FromHbitmap(Hbmp2)
                                        Try
                                            Dim graphic As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(image)
                                            Dim sourceImg As System.Drawing.Image = Me.ImglstScan1.Images(0)
                                            Dim targetRect As New System.Drawing.Rectangle(50, 50, 1100, 130)
                                            graphic.DrawImage(sourceImg, targetRect)
                                            pbxImagePreview.Image = image
                                            blnBlnkPg = True
                                            graphic.Dispose()
                                        Catch ex As Exception
                                            If Show_Error = True Then MsgBox(ex.ToString)
                                            pbxImagePreview.Image = image
                                        End Try
                                        DeleteObject(Hbmp2)
                                        DeleteObject(Hdib)
                                    End If
                                Else
                                    WritePageResult = EZTwain.DibWritePage(Hdib)
                                    intCount = intCount + 1
                                    intPageCount = intPageCount + 1
                                    barbtnpagecount.Caption = "Total Page(s) " & intPageCount.ToString
                                    Dim Hbmp2 As IntPtr = EZTwain.DIB_ToDibSection(Hdib)
                                    pbxImagePreview.Image = System.Drawing.Image.FromHbitmap(Hbmp2)
                                    DeleteObject(Hbmp2)
                                    DeleteObject(Hdib)
                                End If
                            Else
                                blnvarFlg = True
                            End If
                            ' When the current file reaches spnNoOfPages pages, it is closed and
                            ' the next numbered file is begun. For example, with a limit of 3,
                            ' after the third page _tmpScan0 is ended and _tmpScan1 started.
                            ' intptrScan keeps the result of the latest BeginMultipageFile.
                            If intCount = spnNoOfPages.Value Then
                                EZTwain.EndMultipageFile()
                                intCount = 0 'reset the count to zero
                                i = i + 1 'increase the file to a multipage tiff format
                                If cmbFileFormat.SelectedIndex = 0 Or cmbFileFormat.SelectedIndex = 1 Then
                                    strFilename = String.Format("_tmpScan{0}.tif", i)
                                    intptrScan = EZTwain.BeginMultipageFile(System.IO.Path.GetTempPath() & "Melranex\" & strFilename)
                                ElseIf cmbFileFormat.SelectedIndex = 2 Then
                                    strFilename = String.Format("_tmpScan{0}.pdf", i)
                                    intptrScan = EZTwain.BeginMultipageFile(System.IO.Path.GetTempPath() & "Melranex\" & strFilename)
                                End If
                            End If
                        Loop While EZTwain.State > nScanState

                        If EZTwain.State > nScanState Then Exit Do
                        ' Once the page loop ends, message A50 asks whether to continue. No ends
                        ' the current file and leaves the loop. Yes closes and reopens the source
                        ' for another batch while the current file stays open, so file numbering
                        ' and intCount carry over across batches.
                        If DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A50"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                            EZTwain.EndMultipageFile()
                            Exit Do
                        End If
                        EZTwain.CloseSource()
                        ' Reopened but not enabled, so the settings pushed in the next pass can
                        ' still be set; Acquire enables it, as in the single-file mode.
                        If EZTwain.OpenDefaultSource() = True Then
                            EZTwain.SetXferCount(-1)
                            EZTwain.SetMultiTransfer(True)
                            EZTwain.SelectFeeder(True)
                            EZTwain.SetAutoFeed(True)
                        End If
                        ' The same rollover as inside the page loop, checked once more after the
                        ' source has been reopened.
                        If intCount = spnNoOfPages.Value Then
                            EZTwain.EndMultipageFile()
                            intCount = 0 'reset the count to zero
                            i = i + 1 'increase the file to a multipage tiff format
                            If cmbFileFormat.SelectedIndex = 0 Or cmbFileFormat.SelectedIndex = 1 Then
                                strFilename = String.Format("_tmpScan{0}.tif", i)
                                intptrScan = EZTwain.BeginMultipageFile(System.IO.Path.GetTempPath() & "Melranex\" & strFilename)
                            ElseIf cmbFileFormat.SelectedIndex = 2 Then
                                strFilename = String.Format("_tmpScan{0}.pdf", i)
                                intptrScan = EZTwain.BeginMultipageFile(System.IO.Path.GetTempPath() & "Melranex\" & strFilename)
                            End If
                        End If
                    Loop
                    ' The run counts as blank only when no page was written and a blank page was
                    ' seen; otherwise the Tag stays notblank.
                    If intPageCount = 0 And Me.blnBlnkPg = True Then
                        pbxImagePreview.Tag = "blank"
                    Else
                        pbxImagePreview.Tag = "notblank"
                    End If
                    EZTwain.CloseSource()
                    intptrScan = 0
                    ' LastErrorCode is checked after the source is closed, so an error left by the
                    ' run is reported once through ReportLastError.
                    If EZTwain.LastErrorCode <> 0 Then
                        EZTwain.ReportLastError("Unable to Scan.")
                    End If
                    Application.DoEvents()
                    optimizeMemory()
                Else
                    ' If the default source cannot be opened, message A49 is shown, the file just
                    ' begun is ended, and the method returns through the Finally.
                    DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A49"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    EZTwain.EndMultipageFile()
                    EnableDisableItems(0)
                    Exit Sub
                End If
            Else
                ' Single-file mode. Every batch is appended to _tmpScan.tif or _tmpScan.pdf, which
                ' stays open across batches and is ended once after the loop. The source is
                ' reopened at the top of each outer pass, and the settings are pushed again before
                ' every Acquire.
                nScanState = CShort(IIf(chkscanUI.Checked, 4, 5))
                EZTwain.SetHideUI(Not (chkscanUI.Checked))
                If chkscanUI.Checked = False Then
                    setbrithrescontra()
                End If
                If cmbFileFormat.SelectedIndex = 0 Then
                    EZTwain.SetPixelType(EZTwain.TWPT_BW)
                End If
                If cmbFileFormat.SelectedIndex = 0 Or cmbFileFormat.SelectedIndex = 1 Then
                    intptrScan = EZTwain.BeginMultipageFile(System.IO.Path.GetTempPath() & "Melranex\_tmpScan.tif")
                ElseIf cmbFileFormat.SelectedIndex = 2 Then
                    intptrScan = EZTwain.BeginMultipageFile(System.IO.Path.GetTempPath() & "Melranex\_tmpScan.pdf")
                End If
                Do
                    If EZTwain.OpenDefaultSource() Then
                        lblSource.Text = (EZTwain.DefaultSourceName()).ToString
                        EZTwain.SetMultiTransfer(True)
                        If chkscanUI.Checked = False Then
                            SetScanMode()
                            SetPageSize()
                        End If
                        If cmbFileFormat.SelectedIndex = 0 Then
                            EZTwain.SetPixelType(EZTwain.TWPT_BW)
                        End If
                        If chkscanUI.Checked = False Then
                            setbrithrescontra()
                        End If
                        EZTwain.SelectFeeder(True)
                        EZTwain.SetAutoFeed(True)
                        EZTwain.SetXferCount(-1)
                        If blnChkDuplex = True Then
                            EZTwain.EnableDuplex(True)
                        Else
                            EZTwain.EnableDuplex(False)
                        End If
                        If blnChkDeskew = True Then
                            EZTwain.SetAutoDeskew(1)
                        Else
                            EZTwain.SetAutoDeskew(0)
                        End If
                        Application.DoEvents()
                        Do
                            If chkscanUI.Checked = False Then
                                SetScanMode()
                                SetPageSize()
                            End If
                            If cmbFileFormat.SelectedIndex = 0 Then
                                EZTwain.SetCurrentPixelType(EZTwain.TWPT_BW)
                            End If
                            If blnChkDuplex = True Then
                                EZTwain.EnableDuplex(True)
                            Else
                                EZTwain.EnableDuplex(False)
                            End If
                            If chkscanUI.Checked = False Then
                                setbrithrescontra()
                            End If
                            If cmbFileFormat.SelectedIndex = 0 Then
                                EZTwain.SetCurrentPixelType(EZTwain.TWPT_BW)
                            End If
                            If blnChkDeskew = True Then
                                EZTwain.SetAutoDeskew(1)
                            Else
                                EZTwain.SetAutoDeskew(0)
                            End If
                            Hdib = EZTwain.Acquire(Me.Handle)

                            If chkscanUI.Checked = False Then
                                If cmbScanMode.SelectedIndex = 0 Then
                                    EZTwain.DIB_SimpleThreshold(Hdib, intThresh)
                                Else
                                    EZTwain.DIB_AdjustBC(Hdib, intbright, intContr)
                                End If
                            End If
                            ' This mode never splits files, so only intPageCount tracks written
                            ' pages. Blank and missing pages follow the same rules as in split
                            ' mode.
                            If Not Hdib.Equals(System.IntPtr.Zero) Then
                                blnvarFlg = False
                                If Not pbxImagePreview.Image Is Nothing Then pbxImagePreview.Image.Dispose()
                                If blnchkSkipBlnkPg = True Then
                                    If EZTwain.DIB_IsBlank(Hdib, dblInkCoverage) = False Then
                                        WritePageResult = EZTwain.DibWritePage(Hdib)
                                        intPageCount = intPageCount + 1
                                        barbtnpagecount.Caption = "Total Page(s) " & intPageCount.ToString
                                        Dim Hbmp2 As IntPtr = EZTwain.DIB_ToDibSection(Hdib)
                                        pbxImagePreview.Image = System.Drawing.Image.FromHbitmap(Hbmp2)
                                        DeleteObject(Hbmp2)
                                        DeleteObject(Hdib)
                                    Else
                                        blnBlnkPg = True
                                        Dim Hbmp2 As IntPtr = EZTwain.DIB_ToDibSection(Hdib)
                                        Dim image As System.Drawing.Image = System.Drawing.Image.FromHbitmap(Hbmp2)
                                        Try
                                            Dim graphic As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(image)
                                            Dim sourceImg As System.Drawing.Image = Me.ImglstScan1.Images(0)
                                            Dim targetRect As New System.Drawing.Rectangle(50, 50, 1100, 130)
                                            graphic.DrawImage(sourceImg, targetRect)
                                            pbxImagePreview.Image = image
                                            graphic.Dispose()
                                        Catch ex As Exception
                                            If Show_Error = True Then MsgBox(ex.ToString)
                                            pbxImagePreview.Image = image
                                        Finally
                                            DeleteObject(Hbmp2)
                                            DeleteObject(Hdib)
                                        End Try
                                    End If
                                Else
                                    WritePageResult = EZTwain.DibWritePage(Hdib)
                                    intPageCount = intPageCount + 1
                                    barbtnpagecount.Caption = "Total Page(s) " & intPageCount.ToString
                                    Dim Hbmp2 As IntPtr = EZTwain.DIB_ToDibSection(Hdib)
                                    pbxImagePreview.Image = System.Drawing.Image.FromHbitmap(Hbmp2)
                                    DeleteObject(Hbmp2)
                                    DeleteObject(Hdib)
                                End If
                            Else
                                blnvarFlg = True
                            End If
                        Loop While EZTwain.State > nScanState
                        ' Yes closes the source, and the outer Do reopens it for the next batch.
                        ' No closes it and leaves the loop, after which the shared file is ended.
                        If DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A50"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                            EZTwain.CloseSource()
                            Exit Do
                        Else
                            EZTwain.CloseSource()
                        End If
                    Else
                        ' If the source cannot be opened on any pass, including after the user
                        ' chose to continue, the file is ended with the pages it already holds and
                        ' the method returns through the Finally.
                        DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A49"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        EZTwain.EndMultipageFile()
                        Application.DoEvents()
                        optimizeMemory()
                        EnableDisableItems(0)
                        intptrScan = 0
                        Exit Sub
                    End If
                Loop
                EZTwain.EndMultipageFile()
                If intPageCount = 0 And Me.blnBlnkPg = True Then
                    pbxImagePreview.Tag = "blank"
                Else
                    pbxImagePreview.Tag = "notblank"
                End If
                intptrScan = 0
                ' Save is enabled from the page count read back from the finished file, so it
                ' stays disabled unless at least one page was written.
                If cmbFileFormat.SelectedIndex = 0 Or cmbFileFormat.SelectedIndex = 1 Then
                    If EZTwain.DIB_GetFilePageCount(System.IO.Path.GetTempPath() & "Melranex\_tmpScan.tif") > 0 Then
                        cmdSave.Enabled = True
                    Else
                        cmdSave.Enabled = False
                    End If
                ElseIf cmbFileFormat.SelectedIndex = 2 Then
                    If EZTwain.DIB_GetFilePageCount(System.IO.Path.GetTempPath() & "Melranex\_tmpScan.pdf") > 0 Then
                        cmdSave.Enabled = True
                    Else
                        cmdSave.Enabled = False
                    End If
                End If
            End If
        Catch ex As Exception
            ' An exception is shown only when Show_Error is set; either way the Finally still
            ' restores the form.
            If Show_Error = True Then MsgBox(ex.ToString)
        Finally
            ' Runs on every exit, including the Exit Sub after single_page_scan and the early
            ' returns when no source opens. The scanner is closed here rather than in the scan
            ' paths, and the controls, cursor, status text and scan button are put back.
            optimizeMemory()
            EnableDisableItems(0)
            CloseClearScanner()
            Default_Cursor()
            BarbtnStatusbar.Caption = "Ready ..."
            Application.DoEvents()
            cmdScan.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Acquires straight to the temp file named by the current strFilename, then loads its first
    ''' page back to preview it, so strFilename must already have been set by an earlier scan. The
    ''' page count caption is shown but the count is not changed.
    ''' </summary>
    Private Sub ShowScanImage_InPicturebox()
        Try
            If chkscanUI.Checked = False Then
                setbrithrescontra()
            End If
            If cmbFileFormat.SelectedIndex = 0 Then
                EZTwain.SetCurrentPixelType(EZTwain.TWPT_BW)
            End If
            If blnChkDeskew = True Then
                EZTwain.SetAutoDeskew(1)
            Else
                EZTwain.SetAutoDeskew(0)
            End If
            ' AcquireToFilename writes the file itself. DIB_SelectPageToLoad(0) then makes the
            ' load below read the first page, which matters when the file is a multipage TIFF or
            ' PDF.
            Dim err2 As Integer = EZTwain.AcquireToFilename(Me.Handle, System.IO.Path.GetTempPath() & "Melranex\" & strFilename)
            Application.DoEvents()
            EZTwain.DIB_SelectPageToLoad(0)
            Hdib = EZTwain.DIB_LoadFromFilename(System.IO.Path.GetTempPath() & "Melranex\" & strFilename)
            Application.DoEvents()
            ' If nothing could be loaded back, the preview and the Tag keep their previous values.
            If Not Hdib.Equals(System.IntPtr.Zero) Then
                blnvarFlg = False
                If Not pbxImagePreview.Image Is Nothing Then pbxImagePreview.Image.Dispose()
                ' Same blank rule as the scan paths, but nothing is written because the file
                ' already exists. A blank result only marks the preview, sets the Tag and disables
                ' saving.
                If blnchkSkipBlnkPg = True Then
                    If EZTwain.DIB_IsBlank(Hdib, dblInkCoverage) = False Then
                        pbxImagePreview.Tag = "notblank"
                        barbtnpagecount.Caption = "Total Page(s) " & intPageCount.ToString
                        Dim Hbmp2 As IntPtr = EZTwain.DIB_ToDibSection(Hdib)
                        pbxImagePreview.Image = System.Drawing.Image.FromHbitmap(Hbmp2)
                        DeleteObject(Hbmp2)
                        DeleteObject(Hdib)
                    Else
                        blnBlnkPg = True
                        pbxImagePreview.Tag = "blank"
                        Dim Hbmp2 As IntPtr = EZTwain.DIB_ToDibSection(Hdib)
                        Dim image As System.Drawing.Image = System.Drawing.Image.FromHbitmap(Hbmp2)
                        Try
                            Dim graphic As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(image)
                            Dim sourceImg As System.Drawing.Image = Me.ImglstScan1.Images(0)
                            Dim targetRect As New System.Drawing.Rectangle(50, 50, 1100, 130)
                            graphic.DrawImage(sourceImg, targetRect)
                            pbxImagePreview.Image = image
                            graphic.Dispose()
                        Catch ex As Exception
                            If Show_Error = True Then MsgBox(ex.ToString)
                            pbxImagePreview.Image = image
                        Finally
                            DeleteObject(Hbmp2)
                            DeleteObject(Hdib)
                        End Try
                        cmdSave.Enabled = False
                    End If
                Else
                    pbxImagePreview.Tag = "notblank"
                    barbtnpagecount.Caption = "Total Page(s) " & intPageCount.ToString
                    Dim Hbmp2 As IntPtr = EZTwain.DIB_ToDibSection(Hdib)
                    pbxImagePreview.Image = System.Drawing.Image.FromHbitmap(Hbmp2)
                    DeleteObject(Hbmp2)
                    DeleteObject(Hdib)
                End If
                ' Runs after either branch, so whenever a page was loaded the caption set above
                ' ends up empty.
                barbtnpagecount.Caption = ""
            End If
        Catch ex As Exception
            If Show_Error = True Then MsgBox(ex.ToString)
        End Try
    End Sub
End Class
