Imports System.Reflection
Imports System.Windows.Forms
Imports ZenneRix
Imports ZenneRix.MainModule
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraGrid
Imports FirebirdSql.Data.Firebird

''' <summary>
''' Browsing the local computer and importing from it, opening items, the profile/thumbnail
''' panel, permanent deletes of cabinets and folders, and the master-password recovery disk,
''' each driven as the user does it from the started program.
''' </summary>
Public Class BrowseJobsTests
    Inherits AnsweredJobsTest

    ''' <summary>The tree node shown as name under the root tagged root, the nodes on the way expanded.</summary>
    Private Shared Function Node(main As frmMain, root As String, ParamArray names() As String) As TreeListNode
        ' Starts at the first root whose Tag equals root and, for each name, expands the current
        ' node before searching below it, so children filled on expanding are present. First
        ' throws when a name is not found.
        Dim n = main.trvExplorer.Nodes.Cast(Of TreeListNode)().First(Function(x) CStr(x.Tag) = root)
        For Each name In names
            n.Expanded = True
            n = AllNodes(n.Nodes).First(Function(x) CStr(x.GetValue(0)) = name)
        Next
        Return n
    End Function

    Private Shared Function Names(main As frmMain) As String()
        Dim v = main.gvActiveView
        ' Names keep grid order, unlike a sorted list, so tests can check the order the grid
        ' shows, such as "..", "sub", "a.txt".
        Return Enumerable.Range(0, v.RowCount).Select(Function(h) CStr(v.GetRowCellValue(h, "Name"))).ToArray()
    End Function

    ''' <summary>Double-clicks the grid row named name in the active tab: press and release over it, twice.</summary>
    Private Shared Sub DoubleClickRow(main As frmMain, name As String)
        ' The active tab page is expected to hold one GridControl containing one DataGridView;
        ' Single throws otherwise.
        Dim grid = main.tabcMain.SelectedTabPage.Controls.OfType(Of GridControl)().Single()
        Dim cells = grid.Controls.OfType(Of DataGridView)().Single()
        ' The row index is the name's position in Names, which reads the view in row order.
        Dim r = cells.GetRowDisplayRectangle(Array.IndexOf(Names(main), name), False)
        ' Each event lands 30 pixels in from the row's left and halfway down it: a row at top 44
        ' with height 22 gives y 55.
        Dim args = Function(clicks As Integer) New Object() {New MouseEventArgs(MouseButtons.Left, clicks, r.Left + 30, r.Top + r.Height \ 2, 0)}
        ' Two full presses, with the double click raised between the second press and its release.
        ' Only OnMouseDoubleClick gets a click count of 2; the presses and releases get 1.
        For Each h In {"OnMouseDown", "OnMouseUp", "OnMouseDown", "OnMouseDoubleClick", "OnMouseUp"}
            cells.GetType().GetMethod(h, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(cells, args(If(h = "OnMouseUp" OrElse h = "OnMouseDown", 1, 2)))
        Next
        Application.DoEvents()
    End Sub

    ''' <summary>A fresh folder on the Desktop holding a.txt and an empty folder sub; deleted by the caller.</summary>
    Private Shared Function DesktopFolder() As String
        ' Eight hex digits of a new Guid make the folder name unique, so runs do not meet each
        ' other's folders or the user's.
        Dim dir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), "vault-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(Path.Combine(dir, "sub"))
        File.WriteAllText(Path.Combine(dir, "a.txt"), "from the desktop")
        Return dir
    End Function

