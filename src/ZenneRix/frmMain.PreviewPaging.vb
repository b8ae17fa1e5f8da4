' Backs the preview pane's previous-page and next-page buttons for multi-page documents. Each
' handler resolves the focused grid row to a file on disk: a direct path for the "LC" root, a
' temporary copy passed through SecureFile for "SV", or otherwise a path under strMainPath. It
' then counts pages, probes page 0, and moves the form-level page index intNoOfPages. For roots
' other than "LC" it records an access time in the container table. Finally it draws the selected
' page as a thumbnail into picPrev and enables the buttons to match. intNoOfPages is the only
' paging state kept between clicks.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Views.Grid
Imports FirebirdSql.Data.Firebird

Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Declaration"

    Private Structure POINTAPI
        Public X As Integer
        Public Y As Integer
    End Structure
#End Region


#Region "Events"
    ''' <summary>
    ''' Steps back one page and stays on page 0 at the start. Example: a 3-page file at index 2
    ''' moves to index 1, renders that page, and leaves both buttons enabled.
    ''' </summary>
    Private Sub cmdPrevPg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrevPg.Click

        Try
            Dim FileID As String
            Dim LoadPath As String
            Dim extension As String
            Dim hBitmap As IntPtr
            Dim hDIB As IntPtr
            Dim hThumbnail As IntPtr
            Dim noofpages As Integer
            Dim fbcomAccessDate As FbCommand

            If Not gvActiveView Is Nothing Then

                ' A row with a DBNull Path has no stored file, so the placeholder image is shown
                ' instead of a page.
                If gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, "Path") Is DBNull.Value Then
                    picPrev.Image = SetNoPreviewImage()
                    Exit Sub
                End If


                ' The root node's tag decides how Path is read. Under "LC" it is a full file path.
                ' Otherwise it is a file ID relative to strMainPath, and the extension comes from
                ' the Name column.
                If trvExplorer.FocusedNode.RootNode.Tag = "LC" Then
                    LoadPath = CStr(gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, "Path"))
                    extension = System.IO.Path.GetExtension(LoadPath)
                Else
                    FileID = CStr(gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, "Path"))

                    extension = System.IO.Path.GetExtension(CStr(gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, "Name")))

                    If trvExplorer.FocusedNode.RootNode.Tag = "SV" Then
                        If System.IO.Directory.Exists(System.IO.Path.GetTempPath & "Melranex\") = False Then
                            System.IO.Directory.CreateDirectory(System.IO.Path.GetTempPath & "Melranex")
                        End If

                        ' For "SV" the file is copied, overwriting any earlier copy, into a temp
                        ' subfolder. The copy is named after the last segment of the ID plus the
                        ' lower-cased extension. Example: ID "12\345" with Name "a.PDF" copies
                        ' strMainPath\12\345.pdf to ...\345.pdf. SecureFile then works on that
                        ' copy, not on the stored file.
                        System.IO.File.Copy(strMainPath & "\" & FileID & extension.ToLower, System.IO.Path.GetTempPath() & "Melranex\" & FileID.Substring(FileID.LastIndexOf("\") + 1) & extension.ToLower, True)
                        LoadPath = System.IO.Path.GetTempPath() & "Melranex\" & FileID.Substring(FileID.LastIndexOf("\") + 1) & extension.ToLower
                        SecureFile(LoadPath, False, "")

                    Else
                        LoadPath = strMainPath & "\" & FileID & extension.ToLower

                    End If

                    ' A missing file ends the click silently and leaves the current preview and
                    ' buttons as they were.
                    If Not System.IO.File.Exists(LoadPath) Then
                        Exit Sub
                    End If
                End If


                ' A count of 1 hides all paging controls, and -1 is treated as unreadable and
                ' reported with message A264.
                noofpages = EZTwain.DIB_GetFilePageCount(LoadPath)

                If noofpages = 1 Then
                    cmdNextPg.Visible = False
                    cmdPrevPg.Visible = False
                    pnlPrevNext.Visible = False
                End If


                If noofpages = -1 Then
                    XtraMessageBox.Show(Me, Message("A264"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                ' Page 0 is loaded only to test that the file opens, and the bitmap is freed at
                ' once. A failed load stops paging only for .pdf, .tif and .tiff. For other
                ' extensions the failure is passed over.
                EZTwain.DIB_SelectPageToLoad(0)
                hBitmap = EZTwain.DIB_LoadFromFilename(LoadPath)

                If hBitmap.Equals(System.IntPtr.Zero) And (extension.ToLower = ".pdf" Or extension.ToLower = ".tif" Or extension.ToLower = ".tiff") Then
                    XtraMessageBox.Show(Me, Message("A263"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    hBitmap = System.IntPtr.Zero
                    Exit Sub
                End If
                If Not hBitmap.Equals(System.IntPtr.Zero) Then EZTwain.DIB_Free(hBitmap)
                If noofpages <> 1 Then
                    ' Clamps at 0, so Previous on the first page re-renders page 0 instead of
                    ' going negative.
                    If intNoOfPages <> 0 Then
                        intNoOfPages -= 1
                    End If

                    ' The access time is the server's clock formatted as MM/dd/yyyy H:mm:ss and
                    ' written into the SQL text. The file ID, the last segment of Path, goes in as
                    ' a parameter.
                    If Not ((trvExplorer.FocusedNode.RootNode.Tag = "LC")) Then
                        fbcomAccessDate = New FbCommand("Update container set FILEACCESSEDDATE ='" & Format(GetServerDateTime(Nothing), "MM/dd/yyyy H:mm:ss") & "' where FILEID = @FILEID", fbcon)
                        fbcomAccessDate.Parameters.Add("@FILEID", FileID.Substring(FileID.LastIndexOf("\") + 1))
                        fbcomAccessDate.ExecuteNonQuery()
                        fbcomAccessDate.Dispose()
                    End If

                    ' Rendering happens only for an index in 0..noofpages-1. Outside that range
                    ' the preview and buttons are left unchanged.
                    If intNoOfPages < noofpages And intNoOfPages >= 0 Then
                        EZTwain.DIB_SelectPageToLoad(intNoOfPages)
                        hBitmap = EZTwain.DIB_LoadFromFilename(LoadPath)

                        ' A page that fails to load still updates the buttons, so the user can
                        ' move past it to other pages.
                        If hBitmap.Equals(System.IntPtr.Zero) Then
                            XtraMessageBox.Show(Me, Message("A263"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            picPrev.Image = Nothing
                            EZTwain.DIB_Free(hBitmap)

                            If intNoOfPages = noofpages - 1 Then
                                cmdNextPg.Enabled = False
                            Else
                                pnlPrevNext.Visible = True
                                cmdNextPg.Enabled = True
                            End If

                            If intNoOfPages = 0 Then
                                cmdPrevPg.Enabled = False
                            Else
                                pnlPrevNext.Visible = True
                                cmdPrevPg.Enabled = True
                            End If

                            Exit Sub
                        End If

                        ' The page is scaled to WT by HT and turned into a DIB section for
                        ' Image.FromHbitmap. That call makes its own GDI+ copy, which is why all
                        ' three native handles can be freed right after.
                        hThumbnail = EZTwain.DIB_Thumbnail(hBitmap, CInt(WT), CInt(HT))
                        hDIB = EZTwain.DIB_ToDibSection(hThumbnail)
                        picPrev.Image = System.Drawing.Image.FromHbitmap(hDIB)
                        EZTwain.DIB_Free(hDIB)

                        EZTwain.DIB_Free(hBitmap)
                        EZTwain.DIB_Free(hThumbnail)


                        ' Next is disabled on the last page and Previous on page 0. The panel is
                        ' shown whenever either direction still has pages. Example: 3 pages at
                        ' index 1 enables both.
                        If intNoOfPages = noofpages - 1 Then
                            cmdNextPg.Enabled = False
                        Else
                            pnlPrevNext.Visible = True
                            cmdNextPg.Enabled = True
                        End If

                        If intNoOfPages = 0 Then
                            cmdPrevPg.Enabled = False
                        Else
                            pnlPrevNext.Visible = True
                            cmdPrevPg.Enabled = True
                        End If
                    End If
                End If
                Exit Sub
            End If
            picPrev.Image = SetNoPreviewImage()
        Catch ex As Exception
            If Show_Error = True Then MsgBox(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Mirrors the previous-page handler but advances the index. It resolves the file, checks the
    ''' page count and probes page 0 in the same way.
    ''' </summary>
    Private Sub cmdNextPg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNextPg.Click

        Try
            Dim FileID As String
            Dim LoadPath As String
            Dim extension As String
            Dim hBitmap As IntPtr
            Dim hDIB As IntPtr
            Dim hThumbnail As IntPtr
            Dim noofpages As Integer
            Dim fbcomAccessDate As FbCommand

            If Not gvActiveView Is Nothing Then

                If gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, "Path") Is DBNull.Value Then
                    picPrev.Image = SetNoPreviewImage()
                    Exit Sub
                End If


                ' Same path resolution as the previous-page handler: "LC" uses Path directly, and
                ' "SV" works on a temp copy prepared by SecureFile.
                If trvExplorer.FocusedNode.RootNode.Tag = "LC" Then
                    LoadPath = CStr(gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, "Path"))
                    extension = System.IO.Path.GetExtension(LoadPath)
                Else
                    FileID = CStr(gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, "Path"))

                    extension = System.IO.Path.GetExtension(CStr(gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, "Name")))

                    If trvExplorer.FocusedNode.RootNode.Tag = "SV" Then
                        If System.IO.Directory.Exists(System.IO.Path.GetTempPath & "Melranex\") = False Then
                            System.IO.Directory.CreateDirectory(System.IO.Path.GetTempPath & "Melranex")
                        End If

                        System.IO.File.Copy(strMainPath & "\" & FileID & extension.ToLower, System.IO.Path.GetTempPath() & "Melranex\" & FileID.Substring(FileID.LastIndexOf("\") + 1) & extension.ToLower, True)
                        LoadPath = System.IO.Path.GetTempPath() & "Melranex\" & FileID.Substring(FileID.LastIndexOf("\") + 1) & extension.ToLower
                        SecureFile(LoadPath, False, "")

                    Else
                        LoadPath = strMainPath & "\" & FileID & extension.ToLower

                    End If

                    If Not System.IO.File.Exists(LoadPath) Then
                        Exit Sub
                    End If
                End If


                ' Same page-count handling: 1 hides the paging controls and -1 reports message
                ' A264 and stops.
                noofpages = EZTwain.DIB_GetFilePageCount(LoadPath)

                If noofpages = 1 Then
                    cmdNextPg.Visible = False
                    cmdPrevPg.Visible = False
                    pnlPrevNext.Visible = False
                End If


                If noofpages = -1 Then
                    XtraMessageBox.Show(Me, Message("A264"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                EZTwain.DIB_SelectPageToLoad(0)
                hBitmap = EZTwain.DIB_LoadFromFilename(LoadPath)

                If hBitmap.Equals(System.IntPtr.Zero) And (extension.ToLower = ".pdf" Or extension.ToLower = ".tif" Or extension.ToLower = ".tiff") Then
                    XtraMessageBox.Show(Me, Message("A263"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    hBitmap = System.IntPtr.Zero
                    Exit Sub
                End If

                If Not hBitmap.Equals(System.IntPtr.Zero) Then EZTwain.DIB_Free(hBitmap)
                If noofpages <> 1 Then

                    ' Example: a 3-page file at index 0 becomes index 1 and renders the second
                    ' page. Next is disabled on the last page, so this normally stays in range.
                    intNoOfPages += 1

                    If noofpages = 1 And intNoOfPages = noofpages Then
                        intNoOfPages -= 1
                    End If

                    If Not ((trvExplorer.FocusedNode.RootNode.Tag = "LC")) Then
                        fbcomAccessDate = New FbCommand("Update container set FILEACCESSEDDATE ='" & Format(GetServerDateTime(Nothing), "MM/dd/yyyy H:mm:ss") & "' where FILEID = @FILEID", fbcon)
                        fbcomAccessDate.Parameters.Add("@FILEID", FileID.Substring(FileID.LastIndexOf("\") + 1))
                        fbcomAccessDate.ExecuteNonQuery()
                        fbcomAccessDate.Dispose()
                    End If

                    ' An index past the last page is not rendered, and the preview and buttons
                    ' keep their previous state.
                    If intNoOfPages < noofpages And intNoOfPages >= 0 Then
                        EZTwain.DIB_SelectPageToLoad(intNoOfPages)
                        hBitmap = EZTwain.DIB_LoadFromFilename(LoadPath)

                        If hBitmap.Equals(System.IntPtr.Zero) Then
                            XtraMessageBox.Show(Me, Message("A263"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            picPrev.Image = Nothing
                            EZTwain.DIB_Free(hBitmap)

                            ' Unlike the previous-page handler, this button update leaves
                            ' pnlPrevNext's visibility as it is.
                            If intNoOfPages = noofpages - 1 Then
                                cmdNextPg.Enabled = False
                            Else
                                cmdNextPg.Enabled = True
                            End If

                            If intNoOfPages = 0 Then
                                cmdPrevPg.Enabled = False
                            Else
                                cmdPrevPg.Enabled = True
                            End If

                            Exit Sub
                        End If

                        ' Same thumbnail pipeline as the previous-page handler. All three native
                        ' handles are freed once the GDI+ image exists.
                        hThumbnail = EZTwain.DIB_Thumbnail(hBitmap, CInt(WT), CInt(HT))
                        hDIB = EZTwain.DIB_ToDibSection(hThumbnail)
                        picPrev.Image = System.Drawing.Image.FromHbitmap(hDIB)
                        EZTwain.DIB_Free(hDIB)

                        EZTwain.DIB_Free(hBitmap)
                        EZTwain.DIB_Free(hThumbnail)


                        If intNoOfPages = noofpages - 1 Then
                            cmdNextPg.Enabled = False
                        Else
                            cmdNextPg.Enabled = True
                        End If

                        If intNoOfPages = 0 Then
                            cmdPrevPg.Enabled = False
                        Else
                            cmdPrevPg.Enabled = True
                        End If
                    End If
                End If
                Exit Sub
            End If

            picPrev.Image = SetNoPreviewImage()
        Catch ex As Exception
            If Show_Error = True Then MsgBox(ex.ToString)
        End Try
    End Sub

#End Region

End Class
