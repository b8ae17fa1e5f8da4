// Stand-in for the virtual PDF printer driver's COM library (CDIntfEx): a device. No printer is
// installed here; a document is "printed" to the driver by calling PrintDocument(pdfFile, title).
// Like the driver, it then raises EnabledPre and StartDocPost, writes the PDF to DefaultFileName
// (the output file the handlers look for) and raises EndDocPost. Events are raised only after
// CaptureEvents(1) and while the driver is up (DriverInit .. DriverEnd).
// Print jobs from other programs come through the spool: a file put into the folder that the
// environment variable PDF_PRINTER_SPOOL_FOLDER names (default <temp>/PrintSpool, made when events
// are captured) is printed with its file name as the job's title, one job at a time, on the thread
// that called CaptureEvents(1) (the program's UI thread), and removed from the spool.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace CDIntfEx
{
    public delegate void EnabledPreEventHandler();
    public delegate void StartDocPostEventHandler(int JobID, int hDC);
    public delegate void EndDocPostEventHandler(int JobID, int hDC);

    public class CDIntfExClass
    {
        public event EnabledPreEventHandler EnabledPre;
        public event StartDocPostEventHandler StartDocPost;
        public event EndDocPostEventHandler EndDocPost;

        private readonly Dictionary<int, string> titles = new Dictionary<int, string>();
        private bool driverUp, capture, printing;
        private int lastJob;
        private System.Windows.Forms.Timer spool;

        public string DefaultFileName { get; set; } = "";
        public int FileNameOptionsEx { get; set; }
        public bool SimPostscript { get; set; }

        public bool PDFDriverInit(string printerName) { driverUp = true; return true; }
        public bool DriverInit(string printerName) { driverUp = true; return true; }
        public void DriverEnd() { driverUp = false; }
        public void EnablePrinter(string licensee, string activationCode) { }
        public void SetPrinterParamStr(string name, string value) { }
        public void SetDefaultConfig() { }
        public void RestoreDefaultPrinter() { }
        public void CaptureEvents(int enable)
        {
            capture = enable != 0;
            if (!capture || printing) return;
            spool?.Dispose();
            Directory.CreateDirectory(SpoolFolder());
            spool = new System.Windows.Forms.Timer { Interval = 500 };
            spool.Tick += (s, e) => PrintSpooled();
            spool.Start();
        }

        static string SpoolFolder()
        {
            string dir = Environment.GetEnvironmentVariable("PDF_PRINTER_SPOOL_FOLDER");
            return string.IsNullOrEmpty(dir) ? Path.Combine(Path.GetTempPath(), "PrintSpool") : dir;
        }

        /// <summary>Prints the first job in the spool that has not been written to for a second.</summary>
        void PrintSpooled()
        {
            if (printing || !driverUp || !capture || !Directory.Exists(SpoolFolder())) return;
            string job = Directory.GetFiles(SpoolFolder()).OrderBy(f => f)
                .FirstOrDefault(f => File.GetLastWriteTimeUtc(f) < DateTime.UtcNow.AddSeconds(-1));
            if (job == null) return;
            printing = true;
            try { PrintDocument(job, Path.GetFileName(job)); }
            finally { printing = false; File.Delete(job); }
        }

        public string GetDocumentTitle(int JobID) =>
            titles.TryGetValue(JobID, out var t) ? t : "";

        /// <summary>Prints a PDF to the driver: the job's output lands in DefaultFileName.
        /// Returns the job id, or 0 when the driver is not up.</summary>
        public int PrintDocument(string pdfFile, string documentTitle)
        {
            if (!driverUp) return 0;
            int job = ++lastJob;
            titles[job] = documentTitle ?? "";
            if (capture) EnabledPre?.Invoke();
            if (capture) StartDocPost?.Invoke(job, 0);
            string output = DefaultFileName;
            if (string.IsNullOrEmpty(output))
                output = Path.Combine(Path.GetTempPath(), Path.GetFileNameWithoutExtension(titles[job]) + ".pdf");
            output = Path.GetFullPath(output.Replace('\\', Path.DirectorySeparatorChar));
            File.Copy(pdfFile, output, true);
            if (capture) EndDocPost?.Invoke(job, 0);
            return job;
        }
    }
}
