Imports Microsoft.Win32
Imports EDocsEnterprise.AR.OCR
Imports System.IO
Imports Index_Filter
Imports System.Configuration.Install
Imports System.ServiceProcess.ServiceBase
Imports FirebirdSql.Data.Firebird
Imports MelraNexServerEngine
Imports DevExpress.XtraGrid.Views.Base
Imports System.Management
Imports DevExpress.Utils.Menu
Imports DevelopDotNet.Compression
Imports DevExpress.XtraBars
Imports Microsoft.Office.Interop
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraTreeList
Imports DevExpress.Utils

Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Switches the active grid between a thumbnail view and a detail view, depending on whether
    ''' the Picture column is currently hidden. For thumbnails it fills each row's Picture with a
    ''' thumbnail image or a large file icon, then makes the rows taller and adds a read-only
    ''' picture editor. For details it hides Picture, restores compact rows and removes that editor.
    ''' Each time, the button's glyph, caption and hint are set to name the other view, so the next
    ''' click switches back.
    ''' </summary>
    Private Sub BarbtnThumbnail_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnThumbnail.ItemClick
        Try
            Dim blnRows As Boolean                  'True if Grid Contains Atleast 1 Row
            Dim extension As String
            Dim strPath As String
            Dim h As Integer                        'Loop Counter
            Dim lrg As Image                        'For Large  icons
            Dim ThumbBytes() As Byte                'Used for Reading the Thumbnail  image From DB in Byte format
            Dim varIcon As Image
            Dim varThumb As Image
            Dim varRowCount As Integer
            Dim varbytes() As Byte
            Try
                WaitCursor()
                ' A Search page counts as having rows when it holds any control, while other pages
                ' need at least one row in the main view of their first control, a grid. With no
                ' rows, nothing changes apart from the cursor.
                If tabcMain.SelectedTabPage.Tag.ToString = "Search" Then
                    If tabcMain.SelectedTabPage.Controls.Count = 0 Then
                        blnRows = False
                    Else
                        blnRows = True
                    End If
                Else
                    If CType(tabcMain.SelectedTabPage.Controls.Item(0), DevExpress.XtraGrid.GridControl).MainView.RowCount = 0 Then
                        blnRows = False
                    Else
                        blnRows = True
                    End If
                End If
                If blnRows = True Then  'True if Grid Contains Atleast 1 Row
                    ' A hidden Picture column means the grid is in detail view, so this branch
                    ' builds thumbnails. The Else branch further down returns to details.
                    If gvActiveView.Columns("Picture").Visible = False Then
                        blnthumbnail = True
                        ' Rows under the local computer root get their thumbnails built from the
                        ' files on disk. All other roots read stored thumbnails or fall back to
                        ' images from the image lists.
                        If trvExplorer.FocusedNode.RootNode.Tag = "LC" Then
                            h = 0
                            For h = 0 To gvActiveView.RowCount - 1 Step 1
                                ' Picture of the ".." row holds an index into the small image
                                ' list. It is replaced with the image itself so that the picture
                                ' editor can draw it.
                                If gvActiveView.GetRowCellValue(h, "Name").ToString = ".." Then
                                    lrg = iconCombo.SmallImages.Images(gvActiveView.GetRowCellValue(h, "Picture"))
                                    gvActiveView.SetRowCellValue(h, "Picture", lrg)
                                End If
                                ' Only rows tagged "c" get a thumbnail. When CreateThumbnail
                                ' returns bytes they are shown; otherwise the large icon for the
                                ' name's extension is shown and Thumbnail is set to DBNull, so no
                                ' earlier image is left behind.
                                If gvActiveView.GetRowCellValue(h, gvActiveView.Columns("Tag")) = "c" Then
                                    extension = System.IO.Path.GetExtension(gvActiveView.GetRowCellValue(h, gvActiveView.Columns("Name")))
                                    strPath = gvActiveView.GetRowCellValue(h, gvActiveView.Columns("Path"))
                                    varbytes = CreateThumbnail(strPath, wt, ht)
                                    If varbytes IsNot Nothing Then
                                        gvActiveView.SetRowCellValue(h, gvActiveView.Columns("Picture"), ShowThumbnails(varbytes))
                                        gvActiveView.SetRowCellValue(h, gvActiveView.Columns("Thumbnail"), gvActiveView.GetRowCellValue(h, gvActiveView.Columns("Picture")))
                                    Else
                                        varIcon = getLargeIcon(extension)
                                        gvActiveView.SetRowCellValue(h, gvActiveView.Columns("Picture"), varIcon)
                                        gvActiveView.SetRowCellValue(h, gvActiveView.Columns("Thumbnail"), DBNull.Value)
                                    End If
                                End If
                            Next
                        Else
                            ' rowcheck is the first row that the loop below visits. It is 1 so
                            ' that row 0, treated as ".." just below, is skipped, and 0 when the
                            ' "DV" node itself is focused or on a Search page.
                            Dim rowcheck As Integer
                            If trvExplorer.FocusedNode.Tag = "DV" Or tabcMain.SelectedTabPage.Tag.ToString = "Search" Then
                                rowcheck = 0
                            Else
                                rowcheck = 1
                            End If
                            If tabcMain.SelectedTabPage.Tag.ToString <> "Search" Then
                                ' Only row 0 is checked for the ".." entry in this branch, with
                                ' the same index-to-image conversion as the local branch.
                                If gvActiveView.GetRowCellValue(0, "Name").ToString = ".." Then
                                    varIcon = iconCombo.SmallImages.Images(gvActiveView.GetRowCellValue(0, "Picture"))
                                    gvActiveView.SetRowCellValue(0, "Picture", varIcon)
                                End If
                                For h = rowcheck To gvActiveView.RowCount - 1 Step 1
                                    ' Rows with no stored thumbnail get a fallback chosen by the
                                    ' last segment of their Path. "FD" shows a folder image from
                                    ' imglstThumbnail (index 12 under "SV", 2 elsewhere) and "FL"
                                    ' shows the large icon for the name's extension. For example,
                                    ' a Path ending "\FL0001" with the name "a.doc" shows the
                                    ' ".doc" icon.
                                    If gvActiveView.GetRowCellValue(h, "Thumbnail") Is DBNull.Value Then
                                        ' A drawer row also holds an image-list index in Picture,
                                        ' which is swapped for the image itself.
                                        If gvActiveView.GetRowCellValue(h, "Path").ToString.StartsWith("DR") Then
                                            varIcon = iconCombo.SmallImages.Images(gvActiveView.GetRowCellValue(h, "Picture"))
                                            gvActiveView.SetRowCellValue(h, "Picture", varIcon)
                                        End If
                                        Dim strFile As String = gvActiveView.GetRowCellValue(h, "Path").ToString()
                                        Dim strContainer As String
                                        ' Text after the last backslash. A Path without a
                                        ' backslash yields the whole string, because LastIndexOf
                                        ' returns -1 and the substring starts at 0.
                                        strContainer = strFile.Substring(strFile.LastIndexOf("\") + 1)
                                        If strContainer.StartsWith("FD") Then
                                            If trvExplorer.FocusedNode.RootNode.Tag = "SV" Then
                                                varThumb = imglstThumbnail.Images(12)
                                            Else
                                                varThumb = imglstThumbnail.Images(2)
                                            End If
                                            gvActiveView.SetRowCellValue(h, "Picture", varThumb)
                                        End If
                                        If strContainer.StartsWith("FL") Then
                                            extension = System.IO.Path.GetExtension(gvActiveView.GetRowCellValue(h, gvActiveView.Columns("Name")))
                                            varIcon = getLargeIcon(extension)
                                            gvActiveView.SetRowCellValue(h, "Picture", varIcon)
                                        End If
                                    Else
                                        ' A stored thumbnail is decrypted only under the "SV" root
                                        ' before it goes into Picture. Under other roots the row's
                                        ' existing Picture value is left as it is.
                                        If trvExplorer.FocusedNode.RootNode.Tag = "SV" Then
                                            ThumbBytes = CType(gvActiveView.GetRowCellValue(h, "Thumbnail"), Byte())
                                            ThumbBytes = DecryptFile(ThumbBytes, passPhrase, "s@1tValue", "MD5", 2, "@1B2c3D4e5F6g7H8", 128)
                                            gvActiveView.SetRowCellValue(h, "Picture", ThumbBytes)
                                        End If
                                    End If
                                Next
                            Else
                                ' A Search page with an empty grid is left untouched here. The
                                ' shared layout code after this block still runs.
                                If CType(tabcMain.SelectedTabPage.Controls.Item(0), DevExpress.XtraGrid.GridControl).MainView.RowCount = 0 Then
                                Else
                                    ' The search grid is given the thumbnail layout directly: Icon
                                    ' is hidden, Picture is shown first with a new read-only
                                    ' picture editor, and rows are 125 pixels high with a 3-pixel
                                    ' separator.
                                    Dim GRIDSEARCH1 As New GridView
                                    GRIDSEARCH1 = CType(tabcMain.SelectedTabPage.Controls.Item(0), DevExpress.XtraGrid.GridControl).MainView
                                    GRIDSEARCH1.Columns("Icon").Visible = False
                                    GRIDSEARCH1.Columns("Picture").Visible = True
                                    blnthumbnail = False
                                    btnThumbnail.Glyph = imglstThumbnail.Images(1)
                                    btnThumbnail.Caption = "Details"
                                    btnThumbnail.Hint = "Detail View"
                                    GRIDSEARCH1.Columns("Picture").Visible = True
                                    GRIDSEARCH1.OptionsSelection.EnableAppearanceFocusedRow = True
                                    GRIDSEARCH1.Columns("Picture").OptionsColumn.AllowEdit = False
                                    GRIDSEARCH1.OptionsSelection.EnableAppearanceFocusedCell = False
                                    pic = New RepositoryItemPictureEdit
                                    CType(tabcMain.SelectedTabPage.Controls.Item(0), DevExpress.XtraGrid.GridControl).RepositoryItems.Add(pic)
                                    GRIDSEARCH1.Columns("Picture").ColumnEdit = pic
                                    GRIDSEARCH1.Columns("Picture").Width = 110
                                    GRIDSEARCH1.Columns("Picture").AppearanceCell.BackColor = Color.Gray
                                    pic.PictureAlignment = ContentAlignment.MiddleCenter
                                    pic.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Squeeze
                                    pic.ReadOnly = True
                                    pic.AllowFocused = False
                                    pic.AppearanceFocused.Options.UseBackColor = False
                                    pic.ShowMenu = False
                                    pic.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
                                    GRIDSEARCH1.RowHeight = 125
                                    GRIDSEARCH1.Columns("Picture").VisibleIndex = 0
                                    GRIDSEARCH1.Columns("Icon").Visible = False
                                    GRIDSEARCH1.RowSeparatorHeight = 3
                                    For varRowCount = 0 To GRIDSEARCH1.RowCount - 1 Step 1
                                        ' Only rows with an empty Picture are looked up. The file
                                        ' id is the last segment of the Path, used to read the
                                        ' container table's thumbnail. A null result falls back to
                                        ' the extension's large icon and clears Thumbnail.
                                        If GRIDSEARCH1.GetRowCellValue(varRowCount, "Picture") Is DBNull.Value Then
                                            Dim filename As String
                                            filename = GRIDSEARCH1.GetRowCellValue(varRowCount, "Path")
                                            filename = filename.Substring((filename.LastIndexOf("\")) + 1)
                                            Dim cmdthumb As New FbCommand("select thumbnail from container where fileid= @fileid", fbcon)
                                            cmdthumb.Parameters.Add("@fileid", filename)
                                            Dim varImage As Object = cmdthumb.ExecuteScalar
                                            If varImage IsNot DBNull.Value Then
                                                GRIDSEARCH1.SetRowCellValue(varRowCount, "Picture", varImage)
                                                GRIDSEARCH1.SetRowCellValue(varRowCount, "Thumbnail", varImage)
                                            Else
                                                extension = System.IO.Path.GetExtension(GRIDSEARCH1.GetRowCellValue(varRowCount, GRIDSEARCH1.Columns("Name")))
                                                varImage = getLargeIcon(extension)
                                                GRIDSEARCH1.SetRowCellValue(varRowCount, "Picture", varImage)
                                                GRIDSEARCH1.SetRowCellValue(varRowCount, "Thumbnail", DBNull.Value)
                                            End If
                                            varImage = Nothing
                                            cmdthumb.Dispose()
                                        End If
                                    Next
                                End If
                            End If
                        End If
                        ' This layout is applied to gvActiveView on every thumbnail branch, Search
                        ' pages included. The button now offers "Details" as the next view.
                        blnthumbnail = False
                        btnThumbnail.Glyph = imglstThumbnail.Images(1)
                        btnThumbnail.Caption = "Details"
                        btnThumbnail.Hint = "Detail View"
                        gvActiveView.Columns("Picture").Visible = True
                        gvActiveView.OptionsSelection.EnableAppearanceFocusedRow = True
                        gvActiveView.Columns("Picture").OptionsColumn.AllowEdit = False
                        gvActiveView.OptionsSelection.EnableAppearanceFocusedCell = False
                        gvActiveView.RefreshData()
                        Dim grdPictures As DevExpress.XtraGrid.GridControl = CType(tabcMain.SelectedTabPage.Controls.Item(0), DevExpress.XtraGrid.GridControl)
                        ' Any earlier picture editor is taken out of this grid's repository before
                        ' a new one is added, so switching views again and again does not pile up
                        ' editors. The collection is cast to IList to use Contains and Remove.
                        If pic IsNot Nothing AndAlso CType(grdPictures.RepositoryItems, System.Collections.IList).Contains(pic) Then
                            CType(grdPictures.RepositoryItems, System.Collections.IList).Remove(pic)
                        End If
                        pic = New RepositoryItemPictureEdit
                        grdPictures.RepositoryItems.Add(pic)
                        gvActiveView.Columns("Picture").ColumnEdit = pic
                        gvActiveView.Columns("Picture").Width = 110
                        gvActiveView.Columns("Picture").AppearanceCell.BackColor = Color.Gray
                        gvActiveView.RowHeight = 125
                        ' On this grid Picture is placed at visible index 1, while the search grid
                        ' above places it at 0.
                        gvActiveView.Columns("Picture").VisibleIndex = 1
                        gvActiveView.Columns("Icon").Visible = False
                        gvActiveView.RowSeparatorHeight = 3
                        pic.PictureAlignment = ContentAlignment.MiddleCenter
                        pic.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Squeeze
                        pic.ReadOnly = True
                        pic.AllowFocused = False
                        pic.AppearanceFocused.Options.UseBackColor = False
                        pic.ShowMenu = False
                        pic.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
                    Else
                        ' Detail-view branch: the button is set to offer "Thumbnails" next.
                        btnThumbnail.Glyph = imglstThumbnail.Images(0)
                        btnThumbnail.Caption = "Thumbnails"
                        btnThumbnail.Hint = "Thumbnail View"
                        If tabcMain.SelectedTabPage.Tag.ToString() = "Search" Then
                            ' On a Search page, the grid's main view returns to 20-pixel rows with
                            ' Icon first and no horizontal lines. It then becomes gvActiveView, so
                            ' later toolbar actions act on the search results.
                            Dim GRIDSEARCH As New GridView
                            GRIDSEARCH = CType(tabcMain.SelectedTabPage.Controls.Item(0), DevExpress.XtraGrid.GridControl).MainView
                            GRIDSEARCH.Columns("Picture").Visible = False
                            GRIDSEARCH.RowHeight = 20
                            GRIDSEARCH.OptionsView.ShowHorzLines = False
                            GRIDSEARCH.Columns("Icon").VisibleIndex = 0
                            GRIDSEARCH.RowSeparatorHeight = -1
                            GRIDSEARCH.OptionsSelection.EnableAppearanceFocusedRow = True
                            GRIDSEARCH.OptionsSelection.EnableAppearanceFocusedCell = False
                            GRIDSEARCH.ScrollStyle = ScrollStyleFlags.LiveVertScroll
                            gvActiveView = GRIDSEARCH       'assigning grid properties to main grid object
                        Else
                            ' Other pages get the same compact layout, and FillTabPage then
                            ' reloads the page contents, which replaces the images put into
                            ' Picture by the thumbnail branch.
                            gvActiveView.RefreshData()
                            gvActiveView.Columns("Picture").Visible = False
                            gvActiveView.RowHeight = 20
                            gvActiveView.OptionsView.ShowHorzLines = False
                            gvActiveView.Columns("Icon").VisibleIndex = 0
                            gvActiveView.RowSeparatorHeight = -1
                            gvActiveView.OptionsSelection.EnableAppearanceFocusedRow = True
                            gvActiveView.OptionsSelection.EnableAppearanceFocusedCell = False
                            gvActiveView.ScrollStyle = ScrollStyleFlags.LiveVertScroll
                            FillTabPage()
                        End If
                        blnthumbnail = False
                        Dim grdDetails As DevExpress.XtraGrid.GridControl = CType(tabcMain.SelectedTabPage.Controls.Item(0), DevExpress.XtraGrid.GridControl)
                        ' The picture editor is removed from this grid and disposed. The next
                        ' switch to thumbnails creates a fresh one.
                        If CType(grdDetails.RepositoryItems, System.Collections.IList).Contains(pic) Then CType(grdDetails.RepositoryItems, System.Collections.IList).Remove(pic)
                        pic.Dispose()
                    End If
                End If
            Catch ex As Exception
                If Show_Error Then
                    MsgBox(ex.ToString)
                End If
            End Try
        Finally
            Default_Cursor()
        End Try
    End Sub

    ''' <summary>
    ''' Adds pages to the focused document. It acts only when at most one row is selected, the Path
    ''' ends in an "FL" id and the resolved file name ends in .pdf, .tif, .tiff or .dcx. The file is
    ''' checked out and opened for editing, its first page is test-loaded, and frmScanner is then
    ''' shown for it.
    ''' </summary>
    Private Sub btnAddPages_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnAddpages.ItemClick
        Dim blnPageCheck As Boolean = False
        Dim cinout As clsCheckinCheckout
        Dim strSplitPath() As String
        Dim objScanner As frmScanner
        Dim LOADEDIMAGE As IntPtr
        ' Path and Name come from the focused row before the Try, so a failure reading them is not
        ' caught by the handler below.
        Dim strContainer As String = gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, "Path")
        Dim ActualFileName As String = gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, "Name")
        cinout = New clsCheckinCheckout()
        Try
            ' With more than one selected row the method returns without doing anything.
            If gvActiveView.SelectedRowsCount > 1 Then
                Exit Sub
            Else
                ' The container id is the ten characters after the last backslash. For example, a
                ' Path "X\FL00000001" gives "FL00000001".
                strContainer = strContainer.Substring(strContainer.LastIndexOf("\") + 1, 10)
                Dim strExt As String
                strExt = gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, "Name")
                ' strExt keeps the name's last extension with its dot, and it is appended to the
                ' Path passed to EditFile. For example, "a.b.pdf" gives ".pdf", and a name with no
                ' dot gives an empty string.
                If InStr(strExt, ".") > 0 Then
                    strExt = strExt.Substring(strExt.LastIndexOf("."))
                Else
                    strExt = ""
                End If
                If strContainer.Substring(0, 2) = "FL" Then
                    Dim strDVTitle As String
                    ' GetPath returns fields joined by ">". A first field of "False" stops here.
                    ' Otherwise fields 0 and 1 go to frmScanner, and field 1 is the file name
                    ' inside the checkout folder, whose extension decides whether pages can be
                    ' added.
                    strDVTitle = GetPath(strContainer, ActualFileName, 0, Nothing)
                    If strDVTitle.Split(">")(0) = "False" Then
                        Exit Sub
                    Else
                        strSplitPath = strDVTitle.Split(">")
                    End If
                    ' The extension test is case-insensitive because of ToLower, so "SCAN.TIF"
                    ' qualifies.
                    If strSplitPath(1).ToLower.EndsWith(".pdf") Or strSplitPath(1).ToLower.EndsWith(".tif") Or strSplitPath(1).ToLower.EndsWith(".tiff") Or strSplitPath(1).ToLower.EndsWith(".dcx") Then
                        Dim strCheckout As String
                        strCheckout = getXml("CheckoutPath")
                        ' With no CheckoutPath setting, CheckCheckoutPath can supply one and
                        ' reports through blnPageCheck. If that stays False, the method returns
                        ' before anything is checked out.
                        If strCheckout = "" Then
                            CheckCheckoutPath(blnPageCheck)
                            If blnPageCheck = False Then
                                Exit Sub
                            End If
                        End If
                        cinout.Checkout(gvActiveView.GetDataRow(gvActiveView.FocusedRowHandle), True, False, "")
                        cinout.EditFile(gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns("Path")).ToString + strExt, gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns("Name")).ToString, True)
                        ' The setting is read again because CheckCheckoutPath may have just set
                        ' it. The full path is the checkout folder, a backslash and field 1 of the
                        ' GetPath result.
                        strCheckout = getXml("CheckoutPath")
                        strCheckout = strCheckout + "\" + strSplitPath(1)
                        Dim pageCount As Integer = EZTwain.DIB_GetFilePageCount(strCheckout)
                        ' A page count of -1 means the file could not be read, and PDFs get a
                        ' different message from image files. The checkout is undone so that the
                        ' document is not left checked out.
                        If pageCount = -1 Then
                            If strCheckout.ToLower.EndsWith(".pdf") Then
                                XtraMessageBox.Show(Me, Message("A261"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Else
                                XtraMessageBox.Show(Me, Message("A259"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                            cinout.UndoCheckout(gvActiveView.GetDataRow(gvActiveView.FocusedRowHandle))
                            Exit Sub
                        End If
                        ' Page 0 is loaded only to confirm that the file opens. The loaded image
                        ' is freed on both outcomes before going on.
                        EZTwain.DIB_SelectPageToLoad(0)
                        LOADEDIMAGE = EZTwain.DIB_LoadFromFilename(strCheckout)
                        ' A zero handle is a load failure. It is handled like an unreadable page
                        ' count: a message is shown and the checkout is undone.
                        If LOADEDIMAGE.Equals(IntPtr.Zero) Then
                            If strCheckout.ToLower.EndsWith(".pdf") Then
                                XtraMessageBox.Show(Me, Message("A261"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Else
                                XtraMessageBox.Show(Me, Message("A259"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                            cinout.UndoCheckout(gvActiveView.GetDataRow(gvActiveView.FocusedRowHandle))
                            EZTwain.DIB_Free(LOADEDIMAGE)
                            Exit Sub
                        Else
                            EZTwain.DIB_Free(LOADEDIMAGE)
                            ' frmScanner runs modally on the checked-out file. The tab page is
                            ' refilled afterwards so that the grid shows the result.
                            objScanner = New frmScanner(strSplitPath(0), strSplitPath(1), True)
                            objScanner.ShowDialog()
                            objScanner.Dispose()
                            FillTabPage()
                        End If
                    Else
                        ' Any other file type gets an information message, and nothing is checked
                        ' out.
                        XtraMessageBox.Show(Message("A265"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            cinout = Nothing
        End Try
    End Sub

End Class
