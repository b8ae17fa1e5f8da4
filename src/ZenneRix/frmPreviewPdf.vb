' Shows one page at a time of a PDF, TIFF, icon or other image file, with page and file
' navigation, zoom, quarter-turn rotation, fit to page, fit to width, actual size and printing.
' Load works out the disk path from the constructor argument or from the main window's focused
' grid row, counts the pages and calls show_preview, which loads page icntr and sizes the picture
' box. Each view command reloads the page from disk, applies the turn held in introtate, and sizes
' it against pbxPrevWd and pbxPrevHt, storing the shown size in newwd and newht for the zoom
' steps. Next_Pic and Prev_Pic walk the arrPictureFiles list built in Load; in safe-vault mode
' they keep a single temp copy, which Closing deletes. Printing builds a DevExpress link whose
' detail area draws every page as an image brick.
Imports System.IO
Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports DevExpress.XtraPrinting
Public Class frmPreviewPdf

    ''' <summary>
    ''' Number of pages in the current file, set to 1 for formats other than PDF and TIFF; a count
    ''' of -1 from EZTwain makes Load and the file switchers show message A259 and close the form.
    ''' </summary>
    Dim ipgcnt As Integer
    ''' <summary>
    ''' Zero-based index of the page on screen; show_preview and getimage only load when it lies
    ''' between 0 and ipgcnt - 1.
    ''' </summary>
    Dim icntr As Integer
    ''' <summary>
    ''' Position of the current file in arrPictureFiles, or -1 when the opening file's key is not
    ''' found in the list.
    ''' </summary>
    Dim ipic As Integer
    ''' <summary>
    ''' wd and ht hold the size computed by the last fit in show_preview, which is then copied into
    ''' newwd and newht.
    ''' </summary>
    Dim ht As Integer
    Dim wd As Integer
    ''' <summary>
    ''' Width and height of the image as shown; zoom in multiplies and zoom out divides them by 1.5,
    ''' and the fit, rotate and actual-size commands set them again.
    ''' </summary>
    Dim newwd As Integer
    Dim newht As Integer
    ''' <summary>
    ''' Space the fitted image may take: the picture box size minus 30 on each axis. The box is kept
    ''' at least this plus 30, so an 800x500 box gives a 770x470 image area.
    ''' </summary>
    Dim pbxPrevHt As Integer
    Dim pbxPrevWd As Integer
    ''' <summary>
    ''' Form size, recorded at Load and after each relayout in SizeChanged.
    ''' </summary>
    Dim formht As Integer
    Dim formwd As Integer
    ''' <summary>
    ''' Pixel size of the last page loaded by show_preview; the print detail area uses it as the
    ''' source size for every page it draws.
    ''' </summary>
    Dim orgwd As Integer
    Dim orght As Integer
    ''' <summary>
    ''' Total quarter turns applied to the page, cycling 0 to 3; the rotate buttons change it, and
    ''' each page or file change sets it back to 0.
    ''' </summary>
    Dim introtate As Int32
    ''' <summary>
    ''' Size of the last page loaded by images() for printing.
    ''' </summary>
    Dim h As Integer
    Dim w As Integer
    ''' <summary>
    ''' strfladrs is the path actually read from disk; strflname is the display name shown in the
    ''' caption and used to build list keys.
    ''' </summary>
    Dim strfladrs As String
    Dim strflname As String
    ''' <summary>
    ''' Extension of strfladrs with its case kept; it picks the loader: EZTwain for PDF and TIFF,
    ''' Icon for .ico, Image.FromFile for the rest.
    ''' </summary>
    Dim ext As String
    ''' <summary>
    ''' Path value from the focused grid row, or after a file switch the path part of an
    ''' arrPictureFiles entry.
    ''' </summary>
    Dim strFileId As String
    ''' <summary>
    ''' True turns off the next and previous file buttons.
    ''' </summary>
    Dim blndisable As Boolean
    ''' <summary>
    ''' True when the focused tree node belongs to the root tagged LC.
    ''' </summary>
    Dim blnlc As Boolean
    ''' <summary>
    ''' Gates the relayout in SizeChanged; it starts False, so resizes during Load in the normal
    ''' window state are skipped, and show_preview sets it.
    ''' </summary>
    Dim blnload As Boolean
    ''' <summary>
    ''' View modes: fit screen fits the whole page, fit width fits only the width, and both False
    ''' after a zoom step or actual size.
    ''' </summary>
    Dim blnFitScreen As Boolean
    Dim blnFitWidth As Boolean
    Dim blnfromOutside As Boolean
    ''' <summary>
    ''' Safe-vault mode: the file is viewed through a copy in a temp subfolder, replaced on each
    ''' file switch and deleted on close.
    ''' </summary>
    Dim blnSafeVault As Boolean
    ''' <summary>
    ''' Set for a version preview; Load then takes the constructor path as is and goes through the
    ''' same branch as Task tabs, turning file navigation off.
    ''' </summary>
    Dim blnversion1 As Boolean
    ''' <summary>
    ''' Native DIB handles from EZTwain; Hdib holds the page loaded by images() for printing.
    ''' </summary>
    Dim Hdib, Hdib1 As IntPtr
    ''' <summary>
    ''' Last page image loaded by show_preview, the actual-size command or images().
    ''' </summary>
    Dim img As Image
    Dim ratio As Double
    ''' <summary>
    ''' File list for next/previous: each grid row with a thumbnail, stored as its path plus
    ''' lowercased extension, a '&gt;' and the display name, for example docs\0042.pdf&gt;Scan.PDF.
    ''' </summary>
    Dim arrPictureFiles As New ArrayList()

    ''' <summary>
    ''' Declared WithEvents so myLink_CreateDetailArea runs when the print handler calls
    ''' CreateDocument on the link.
    ''' </summary>
    Private WithEvents myLink As DevExpress.XtraPrinting.Link

    ''' <summary>
    ''' GDI DeleteObject, used by the actual-size command to release the DIB section once
    ''' Image.FromHbitmap has copied it.
    ''' </summary>
    Public Declare Function DeleteObject Lib "gdi32.dll" (ByVal hObject As IntPtr) As Boolean
    ''' <summary>
    ''' Stores the arguments for Load. strFIlePath is the disk path in most views; in LC views the
    ''' grid row gives the path, and in safe-vault mode only the argument's extension is used.
    ''' intPages is the zero-based page to open first, blnflg turns off file navigation, blnsafeV
    ''' turns on safe-vault mode and blnversion marks a version preview. A failure here is shown
    ''' only when Show_Error is set.
    ''' </summary>
    Public Sub New(ByVal strFIlePath As String, Optional ByVal intPages As Int32 = 0, Optional ByVal blnflg As Boolean = False, Optional ByVal blnsafeV As Boolean = False, Optional ByVal blnversion As Boolean = False)
        MyBase.New()
        Try

            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call

            strflname = strFIlePath
            icntr = intPages
            blndisable = blnflg
            blnSafeVault = blnsafeV
            blnversion1 = blnversion
        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
            Exit Sub
        End Try
    End Sub


    ''' <summary>
    ''' Parameterless constructor; with it strflname stays unset and icntr starts at 0.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region "frmPreviewPdf Functions & Procedures"

    Private Sub frmPreviewPdf_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    ''' <summary>
    ''' Works out which file to show, counts its pages, shows the requested page fitted to the
    ''' screen, and then sets up file navigation and the caption. Any exception ends Load without a
    ''' message unless Show_Error is set, and the form stays open.
    ''' </summary>
    Private Sub frmPreviewPdf_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' PreviewSize holds "width,height", the same format written on closing. It is set here,
            ' after the form's AutoScaleBaseSize scaling, so the form opens at the size it closed at.
            ' If the comma is missing, the index throws and the rest of Load is skipped.
            Me.Width = MainModule.PreviewSize.Split(",")(0)
            Me.Height = MainModule.PreviewSize.Split(",")(1)
            LoadApplicationIcon(Me)
            'check whether the call from lc
            If objMain.trvExplorer.FocusedNode.RootNode.Tag = "LC" Then
                blnlc = True
            Else : blnlc = False
            End If

            ' The picture box starts 4 pixels inside the panel; pbxPrevWd and pbxPrevHt then take
            ' a further 30 off for the image area.
            pbxPreview.Width = Panel1.Width - 4
            pbxPreview.Height = Panel1.Height - 4

            'left click  
            '6/Sep Added  condition for version preview
            '4/Jan/2013
            If ((objMain.tabcMain.SelectedTabPage.Tag.ToString <> "<Task>") And (objMain.tabcMain.SelectedTabPage.Tag.ToString <> "Search")) And (blnversion1 = False) Then
                '8/Jan/2007 Modified the code for Tasks (ShowTaskPreview())
                If blnlc <> True Then
                    ' Normal grid view: the caller's argument stays the disk path, while the row
                    ' gives the Path key and the display Name used to find this file in
                    ' arrPictureFiles.
                    strFileId = objMain.gvActiveView.GetRowCellValue(objMain.gvActiveView.FocusedRowHandle, objMain.gvActiveView.Columns("Path"))
                    strfladrs = strflname
                    strflname = objMain.gvActiveView.GetRowCellValue(objMain.gvActiveView.FocusedRowHandle, objMain.gvActiveView.Columns("Name"))
                Else
                    ' LC view in safe-vault mode: the disk path is a temp subfolder plus the last
                    ' segment of the row's Path plus the lowercased extension of the caller's
                    ' argument, e.g. Path box\A17 with argument x.PDF gives A17.pdf there;
                    ' Next_Pic and Prev_Pic build the same kind of name. Otherwise the row's Path
                    ' is the disk path.
                    If blnSafeVault = True Then
                        If Directory.Exists(Path.GetTempPath + "Melranex") = False Then
                            Directory.CreateDirectory(Path.GetTempPath + "Melranex")
                        End If
                        strFileId = objMain.gvActiveView.GetRowCellValue(objMain.gvActiveView.FocusedRowHandle, objMain.gvActiveView.Columns("Path"))

                        strfladrs = Path.GetTempPath + "Melranex\" + strFileId.Substring(strFileId.LastIndexOf("\") + 1) + Path.GetExtension(strflname).ToLower
                    Else
                        strFileId = ""
                        strfladrs = objMain.gvActiveView.GetRowCellValue(objMain.gvActiveView.FocusedRowHandle, objMain.gvActiveView.Columns("Path"))
                        strflname = objMain.gvActiveView.GetRowCellValue(objMain.gvActiveView.FocusedRowHandle, objMain.gvActiveView.Columns("Name"))
                    End If
                End If
            Else
                ' Task, Search and version previews use the constructor argument as the disk path.
                strfladrs = strflname
            End If

            'check multipage or not

            ext = Path.GetExtension(strfladrs)

            ' Only PDF and TIFF go through EZTwain's page counter; every other format counts as
            ' one page.
            If ext.ToLower = ".pdf" Or ext.ToLower = ".tif" Or ext.ToLower = ".tiff" Then
                ipgcnt = EZTwain.DIB_GetFilePageCount(strfladrs)
            Else
                ipgcnt = 1
            End If

            ' The image area is 30 pixels smaller than the box on each axis; every sizing routine
            ' keeps the box at least this area plus 30.
            pbxPrevHt = pbxPreview.Height - 30
            pbxPrevWd = pbxPreview.Width - 30
            formht = Me.Height
            formwd = Me.Width

            ' A count of -1 means EZTwain could not read the file.
            If ipgcnt = -1 Then
                XtraMessageBox.Show(Me, Message("A259"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Exit Sub after Close stops the rest of Load from running against a closing form.
                Me.Close()
                Exit Sub
            End If

            ' The first view after Load is fit to screen.
            blnFitScreen = True
            blnFitWidth = False
            show_preview()

            ' The file list is built for every tab except Task, so the Search tab gets one as
            ' well; Task tabs and version previews fall to the last branch.
            If ((objMain.tabcMain.SelectedTabPage.Tag.ToString <> "<Task>")) And (blnversion1 = False) Then
                If blnlc <> True And Not blnSafeVault Then
                    ' Only rows whose Thumbnail is not DBNull take part in next/previous
                    ' navigation.
                    For i As Integer = 0 To objMain.gvActiveView.RowCount - 1
                        If Not (objMain.gvActiveView.GetRowCellValue(i, "Thumbnail") Is DBNull.Value) Then
                            Dim strfltype As String
                            strfltype = Path.GetExtension(objMain.gvActiveView.GetRowCellValue(i, "Name"))
                            arrPictureFiles.Add(objMain.gvActiveView.GetRowCellValue(i, "Path") & strfltype.ToLower & ">" & objMain.gvActiveView.GetRowCellValue(i, "Name"))
                        End If
                    Next
                    ' A single file, or navigation turned off by the caller, disables both file
                    ' buttons.
                    If arrPictureFiles.Count = 1 Or blndisable = True Then
                        btnNextPic.Enabled = False
                        btnPrevPic.Enabled = False
                    End If
                    ' The key is built like the list entries so that IndexOf finds the open file.
                    ' If it is missing, IndexOf gives -1, ipic becomes -1, Prev stays enabled
                    ' unless navigation is off, and Next moves to the first entry.
                    Dim strPathIndex As String = strFileId + ext.ToLower + ">" + strflname
                    If (arrPictureFiles.IndexOf(strPathIndex) = arrPictureFiles.Count - 1) Then


                        btnNextPic.Enabled = False

                    End If
                    If (arrPictureFiles.IndexOf(strPathIndex) = 0) Then


                        btnPrevPic.Enabled = False

                    End If

                    ipic = arrPictureFiles.IndexOf(strPathIndex)

                    '2/Apr          
                    tbtnPicture.Caption = strflname.Substring(strflname.LastIndexOf("\") + 1)
                    ' Unless navigation is off, Prev depends only on whether the file is first in
                    ' the list.
                    If Not blndisable Then
                        If ipic = 0 Then
                            btnPrevPic.Enabled = False
                        Else
                            btnPrevPic.Enabled = True
                        End If
                    End If
                ElseIf blnSafeVault Then
                    ' Safe-vault entries carry strMainPath and a backslash in front of the row's
                    ' Path, so Next_Pic and Prev_Pic copy from them directly; plain entries get
                    ' that prefix only when switched to.
                    For i As Integer = 0 To objMain.gvActiveView.RowCount - 1
                        If Not (objMain.gvActiveView.GetRowCellValue(i, "Thumbnail") Is DBNull.Value) Then
                            Dim strfltype As String
                            strfltype = Path.GetExtension(objMain.gvActiveView.GetRowCellValue(i, "Name"))
                            Dim strcntpath As String
                            strcntpath = objMain.gvActiveView.GetRowCellValue(i, objMain.gvActiveView.Columns("Path"))

                            arrPictureFiles.Add(strMainPath & "\" & strcntpath & strfltype.ToLower & ">" & objMain.gvActiveView.GetRowCellValue(i, "Name"))
                        End If
                    Next
                    If arrPictureFiles.Count = 1 Or blndisable = True Then
                        btnNextPic.Enabled = False
                        btnPrevPic.Enabled = False
                    End If
                    ' The key needs the same strMainPath prefix as the entries to match.
                    Dim strPathIndex As String = strMainPath & "\" & strFileId + ext.ToLower + ">" + strflname
                    If (arrPictureFiles.IndexOf(strPathIndex) = arrPictureFiles.Count - 1) Then


                        btnNextPic.Enabled = False

                    End If
                    If (arrPictureFiles.IndexOf(strPathIndex) = 0) Then


                        btnPrevPic.Enabled = False

                    End If

                    ipic = arrPictureFiles.IndexOf(strPathIndex)

                    '2/Apr          
                    tbtnPicture.Caption = strflname.Substring(strflname.LastIndexOf("\") + 1)
                    If Not blndisable Then
                        If ipic = 0 Then
                            btnPrevPic.Enabled = False
                        Else
                            btnPrevPic.Enabled = True
                        End If
                    End If
                Else
                    'safe deposite
                    btnPrevPic.Enabled = False
                    ' LC rows outside safe-vault mode get no file navigation.
                    btnNextPic.Enabled = False
                End If
            Else
                'for task
                btnPrevPic.Enabled = False
                btnNextPic.Enabled = False
                Dim strfname As String
                strfname = Path.GetFileName(strflname)
                ' Task and version previews look up the stored file name: the file name up to its
                ' first dot, cut to 10 characters, is used as the fileid in the container table
                ' and the result is added to the caption. For example ABCDEFGHIJKL.tif gives the
                ' fileid ABCDEFGHIJ.
                Dim stid As String() = strfname.Split(".")
                If stid(0).Length > 10 Then
                    stid(0) = stid(0).Substring(0, 10)
                End If
                ' Parameterised query on the shared fbcon connection; ExecuteScalar returns the
                ' first column of the first row.
                Dim fbcmdid As New FirebirdSql.Data.Firebird.FbCommand("select filename from container where fileid=@fileid", fbcon)
                fbcmdid.Parameters.Add("@fileid", stid(0))
                strfname = fbcmdid.ExecuteScalar
                fbcmdid.Dispose()
                tbtnPicture.Caption = tbtnPicture.Caption + " " + strfname
            End If

            Me.Text = strDPETitle + " - Document Preview"
            Me.Focus()

        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
            Exit Sub
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Loads page icntr of strfladrs and shows it in the current mode. Fit width scales pages wider
    ''' than the area down to pbxPrevWd and lets the height scroll; otherwise the page shrinks to
    ''' fit inside pbxPrevWd by pbxPrevHt and is never enlarged. It then updates the page caption
    ''' and buttons, makes the fitted size the base for zoom and sets blnload so later resizes
    ''' re-lay out. When icntr is out of range nothing is loaded and only the zoom state is reset.
    ''' </summary>
    Private Sub show_preview()
        Try
            WaitCursor()
            optimizeMemory()
            If icntr < ipgcnt And icntr >= 0 Then
                ' Multipage formats: select the page, load it as a DIB, turn that into a DIB
                ' section and copy it into a GDI+ image, after which both native handles are
                ' freed.
                If ext.ToLower = ".pdf" Or ext.ToLower = ".tif" Or ext.ToLower = ".tiff" Then
                    EZTwain.DIB_SelectPageToLoad(icntr)
                    Dim hdibPage As IntPtr = EZTwain.DIB_LoadFromFilename(strfladrs)
                    ' A zero handle means the page could not be loaded; the message is shown and
                    ' the previous image stays on screen.
                    If Not hdibPage.Equals(IntPtr.Zero) Then
                        Dim Hdib1 As IntPtr = EZTwain.DIB_ToDibSection(hdibPage)

                        img = Image.FromHbitmap(Hdib1)
                        EZTwain.DIB_Free(Hdib1)
                        Hdib1 = IntPtr.Zero
                        EZTwain.DIB_Free(hdibPage)
                    Else
                        XtraMessageBox.Show(Me, Message("A263"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.Focus()
                        Exit Sub
                    End If
                Else
                    Dim hdibPage As IntPtr = IntPtr.Zero
                    ' Icons go through Icon.ToBitmap; other formats load straight through
                    ' Image.FromFile.
                    If ext.ToLower = ".ico" Then
                        Dim objIcon As New Icon(strfladrs)
                        img = objIcon.ToBitmap
                    Else
                        ' Path.GetFullPath resolves a relative strfladrs against the current
                        ' directory.
                        img = Image.FromFile(Path.GetFullPath(strfladrs))
                    End If
                End If

                orgwd = img.Width
                orght = img.Height
                ' Fit width scales only pages wider than the area. Example: a 1540x2000 page in a
                ' 770x470 area gives ratio 1.2987, wd 770 and ht 1000; as 1000 is above 488 the
                ' box is 782 wide and 1010 high.
                If blnFitWidth = True Then

                    If img.Width > pbxPrevWd Then

                        ' The ratio is always the long side over the short one, so it is
                        ' multiplied for portrait pages and divided for landscape pages to get ht
                        ' from the fixed width.
                        If img.Height > img.Width Then
                            ratio = img.Height / img.Width
                            wd = pbxPrevWd
                            ht = pbxPrevWd * ratio

                        Else
                            ratio = img.Width / img.Height
                            wd = pbxPrevWd
                            ht = pbxPrevWd / ratio

                        End If

                        ' When the scaled page is more than 18 pixels taller than the area, the
                        ' box width is the area plus 12 instead of plus 30.
                        If (ht > pbxPrevHt + 18) Then
                            pbxPreview.Width = pbxPrevWd + 12
                        Else
                            pbxPreview.Width = pbxPrevWd + 30
                        End If
                        ' The box height follows the scaled page plus 10 once it reaches the area
                        ' plus 30; below that it stays at the minimum.
                        If (ht >= pbxPrevHt + 30) Then
                            pbxPreview.Height = ht + 10
                        Else
                            pbxPreview.Height = pbxPrevHt + 30
                        End If


                        img.RotateFlip(RotateFlipType.Rotate180FlipNone)

                        img.RotateFlip(RotateFlipType.Rotate180FlipNone)

                        ' GetThumbnailImage builds the scaled copy that is shown; img keeps the
                        ' full-size page.
                        pbxPreview.Image = img.GetThumbnailImage(wd, ht, AddressOf Thumbnailabort, Nothing)
                    Else
                        'wd and ht is smaller than pbxpreview
                        pbxPreview.Image = img
                        ' Pages no wider than the area are shown at full size; the box still grows
                        ' in height to hold a tall page.
                        newwd = img.Width
                        newht = img.Height

                        If (img.Height > pbxPrevHt + 18) Then
                            pbxPreview.Width = pbxPrevWd + 12
                        Else
                            pbxPreview.Width = pbxPrevWd + 30
                        End If

                        If (img.Height < pbxPrevHt + 30) Then
                            pbxPreview.Height = pbxPrevHt + 30

                        Else
                            pbxPreview.Height = img.Height + 10
                        End If

                    End If

                Else
                    '3 / 11 / 2007
                    If img.Height > img.Width Then

                        ' Fit screen, portrait: start from the height, capped at pbxPrevHt, derive
                        ' the width, and if that is still too wide scale both by the overflow.
                        ' Example: 1000x3000 in a 770x470 area gives ht 470, ratio 3 and wd 157
                        ' (156.67 rounded when stored as Integer).
                        If img.Height > pbxPrevHt Then


                            ht = pbxPrevHt

                        Else
                            ht = img.Height
                        End If

                        ratio = img.Height / img.Width
                        wd = ht / ratio
                        If wd > pbxPrevWd Then
                            ratio = wd / pbxPrevWd
                            wd = pbxPrevWd
                            ht = ht / ratio

                        End If
                    Else
                        ' Landscape or square: start from the width, capped at pbxPrevWd, and
                        ' derive the height. Example: 2000x1000 gives wd 770, ratio 2 and ht 385,
                        ' which fits within 470, so no second pass runs.
                        If (img.Width > pbxPrevWd) Then
                            wd = pbxPrevWd
                        Else
                            wd = img.Width
                        End If
                        ratio = img.Width / img.Height
                        ht = wd / ratio
                        ' Second pass for a width-first fit that is still too tall: 1000x900 in a
                        ' 770x470 area first gives 770x693, then ratio 1.4745 brings it to
                        ' 522x470.
                        If ht > pbxPrevHt Then
                            ratio = ht / pbxPrevHt
                            ht = pbxPrevHt
                            wd = wd / ratio
                        End If
                    End If
                    ' In fit-screen mode the box is exactly the area plus 30, since the fitted
                    ' page never exceeds the area.
                    pbxPreview.Width = pbxPrevWd + 30
                    pbxPreview.Height = pbxPrevHt + 30

                    img.RotateFlip(RotateFlipType.Rotate180FlipNone)

                    img.RotateFlip(RotateFlipType.Rotate180FlipNone)

                    pbxPreview.Image = img.GetThumbnailImage(wd, ht, AddressOf Thumbnailabort, Nothing)
                End If

                bstNoofPage.Caption = "Page:          "
                ' The caption shows the one-based page: icntr 1 of a 5-page file reads Page: 2 of
                ' 5.
                bstNoofPage.Caption = "Page: " & (icntr + 1).ToString & " of " & ipgcnt.ToString

                ' Next and Last are off on the final page, Prev and First on the first; a one-page
                ' file turns all four off.
                If icntr = ipgcnt - 1 Then
                    btnNextPg.Enabled = False
                    btnLastPg.Enabled = False
                Else
                    btnNextPg.Enabled = True
                    btnLastPg.Enabled = True
                End If

                If icntr = 0 Then
                    btnPrevPg.Enabled = False
                    btnFirstPg.Enabled = False

                Else
                    btnPrevPg.Enabled = True
                    btnFirstPg.Enabled = True

                End If

            End If
            ' The fitted size becomes the base for the next zoom step.
            newwd = wd
            newht = ht

            ' From here on SizeChanged may re-lay out; both zoom buttons come back on because a
            ' new fit clears any zoom limit reached before.
            blnload = True
            blnfromOutside = False
            btnZoomIn.Enabled = True
            btnZoomOut.Enabled = True
            optimizeMemory()
            pbxPreview.Refresh()
            Me.Focus()

        Catch ex As Exception
            ' An exception thrown inside Image.FromHbitmap gets the same message A263 as a failed
            ' page load, in addition to the Show_Error dump.
            If ex.TargetSite.Name = "FromHbitmap" Then
                XtraMessageBox.Show(Me, Message("A263"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
            Exit Sub
        Finally
            ' The wait cursor is restored on every exit, the early Exit Sub included, because it
            ' sits in Finally.
            Default_Cursor()
        End Try

    End Sub

    ''' <summary>
    ''' Abort callback that Image.GetThumbnailImage requires; it returns False.
    ''' </summary>
    Private Function Thumbnailabort() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Reloads the current page with its turn, multiplies newwd and newht by 1.5 and shows a
    ''' thumbnail of that size, growing the box past the area so the panel scrolls. Example: 800x400
    ''' in a 770x470 area becomes 1200x600 with a 1210x610 box.
    ''' </summary>
    Private Sub make_thumbnail_zoomIn(ByVal intz As Integer)
        Dim objimage As Image
        Try
            If ext.ToLower = ".pdf" Or ext.ToLower = ".tif" Or ext.ToLower = ".tiff" Then


                ' PDF and TIFF pages are rotated by EZTwain with the total quarter-turn count
                ' before conversion; both handles are freed once the managed image exists.
                If introtate > 0 Then
                    Dim hdibPage As IntPtr = getimage()
                    Dim hdibRotated As IntPtr = EZTwain.DIB_Rotate90(hdibPage, introtate)
                    objimage = EZTwain.DibToImage(hdibRotated)
                    EZTwain.DIB_Free(hdibRotated)
                    EZTwain.DIB_Free(hdibPage)
                ElseIf introtate = 0 Then
                    Dim hdibPage As IntPtr = getimage()
                    objimage = EZTwain.DibToImage(hdibPage)
                    EZTwain.DIB_Free(hdibPage)
                End If
            Else

                If ext.ToLower = ".ico" Then
                    Dim objIcon As New Icon(strfladrs)
                    objimage = objIcon.ToBitmap
                End If
                objimage = Image.FromFile(Path.GetFullPath(strfladrs))

                ' Other formats are turned with RotateFlip: 1, 2 and 3 rotate 90, 180 and 270
                ' degrees clockwise, and 0 leaves the image as loaded.
                If introtate = 0 Then

                    objimage.RotateFlip(RotateFlipType.Rotate180FlipNone)

                    objimage.RotateFlip(RotateFlipType.Rotate180FlipNone)

                ElseIf introtate = 1 Then
                    objimage.RotateFlip(RotateFlipType.Rotate90FlipNone)
                ElseIf introtate = 2 Then


                    objimage.RotateFlip(RotateFlipType.Rotate180FlipNone)


                ElseIf introtate = 3 Then

                    objimage.RotateFlip(RotateFlipType.Rotate270FlipNone)

                End If

            End If

            ' The button state is the zoom limit: after an enlarged thumbnail fails, zoom in stays
            ' off until zoom out, fit page, a page change or the PDF actual-size path turns it
            ' back on.
            If btnZoomIn.Enabled = True Then
                newwd = newwd * 1.5
                newht = newht * 1.5
                If newwd > pbxPrevWd Then
                    pbxPreview.Width = newwd + 10
                Else
                    pbxPreview.Width = pbxPrevWd + 30
                End If
                If newht > pbxPrevHt Then
                    pbxPreview.Height = newht + 10
                Else
                    pbxPreview.Height = pbxPrevHt + 30
                End If

                ' The box never shrinks below the area plus 30 on either axis.
                If pbxPreview.Height <= pbxPrevHt + 30 Then
                    pbxPreview.Height = pbxPrevHt + 30
                End If
                If pbxPreview.Width <= pbxPrevWd + 30 Then
                    pbxPreview.Width = pbxPrevWd + 30
                End If
                Panel1.AutoScroll = True

                pbxPreview.Image = objimage.GetThumbnailImage(newwd, newht, AddressOf Thumbnailabort, Nothing)
                optimizeMemory()
            End If
        Catch ex As Exception
            ' When building the enlarged thumbnail fails, zoom in is turned off and the size is
            ' divided by 1.5 twice, ending one step below where the click started: 800x400 zoomed
            ' to 1200x600 falls back to 533x267. A second failure here is ignored.
            btnZoomIn.Enabled = False
            Dim j As Int16

            For j = 0 To 1
                newwd = newwd / 1.5
                newht = newht / 1.5
            Next

            If newwd > pbxPrevWd Then
                pbxPreview.Width = newwd + 10
            Else
                pbxPreview.Width = pbxPrevWd + 30
            End If
            If newht > pbxPrevHt Then
                pbxPreview.Height = newht + 10
            Else
                pbxPreview.Height = pbxPrevHt + 30
            End If

            If pbxPreview.Height <= pbxPrevHt + 30 Then
                pbxPreview.Height = pbxPrevHt + 30
            End If
            If pbxPreview.Width <= pbxPrevWd + 30 Then
                pbxPreview.Width = pbxPrevWd + 30
            End If
            Panel1.AutoScroll = True
            optimizeMemory()
            Try
                pbxPreview.Image = objimage.GetThumbnailImage(newwd, newht, AddressOf Thumbnailabort, Nothing)
            Catch ex1 As Exception
            End Try
            Panel1.AutoScroll = True
        End Try
    End Sub
    ''' <summary>
    ''' Reloads the current page with its turn and divides newwd and newht by intz times 1.5, shown
    ''' as a thumbnail; the button passes 1, so 1200x600 becomes 800x400. The step is refused, and
    ''' zoom out turned off, once either side divided by 1.5 would be 18 or less, for example at
    ''' 27x20.
    ''' </summary>
    Private Sub make_thumbnail_zoomOut(ByVal intz As Integer)
        Try
            Dim objimage As Image

            If ext = ".pdf" Or ext = ".tif" Or ext = ".tiff" Then

                If introtate > 0 Then
                    Dim hdibPage As IntPtr = getimage()
                    Dim hdibRotated As IntPtr = EZTwain.DIB_Rotate90(hdibPage, introtate)
                    objimage = EZTwain.DibToImage(hdibRotated)
                    EZTwain.DIB_Free(hdibRotated)
                    EZTwain.DIB_Free(hdibPage)
                ElseIf introtate = 0 Then
                    Dim hdibPage As IntPtr = getimage()
                    objimage = EZTwain.DibToImage(hdibPage)
                    EZTwain.DIB_Free(hdibPage)
                End If
            Else
                If ext.ToLower = ".ico" Then
                    Dim objIcon As New Icon(strfladrs)
                    objimage = objIcon.ToBitmap
                End If
                objimage = Image.FromFile(Path.GetFullPath(strfladrs))

                If introtate = 0 Then
                    objimage.RotateFlip(RotateFlipType.Rotate180FlipNone)
                    objimage.RotateFlip(RotateFlipType.Rotate180FlipNone)
                ElseIf introtate = 1 Then
                    objimage.RotateFlip(RotateFlipType.Rotate90FlipNone)
                ElseIf introtate = 2 Then
                    objimage.RotateFlip(RotateFlipType.Rotate180FlipNone)
                ElseIf introtate = 3 Then
                    objimage.RotateFlip(RotateFlipType.Rotate270FlipNone)
                End If


            End If

            If newwd / 1.5 > 18 And newht / 1.5 > 18 Then
                newwd = newwd / (intz * 1.5)
                newht = newht / (intz * 1.5)
                If newwd > pbxPrevWd Then
                    pbxPreview.Width = newwd + 10
                Else
                    pbxPreview.Width = pbxPrevWd + 30
                End If
                If newht > pbxPrevHt Then
                    pbxPreview.Height = newht + 10
                Else
                    pbxPreview.Height = pbxPrevHt + 30
                End If

                If pbxPreview.Height <= pbxPrevHt + 30 Then
                    pbxPreview.Height = pbxPrevHt + 30
                End If

                If pbxPreview.Width <= pbxPrevWd + 30 Then
                    pbxPreview.Width = pbxPrevWd + 30
                End If
                If pbxPreview.Width > pbxPrevWd Or pbxPreview.Height > pbxPrevHt Then
                    Panel1.AutoScroll = True
                Else
                    Panel1.AutoScroll = False
                End If

                pbxPreview.Image = objimage.GetThumbnailImage(newwd, newht, AddressOf Thumbnailabort, Nothing)
                optimizeMemory()
            Else
                btnZoomOut.Enabled = False
            End If


        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Raises the box to at least the image area plus 30 on each axis and leaves larger sizes
    ''' alone.
    ''' </summary>
    Private Sub set_Picturebox_size()
        Try

            If pbxPreview.Height <= pbxPrevHt + 30 Then
                pbxPreview.Height = pbxPrevHt + 30
            End If

            If pbxPreview.Width <= pbxPrevWd + 30 Then
                pbxPreview.Width = pbxPrevWd + 30
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            Else
                Exit Sub
            End If
        End Try

    End Sub

    ''' <summary>
    ''' A zoom step leaves fit mode, so both fit flags are cleared; rotate, page changes and
    ''' SizeChanged lay out differently depending on them. Zoom in is turned back on in case a
    ''' failed enlargement had turned it off.
    ''' </summary>
    Private Sub tbtnZoomOut_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnZoomOut.ItemClick
        Try
            make_thumbnail_zoomOut(1)

            btnZoomIn.Enabled = True
            blnFitScreen = False
            blnFitWidth = False
            pbxPreview.Refresh()

            Me.Focus()
        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Zoom in turns zoom out back on, which reaching the minimum size may have turned off, and
    ''' leaves fit mode.
    ''' </summary>
    Private Sub tbtnZoomIn_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnZoomIn.ItemClick
        Try
            make_thumbnail_zoomIn(1)

            btnZoomOut.Enabled = True
            blnFitScreen = False
            blnFitWidth = False
            Me.Focus()
        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Advances introtate one quarter turn, wrapping 3 to 0, reloads the page in that orientation
    ''' and lays it out for the current mode. Fit width and fit screen recompute the fit; in a
    ''' zoomed or actual-size view the shown width and height are swapped so the zoom level carries
    ''' over, e.g. a 1200x600 view becomes 600x1200.
    ''' </summary>
    Private Sub tbtnRotate_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnRotate.ItemClick
        Try
            Dim objimage As Image
            ' These locals hide the form's wd and ht fields inside this handler.
            Dim wd As Int32
            Dim ht As Int32
            Panel1.AutoScroll = True
            If (introtate < 3) Then
                introtate += 1
            ElseIf introtate >= 3 Then
                introtate = 0
            End If

            ' The turn is rebuilt from the file each time instead of turning the shown image, so
            ' introtate is the total turn, not a step.
            If ext = ".pdf" Or ext = ".tif" Or ext = ".tiff" Then

                If introtate > 0 Then
                    Dim hdibPage As IntPtr = getimage()
                    Dim hdibRotated As IntPtr = EZTwain.DIB_Rotate90(hdibPage, introtate)
                    objimage = EZTwain.DibToImage(hdibRotated)
                    EZTwain.DIB_Free(hdibRotated)
                    EZTwain.DIB_Free(hdibPage)
                ElseIf introtate = 0 Then
                    Dim hdibPage As IntPtr = getimage()
                    objimage = EZTwain.DibToImage(hdibPage)
                    EZTwain.DIB_Free(hdibPage)
                End If
            Else
                If ext.ToLower = ".ico" Then
                    Dim objIcon As New Icon(strfladrs)
                    objimage = objIcon.ToBitmap
                End If
                objimage = Image.FromFile(Path.GetFullPath(strfladrs))

                If introtate = 0 Then


                    objimage.RotateFlip(RotateFlipType.Rotate180FlipNone)


                    objimage.RotateFlip(RotateFlipType.Rotate180FlipNone)


                ElseIf introtate = 1 Then
                    objimage.RotateFlip(RotateFlipType.Rotate90FlipNone)
                ElseIf introtate = 2 Then
                    objimage.RotateFlip(RotateFlipType.Rotate180FlipNone)
                ElseIf introtate = 3 Then
                    objimage.RotateFlip(RotateFlipType.Rotate270FlipNone)
                End If
            End If

            ''Modification on 13/02/2007
            If blnFitWidth = True Then

                If objimage.Width > pbxPrevWd Then
                    If objimage.Height > objimage.Width Then
                        ratio = objimage.Height / objimage.Width
                        wd = pbxPrevWd
                        ht = pbxPrevWd * ratio
                    Else
                        ratio = objimage.Width / objimage.Height
                        wd = pbxPrevWd
                        ht = pbxPrevWd / ratio
                    End If
                    If (ht > pbxPrevHt) Then
                        pbxPreview.Width = pbxPrevWd + 12
                    Else
                        pbxPreview.Width = pbxPrevWd + 30
                    End If
                    If (ht >= pbxPrevHt + 30) Then
                        pbxPreview.Height = ht + 10
                    Else
                        pbxPreview.Height = pbxPrevHt + 30
                    End If
                    pbxPreview.Image = objimage.GetThumbnailImage(wd, ht, AddressOf Thumbnailabort, Nothing)
                Else
                    'wd and height is smaller than pbxpreview
                    pbxPreview.Image = objimage
                    newwd = objimage.Width
                    newht = objimage.Height
                    If (objimage.Height > pbxPrevHt + 18) Then
                        pbxPreview.Width = pbxPrevWd + 12
                    Else
                        pbxPreview.Width = pbxPrevWd + 30
                    End If
                    If (objimage.Height < pbxPrevHt + 30) Then
                        pbxPreview.Height = pbxPrevHt + 30

                    Else
                        pbxPreview.Height = objimage.Height + 10
                    End If
                End If
            ElseIf blnFitScreen = True Then
                ' Same two-pass fit as show_preview, written straight into newwd and newht so zoom
                ' continues from the rotated fit.
                If objimage.Height > objimage.Width Then

                    If objimage.Height > pbxPrevHt Then


                        newht = pbxPrevHt

                    Else
                        newht = objimage.Height
                    End If

                    ratio = objimage.Height / objimage.Width
                    newwd = newht / ratio
                    If newwd > pbxPrevWd Then
                        ratio = newwd / pbxPrevWd
                        newwd = pbxPrevWd
                        newht = newht / ratio

                    End If
                Else
                    If (objimage.Width > pbxPrevWd) Then
                        newwd = pbxPrevWd
                    Else
                        newwd = objimage.Width
                    End If
                    ratio = objimage.Width / objimage.Height
                    newht = newwd / ratio
                    If newht > pbxPrevHt Then
                        ratio = newht / pbxPrevHt
                        newht = pbxPrevHt
                        newwd = newwd / ratio
                    End If
                End If
                pbxPreview.Width = pbxPrevWd + 30
                pbxPreview.Height = pbxPrevHt + 30
                set_Picturebox_size()

                pbxPreview.Image = objimage.GetThumbnailImage(newwd, newht, AddressOf Thumbnailabort, Nothing)
            Else
                Dim objwidth As Int32
                Dim objheight As Int32
                ' Zoomed or actual-size view: the shown thumbnail's width and height are swapped
                ' for the turned page, and the box grows to the new size plus 10 once that exceeds
                ' the area plus 30.
                objwidth = pbxPreview.Image.Width
                objheight = pbxPreview.Image.Height
                pbxPreview.Image = objimage.GetThumbnailImage(objheight, objwidth, AddressOf Thumbnailabort, Nothing)
                newwd = pbxPreview.Image.Width
                newht = pbxPreview.Image.Height

                If newwd > pbxPrevWd + 30 Then
                    pbxPreview.Width = newwd + 10
                Else
                    pbxPreview.Width = pbxPrevWd + 30
                End If
                If newht > pbxPrevHt + 30 Then
                    pbxPreview.Height = newht + 10
                Else
                    pbxPreview.Height = pbxPrevHt + 30
                End If
            End If

            optimizeMemory()
            pbxPreview.Refresh()
            Me.Focus()
        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Mirror of the rotate handler: steps introtate back one quarter turn, wrapping 0 to 3, then
    ''' reloads and lays out the page the same way. Because introtate is the total turn, three steps
    ''' back from 0 give 1, the same as one step forward.
    ''' </summary>
    Private Sub tbtnAntiRotate_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnAntiRotate.ItemClick
        Try
            Dim wd As Int32
            Dim ht As Int32
            Dim objimage As Image
            Panel1.AutoScroll = True
            If (introtate > 0) Then
                introtate -= 1
            ElseIf introtate = 0 Then
                introtate = 3
            End If

            If ext = ".pdf" Or ext = ".tif" Or ext = ".tiff" Then

                If introtate > 0 Then
                    Dim hdibPage As IntPtr = getimage()
                    Dim hdibRotated As IntPtr = EZTwain.DIB_Rotate90(hdibPage, introtate)
                    objimage = EZTwain.DibToImage(hdibRotated)
                    EZTwain.DIB_Free(hdibRotated)
                    EZTwain.DIB_Free(hdibPage)
                ElseIf introtate = 0 Then
                    Dim hdibPage As IntPtr = getimage()
                    objimage = EZTwain.DibToImage(hdibPage)
                    EZTwain.DIB_Free(hdibPage)
                End If
            Else
                If ext.ToLower = ".ico" Then
                    Dim objIcon As New Icon(strfladrs)
                    objimage = objIcon.ToBitmap
                End If
                objimage = Image.FromFile(Path.GetFullPath(strfladrs))

                If introtate = 0 Then
                    objimage.RotateFlip(RotateFlipType.Rotate180FlipNone)
                    objimage.RotateFlip(RotateFlipType.Rotate180FlipNone)

                ElseIf introtate = 1 Then
                    objimage.RotateFlip(RotateFlipType.Rotate90FlipNone)
                ElseIf introtate = 2 Then
                    objimage.RotateFlip(RotateFlipType.Rotate180FlipNone)
                ElseIf introtate = 3 Then
                    objimage.RotateFlip(RotateFlipType.Rotate270FlipNone)
                End If
            End If

            ''Modification on 13/02/2007
            If blnFitWidth = True Then

                If objimage.Width > pbxPrevWd Then
                    If objimage.Height > objimage.Width Then
                        ratio = objimage.Height / objimage.Width
                        wd = pbxPrevWd
                        ht = pbxPrevWd * ratio
                    Else
                        ratio = objimage.Width / objimage.Height
                        wd = pbxPrevWd
                        ht = pbxPrevWd / ratio
                    End If
                    If (ht > pbxPrevHt) Then
                        pbxPreview.Width = pbxPrevWd + 12
                    Else
                        pbxPreview.Width = pbxPrevWd + 30
                    End If
                    If (ht >= pbxPrevHt + 30) Then
                        pbxPreview.Height = ht + 10
                    Else
                        pbxPreview.Height = pbxPrevHt + 30
                    End If
                    pbxPreview.Image = objimage.GetThumbnailImage(wd, ht, AddressOf Thumbnailabort, Nothing)
                Else
                    'wd and height is smaller than pbxpreview
                    pbxPreview.Image = objimage
                    newwd = objimage.Width
                    newht = objimage.Height
                    If (objimage.Height > pbxPrevHt + 18) Then
                        pbxPreview.Width = pbxPrevWd + 12
                    Else
                        pbxPreview.Width = pbxPrevWd + 30
                    End If
                    If (objimage.Height < pbxPrevHt + 30) Then
                        pbxPreview.Height = pbxPrevHt + 30

                    Else
                        pbxPreview.Height = objimage.Height + 10
                    End If
                    pbxPreview.Width = pbxPrevWd + 30
                End If
            ElseIf blnFitScreen = True Then
                If objimage.Height > objimage.Width Then

                    If objimage.Height > pbxPrevHt Then


                        newht = pbxPrevHt

                    Else
                        newht = objimage.Height
                    End If

                    ratio = objimage.Height / objimage.Width
                    newwd = newht / ratio
                    If newwd > pbxPrevWd Then
                        ratio = newwd / pbxPrevWd
                        newwd = pbxPrevWd
                        newht = newht / ratio

                    End If
                Else
                    If (objimage.Width > pbxPrevWd) Then
                        newwd = pbxPrevWd
                    Else
                        newwd = objimage.Width
                    End If
                    ratio = objimage.Width / objimage.Height
                    newht = newwd / ratio
                    If newht > pbxPrevHt Then
                        ratio = newht / pbxPrevHt
                        newht = pbxPrevHt
                        newwd = newwd / ratio
                    End If
                End If
                pbxPreview.Width = pbxPrevWd + 30
                pbxPreview.Height = pbxPrevHt + 30
                set_Picturebox_size()

                pbxPreview.Image = objimage.GetThumbnailImage(newwd, newht, AddressOf Thumbnailabort, Nothing)
            Else
                Dim objwidth As Int32
                Dim objheight As Int32
                objwidth = pbxPreview.Image.Width
                objheight = pbxPreview.Image.Height
                pbxPreview.Image = objimage.GetThumbnailImage(objheight, objwidth, AddressOf Thumbnailabort, Nothing)
                newwd = pbxPreview.Image.Width
                newht = pbxPreview.Image.Height

                If newwd > pbxPrevWd + 30 Then
                    pbxPreview.Width = newwd + 10
                Else
                    pbxPreview.Width = pbxPrevWd + 30
                End If
                If newht > pbxPrevHt + 30 Then
                    pbxPreview.Height = newht + 10
                Else
                    pbxPreview.Height = pbxPrevHt + 30
                End If
            End If

            pbxPreview.Refresh()
            Me.Focus()
        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Jumps to page 0 and clears the turn; fit width is kept if it was on, otherwise fit screen is
    ''' set, so any page change ends a zoomed or actual-size view.
    ''' </summary>
    Private Sub tbtnFirstPg_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnFirstPg.ItemClick
        Try
            icntr = 0
            introtate = 0
            If Not blnFitWidth Then
                blnFitScreen = True
            End If

            show_preview()
            pbxPreview.Refresh()
            Me.Focus()
        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
            Exit Sub
        End Try
    End Sub

    Private Sub tbtnPrevPg_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnPrevPg.ItemClick
        Try
            Prev_pg()
            Me.Focus()
        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Moves one page back when the new index stays between 0 and ipgcnt - 1; a one-page file
    ''' returns at once and nothing happens on the first page. Used by the toolbar button and the
    ''' Down arrow key.
    ''' </summary>
    Private Sub Prev_pg()
        Try
            If ipgcnt = 1 Then Exit Sub
            If ((icntr - 1) < ipgcnt And (icntr - 1) >= 0) Then
                icntr = icntr - 1
                introtate = 0
                If Not blnFitWidth Then
                    blnFitScreen = True
                End If
                show_preview()
                pbxPreview.Refresh()
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
            Exit Sub
        End Try
    End Sub

    Private Sub tbtnNextPg_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnNextPg.ItemClick
        Try
            Next_pg()
            Me.Focus()
        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Counterpart of Prev_pg that moves one page forward; used by the toolbar button and the Up
    ''' arrow key.
    ''' </summary>
    Private Sub Next_pg()
        Try
            If ipgcnt = 1 Then Exit Sub
            If ((icntr + 1) < ipgcnt And (icntr + 1) >= 0) Then
                icntr = icntr + 1
                introtate = 0
                If Not blnFitWidth Then
                    blnFitScreen = True
                End If
                show_preview()
                pbxPreview.Refresh()
            End If
            Exit Sub
        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Loads page icntr of strfladrs as a native DIB for the view commands, which convert, rotate
    ''' and free it. When icntr lies outside 0 to ipgcnt - 1 or loading throws, the function returns
    ''' IntPtr.Zero.
    ''' </summary>
    Private Function getimage() As IntPtr
        Try
            If icntr < ipgcnt And icntr >= 0 Then
                EZTwain.DIB_SelectPageToLoad(icntr)
                ' The caller frees the handle, so it is not kept for the close.
                Return EZTwain.DIB_LoadFromFilename(strfladrs)

            End If
        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If

        End Try
    End Function

    ''' <summary>
    ''' Shows the page at its pixel size with the current turn, growing the box to the image plus 10
    ''' but not below the area plus 30, and records that size in newwd and newht so zoom continues
    ''' from full size. Example: a 2480x3508 page in a 770x470 area gives a 2490x3518 box that
    ''' scrolls in the panel.
    ''' </summary>
    Private Sub tbtnActualSize_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnActualSize.ItemClick
        Try
            If icntr < ipgcnt And icntr >= 0 Then
                If ext = ".pdf" Or ext = ".tif" Or ext = ".tiff" Then

                    btnZoomIn.Enabled = True
                    EZTwain.DIB_SelectPageToLoad(icntr)
                    Dim hdibPage As IntPtr = EZTwain.DIB_LoadFromFilename(strfladrs)

                    Dim HDibsection As IntPtr = EZTwain.DIB_ToDibSection(hdibPage)
                    img = Image.FromHbitmap(HDibsection)
                    EZTwain.DIB_Free(hdibPage)
                    ' Image.FromHbitmap copies the pixels, so the DIB can be freed and the DIB
                    ' section, a GDI object, released with DeleteObject right away.
                    DeleteObject(HDibsection)
                Else
                    If (ext.ToLower = ".ico") Then
                        Dim objIcon As New Icon(strfladrs)
                        img = objIcon.ToBitmap
                    End If
                    img = Image.FromFile(Path.GetFullPath(strfladrs))
                End If

                ' Here every format, PDF and TIFF included, is turned with RotateFlip.
                If (introtate = 0) Then
                    img.RotateFlip(RotateFlipType.Rotate180FlipNone)

                    img.RotateFlip(RotateFlipType.Rotate180FlipNone)

                ElseIf (introtate = 1) Then
                    img.RotateFlip(RotateFlipType.Rotate90FlipNone)
                ElseIf (introtate = 2) Then
                    img.RotateFlip(RotateFlipType.Rotate180FlipNone)
                ElseIf (introtate = 3) Then
                    img.RotateFlip(RotateFlipType.Rotate270FlipNone)
                End If


                pbxPreview.Height = img.Height + 10
                pbxPreview.Width = img.Width + 10

                newht = img.Height
                newwd = img.Width
                If img.Height < pbxPrevHt + 30 Then
                    pbxPreview.Height = pbxPrevHt + 30
                End If
                If img.Width < pbxPrevWd + 30 Then
                    pbxPreview.Width = pbxPrevWd + 30
                End If
                Panel1.AutoScroll = True

                pbxPreview.Image = img
                blnFitScreen = False
                blnFitWidth = False
                optimizeMemory()

            End If
            Me.Focus()
        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Measures the panel again, resets the image area from it and fits the page inside without
    ''' enlarging it: a page smaller than the area on both axes is shown at full size. Sets
    ''' fit-screen mode and stores the shown size in the form's newwd and newht; the locals of the
    ''' same name hold the working values.
    ''' </summary>
    Private Sub tbtFitPage_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnFitPage.ItemClick
        Try
            Dim objimage As Image
            Dim newwd As Int32
            Dim newht As Int32

            btnZoomIn.Enabled = True
            ' The area comes from the current panel size, so after the form has been resized the
            ' page fits the new space.
            pbxPreview.Height = Panel1.Height - 4
            pbxPreview.Width = Panel1.Width - 4
            pbxPrevHt = pbxPreview.Height - 30
            pbxPrevWd = pbxPreview.Width - 30
            If ext = ".pdf" Or ext = ".tif" Or ext = ".tiff" Then

                If introtate > 0 Then
                    Dim hdibPage As IntPtr = getimage()
                    Dim hdibRotated As IntPtr = EZTwain.DIB_Rotate90(hdibPage, introtate)
                    objimage = EZTwain.DibToImage(hdibRotated)
                    EZTwain.DIB_Free(hdibRotated)
                    EZTwain.DIB_Free(hdibPage)
                ElseIf introtate = 0 Then
                    Dim hdibPage As IntPtr = getimage()
                    objimage = EZTwain.DibToImage(hdibPage)
                    EZTwain.DIB_Free(hdibPage)
                End If
            Else
                If ext.ToLower = ".ico" Then
                    Dim objIcon As New Icon(strfladrs)
                    objimage = objIcon.ToBitmap
                End If
                objimage = Image.FromFile(Path.GetFullPath(strfladrs))
                If introtate = 0 Then
                    objimage.RotateFlip(RotateFlipType.Rotate180FlipNone)
                    objimage.RotateFlip(RotateFlipType.Rotate180FlipNone)
                ElseIf introtate = 1 Then
                    objimage.RotateFlip(RotateFlipType.Rotate90FlipNone)
                ElseIf introtate = 2 Then
                    objimage.RotateFlip(RotateFlipType.Rotate180FlipNone)
                ElseIf introtate = 3 Then
                    objimage.RotateFlip(RotateFlipType.Rotate270FlipNone)
                End If
            End If

            If objimage.Height >= pbxPrevHt Or objimage.Width >= pbxPrevWd Then
                ' Portrait or landscape is judged from the image currently shown, which after a
                ' turn already has the turned shape.
                If pbxPreview.Image.Height > pbxPreview.Image.Width Then

                    If objimage.Height > pbxPrevHt Then

                        newht = pbxPrevHt

                    Else
                        newht = objimage.Height
                    End If
                    ratio = objimage.Height / objimage.Width
                    newwd = newht / ratio

                    If newwd > pbxPrevWd Then
                        ratio = newwd / pbxPrevWd
                        newwd = pbxPrevWd
                        newht = newht / ratio
                    End If

                Else
                    If (objimage.Width > pbxPrevWd) Then
                        newwd = pbxPrevWd
                    Else

                        newwd = objimage.Width
                    End If

                    ratio = objimage.Width / objimage.Height
                    newht = newwd / ratio
                    If newht > pbxPrevHt Then
                        ratio = newht / pbxPrevHt
                        newht = pbxPrevHt
                        newwd = newwd / ratio
                    End If
                End If
                Me.newwd = newwd
                Me.newht = newht
                pbxPreview.Height = pbxPrevHt + 30
                pbxPreview.Width = pbxPrevWd + 30

                pbxPreview.Image = objimage.GetThumbnailImage(newwd, newht, AddressOf Thumbnailabort, Nothing)

            Else

                pbxPreview.Image = objimage
                pbxPreview.Height = pbxPrevHt + 30
                pbxPreview.Width = pbxPrevWd + 30
                Me.newwd = objimage.Width
                Me.newht = objimage.Height

            End If
            blnFitScreen = True
            blnFitWidth = False
            optimizeMemory()
            Me.Focus()
        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Re-lays out the page on resize, but only while blnload is True: minimizing clears it and
    ''' maximizing sets it, while a normal resize leaves it as it was. After a restore from
    ''' minimized to normal, no relayout runs until a maximize or the next show_preview. Fit width
    ''' and fit screen refit the page to the new panel; a zoomed view keeps its image and only
    ''' resizes the box.
    ''' </summary>
    Private Sub frmPreviewPdf_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        Try
            Dim objimage As Image
            Dim wd As Int32
            Dim ht As Int32
            If (Me.WindowState = FormWindowState.Minimized) Then
                blnload = False
            ElseIf (Me.WindowState = FormWindowState.Maximized) Then

                blnload = True
            End If

            If blnload = True Then

                If ext = ".pdf" Or ext = ".tif" Or ext = ".tiff" Then

                    If introtate > 0 Then
                        Dim hdibPage As IntPtr = getimage()
                        Dim hdibRotated As IntPtr = EZTwain.DIB_Rotate90(hdibPage, introtate)
                        objimage = EZTwain.DibToImage(hdibRotated)
                        EZTwain.DIB_Free(hdibRotated)
                        EZTwain.DIB_Free(hdibPage)
                    ElseIf introtate = 0 Then
                        Dim hdibPage As IntPtr = getimage()
                        objimage = EZTwain.DibToImage(hdibPage)
                        EZTwain.DIB_Free(hdibPage)
                    End If
                Else
                    If (ext.ToLower = ".ico") Then
                        Dim objIcon As New Icon(strfladrs)
                        objimage = objIcon.ToBitmap
                    End If
                    objimage = Image.FromFile(Path.GetFullPath(strfladrs))
                    If introtate = 0 Then
                        objimage.RotateFlip(RotateFlipType.Rotate180FlipNone)
                        objimage.RotateFlip(RotateFlipType.Rotate180FlipNone)
                    ElseIf introtate = 1 Then
                        objimage.RotateFlip(RotateFlipType.Rotate90FlipNone)
                    ElseIf introtate = 2 Then
                        objimage.RotateFlip(RotateFlipType.Rotate180FlipNone)
                    ElseIf introtate = 3 Then
                        objimage.RotateFlip(RotateFlipType.Rotate270FlipNone)
                    End If
                End If

                ' Each mode first takes the box and image area from the new panel size: 4 pixels
                ' in for the box, 30 more for the area.
                If blnFitWidth = True Then

                    pbxPreview.Height = Panel1.Height - 4
                    pbxPreview.Width = Panel1.Width - 4
                    pbxPrevHt = pbxPreview.Height - 30
                    pbxPrevWd = pbxPreview.Width - 30
                    If objimage.Width > pbxPrevWd Then
                        If objimage.Height > objimage.Height Then
                            ratio = objimage.Height / objimage.Width
                            wd = pbxPrevWd
                            ht = pbxPrevWd * ratio
                        Else
                            ratio = objimage.Width / objimage.Height
                            wd = pbxPrevWd
                            ht = pbxPrevWd / ratio
                        End If
                        If (ht > pbxPrevHt + 18) Then
                            pbxPreview.Width = pbxPrevWd + 12
                        Else
                            pbxPreview.Width = pbxPrevWd + 30
                        End If
                        If (ht >= pbxPrevHt + 30) Then
                            pbxPreview.Height = ht + 10
                        Else
                            pbxPreview.Height = pbxPrevHt + 30
                        End If
                        pbxPreview.Image = objimage.GetThumbnailImage(wd, ht, AddressOf Thumbnailabort, Nothing)

                    Else
                        'wd and height is smaller than pbxpreview
                        pbxPreview.Image = objimage
                        newwd = objimage.Width
                        newht = objimage.Height
                        If (objimage.Height > pbxPrevHt + 18) Then
                            pbxPreview.Width = pbxPrevWd + 12
                        Else
                            pbxPreview.Width = pbxPrevWd + 30
                        End If
                        If (objimage.Height < pbxPrevHt + 30) Then
                            pbxPreview.Height = pbxPrevHt + 30

                        Else
                            pbxPreview.Height = objimage.Height + 10
                        End If
                        pbxPreview.Width = pbxPrevWd + 30

                    End If
                ElseIf blnFitScreen = True Then

                    pbxPreview.Height = Panel1.Height - 4
                    pbxPreview.Width = Panel1.Width - 4
                    pbxPrevHt = pbxPreview.Height - 30
                    pbxPrevWd = pbxPreview.Width - 30
                    ' In this branch wd carries the fitted height and ht the fitted width; they
                    ' are swapped back when stored in newwd and newht and when the thumbnail is
                    ' built. A page smaller than the area on both axes is shown unscaled.
                    If objimage.Height >= pbxPrevHt Or objimage.Width >= pbxPrevWd Then
                        If objimage.Height > objimage.Width Then
                            If objimage.Height > pbxPrevHt Then

                                wd = pbxPrevHt

                            Else
                                wd = objimage.Height
                            End If

                            ratio = objimage.Height / objimage.Width
                            ht = wd / ratio

                            If ht > pbxPrevWd Then
                                ratio = ht / pbxPrevWd
                                ht = pbxPrevWd
                                wd = wd / ratio
                            End If
                        Else
                            If (objimage.Width > pbxPrevWd) Then
                                ht = pbxPrevWd
                            Else
                                ht = objimage.Width
                            End If
                            ratio = objimage.Width / objimage.Height
                            wd = ht / ratio
                            If wd > pbxPrevHt Then
                                ratio = wd / pbxPrevHt
                                wd = pbxPrevHt
                                ht = ht / ratio
                            End If
                        End If
                        newwd = ht
                        newht = wd
                        pbxPreview.Height = pbxPrevHt + 30
                        pbxPreview.Width = pbxPrevWd + 30

                        pbxPreview.Image = objimage.GetThumbnailImage(ht, wd, AddressOf Thumbnailabort, Nothing)
                    Else
                        pbxPreview.Image = objimage
                        pbxPreview.Height = pbxPrevHt + 30
                        pbxPreview.Width = pbxPrevWd + 30
                        newwd = objimage.Width
                        newht = objimage.Height
                    End If
                Else
                    ' Zoomed view: the shown image is kept and the box is sized to it plus 10, or
                    ' to the area plus 30 where the image fits.
                    pbxPreview.Height = Panel1.Height - 4
                    pbxPreview.Width = Panel1.Width - 4
                    pbxPrevHt = pbxPreview.Height - 30
                    pbxPrevWd = pbxPreview.Width - 30
                    If pbxPreview.Image.Height <= pbxPrevHt Then
                        pbxPreview.Height = pbxPrevHt + 30
                    Else
                        pbxPreview.Height = pbxPreview.Image.Height + 10
                    End If
                    If pbxPreview.Image.Width <= pbxPrevWd Then
                        pbxPreview.Width = pbxPrevWd + 30
                    Else
                        pbxPreview.Width = pbxPreview.Image.Width + 10

                    End If
                    Panel1.AutoScroll = True
                End If
                blnload = True
                ' The form size is recorded after each relayout.
                formwd = Me.Width
                formht = Me.Height
            End If
            Me.Focus()
        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
            Exit Sub
        End Try
    End Sub

    Private Sub btnNextPic_Click(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnNextPic.ItemClick
        Try
            Next_Pic()
            Me.Focus()
        Catch ex As Exception
            If Show_Error Then
                MsgBox(ex.ToString)
            End If
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Moves to the next file in arrPictureFiles: splits the entry into path and display name,
    ''' works out the disk path, counts the pages again and shows page 0 in the current mode with
    ''' the turn cleared. In safe-vault mode the previous temp copy is deleted, then the next file
    ''' is copied into the temp subfolder and passed to SecureFile before it is shown, so only one
    ''' copy exists at a time. A missing file blanks the picture box; a page count of -1 closes the
    ''' form.
    ''' </summary>
    Private Sub Next_Pic()
        Try
            introtate = 0
            ' After a move forward in a list of more than one file, Prev becomes available unless
            ' navigation is off.
            If Not blndisable Then
                If arrPictureFiles.Count > 1 Then
                    btnPrevPic.Enabled = True
                Else
                    btnPrevPic.Enabled = False
                End If
            End If
            'code added on 20/Apr/2010
            If (ipic + 1 < arrPictureFiles.Count) Then
                ipic = ipic + 1
                ' Entries have the form path.ext>name, so splitting at '>' gives the path part and
                ' the display name; a name holding another '>' keeps only the text before it.
                strFileId = arrPictureFiles.Item(ipic)
                Dim stIndex() As String = strFileId.Split(">")
                strFileId = stIndex(0)
                strflname = stIndex(1)
                If Not blndisable Then
                    ' Next turns off on the last entry only while navigation is on; otherwise both
                    ' buttons stay off from Load.
                    If ipic = arrPictureFiles.Count - 1 Then
                        btnNextPic.Enabled = False

                    End If
                End If
                If blnSafeVault Then
                    If File.Exists(strfladrs) Then
                        File.Delete(strfladrs)
                    End If
                    ' In safe-vault mode the entry already holds strMainPath, and the copy keeps
                    ' its file name, e.g. ...\0042.pdf becomes 0042.pdf in the temp subfolder,
                    ' overwriting any file of that name.
                    File.Copy(strFileId, Path.GetTempPath + "Melranex\" + strFileId.Substring(strFileId.LastIndexOf("\") + 1), True)
                    SecureFile(Path.GetTempPath + "Melranex\" + strFileId.Substring(strFileId.LastIndexOf("\") + 1), False, "")
                    strfladrs = Path.GetTempPath + "Melranex\" + strFileId.Substring(strFileId.LastIndexOf("\") + 1)
                Else
                    ' Plain entries are relative to strMainPath.
                    strfladrs = strMainPath & "\" & strFileId
                End If
                ext = Path.GetExtension(strfladrs)
                If File.Exists(strfladrs) Then

                    If ext.ToLower = ".pdf" Or ext.ToLower = ".tif" Or ext.ToLower = ".tiff" Then
                        ipgcnt = EZTwain.DIB_GetFilePageCount(strfladrs)
                    Else
                        ipgcnt = 1
                    End If

                    ' Each new file opens on its first page.
                    icntr = 0
                    If ipgcnt = -1 Then

                        XtraMessageBox.Show(Me, Message("A259"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.Close()
                        Exit Sub
                    End If

                    blnload = False
                    If (File.Exists(strfladrs)) Then
                        show_preview()
                        tbtnPicture.Caption = strflname
                    End If
                Else
                    pbxPreview.Image = Nothing
                End If


            End If

        Catch ex As Exception
            If Show_Error Then
                MsgBox(ex.ToString)
            End If
            Exit Sub
        End Try

    End Sub

    Private Sub btnPrevPic_Click(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnPrevPic.ItemClick
        Try
            Prev_Pic()
            Me.Focus()
        Catch ex As Exception
            If Show_Error Then
                MsgBox(ex.ToString)
            End If
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Counterpart of Next_Pic that moves one entry back, with the same path, temp copy and page
    ''' count handling; Prev turns off on reaching entry 0.
    ''' </summary>
    Private Sub Prev_Pic()
        Try
            introtate = 0
            If arrPictureFiles.Count > 1 Then
                btnNextPic.Enabled = True
            Else
                btnNextPic.Enabled = False
            End If


            If (ipic - 1) >= 0 Then
                ipic = ipic - 1
                strFileId = arrPictureFiles.Item(ipic)
                Dim stIndex() As String = strFileId.Split(">")
                strFileId = stIndex(0)
                strflname = stIndex(1)
                If ipic = 0 Then
                    btnPrevPic.Enabled = False
                End If
                If blnSafeVault Then
                    If File.Exists(strfladrs) Then
                        File.Delete(strfladrs)
                    End If
                    File.Copy(strFileId, Path.GetTempPath + "Melranex\" + strFileId.Substring(strFileId.LastIndexOf("\") + 1), True)
                    SecureFile(Path.GetTempPath + "Melranex\" + strFileId.Substring(strFileId.LastIndexOf("\") + 1), False, "")
                    strfladrs = Path.GetTempPath + "Melranex\" + strFileId.Substring(strFileId.LastIndexOf("\") + 1)
                Else
                    strfladrs = strMainPath & "\" & strFileId
                End If
                ext = Path.GetExtension(strfladrs)
                If File.Exists(strfladrs) Then

                    If ext.ToLower = ".pdf" Or ext.ToLower = ".tif" Or ext.ToLower = ".tiff" Then
                        ipgcnt = EZTwain.DIB_GetFilePageCount(strfladrs)
                    Else
                        ipgcnt = 1
                    End If
                    icntr = 0

                    If ipgcnt = -1 Then

                        XtraMessageBox.Show(Me, Message("A259"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.Close()
                        Exit Sub
                    End If

                    If (File.Exists(strfladrs)) Then
                        show_preview()
                        tbtnPicture.Caption = strflname
                    End If
                Else
                    pbxPreview.Image = Nothing
                End If
            End If

        Catch ex As Exception
            If Show_Error Then
                MsgBox(ex.ToString)
            End If
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the page with its turn and scales pages wider than the area down to pbxPrevWd,
    ''' letting the box grow in height so the panel scrolls; narrower pages are shown at full size.
    ''' The fitted size goes into newwd and newht. Fit screen is not cleared here, and wherever both
    ''' flags are checked, fit width is tested first.
    ''' </summary>
    Private Sub tbtbFitwidth_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnFitWidth.ItemClick
        Try

            Dim objimage As Image
            Dim wd As Int32
            Dim ht As Int32
            If ext = ".pdf" Or ext = ".tif" Or ext = ".tiff" Then
                If introtate > 0 Then
                    Dim hdibPage As IntPtr = getimage()
                    Dim hdibRotated As IntPtr = EZTwain.DIB_Rotate90(hdibPage, introtate)
                    objimage = EZTwain.DibToImage(hdibRotated)
                    EZTwain.DIB_Free(hdibRotated)
                    EZTwain.DIB_Free(hdibPage)
                ElseIf introtate = 0 Then
                    Dim hdibPage As IntPtr = getimage()
                    objimage = EZTwain.DibToImage(hdibPage)
                    EZTwain.DIB_Free(hdibPage)
                End If
            Else
                If ext.ToLower = ".ico" Then
                    Dim objIcon As New Icon(strfladrs)
                    objimage = objIcon.ToBitmap
                End If
                objimage = Image.FromFile(Path.GetFullPath(strfladrs))
                If introtate = 0 Then
                    objimage.RotateFlip(RotateFlipType.Rotate180FlipNone)
                    objimage.RotateFlip(RotateFlipType.Rotate180FlipNone)
                ElseIf introtate = 1 Then
                    objimage.RotateFlip(RotateFlipType.Rotate90FlipNone)
                ElseIf introtate = 2 Then
                    objimage.RotateFlip(RotateFlipType.Rotate180FlipNone)
                ElseIf introtate = 3 Then
                    objimage.RotateFlip(RotateFlipType.Rotate270FlipNone)

                End If
            End If
            If objimage.Width > pbxPrevWd Then
                If objimage.Height > objimage.Width Then
                    ratio = objimage.Height / objimage.Width
                    wd = pbxPrevWd
                    ht = pbxPrevWd * ratio
                Else
                    ratio = objimage.Width / objimage.Height
                    wd = pbxPrevWd
                    ht = pbxPrevWd / ratio
                End If
                ' Example: a 2000x1000 page in a 770x470 area becomes 770x385; 385 is not above
                ' 488, so the box is 800 wide and 500 high, the area plus 30.
                If (ht > pbxPrevHt + 18) Then
                    pbxPreview.Width = pbxPrevWd + 12


                Else
                    pbxPreview.Width = pbxPrevWd + 30
                End If
                If (ht >= pbxPrevHt + 30) Then
                    pbxPreview.Height = ht
                Else
                    pbxPreview.Height = pbxPrevHt + 30
                End If
                pbxPreview.Image = objimage.GetThumbnailImage(wd, ht, AddressOf Thumbnailabort, Nothing)
                newwd = wd
                newht = ht
            Else
                'wd and height is smaller than pbxpreview
                pbxPreview.Image = objimage
                newwd = objimage.Width
                newht = objimage.Height
                If (objimage.Height > pbxPrevHt + 18) Then
                    pbxPreview.Width = pbxPrevWd + 12
                Else
                    pbxPreview.Width = pbxPrevWd + 30
                End If
                If (objimage.Height < pbxPrevHt + 30) Then
                    pbxPreview.Height = pbxPrevHt + 30

                Else
                    pbxPreview.Height = objimage.Height + 10
                End If
            End If

            blnFitWidth = True
            optimizeMemory()
            Me.Focus()

        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
            Exit Sub
        End Try
    End Sub

#Region "Saving Position and Size at Closing"
    ''' <summary>
    ''' Saves the size only when the form is not minimized, so a minimized close keeps the last
    ''' saved size for the next Load. Then frees the native handle field and, in safe-vault mode,
    ''' deletes the temp copy of the file on view.
    ''' </summary>
    Private Sub frmPreviewPdf_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            If (Me.WindowState <> FormWindowState.Minimized) Then
                PreviewSize = Me.Width.ToString + "," + Me.Height.ToString

            End If

            EZTwain.DIB_Free(Hdib1)
            If blnSafeVault Then
                If File.Exists(strfladrs) Then
                    File.Delete(strfladrs)
                End If
            End If
            optimizeMemory()
        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
            Exit Sub
        End Try
    End Sub
#End Region


    ''' <summary>
    ''' Jumps to page ipgcnt - 1 with the same turn and mode reset as the first-page button.
    ''' </summary>
    Private Sub tbtnLastPg_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnLastPg.ItemClick
        Try
            icntr = ipgcnt - 1
            introtate = 0
            If Not blnFitWidth Then
                blnFitScreen = True
            End If
            show_preview()
            pbxPreview.Refresh()
            Me.Focus()
        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Loads page i for printing, copies it into a GDI+ image, records its size in h and w and
    ''' frees both native handles; the image is also kept in img. Returns Nothing if anything
    ''' throws.
    ''' </summary>
    Private Function images(ByVal i As Int32) As Image
        Try
            EZTwain.DIB_SelectPageToLoad(i)
            Hdib = EZTwain.DIB_LoadFromFilename(strfladrs)

            Dim lhDibScaled As IntPtr = EZTwain.DIB_ToDibSection(Hdib)
            img = Image.FromHbitmap(lhDibScaled)

            h = img.Height
            w = img.Width

            EZTwain.DIB_Free(lhDibScaled)
            EZTwain.DIB_Free(Hdib)
            Return img
        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
            Exit Function
        End Try


    End Function
    ''' <summary>
    ''' Builds the print document: each page becomes an ImageBrick scaled to the printable page with
    ''' its aspect ratio kept, centred, and placed i client-page heights down. Icons are drawn once,
    ''' centred at their own size. Every page is scaled from orgwd and orght, the size of the page
    ''' last shown.
    ''' </summary>
    Private Sub myLink_CreateDetailArea(ByVal sender As Object, ByVal e As DevExpress.XtraPrinting.CreateAreaEventArgs) Handles myLink.CreateDetailArea

        Try

            Dim r As RectangleF = New RectangleF(PointF.Empty, New SizeF(w, h))
            Dim li As ImageBrick
            If ext.ToLower = ".ico" Then
                Dim objIcon As New Icon(strfladrs)
                img = objIcon.ToBitmap
                li = New ImageBrick()
                li.Image = img
                li.Rect = r
                Dim rect As New RectangleF(New PointF(0, 0), New SizeF(orgwd, orght))
                li.BorderColor = Color.Empty
                rect.X = (e.Graph.ClientPageSize.Width - img.Width) / 2
                rect.Y = (e.Graph.ClientPageSize.Height - img.Height) / 2
                e.Graph.DrawBrick(li, rect)
                li = Nothing
                Exit Sub
            End If
            ' One brick per page, each loaded through images().
            For i As Integer = 0 To ipgcnt - 1
                li = New ImageBrick()
                li.Image = images(i)
                li.Rect = r

                Dim rect As New RectangleF(New PointF(0, 0), New SizeF(orgwd, orght))
                li.BorderColor = Color.Empty
                Dim nwidth As Single = rect.Width
                Dim nheight As Single = rect.Height
                ' A page larger than the printable area shrinks: the longer side is set to the
                ' page edge, the other follows the ratio, then both drop in steps of 2 until they
                ' fit. Example: 2480x3508 on a 750x1050 client page gives 742.3x1050, which fits,
                ' so x1 is 4 and y1 is 0. Smaller pages keep their size and are centred.
                If rect.Width > e.Graph.ClientPageSize.Width Or rect.Height > e.Graph.ClientPageSize.Height Then
                    If rect.Width > rect.Height Then
                        nwidth = e.Graph.ClientPageSize.Width
                        nheight = nwidth * (rect.Height / rect.Width)
                        Do While nheight > e.Graph.ClientPageSize.Height
                            nwidth -= 2
                            nheight = nwidth * (rect.Height / rect.Width)
                        Loop
                    Else
                        nheight = e.Graph.ClientPageSize.Height
                        nwidth = nheight * (rect.Width / rect.Height)
                        Do While nwidth > e.Graph.ClientPageSize.Width
                            nheight -= 2
                            nwidth = nheight * (rect.Width / rect.Height)
                        Loop
                    End If
                End If
                Dim x1 As Integer
                Dim y1 As Integer
                x1 = (e.Graph.ClientPageSize.Width - nwidth) / 2
                y1 = (e.Graph.ClientPageSize.Height - nheight) / 2

                ' The vertical offset i times the client page height puts each page one page
                ' height below the previous one.
                e.Graph.DrawBrick(li, New RectangleF(New PointF(x1, i * e.Graph.ClientPageSize.Height + y1), New SizeF(nwidth, nheight)))

                li = Nothing
            Next
        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
            Exit Sub
        End Try
    End Sub

    '02/Aug/2010
    Private Sub tbtnprint_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnPrint.ItemClick
        ' Replaces any earlier link with a new one, counts the pages again, sets the margins and
        ' preview window bounds, then builds the document, which raises myLink_CreateDetailArea,
        ' and opens the preview.
        Try

            ' Only one link is kept, so pages from an earlier print are not added to the new
            ' document.
            If PrintingSystem1.Links.Count <> 0 Then
                PrintingSystem1.Links.Remove(PrintingSystem1.Links(0))

            End If

            ' The page count is read again because the detail area loops over ipgcnt.
            ipgcnt = EZTwain.DIB_GetFilePageCount(strfladrs)

            myLink = New Link

            PrintingSystem1.Links.Add(myLink)

            ' The margins end at the printer's minimum margins; the zero values set first are
            ' replaced.
            myLink.Margins.Bottom = 0
            myLink.Margins.Top = 0
            myLink.Margins.Right = 0
            myLink.Margins.Left = 0
            myLink.Margins = PrintingSystem1.PageSettings.MinMargins
            PrintingSystem1.PreviewFormEx.SaveState = False
            PrintingSystem1.PreviewFormEx.SetDesktopBounds(300, 0, 515, 656)
            PrintingSystem1.PreviewFormEx.StartPosition = FormStartPosition.CenterScreen
            PrintingSystem1.ExecCommand(CType(12, PrintingSystemCommand))


            'code added on 12/Jan/2011
            PrintingSystem1.Links.Item(0).CreateDocument()
            PrintingSystem1.Links.Item(0).ShowPreview()

        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the document after the page setup changes, so the pages are scaled again to the new
    ''' printable size.
    ''' </summary>
    Private Sub PrintingSystem1_PageSettingsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintingSystem1.PageSettingsChanged
        Try

            PrintingSystem1.Links.Item(0).CreateDocument()
        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Arrow keys: Right and Left switch files, Up goes to the next page and Down to the previous
    ''' one.
    ''' </summary>
    Private Sub frmPreviewPdf_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Try
            If e.KeyCode = Keys.Right Then

                Next_Pic()
            ElseIf e.KeyCode = Keys.Left Then
                Prev_Pic()
            ElseIf e.KeyCode = Keys.Up Then
                Next_pg()
            ElseIf e.KeyCode = Keys.Down Then
                Prev_pg()
            End If

        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Same key mapping when the picture box has focus.
    ''' </summary>
    Private Sub pbxpreview_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles pbxPreview.KeyUp
        Try
            If e.KeyCode = Keys.Right Then

                Next_Pic()
            ElseIf e.KeyCode = Keys.Left Then
                Prev_Pic()
            ElseIf e.KeyCode = Keys.Up Then
                Next_pg()
            ElseIf e.KeyCode = Keys.Down Then
                Prev_pg()
            End If

        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
            Exit Sub
        End Try
    End Sub
End Class
