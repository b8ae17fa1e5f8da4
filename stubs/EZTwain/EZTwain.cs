// Stand-in for the EZTwain TWAIN/imaging wrapper (class EZTwain, all members shared).
// - The scanner is a device: the "default source" is the folder that the environment variable
//   EZTWAIN_SCAN_FOLDER names; each opening of the source feeds its image files (sorted by name,
//   every page of a multi-page TIFF) one page per Acquire. With no such folder there is no source.
// - Image handles ("DIBs") are keys into a table of Bitmaps; DIB_Free removes one.
//   DIB_ToDibSection returns a real GDI+ bitmap handle (for Image.FromHbitmap).
// - Files: page count and page images of TIFF (multi-page included) and other images through
//   System.Drawing; PDF page count and page size through PDFsharp, the page image itself is a
//   renderer and is a blank page of that size here. Scans are written as TIFF (multi-page, by
//   TiffWriter), PDF (PDFsharp, JPEG pages), JPG, BMP or PNG.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using PdfSharp.Drawing;
using PdfSharp.Pdf;
using PdfSharp.Pdf.IO;

/// <summary>
/// Keeps every image as a Bitmap in a static table whose keys, counted up from 0x1000, act as
/// handles. The DIB_ methods look handles up there, Add registers new images, and Replace disposes
/// an entry and swaps in a new one, so a handle stays the same after thresholding or adjusting.
/// Pixel work first copies the image onto a white 32-bit ARGB bitmap. Scanning runs
/// OpenDefaultSource, which queues one file-and-page entry per page, then Acquire, which dequeues
/// one and loads it through DIB_LoadFromFilename with the shared page index swapped in and
/// restored. Scans written to a file collect as copies between BeginMultipageFile and
/// EndMultipageFile, and the file extension picks the writer.
/// </summary>
public class EZTwain
{
    public const int TWPT_BW = 0, TWPT_GRAY = 1, TWPT_RGB = 2;
    public const int TWSS_A4LETTER = 1, TWSS_B5LETTER = 2, TWSS_USLETTER = 3, TWSS_USLEGAL = 4,
        TWSS_A5 = 5, TWSS_B4 = 6, TWSS_B6 = 7, TWSS_USLEDGER = 9, TWSS_USEXECUTIVE = 10, TWSS_A3 = 11;

    // ---- image handles ----
    private static readonly Dictionary<IntPtr, Bitmap> dibs = new Dictionary<IntPtr, Bitmap>();
    private static readonly HashSet<IntPtr> sections = new HashSet<IntPtr>();
    private static long nextKey = 0x1000;

    private static IntPtr Add(Bitmap b)
    {
        if (b == null) return IntPtr.Zero;
        var h = new IntPtr(nextKey++);
        dibs[h] = b;
        return h;
    }

    private static Bitmap Get(IntPtr h) => dibs.TryGetValue(h, out var b) ? b : null;

    private static void Replace(IntPtr h, Bitmap b)
    {
        if (!dibs.ContainsKey(h)) return;
        dibs[h].Dispose();
        dibs[h] = b;
    }

    [DllImport("gdiplus")]
    private static extern int GdipDisposeImage(IntPtr image);

    public static void DIB_Free(IntPtr h)
    {
        if (dibs.TryGetValue(h, out var b)) { b.Dispose(); dibs.Remove(h); }
        else if (sections.Remove(h) && Type.GetType("Mono.Runtime") != null) GdipDisposeImage(h);
    }

    public static IntPtr DIB_ToDibSection(IntPtr h)
    {
        var b = Get(h);
        if (b == null) return IntPtr.Zero;
        IntPtr hbm = b.GetHbitmap();
        sections.Add(hbm);
        return hbm;
    }

    public static Image DibToImage(IntPtr h) => Get(h) is Bitmap b ? new Bitmap(b) : null;

    public static IntPtr DIB_Thumbnail(IntPtr h, int width, int height)
    {
        var b = Get(h);
        return b == null ? IntPtr.Zero : Add(new Bitmap(b, Math.Max(1, width), Math.Max(1, height)));
    }