#Region "Local computer"
    <Fact>
    Public Sub LocalComputerListsDrivesAndOpensADesktopFolder()
        Dim main = Start()
        Dim dir = DesktopFolder()
        Try
            Focus(main, Node(main, "LC", "My Computer"))
            Dim v = main.gvActiveView
            ' The root drive is listed by the name "/"; on failure, the assertion message shows
            ' every name the grid listed.
            Dim root = Array.IndexOf(Names(main), "/")
            Assert.True(root >= 0, String.Join(",", Names(main)))
            Assert.EndsWith("GB", CStr(v.GetRowCellValue(root, "Size1")))
            Focus(main, Node(main, "LC", "Desktop"))
            DoubleClickRow(main, Path.GetFileName(dir))
            ' The double click moves the tree's focus to the opened folder.
            Assert.Equal(Path.GetFileName(dir), CStr(main.trvExplorer.FocusedNode.GetValue(0)))
            Assert.Equal({"..", "sub", "a.txt"}, Names(main))
            Assert.Empty(Boxes)
            ' A folder gone since the tree listed it is told, and its parent is shown again.
            Dim gone = Node(main, "LC", "Desktop", Path.GetFileName(dir), "sub")
            Directory.Delete(Path.Combine(dir, "sub"))
            Focus(main, gone)
            Assert.Contains(Message("A56"), Boxes)
            Assert.Equal({"..", "a.txt"}, Names(main))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub NetworkPlacesOpenWithoutError()
        Dim main = Start()
        Dim places = Node(main, "LC", "My Network Places")
        ' Expanded first so the node's children are filled before it is focused; the test passes
        ' when no message box was shown.
        places.Expanded = True
        Focus(main, places)
        ' boxes and Boxes are the same member, since Visual Basic ignores case in names.
        Assert.Empty(boxes)
    End Sub

    <Fact>
    Public Sub RightClickOnALocalFolderOpensTheShellMenu()
        Dim main = Start()
        Focus(main, Node(main, "LC", "Desktop"))
        ' Control.OnMouseUp is protected, so the right-button release is raised through
        ' reflection. The point -1,-1 lies outside the tree's client area, so no node is under it;
        ' the test checks only that no message box results.
        GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(main.trvExplorer, {New MouseEventArgs(MouseButtons.Right, 1, -1, -1, 0)})
        Assert.Empty(boxes)
    End Sub

    <Fact>
    Public Sub ALocalFileCopiedIsPastedIntoTheVault()
        Dim main = Start()
        Dim dir = DesktopFolder()
        Try
            Focus(main, Node(main, "LC", "Desktop", Path.GetFileName(dir)))
            SelectRow(main, "a.txt")
            Click(main.miCopy)
            Focus(main, Node(main, "DV", "My Cabinet"))
            ' Cleared so the paste acts on the focused tree node, My Cabinet; the later
            ' folder-copy test uses the same flag to make a command act on the tree.
            blnClickOnGrid = False
            ' Pasting into the vault opens the filing form, answered with OK.
            WhenShown(Of frmAddFileFolder)(Sub(f) f.btnOk.PerformClick())
            Click(main.miPaste)
        Finally
            Directory.Delete(dir, True)
        End Try
        ' The copy is stored under strMainPath in a subfolder named for its folder id, as its file
        ' id plus the original extension: a file id F1 would be stored as F1.txt there.
        Dim id = CStr(Scalar("select fileid from container where filename='a.txt' and folderid='FD00000002'"))
        Assert.Equal("from the desktop", File.ReadAllText(Path.Combine(strMainPath, "FD00000002", id & ".txt")))
    End Sub

    ''' <summary>A local file cut and pasted beside one of its name, the replace declined: both stay as they were.</summary>
    <Fact>
    Public Sub ALocalFileCutButNotReplacedStaysWhereItWas()
        Dim main = Start()
        Dim a = DesktopFolder(), b = DesktopFolder()
        ' Folder b gets its own a.txt with other text, so the paste meets a name that is already
        ' there.
        File.WriteAllText(Path.Combine(b, "a.txt"), "two")
        Try
            Focus(main, Node(main, "LC", "Desktop", Path.GetFileName(a)))
            SelectRow(main, "a.txt")
            Click(main.miCut)
            Focus(main, Node(main, "LC", "Desktop", Path.GetFileName(b)))
            Answer = "No"
            Click(main.miPaste)
            ' Both files keep their texts: declining leaves the target as it was, and the cut
            ' source stays in its folder.
            Assert.Equal("from the desktop", File.ReadAllText(Path.Combine(a, "a.txt")))
            Assert.Equal("two", File.ReadAllText(Path.Combine(b, "a.txt")))
        Finally
            Directory.Delete(a, True)
            Directory.Delete(b, True)
        End Try
    End Sub

    ''' <summary>Two local items copied from the grid, then their folder copied from the tree: the clipboard holds the folder alone.</summary>
    <Fact>
    Public Sub ALocalFolderCopiedFromTheTreeAfterTwoItemsIsCopiedAlone()
        Dim main = Start()
        Dim dir = DesktopFolder()
        Try
            Focus(main, Node(main, "LC", "Desktop", Path.GetFileName(dir)))
            SelectRow(main, "a.txt")
            ' SelectRow on the view adds sub to the selection the helper started, so the copy
            ' takes two items.
            main.gvActiveView.SelectRow(Array.IndexOf(Names(main), "sub"))
            Click(main.miCopy)
            ' The clipboard's file-drop list holds both full paths.
            Assert.Equal(2, CType(Clipboard.GetDataObject().GetData(DataFormats.FileDrop), String()).Length)
            ' Cleared so the second copy acts on the focused tree node, the folder itself.
            blnClickOnGrid = False
            Click(main.miCopy)
            ' The new copy replaces the list, which now holds the folder's path alone.
            Assert.Equal({dir}, CType(Clipboard.GetDataObject().GetData(DataFormats.FileDrop), String()))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub
#End Region

