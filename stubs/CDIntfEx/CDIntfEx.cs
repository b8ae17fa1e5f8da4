// Stand-in for the virtual PDF printer driver's COM library (CDIntfEx): a device. No printer is
// installed here; a document is "printed" to the driver by calling PrintDocument(pdfFile, title)
// (from the program's own path or a test). Like the driver, it then raises EnabledPre and
// StartDocPost, writes the PDF to DefaultFileName (the output file the handlers look for) and
// raises EndDocPost. Events are raised only after CaptureEvents(1) and while the driver is up
// (DriverInit .. DriverEnd).
using System;
using System.Collections.Generic;
using System.IO;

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
        private bool driverUp, capture;
        private int lastJob;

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
        public void CaptureEvents(int enable) { capture = enable != 0; }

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