    /// <summary>Turns the image clockwise by n quarter turns, into a new handle.</summary>
    public static IntPtr DIB_Rotate90(IntPtr h, int n)
    {
        var b = Get(h);
        if (b == null) return IntPtr.Zero;
        var r = new Bitmap(b);
        switch (((n % 4) + 4) % 4)
        {
            case 1: r.RotateFlip(RotateFlipType.Rotate90FlipNone); break;
            case 2: r.RotateFlip(RotateFlipType.Rotate180FlipNone); break;
            case 3: r.RotateFlip(RotateFlipType.Rotate270FlipNone); break;
        }
        return Add(r);
    }

    /// <summary>0 black and white, 1 grey, 2 colour.</summary>
    public static int DIB_PixelType(IntPtr h)
    {
        var b = Get(h);
        if (b == null) return -1;
        if (b.PixelFormat == PixelFormat.Format1bppIndexed) return TWPT_BW;
        bool gray = true, bw = true;
        Pixels(b, px =>
        {
            for (int i = 0; i < px.Length && gray; i += 4)
            {
                if (px[i] != px[i + 1] || px[i] != px[i + 2]) gray = false;
                else if (px[i] != 0 && px[i] != 255) bw = false;
            }
        });
        return !gray ? TWPT_RGB : bw ? TWPT_BW : TWPT_GRAY;
    }

    /// <summary>True when less than the given fraction of the pixels is dark.</summary>
    public static bool DIB_IsBlank(IntPtr h, double darkFraction)
    {
        var b = Get(h);
        if (b == null) return true;
        long dark = 0;
        Pixels(b, px => { for (int i = 0; i < px.Length; i += 4) if (Luma(px, i) < 128) dark++; });
        return dark < darkFraction * b.Width * b.Height;
    }

    /// <summary>Pixels darker than the threshold (0-255) become black, the rest white.</summary>
    public static int DIB_SimpleThreshold(IntPtr h, int threshold)
    {
        var b = Get(h);
        if (b == null) return -1;
        Replace(h, Map(b, px =>
        {
            for (int i = 0; i < px.Length; i += 4)
                px[i] = px[i + 1] = px[i + 2] = (byte)(Luma(px, i) < threshold ? 0 : 255);
        }));
        return 0;
    }

    /// <summary>Brightness and contrast, each from -1000 to 1000.</summary>
    public static int DIB_AdjustBC(IntPtr h, int brightness, int contrast)
    {
        var b = Get(h);
        if (b == null) return -1;
        double k = 1 + contrast / 1000.0, add = brightness * 255 / 1000.0;
        Replace(h, Map(b, px =>
        {
            for (int i = 0; i < px.Length; i++)
                if (i % 4 != 3) px[i] = (byte)Math.Max(0, Math.Min(255, (px[i] - 128) * k + 128 + add));
        }));
        return 0;
    }

    private static int Luma(byte[] px, int i) => (px[i] * 29 + px[i + 1] * 150 + px[i + 2] * 77) >> 8;

    private static void Pixels(Bitmap b, Action<byte[]> read)
    {
        using (var c = To32(b))
        {
            var d = c.LockBits(new Rectangle(0, 0, c.Width, c.Height), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb);
            var px = new byte[d.Stride * d.Height];
            Marshal.Copy(d.Scan0, px, 0, px.Length);
            c.UnlockBits(d);
            read(px);
        }
    }

    private static Bitmap Map(Bitmap b, Action<byte[]> change)
    {
        var c = To32(b);
        var d = c.LockBits(new Rectangle(0, 0, c.Width, c.Height), ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb);
        var px = new byte[d.Stride * d.Height];
        Marshal.Copy(d.Scan0, px, 0, px.Length);
        change(px);
        Marshal.Copy(px, 0, d.Scan0, px.Length);
        c.UnlockBits(d);
        return c;
    }

    private static Bitmap To32(Image src)
    {
        var c = new Bitmap(src.Width, src.Height, PixelFormat.Format32bppArgb);
        if (src.HorizontalResolution > 0 && src.VerticalResolution > 0) c.SetResolution(src.HorizontalResolution, src.VerticalResolution);
        using (var g = Graphics.FromImage(c)) { g.Clear(Color.White); g.DrawImage(src, 0, 0, src.Width, src.Height); }
        return c;
    }