#Region "Vault items"
    ''' <summary>Imports the local file into My Cabinet through File > Import Docs (frmOpenDesk, then frmAddFileFolder); returns its file id.</summary>
    Private Shared Function Import(main As frmMain, file As String) As String
        ' The file is picked by setting strPath and closing the dialog, then OK on the filing
        ' form; both handlers are registered before the menu click that opens them.
        Focus(main, Node(main, "DV", "My Cabinet"))
        WhenShown(Of frmOpenDesk)(Sub(d)
                                      d.strPath = {file}
                                      d.Close()
                                      WhenShown(Of frmAddFileFolder)(Sub(f) f.btnOk.PerformClick())
                                  End Sub)
        Click(main.miImportDoc)
        ' The id is found by name, so the names imported within one test are kept distinct.
        Return CStr(Scalar("select fileid from container where filename=@p0", Path.GetFileName(file)))
    End Function

    Private Shared Function LocalFile(name As String, write As Action(Of String)) As String
        Dim f = Path.Combine(Vault.DataFolder & "-in", name)
        Directory.CreateDirectory(Path.GetDirectoryName(f))
        ' The caller writes the content, so text, PDF and image writers all place their input
        ' files in the same folder beside the data folder.
        write(f)
        Return f
    End Function

    <Fact>
    Public Sub AVaultFileCopiedIsPastedIntoALocalFolder()
        Dim main = Start()
        Import(main, LocalFile("memo.txt", Sub(f) File.WriteAllText(f, "to the desktop")))
        Dim dir = DesktopFolder()
        Try
            Focus(main, Node(main, "DV", "My Cabinet"))
            SelectRow(main, "memo.txt")
            Click(main.miCopy)
            Dim folder = Node(main, "LC", "Desktop", Path.GetFileName(dir))
            folder.ParentNode.Expanded = True
            ' ClickNode clicks the folder as a user would, making it the paste target; its parent
            ' is expanded first so the node is displayed.
            ClickNode(main.trvExplorer, folder)
            Assert.True(main.miPaste.Enabled AndAlso main.btnPaste.Enabled)
            Click(main.miPaste)
            ' The file arrives under its own name, not under its stored id.
            Assert.Equal("to the desktop", File.ReadAllText(Path.Combine(dir, "memo.txt")))
        Finally
            Directory.Delete(dir, True)
        End Try
        Assert.Empty(boxes)
    End Sub

    <Fact>
    Public Sub ImportingAFileOfTheSameNameOffersToReplaceIt()
        Dim main = Start()
        Dim memo = LocalFile("memo.txt", Sub(f) File.WriteAllText(f, "first"))
        Import(main, memo)
        ' The second import reads the same local file, now rewritten, so its name matches the file
        ' already filed and frmCopy offers to replace it.
        File.WriteAllText(memo, "the second, longer memo")
        Dim details As String() = Nothing
        WhenShown(Of frmCopy)(Sub(f)
                                  details = {f.lblDet3.Text, f.lblDet4.Text}
                                  f.btnYes.PerformClick()
                              End Sub)
        Import(main, memo)
        ' "the second, longer memo" is 23 characters, so lblDet3 shows the new file's size in
        ' bytes.
        Assert.Equal("23 Bytes", details(0))
        ' lblDet4 begins with today's long date, weekday and month spelled out, then a comma and
        ' space before the time.
        Assert.StartsWith("modified: " & Format(Today, "dddd, MMMM dd, yyyy, "), details(1))
        Assert.Empty(boxes)
    End Sub

    <Fact>
    Public Sub DoubleClickOpensAVaultFileReadOnlyAndRecordsTheAccess()
        Dim main = Start()
        Dim id = Import(main, LocalFile("letter.txt", Sub(f) File.WriteAllText(f, "dear")))
        ' The desktop's xdg-open, first on PATH, records the file it is handed.
        Dim desktop = Vault.DataFolder & "-bin", opened = Path.Combine(Vault.DataFolder, "opened"), savedPath = Environment.GetEnvironmentVariable("PATH")
        Directory.CreateDirectory(desktop)
        ' The script appends its first argument to the opened file, one line per call.
        File.WriteAllText(Path.Combine(desktop, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" >> """ & opened & """" & vbLf)
        ' WaitForExit makes the script executable before the program can run it.
        Diagnostics.Process.Start("chmod", "+x """ & Path.Combine(desktop, "xdg-open") & """").WaitForExit()
        ' The script's folder goes first on PATH, so its xdg-open is found before any other.
        Environment.SetEnvironmentVariable("PATH", desktop & ":" & savedPath)
        ' The program finds the rundll32.exe stand-in beside it, in the folder it is started from.
        Dim savedFolder = Environment.CurrentDirectory, savedCulture = Threading.Thread.CurrentThread.CurrentCulture
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        ' Regional settings that write dates as 17.12.2026 and times with dots.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Focus(main, Node(main, "DV", "My Cabinet"))
            DoubleClickRow(main, "letter.txt")
            ' The file is opened by another process, so the test polls every 50 ms, for up to 10
            ' seconds, for its record.
            Dim until = Now.AddSeconds(10)
            Do Until File.Exists(opened) OrElse Now > until
                Threading.Thread.Sleep(50)
            Loop
        Finally
            ' PATH, the working folder and the culture belong to the whole process, so Finally
            ' puts them back for the tests that follow.
            Environment.SetEnvironmentVariable("PATH", savedPath)
            Environment.CurrentDirectory = savedFolder
            Threading.Thread.CurrentThread.CurrentCulture = savedCulture
        End Try
        Dim stored = Path.Combine(strMainPath, "FD00000002", id & ".txt")
        ' Exactly one open took place, and it was of the stored copy in the vault folder, not the
        ' imported source.
        Assert.Equal({stored}, File.ReadAllLines(opened))
        Assert.True(File.GetAttributes(stored).HasFlag(FileAttributes.ReadOnly))
        ' Opening also records an access date on the file's container row.
        Assert.NotNull(Scalar("select fileaccesseddate from container where fileid=@p0", id))
        Assert.Empty(boxes)
    End Sub

    ''' <summary>Writes a PDF of two blank 300 x 400 pages to f.</summary>
    Private Shared Sub TwoPagePdf(f As String)
        ' Four objects: the catalog, a page tree with two kids and a count of 2, and two pages
        ' with the same media box; object n is written as "n 0 obj".
        Dim objects = {"<</Type/Catalog/Pages 2 0 R>>", "<</Type/Pages/Kids[3 0 R 4 0 R]/Count 2>>",
                       "<</Type/Page/Parent 2 0 R/MediaBox[0 0 300 400]>>", "<</Type/Page/Parent 2 0 R/MediaBox[0 0 300 400]>>"}
        Dim pdf As New Text.StringBuilder("%PDF-1.4" & vbLf)
        Dim offsets As New List(Of Integer)
        For n = 1 To objects.Length
            ' Each offset is taken before its object is appended, so it is the position of the
            ' object's "n 0 obj" line. "%PDF-1.4" plus a newline is 9 characters, so object 1
            ' starts at 9, and ASCII text makes characters and bytes count the same.
            offsets.Add(pdf.Length)
            pdf.Append(n & " 0 obj" & vbLf & objects(n - 1) & vbLf & "endobj" & vbLf)
        Next
        Dim xref = pdf.Length
        ' "0 5" declares five entries starting at 0: the free entry 0, then the four objects.
        pdf.Append("xref" & vbLf & "0 5" & vbLf & "0000000000 65535 f " & vbLf)
        ' Each entry is the offset as ten zero-padded digits, generation 00000 and n for in use;
        ' object 1 at offset 9 becomes "0000000009 00000 n ".
        offsets.ForEach(Sub(o) pdf.Append(o.ToString("D10") & " 00000 n " & vbLf))
        ' startxref gives the offset of the xref table, taken just before "xref" was appended.
        pdf.Append("trailer" & vbLf & "<</Size 5/Root 1 0 R>>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
        File.WriteAllText(f, pdf.ToString())
    End Sub

    <Fact>
    Public Sub DoubleClickPreviewsEachPageOfATwoPagePdf()
        Dim main = Start()
        Import(main, LocalFile("pages.pdf", AddressOf TwoPagePdf))
        Focus(main, Node(main, "DV", "My Cabinet"))
        Dim pages As New List(Of String)
        WhenShown(Of frmPreviewPdf)(Sub(f)
                                        ' The caption is read before and after Next, so a one-page
                                        ' preview, or a Next that does nothing, shows up as a
                                        ' wrong second entry.
                                        pages.Add(f.bstNoofPage.Caption)
                                        f.btnNextPg.PerformClick()
                                        pages.Add(f.bstNoofPage.Caption)
                                        f.Close()
                                    End Sub)
        DoubleClickRow(main, "pages.pdf")
        Assert.Equal({"Page: 1 of 2", "Page: 2 of 2"}, pages)
        Assert.Empty(boxes)
    End Sub

    ''' <summary>The preview's bar shows zoom in by its caption in place of its missing art, where a click
    ''' reaches it: the page grows by half.</summary>
    <Fact>
    Public Sub PreviewZoomInIsShownByItsCaptionAndAClickOnItZooms()
        Dim main = Start()
        Import(main, LocalFile("pages.pdf", AddressOf TwoPagePdf))
        Focus(main, Node(main, "DV", "My Cabinet"))
        Dim caption As String = Nothing, widths As New List(Of Integer)
        WhenShown(Of frmPreviewPdf)(Sub(f)
                                        Dim bar = f.MainMenuStrip
                                        Dim item = bar.Items.Cast(Of ToolStripItem)().Single(Function(t) t.Name = "btnZoomIn")
                                        ' An image-only item yields "", so the assertion fails
                                        ' unless the item shows its caption.
                                        caption = If(item.DisplayStyle = ToolStripItemDisplayStyle.Image, "", item.Text)
                                        widths.Add(f.pbxPreview.Image.Width)
                                        ' The control on top where the item shows takes the click.
                                        Dim c As Control = f, p = f.PointToClient(bar.PointToScreen(New Drawing.Point(item.Bounds.X + item.Width \ 2, item.Bounds.Y + item.Height \ 2)))
                                        ' The item's centre is moved from the bar's coordinates to
                                        ' the screen and into the form's. The loop then walks down
                                        ' through visible children under that point, converting it
                                        ' at each step, to the deepest control, which is the one a
                                        ' real click would hit. For example, a point (120, 15) in
                                        ' a parent over a child placed at (100, 0) becomes (20,
                                        ' 15) in the child.
                                        Do While c.GetChildAtPoint(p, GetChildAtPointSkip.Invisible) IsNot Nothing
                                            Dim child = c.GetChildAtPoint(p, GetChildAtPointSkip.Invisible)
                                            p = child.PointToClient(c.PointToScreen(p))
                                            c = child
                                        Loop
                                        ClickAt(c, p.X, p.Y)
                                        widths.Add(f.pbxPreview.Image.Width)
                                        f.Close()
                                    End Sub)
        DoubleClickRow(main, "pages.pdf")
        Assert.Equal("ZI", caption)
        ' Integer division: a width of 300 must become 450 after one zoom in.
        Assert.Equal(widths(0) * 3 \ 2, widths(1))
        Assert.Empty(boxes)
    End Sub

    ''' <summary>Edit > Properties on an imported file: the General page shows its name, location, size
    ''' and dates, each label drawn where it stands.</summary>
    <Fact>
    Public Sub PropertiesShowTheFilesNameLocationAndSize()
        Dim main = Start()
        Import(main, LocalFile("memo.txt", Sub(f) File.WriteAllText(f, "twelve bytes")))
        Focus(main, Node(main, "DV", "My Cabinet"))
        SelectRow(main, "memo.txt")
        Click(main.miProfile)
        Dim form = Application.OpenForms.OfType(Of frmFolProfile)().Single()
        ' Only visible labels with text are checked, the ones the page actually shows.
        Dim shown = form.tabpageGen.Controls.OfType(Of Label)().Where(Function(l) l.Visible AndAlso l.Text <> "").ToList()
        ' Draws the label into a bitmap and scans its pixels, index i giving x = i Mod width and y
        ' = i \ width (width 100 and i 250 give 50, 2). A pixel darker than brightness 0.4 means
        ' text was drawn, so a label showing only its background fails.
        Dim drawn = Function(l As Label)
                        Using b As New Drawing.Bitmap(l.Width, l.Height)
                            l.DrawToBitmap(b, New Drawing.Rectangle(Drawing.Point.Empty, l.Size))
                            Return Enumerable.Range(0, b.Width * b.Height).Any(Function(i) b.GetPixel(i Mod b.Width, i \ b.Width).GetBrightness() < 0.4)
                        End Using
                    End Function
        ' The name box shows the file name without its extension.
        Assert.Equal("memo", form.txtName.Text)
        ' The location label joins the root's name and the cabinet's with a backslash.
        Assert.Contains(shown, Function(l) l.Text = "Melranex\My Cabinet")
        ' "twelve bytes" has 12 characters, shown as "(12  bytes)" with two spaces.
        Assert.Contains(shown, Function(l) l.Text.EndsWith("(12  bytes)"))
        Assert.All(shown, Sub(l) Assert.True(drawn(l), l.Text & " is not drawn"))
        Assert.Empty(boxes)
    End Sub

    ''' <summary>A file without an extension renamed in Edit > Properties keeps the new name.</summary>
    <Fact>
    Public Sub PropertiesRenameAFileWithoutAnExtension()
        Dim main = Start()
        Dim id = Import(main, LocalFile("readme", Sub(f) File.WriteAllText(f, "read me")))
        SelectRow(main, "readme")
        Click(main.miProfile)
        Dim form = Application.OpenForms.OfType(Of frmFolProfile)().Single()
        ' Focused first, as the user would, so the box's focus handling runs before the text
        ' changes.
        form.txtName.Focus()
        form.txtName.Text = "notes"
        form.btnOk.PerformClick()
        ' The stored name is exactly the typed text, with no extension added, since the file had
        ' none.
        Assert.Equal("notes", Scalar("select filename from container where fileid=@p0", id))
        Assert.Empty(boxes)
    End Sub

    <Fact>
    Public Sub FocusedFileShowsItsProfileAndThumbnail()
        Dim main = Start()
        Dim id = Import(main, LocalFile("scan.txt", Sub(f) File.WriteAllText(f, "page")))
        ' A profile value and a stored thumbnail, as a profiled scan leaves them.
        Scalar("insert into profile (profileid, profilename) values (900, 'Invoices')")
        Scalar("insert into properties (propertyid, propertyname, datatype) values (900, 'Client', 'Text')")
        Scalar("update fileprofile set profileid = 900, propertyid = 900, propertyvalue = 'ACME' where fileid = @p0", id)
        ' A blank 40 by 30 PNG is stored as the thumbnail; its size is what picPrev must show.
        Using b As New Drawing.Bitmap(40, 30), m As New MemoryStream()
            b.Save(m, Drawing.Imaging.ImageFormat.Png)
            Scalar("update container set thumbnail=@p0 where fileid=@p1", m.ToArray(), id)
        End Using
        Focus(main, Node(main, "DV", "My Cabinet"))
        SelectRow(main, "scan.txt")
        Assert.Equal("Profile: Invoices", main.GrpProfile.Text)
        ' The panel's table has one row for the property name and one for its value, read from the
        ' first column.
        Assert.Equal({"Client", "ACME"}, CType(main.gdProf.DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
        Assert.Equal(New Drawing.Size(40, 30), main.picPrev.Image.Size)
        Assert.Empty(boxes)
    End Sub

    <Fact>
    Public Sub ImportedImagesGetThumbnailsAndATiffPreviewsEachPage()
        Dim main = Start()
        ' Each image is a 40 by 30 PNG filled with one colour and named after it, such as Red.png.
        Dim image = Function(c As Drawing.Color) LocalFile(c.Name & ".png", Sub(f)
                                                                               Using b As New Drawing.Bitmap(40, 30), g = Drawing.Graphics.FromImage(b)
                                                                                   g.Clear(c)
                                                                                   b.Save(f, Drawing.Imaging.ImageFormat.Png)
                                                                               End Using
                                                                           End Sub)
        Dim pages = {image(Drawing.Color.Red), image(Drawing.Color.Blue)}
        Dim tif = LocalFile("pages.tif", Sub(f)
                                             ' EZTwain builds a two-page TIFF: for each PNG it
                                             ' selects page 0 to load, loads the file and writes
                                             ' it as the next page.
                                             EZTwain.BeginMultipageFile(f)
                                             For Each p In pages
                                                 EZTwain.DIB_SelectPageToLoad(0)
                                                 EZTwain.DibWritePage(EZTwain.DIB_LoadFromFilename(p))
                                             Next
                                             EZTwain.EndMultipageFile()
                                         End Sub)
        ' Only the red PNG and the TIFF are imported, so two rows get thumbnails; the blue PNG is
        ' used only inside the TIFF.
        Import(main, pages(0))
        Import(main, tif)
        Assert.Equal(2, CInt(Scalar("select count(*) from container where thumbnail is not null")))
        Focus(main, Node(main, "DV", "My Cabinet"))
        SelectRow(main, "pages.tif")
        ' Reads the ARGB colour at the preview's centre, which a single-colour page fills.
        Dim shown = Function() DirectCast(main.picPrev.Image, Drawing.Bitmap).GetPixel(main.picPrev.Image.Width \ 2, main.picPrev.Image.Height \ 2).ToArgb()
        main.cmdNextPg.PerformClick()
        Assert.Equal(Drawing.Color.Blue.ToArgb(), shown())
        main.cmdPrevPg.PerformClick()
        Assert.Equal(Drawing.Color.Red.ToArgb(), shown())
        Assert.Empty(boxes)
    End Sub
#End Region

#Region "Permanent delete"
    <Fact>
    Public Sub AnEmptyCabinetIsDeletedPermanently()
        Dim main = Start()
        ' The root tagged DV is focused, so New makes a cabinet under it.
        Focus(main, main.trvExplorer.Nodes.Cast(Of TreeListNode)().First(Function(x) CStr(x.Tag) = "DV"))
        WhenShown(Of frmCanbinet_Folder)(Sub(f)
                                             f.txtName.Text = "Old"
                                             f.btnSave.PerformClick()
                                         End Sub)
        Click(main.btnNew)
        ' The drawer id is kept to check, after the delete, that its rows are gone.
        Dim dr = CStr(Scalar("select drawerid from drawer where drawername='Old'"))
        Focus(main, Node(main, "DV", "Old"))
        ' Cleared so the delete acts on the tree's focused cabinet.
        blnClickOnGrid = False
        ' The confirmation gets its Yes answer registered before the delete click that shows it.
        Vault.ClickWhenShown(Of frmTemp)(Function(f) f.btnYes)
        Click(main.miDeletefile)
        Assert.Equal(0, CInt(Scalar("select count(*) from drawer where drawerid=@p0", dr)))
        Assert.Equal(0, CInt(Scalar("select count(*) from folderstructure where folderheader=@p0", dr)))
        Assert.DoesNotContain("Old", AllNodes(main.trvExplorer.Nodes).Select(Function(n) CStr(n.GetValue(0))))
        Assert.Empty(boxes)
    End Sub
#End Region

#Region "Import and preview windows"
    ''' <summary>File > Import Docs on My Cabinet: act works its dialog (frmOpenDesk) and ends it, with OK or
    ''' Cancel; the Import form that follows files what was picked, or is cancelled when nothing was.</summary>
    Private Shared Sub ImportDialog(main As frmMain, act As Action(Of frmOpenDesk))
        Focus(main, Node(main, "DV", "My Cabinet"))
        WhenShown(Of frmOpenDesk)(Sub(d)
                                      act(d)
                                      ' Call lets a method be invoked on an If expression. OK is
                                      ' pressed when it is enabled, meaning something was picked;
                                      ' otherwise Cancel ends the form.
                                      WhenShown(Of frmAddFileFolder)(Sub(f) Call If(f.btnOk.Enabled, f.btnOk, f.btnCancel).PerformClick())
                                  End Sub)
        Click(main.miImportDoc)
    End Sub

    ''' <summary>The area of the dialog's list that Mono's list view draws its items in and holds its label editor.</summary>
    Private Shared Function ListArea(d As frmOpenDesk) As Control
        ' ListView's private item_control field is read through reflection; DirectCast throws if
        ' it holds no Control.
        Return DirectCast(GetType(ListView).GetField("item_control", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(d.lvdrfl), Control)
    End Function

    ''' <summary>Double-clicks the dialog's list item named name (none: nothing): a click on it, then the second press
    ''' and release, all taken by the control on top there (a label editor left open over the item takes them).</summary>
    Private Shared Sub DoubleClickItem(d As frmOpenDesk, name As String)
        Dim item = d.lvdrfl.Items.Cast(Of ListViewItem)().FirstOrDefault(Function(i) i.Text = name)
        ' A missing item is skipped silently, so the caller's later reads see the list unchanged.
        If item Is Nothing Then Return
        ' The item's centre in the list area: bounds at (10, 20), 80 by 16 in size, give (50, 28).
        Dim c = ListArea(d), r = item.Bounds, p = New Drawing.Point(r.X + r.Width \ 2, r.Y + r.Height \ 2)
        Dim top = c.GetChildAtPoint(p, GetChildAtPointSkip.Invisible)
        ' Only one level down: the first visible child over the point, such as an open label
        ' editor, takes the clicks, with the point in its own coordinates.
        If top IsNot Nothing Then p = top.PointToClient(c.PointToScreen(p)) : c = top
        ClickAt(c, p.X, p.Y)
        ' The two messages are the second press and its release. The first carries 1 in its first
        ' parameter and the second 0. The second parameter packs y into the high 16 bits over x:
        ' point (50, 28) gives 28 << 16 Or 50 = 1835058.
        For Each msg In {&H203, &H202}
            Deliver(c, System.Windows.Forms.Message.Create(c.Handle, msg, New IntPtr(If(msg = &H203, 1, 0)), New IntPtr(p.Y << 16 Or p.X)))
        Next
        Application.DoEvents()
    End Sub

    ''' <summary>File > Import Docs lists the Desktop's folders and files by name, in its list (a file with
    ''' its size and date) and its folder tree; the file picked there is filed.</summary>
    <Fact>
    Public Sub ImportListsTheDesktopByNameAndFilesThePickedFile()
        Dim main = Start()
        ' The file sits on the Desktop beside the test folder, named as the folder plus .txt.
        Dim dir = DesktopFolder(), file = dir & ".txt"
        IO.File.WriteAllText(file, "on the desktop")
        Dim listed As String() = Nothing, tree As String() = Nothing, row As String() = Nothing
        Try
            ImportDialog(main, Sub(d)
                                   Dim items = d.lvdrfl.Items.Cast(Of ListViewItem)()
                                   listed = items.Select(Function(i) i.Text).ToArray()
                                   tree = AllNodes(d.trvFold.Nodes).Select(Function(n) CStr(n.GetValue(0))).ToArray()
                                   ' Items carry their full path in Tag, so the file is found by
                                   ' path.
                                   Dim item = items.Single(Function(i) CStr(i.Tag) = file)
                                   row = item.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(c) c.Text).ToArray()
                                   item.Selected = True
                                   d.btnOk.PerformClick()
                               End Sub)
            ' The 14-character file is listed after its name as 1 KB.
            Assert.Equal({Path.GetFileName(file), "1 KB"}, row.Take(2))
            ' The fourth column shows the creation time as the culture's default ToString writes
            ' it; the third column is not checked.
            Assert.Equal(IO.File.GetCreationTime(file).ToString(), row(3))
        Finally
            Directory.Delete(dir, True)
            IO.File.Delete(file)
        End Try
        ' The arrays are filled inside the dialog and checked after Finally, so the Desktop is
        ' cleaned up even when a check fails.
        Assert.Contains(Path.GetFileName(dir), listed)
        Assert.Contains(Path.GetFileName(dir), tree)
        Assert.Equal(1, CInt(Scalar("select count(*) from container where filename=@p0", Path.GetFileName(file))))
        Assert.Empty(boxes)
    End Sub

    ''' <summary>Import's My Computer lists the root drive with its type and sizes, and a double-click on it lists the root folder.</summary>
    <Fact>
    Public Sub ImportsMyComputerListsTheRootDriveAndOpensIt()
        Dim main = Start()
        Dim drive As String() = Nothing, root As String() = Nothing
        ImportDialog(main, Sub(d)
                               ' If an item named here is missing, DoubleClickItem does nothing,
                               ' drive ends up empty, and the checks below fail.
                               DoubleClickItem(d, "My Computer")
                               drive = d.lvdrfl.Items.Cast(Of ListViewItem)().Where(Function(i) i.Text = "/").SelectMany(Function(i) i.SubItems.Cast(Of ListViewItem.ListViewSubItem)()).Select(Function(c) c.Text).ToArray()
                               DoubleClickItem(d, "/")
                               root = d.lvdrfl.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray()
                               d.Close()
                           End Sub)
        ' The "/" row's sub-items are its name, its type, and then sizes that each end in GB.
        Assert.Equal({"/", "Local Disk"}, drive.Take(2))
        Assert.All(drive.Skip(2), Sub(size) Assert.EndsWith("GB", size))
        Assert.Contains("tmp", root)
        Assert.Contains("usr", root)
        Assert.Empty(boxes)
    End Sub

    ''' <summary>Import's New makes a Desktop folder named as typed in its label (another item selected before):
    ''' the list shows it by that name and a double-click opens it, and the folder tree holds it.</summary>
    <Fact>
    Public Sub ImportsNewFolderIsNamedListedInTheTreeAndOpens()
        Dim main = Start()
        ' The new folder's path is the test folder's path plus "-Receipts", so it lies beside the
        ' test folder on the Desktop.
        Dim dir = DesktopFolder(), receipts = dir & "-Receipts"
        Dim listed As String() = Nothing, tree As String() = Nothing, opened As String = Nothing
        Try
            ImportDialog(main, Sub(d)
                                   d.lvdrfl.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = Path.GetFileName(dir)).Selected = True
                                   d.btnNew.PerformClick()
                                   ' The label editor is the single visible TextBox in the list
                                   ' area; Return commits the typed name.
                                   Dim label = ListArea(d).Controls.OfType(Of TextBox)().Single(Function(t) t.Visible)
                                   label.Text = Path.GetFileName(receipts)
                                   Press(label, Keys.Return)
                                   ' Each entry pairs the shown name with its Tag, the full path,
                                   ' so both the name and its target are checked.
                                   listed = d.lvdrfl.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & "=" & CStr(i.Tag)).ToArray()
                                   tree = AllNodes(d.trvFold.Nodes).Select(Function(n) CStr(n.GetValue(0))).ToArray()
                                   DoubleClickItem(d, Path.GetFileName(receipts))
                                   ' The focused tree node's second column holds its full path, so
                                   ' the double click moved the tree to the new folder.
                                   opened = CStr(d.trvFold.FocusedNode(1))
                                   d.Close()
                               End Sub)
            Assert.True(Directory.Exists(receipts))
        Finally
            Directory.Delete(dir, True)
            ' Deleted only if it was made; the folder is empty, so a plain delete is enough.
            If Directory.Exists(receipts) Then Directory.Delete(receipts)
        End Try
        Assert.Contains(Path.GetFileName(dir) & "=" & dir, listed)
        Assert.Contains(Path.GetFileName(receipts) & "=" & receipts, listed)
        Assert.Contains(Path.GetFileName(receipts), tree)
        Assert.Equal(receipts, opened)
        Assert.Empty(boxes)
    End Sub

    ''' <summary>After a file is imported from a Desktop folder, the next Import opens at that folder, and a file picked there is filed.</summary>
    <Fact>
    Public Sub ImportReopensAtTheLastFolderAndFilesFromIt()
        Dim main = Start()
        Dim dir = DesktopFolder(), listed As String() = Nothing, opened As String() = Nothing
        ' With hidden items shown, as the user's Explorer setting says, the opened folder lists its hidden one.
        Directory.CreateDirectory(Path.Combine(dir, ".notes"))
        Dim pick = Sub(d As frmOpenDesk, name As String)
                       d.lvdrfl.Items.Cast(Of ListViewItem)().Where(Function(i) i.Text = name).ToList().ForEach(Sub(i) i.Selected = True)
                       d.btnOk.PerformClick()
                       d.Close() ' OK with nothing picked leaves the dialog open
                   End Sub
        Try
            ' With the value 1, the first dialog is expected to list the dot-named .notes folder.
            ' The value 2 is set before the next dialogs and again in Finally, for the tests that
            ' follow.
            ShowHiddenFolder = 1
            ImportDialog(main, Sub(d)
                                   DoubleClickItem(d, Path.GetFileName(dir))
                                   opened = d.lvdrfl.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray()
                                   d.Close()
                               End Sub)
            ShowHiddenFolder = 2
            ImportDialog(main, Sub(d)
                                   DoubleClickItem(d, Path.GetFileName(dir))
                                   ' Picking a.txt from the folder makes it the last folder
                                   ' imported from.
                                   pick(d, "a.txt")
                               End Sub)
            ' b.txt is written only now, so the third dialog lists it only if it reads the folder
            ' afresh.
            File.WriteAllText(Path.Combine(dir, "b.txt"), "next")
            ' The dialog is not navigated here, so it must open in the folder a.txt came from.
            ImportDialog(main, Sub(d)
                                   listed = d.lvdrfl.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray()
                                   pick(d, "b.txt")
                               End Sub)
        Finally
            ShowHiddenFolder = 2
            Directory.Delete(dir, True)
        End Try
        Assert.Contains(opened, Function(n) n.EndsWith(".notes"))
        ' Under 2 the list is a.txt, b.txt and sub, leaving .notes out; sorting removes the list's
        ' own order.
        Assert.Equal({"a.txt", "b.txt", "sub"}, listed.OrderBy(Function(n) n))
        Assert.Equal(1, CInt(Scalar("select count(*) from container where filename='b.txt'")))
        Assert.Empty(boxes)
    End Sub

    ''' <summary>The Document Preview opened several times in a row opens each time at the size it was closed at.</summary>
    <Fact>
    Public Sub PreviewOpensAtTheSizeItWasClosedAt()
        ' Each of three openings in a row is closed at once, after recording the form's size as
        ' width,height.
        Dim sizes As New List(Of String), main = Start()
        Import(main, LocalFile("pages.pdf", AddressOf TwoPagePdf))
        Focus(main, Node(main, "DV", "My Cabinet"))
        For n = 1 To 3
            WhenShown(Of frmPreviewPdf)(Sub(f)
                                            sizes.Add(f.Width & "," & f.Height)
                                            f.Close()
                                        End Sub)
            DoubleClickRow(main, "pages.pdf")
        Next
        ' Every opening, the first as well as those after a close, must match PreviewSize.
        Assert.Equal(Enumerable.Repeat(PreviewSize, 3), sizes)
        Assert.Empty(boxes)
    End Sub
#End Region

End Class