    // ---- files ----
    private static int pageToLoad;

    private static string Local(string file) =>
        file == null ? null : file.Replace('\\', Path.DirectorySeparatorChar);

    public static void DIB_SelectPageToLoad(int page) { pageToLoad = page; }

    /// <summary>Pages in a PDF, TIFF or other image file; -1 when it can't be read.</summary>
    public static int DIB_GetFilePageCount(string file)
    {
        file = Local(file);
        try
        {
            if (!File.Exists(file)) return -1;
            if (IsPdf(file)) return PdfPageSizes(file).Count;
            using (var img = Image.FromFile(file))
                return img.FrameDimensionsList.Contains(FrameDimension.Page.Guid) ? img.GetFrameCount(FrameDimension.Page) : 1;
        }
        catch { return -1; }
    }

    /// <summary>Loads the page chosen by DIB_SelectPageToLoad; zero when it can't.</summary>
    public static IntPtr DIB_LoadFromFilename(string file)
    {
        file = Local(file);
        try
        {
            if (!File.Exists(file)) return IntPtr.Zero;
            if (IsPdf(file))
            {
                var sizes = PdfPageSizes(file);
                if (pageToLoad < 0 || pageToLoad >= sizes.Count) return IntPtr.Zero;
                var pt = sizes[pageToLoad];
                // At 96 pixels per 72 points, a Letter page of 612 by 792 points becomes a white
                // bitmap of 816 by 1056 pixels.
                var page = new Bitmap(Math.Max(1, (int)(pt.Width * 96 / 72)), Math.Max(1, (int)(pt.Height * 96 / 72)), PixelFormat.Format24bppRgb);
                page.SetResolution(96, 96);
                using (var g = Graphics.FromImage(page)) g.Clear(Color.White);
                return Add(page);
            }
            using (var img = Image.FromFile(file))
            {
                if (img.FrameDimensionsList.Contains(FrameDimension.Page.Guid))
                {
                    if (pageToLoad < 0 || pageToLoad >= img.GetFrameCount(FrameDimension.Page)) return IntPtr.Zero;
                    img.SelectActiveFrame(FrameDimension.Page, pageToLoad);
                }
                else if (pageToLoad != 0) return IntPtr.Zero;
                return Add(To32(img));
            }
        }
        catch { return IntPtr.Zero; }
    }

    /// <summary>0 TIFF, 1 PDF, 2 JPEG, 3 BMP, 4 PNG, -1 other or unreadable.</summary>
    public static int FormatOfFile(string file)
    {
        file = Local(file);
        try
        {
            var head = new byte[4];
            using (var s = File.OpenRead(file)) s.Read(head, 0, 4);
            if ((head[0] == 'I' && head[1] == 'I') || (head[0] == 'M' && head[1] == 'M')) return 0;
            if (head[0] == '%' && head[1] == 'P') return 1;
            if (head[0] == 0xFF && head[1] == 0xD8) return 2;
            if (head[0] == 'B' && head[1] == 'M') return 3;
            if (head[0] == 0x89 && head[1] == 'P') return 4;
        }
        catch { }
        return -1;
    }

    private static bool IsPdf(string file) => Path.GetExtension(file).Equals(".pdf", StringComparison.OrdinalIgnoreCase);

    private static List<SizeF> PdfPageSizes(string file)
    {
        try
        {
            using (var doc = PdfReader.Open(file, PdfDocumentOpenMode.Import))
                return doc.Pages.Cast<PdfPage>().Select(p => new SizeF((float)p.Width.Point, (float)p.Height.Point)).ToList();
        }
        catch (Exception) when (File.Exists(file))
        {
            // A PDF that PDFsharp can't open: count its page objects, each of Letter size.
            int n = Regex.Matches(File.ReadAllText(file, System.Text.Encoding.GetEncoding(28591)), @"/Type\s*/Page(?![a-zA-Z])").Count;
            return Enumerable.Repeat(new SizeF(612, 792), n).ToList();
        }
    }

    // ---- writing scans ----
    private static string outFile;
    private static List<Bitmap> outPages;
    private static bool appendFlag;
    private static int lastError;

    public static void SetFileAppendFlag(bool append) { appendFlag = append; }

    public static int BeginMultipageFile(string file)
    {
        EndMultipageFile();
        outFile = Path.GetFullPath(Local(file));
        outPages = new List<Bitmap>();
        return 0;
    }

    public static int DibWritePage(IntPtr h)
    {
        var b = Get(h);
        if (outPages == null || b == null) return -1;
        outPages.Add(new Bitmap(b));
        return 0;
    }

    /// <summary>Writes the pages given since BeginMultipageFile (nothing when none came).</summary>
    public static int EndMultipageFile()
    {
        if (outPages == null) return -1;
        string file = outFile;
        var pages = outPages;
        outPages = null;
        try
        {
            if (pages.Count > 0) WriteFile(file, pages, appendFlag && File.Exists(file));
            return 0;
        }
        catch { lastError = 1; return -1; }
        finally { foreach (var p in pages) p.Dispose(); }
    }

    private static void WriteFile(string file, List<Bitmap> pages, bool append)
    {
        switch (Path.GetExtension(file).ToLowerInvariant())
        {
            case ".pdf": WritePdf(file, pages, append); break;
            case ".tif":
            case ".tiff":
                var all = new List<Bitmap>();
                if (append)
                    using (var old = Image.FromFile(file))
                        for (int i = 0; i < old.GetFrameCount(FrameDimension.Page); i++)
                        {
                            old.SelectActiveFrame(FrameDimension.Page, i);
                            all.Add(To32(old));
                        }
                all.AddRange(pages);
                TiffWriter.Write(file, all);
                break;
            case ".jpg":
            case ".jpeg": pages[0].Save(file, ImageFormat.Jpeg); break;
            case ".bmp": pages[0].Save(file, ImageFormat.Bmp); break;
            case ".png": pages[0].Save(file, ImageFormat.Png); break;
            default: throw new NotSupportedException(file);
        }
    }

    private static void WritePdf(string file, List<Bitmap> pages, bool append)
    {
        using (var doc = append ? PdfReader.Open(file, PdfDocumentOpenMode.Modify) : new PdfDocument())
        {
            foreach (var b in pages)
            {
                var page = doc.AddPage();
                float dpi = b.HorizontalResolution > 1 ? b.HorizontalResolution : 96;
                page.Width = XUnit.FromPoint(b.Width * 72.0 / dpi);
                page.Height = XUnit.FromPoint(b.Height * 72.0 / dpi);
                var jpeg = new MemoryStream();
                b.Save(jpeg, ImageFormat.Jpeg);
                jpeg.Position = 0;
                using (var gfx = XGraphics.FromPdfPage(page))
                using (var img = XImage.FromStream(jpeg))
                    gfx.DrawImage(img, 0, 0, page.Width.Point, page.Height.Point);
            }
            doc.Save(file);
        }
    }

    // ---- the scanner (a device) ----
    private static int state = 1;
    private static bool multiTransfer;
    private static int pixelType = -1;
    private static readonly Queue<string> feeder = new Queue<string>(); // "file|page"

    private static string ScanFolder()
    {
        string dir = Environment.GetEnvironmentVariable("EZTWAIN_SCAN_FOLDER");
        return !string.IsNullOrEmpty(dir) && Directory.Exists(dir) ? dir : null;
    }

    public static string DefaultSourceName() => ScanFolder() != null ? "Image folder scanner" : "";

    public static bool LoadSourceManager() { if (state < 2) state = 2; return true; }
    public static bool OpenSourceManager(IntPtr hwnd) { LoadSourceManager(); if (state < 3) state = 3; return true; }
    public static void CloseSourceManager(IntPtr hwnd) { if (state > 2) state = 2; }
    public static void UnloadSourceManager() { state = 1; }
    public static bool SelectImageSource(IntPtr hwnd) => ScanFolder() != null;

    /// <summary>Opens the folder scanner and loads its feeder with every page in the folder.</summary>
    public static bool OpenDefaultSource()
    {
        string dir = ScanFolder();
        if (dir == null) { lastError = 1; return false; }
        OpenSourceManager(IntPtr.Zero);
        feeder.Clear();
        string[] kinds = { ".bmp", ".gif", ".jpg", ".jpeg", ".png", ".tif", ".tiff" };
        foreach (var f in Directory.GetFiles(dir).Where(f => kinds.Contains(Path.GetExtension(f).ToLowerInvariant())).OrderBy(f => f, StringComparer.Ordinal))
        {
            int n = DIB_GetFilePageCount(f);
            for (int i = 0; i < n; i++) feeder.Enqueue(f + "|" + i);
        }
        state = 4;
        lastError = 0;
        return true;
    }

    public static bool EnableSource(IntPtr hwnd) { if (state == 4) state = 5; return state >= 5; }
    public static bool DisableSource() { if (state > 4) state = 4; return true; }
    public static void CloseSource() { if (state > 3) state = 3; }
    /// <summary>
    /// The numbers are TWAIN's session states: 1 before loading, 2 source manager loaded, 3 source
    /// manager open, 4 source open, 5 source enabled, 6 transfer ready; this stub never sets 7, the
    /// transferring state.
    /// </summary>
    public static int State() => state;

    /// <summary>Scans the next page from the feeder; zero when the feeder is empty or there is
    /// no source. With multi-transfer on, the source stays in state 6 while pages remain.</summary>
    public static IntPtr Acquire(IntPtr hwnd)
    {
        if (state < 4 && !OpenDefaultSource()) return IntPtr.Zero;
        IntPtr h = IntPtr.Zero;
        if (feeder.Count > 0)
        {
            var item = feeder.Dequeue().Split('|');
            int keep = pageToLoad;
            pageToLoad = int.Parse(item[1]);
            h = DIB_LoadFromFilename(item[0]);
            pageToLoad = keep;
            if (h != IntPtr.Zero && pixelType == TWPT_BW) DIB_SimpleThreshold(h, 128);
            else if (h != IntPtr.Zero && pixelType == TWPT_GRAY)
                Replace(h, Map(Get(h), px => { for (int i = 0; i < px.Length; i += 4) px[i] = px[i + 1] = px[i + 2] = (byte)Luma(px, i); }));
        }
        // Acquire moves from state 4 straight to 6 (transfer ready) or leaves it at 4; it does not
        // need the enabled state 5 first, as a TWAIN session would.
        state = multiTransfer && feeder.Count > 0 ? 6 : 4;
        return h;
    }

    /// <summary>Scans one page into the file; 0 on success.</summary>
    public static int AcquireToFilename(IntPtr hwnd, string file)
    {
        IntPtr h = Acquire(hwnd);
        if (h == IntPtr.Zero) return -1;
        try
        {
            WriteFile(Path.GetFullPath(Local(file)), new List<Bitmap> { Get(h) }, false);
            return 0;
        }
        catch { lastError = 1; return -1; }
        finally { DIB_Free(h); }
    }

    public static void SetMultiTransfer(bool on) { multiTransfer = on; }
    public static void SetPixelType(int type) { pixelType = type; }
    public static void SetCurrentPixelType(int type) { pixelType = type; }

    public static int LastErrorCode() => lastError;
    public static void ReportLastError(string message) { }

    // Settings of the scanner or the file writer that have no effect here.
    public static void SetAppTitle(string title) { }
    public static void SetApplicationKey(int key) { }
    public static void SuppressErrorMessages(bool suppress) { }
    public static void LogFile(int level) { }
    public static void SetHideUI(bool hide) { }
    public static void SetXferCount(int count) { }
    public static void SetAutoFeed(bool on) { }
    public static void SelectFeeder(bool on) { }
    public static void SetAutoScan(bool on) { }
    public static void EnableDuplex(bool on) { }
    public static void SetAutoDeskew(int mode) { }
    public static void SetCurrentResolution(double dpi) { }
    public static void SetPaperSize(int size) { }
    public static void SetBrightness(double value) { }
    public static void SetContrast(double value) { }
    public static void SetThreshold(double value) { }
    public static void SetTiffCompression(int pixelType, int compression) { }
    public static void SetJpegQuality(int quality) { }
}
