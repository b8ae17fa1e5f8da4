// Stand-in for the CD/DVD burner control's COM library (MCDBXLib): a device. It keeps the staged
// directories and files, and "burns" them by copying into the folder that the environment variable
// BURNER_DISC_FOLDER names (default: <temp>/BurnerDisc), which plays the disc in drive Z:.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Threading;

namespace MCDBXLib
{
   [Guid("8E1B42B5-6A1C-4E2F-9D0B-0C6F3C0E1D21")]
   public interface IMCDBControl
   {
      int ImageSize();
      bool EraseDisc(bool quickErase);
      void SetDeviceSpeed(int readSpeed, int writeSpeed);
      int WriteSpeed();
      int ReadSpeed();
      int BlocksWritten();
      int DeviceBufferSize();
      int DeviceBufferPosition();
      int CachePosition();
      int SmartReferencesProgress();
      int VerifyDataSize();
      int VerifyProgress();
      int SmartReferencesSize();
      bool ImportSession(Int16 sessionNo, string destinationDir);
      int FreeBlocksOnDisc();
      int TotalBlocksOnDisc();
      int CreateSmartReference(string referenceToFile, string destinationDir, string longFileName, string shortFileName);
      int FilesCount();
      string SourcePath(int fileId);
      string FileName(int fileId);
      int FileSize(int fileId);
      double FileSizeInDouble(int fileId);
      string ReadVolumeLabelOfDisc(Int16 sessionNo);
      bool BootImage(string imageFile);
      int DirsCount();
      string DirName(int fileId);
      bool IsDirectory(int fileId);
      string DestinationPath(int fileId);
      void EnableSorting();
      void DisableSorting();
      void AbortOperation();
      void ClearAll();
      int InsertFile(string destinationPath, string fileName);
      int CreateDir(string destinationPath, string dirName);
      int InsertDir(string destinationPath, string dirName, string filesSpecs, bool recursive, bool savePath);
      Int16 DiscIs();
      int Prepare();
      bool InitializeASPI(bool dontUseInternalASPI, string wnASPIDLLPath, int reserved1, string reserved2);
      bool BuildISOImage(string iSOFileName);
      bool BurnISOImage(string iSOFileName);
      string DeviceName(Int16 deviceId);
      Int16 DeviceCount();
      bool DeviceCan(Int16 id);
      bool SelectDevice(Int16 deviceId);
      bool GenerateSmartReferences();
      int DeviceOperationSpeed();
      bool VerifyDisc(bool stopOnMismatch, bool fireEventOnAllFiles);
      int InsertFileWithName(string destinationPath, string fileName, string longNameOnDisc, string shortNameOnDisc);
      bool SelectDeviceByLetter(string driveLetter);
      bool LockMedium();
      bool UnlockMedium();
      bool LoadMedium();
      bool EjectMedium();
      bool Erasable();
      bool Writable();
      bool TestUnitReady();
      bool DeviceIsBurner();
      int DeviceMaxReadSpeed();
      int DeviceMaxWriteSpeed();
      int MaxWriteSpeed();
      Int16 SessionsOnDisc();
      bool Burn();
      Int16 State();
      int ErrorNumber();
      string ErrorString();
      string AuthorizationName { get; set; }
      string AuthorizationKey { get; set; }
      int CacheSize { get; set; }
      bool TestWrite { get; set; }
      int PostGapSize { get; set; }
      bool BurnProof { get; set; }
      bool PerformOPC { get; set; }
      bool FinalizeDisc { get; set; }
      string VolumeId { get; set; }
      bool JolietFS { get; set; }
      bool ReplaceFile { get; set; }
      bool UDFBridge { get; set; }
      bool SkipLongFilename { get; set; }
      string MCDBVersion { get; set; }
   }

   [Guid("5D7C9F0E-2B1A-4C3D-8E4F-A1B2C3D4E5F6")]
   public interface _IMCDBControlEvents
   {
      void OnWriteDone(short deviceId, bool failed);
      void OnEraseDone(short deviceId, bool failed);
      void OnVerifyDone(short deviceId, int fileId, bool failed);
      void OnSmartReferencesGenDone(bool failed, int savedBytes);
   }

   [Guid("920109cd-79c7-44d6-aaf1-524615cb3ee2")]
   [ProgId("MCDBXLib.MCDBControl")]
   public class MCDBControlClass : IMCDBControl, IConnectionPointContainer, IConnectionPoint
   {
      private const int BlockSize = 2048;
      private const int DvdBlocks = 2295104;
      private const double SpeedStep = 176.46;
      // A drive spins up and writes its lead-in first: no operation ends sooner than this (the
      // program sets its "Burning..." status after Burn returns).
      private const int LeadInMilliseconds = 1500;

      private class Entry
      {
         public string Destination;
         public string Source;
      }

      private readonly List<Entry> entries = new List<Entry>();
      private readonly Dictionary<int, _IMCDBControlEvents> sinks = new Dictionary<int, _IMCDBControlEvents>();
      private int nextCookie;
      private volatile short state;
      private volatile bool abort;
      private long bytesDone;
      private int writeSpeed = (int)(SpeedStep * 16);
      private string error = "";
      private readonly SynchronizationContext owner = SynchronizationContext.Current;

      public string AuthorizationName { get; set; }
      public string AuthorizationKey { get; set; }
      public int CacheSize { get; set; }
      /// <summary>
      /// Stored only: Burn copies the files all the same, where a real test write leaves the disc
      /// unwritten.
      /// </summary>
      public bool TestWrite { get; set; }
      public int PostGapSize { get; set; }
      public bool BurnProof { get; set; }
      public bool PerformOPC { get; set; }
      public bool FinalizeDisc { get; set; }
      public string VolumeId { get; set; }
      public bool JolietFS { get; set; }
      public bool ReplaceFile { get; set; }
      public bool UDFBridge { get; set; }
      public bool SkipLongFilename { get; set; }
      public string MCDBVersion { get; set; }

      /// <summary>The folder that holds the disc's contents.</summary>
      private static string Disc
      {
         get
         {
            string folder = Environment.GetEnvironmentVariable("BURNER_DISC_FOLDER");
            folder = string.IsNullOrEmpty(folder) ? Path.Combine(Path.GetTempPath(), "BurnerDisc") : folder;
            Directory.CreateDirectory(folder);
            return folder;
         }
      }

      private static string OnDisc(string path)
      {
         return Path.Combine(Disc, path.Replace('\\', '/').Trim('/'));
      }

      private static string Join(string destination, string name)
      {
         return destination.TrimEnd('\\') + "\\" + name;
      }

      private static long DiscBytes()
      {
         return Directory.GetFiles(Disc, "*", SearchOption.AllDirectories).Sum(f => new FileInfo(f).Length);
      }

      // Device and disc
      public short DeviceCount() { return 1; }
      /// <summary>
      /// One fixed drive for any id, where the real control names each drive the system has.
      /// </summary>
      public string DeviceName(short deviceId) { return "0,Z: Stand-in DVD-RW burner"; }
      public bool SelectDevice(short deviceId) { return deviceId == 0; }
      public bool SelectDeviceByLetter(string driveLetter) { return driveLetter.StartsWith("Z", StringComparison.OrdinalIgnoreCase); }
      /// <summary>
      /// Every capability for any id, where the real control reports what the drive can do.
      /// </summary>
      public bool DeviceCan(short id) { return true; }
      public bool DeviceIsBurner() { return true; }
      public bool TestUnitReady() { return Directory.Exists(Disc); }
      public bool Writable() { return true; }
      public bool Erasable() { return true; }
      /// <summary>
      /// A fixed medium type whatever the folder holds, where the real control reads the loaded
      /// medium.
      /// </summary>
      public short DiscIs() { return 5; }
      public short SessionsOnDisc() { return (short)(Directory.EnumerateFileSystemEntries(Disc).Any() ? 1 : 0); }
      public int TotalBlocksOnDisc() { return DvdBlocks; }
      public int FreeBlocksOnDisc() { return DvdBlocks - (int)(DiscBytes() / BlockSize); }
      public string ReadVolumeLabelOfDisc(short sessionNo) { return VolumeId ?? ""; }
      /// <summary>
      /// These four touch no drive and always report success, where the real control locks, loads
      /// and ejects the tray.
      /// </summary>
      public bool LockMedium() { return true; }
      public bool UnlockMedium() { return true; }
      public bool LoadMedium() { return true; }
      public bool EjectMedium() { return true; }
      public bool InitializeASPI(bool dontUseInternalASPI, string wnASPIDLLPath, int reserved1, string reserved2) { return true; }

      // Speeds, in KB/s
      public int MaxWriteSpeed() { return (int)(SpeedStep * 16); }
      public int DeviceMaxWriteSpeed() { return MaxWriteSpeed(); }
      public int DeviceMaxReadSpeed() { return MaxWriteSpeed(); }
      // A drive writes no slower than 1x (SpeedStep KB/s): slower requests get that.
      public void SetDeviceSpeed(int readSpeed, int writeSpeed) { this.writeSpeed = Math.Max((int)SpeedStep, Math.Min(writeSpeed, MaxWriteSpeed())); }
      public int WriteSpeed() { return writeSpeed; }
      public int ReadSpeed() { return MaxWriteSpeed(); }
      public int DeviceOperationSpeed() { return writeSpeed; }
      public int DeviceBufferSize() { return 0; }
      public int DeviceBufferPosition() { return 0; }
      public int CachePosition() { return 0; }

      // The staged image
      public void ClearAll() { entries.Clear(); }
      public void EnableSorting() { }
      public void DisableSorting() { }

      /// <summary>
      /// Imports nothing and only tells whether the folder holds anything, where the real control
      /// brings that session's files into the image.
      /// </summary>
      public bool ImportSession(short sessionNo, string destinationDir)
      {
         return SessionsOnDisc() > 0;
      }

      public int CreateDir(string destinationPath, string dirName)
      {
         entries.Add(new Entry { Destination = Join(destinationPath, dirName) });
         return entries.Count - 1;
      }

      public int InsertFile(string destinationPath, string fileName)
      {
         return InsertFileWithName(destinationPath, fileName, Path.GetFileName(fileName.Replace('\\', '/')), null);
      }

      /// <summary>
      /// shortNameOnDisc is ignored, where the real control records the given short name on the
      /// disc.
      /// </summary>
      public int InsertFileWithName(string destinationPath, string fileName, string longNameOnDisc, string shortNameOnDisc)
      {
         string source = fileName.Replace('\\', '/');
         if (!File.Exists(source))
            return -1;
         entries.Add(new Entry { Destination = Join(destinationPath, longNameOnDisc), Source = source });
         return entries.Count - 1;
      }

      public int InsertDir(string destinationPath, string dirName, string filesSpecs, bool recursive, bool savePath)
      {
         string source = dirName.Replace('\\', '/').TrimEnd('/');
         if (!Directory.Exists(source))
            return -1;
         string root = savePath ? Join(destinationPath, Path.GetFileName(source)) : destinationPath;
         SearchOption option = recursive ? SearchOption.AllDirectories : SearchOption.TopDirectoryOnly;
         foreach (string file in Directory.GetFiles(source, filesSpecs, option))
         {
            string relative = file.Substring(source.Length + 1).Replace('/', '\\');
            entries.Add(new Entry { Destination = Join(root, relative), Source = file });
         }
         return entries.Count - 1;
      }

      public int FilesCount() { return entries.Count(e => e.Source != null); }
      public int DirsCount() { return entries.Count(e => e.Source == null); }
      public bool IsDirectory(int fileId) { return entries[fileId].Source == null; }
      public string SourcePath(int fileId) { return entries[fileId].Source; }
      public string DestinationPath(int fileId) { return entries[fileId].Destination; }
      public string FileName(int fileId) { return Path.GetFileName(entries[fileId].Destination.Replace('\\', '/')); }
      public string DirName(int fileId) { return FileName(fileId); }
      public int FileSize(int fileId) { return (int)FileSizeInDouble(fileId); }
      public double FileSizeInDouble(int fileId) { return IsDirectory(fileId) ? 0 : new FileInfo(entries[fileId].Source).Length; }

      public int Prepare()
      {
         return ImageSize();
      }

      public int ImageSize()
      {
         long bytes = entries.Where(e => e.Source != null).Sum(e => new FileInfo(e.Source).Length);
         return (int)((bytes + BlockSize - 1) / BlockSize);
      }

      /// <summary>
      /// Boot and ISO images are unsupported: these three always fail, where the real control makes
      /// bootable discs and builds and burns ISO images.
      /// </summary>
      public bool BootImage(string imageFile) { return false; }
      public bool BuildISOImage(string iSOFileName) { return false; }
      public bool BurnISOImage(string iSOFileName) { return false; }
      public bool GenerateSmartReferences() { return false; }
      public int CreateSmartReference(string referenceToFile, string destinationDir, string longFileName, string shortFileName) { return -1; }
      public int SmartReferencesProgress() { return 0; }
      public int SmartReferencesSize() { return 0; }

      // Operations: each runs on its own thread, with State 1 (writing) or 9 (verifying)
      public short State() { return state; }
      public int BlocksWritten() { return state == 1 ? (int)(Interlocked.Read(ref bytesDone) / BlockSize) : 0; }
      public int VerifyProgress() { return state == 9 ? (int)(Interlocked.Read(ref bytesDone) / BlockSize) : 0; }
      public int VerifyDataSize() { return ImageSize(); }
      public int ErrorNumber() { return error.Length == 0 ? 0 : 1; }
      public string ErrorString() { return error; }

      /// <summary>
      /// Copies into the disc folder instead of writing a medium; each chunk then sleeps read /
      /// writeSpeed ms, so 65536 bytes at 2823 wait 23 ms.
      /// </summary>
      public bool Burn()
      {
         return Start(1, () =>
         {
            foreach (Entry entry in entries.ToList())
            {
               string target = OnDisc(entry.Destination);
               if (entry.Source == null)
               {
                  Directory.CreateDirectory(target);
                  continue;
               }
               Directory.CreateDirectory(Path.GetDirectoryName(target));
               using (FileStream from = File.OpenRead(entry.Source))
               using (FileStream to = File.Create(target))
               {
                  byte[] buffer = new byte[64 * 1024];
                  int read;
                  while ((read = from.Read(buffer, 0, buffer.Length)) > 0)
                  {
                     if (abort)
                        return false;
                     to.Write(buffer, 0, read);
                     Interlocked.Add(ref bytesDone, read);
                     Thread.Sleep(read / writeSpeed);
                  }
               }
            }
            return true;
         }, (sink, failed) => sink.OnWriteDone(0, failed));
      }

      /// <summary>
      /// Compares each folder copy byte by byte with its source instead of reading a medium;
      /// fireEventOnAllFiles is ignored, so one event with fileId -1 ends the run.
      /// </summary>
      public bool VerifyDisc(bool stopOnMismatch, bool fireEventOnAllFiles)
      {
         return Start(9, () =>
         {
            bool same = true;
            foreach (Entry entry in entries.Where(e => e.Source != null).ToList())
            {
               if (abort)
                  return false;
               string target = OnDisc(entry.Destination);
               same &= File.Exists(target) && File.ReadAllBytes(target).SequenceEqual(File.ReadAllBytes(entry.Source));
               Interlocked.Add(ref bytesDone, new FileInfo(entry.Source).Length);
               if (!same && stopOnMismatch)
                  break;
            }
            if (!same)
               error = "Verification failed";
            return same;
         }, (sink, failed) => sink.OnVerifyDone(0, -1, failed));
      }

      /// <summary>
      /// quickErase is ignored: the folder is emptied right after the lead-in, where a real full
      /// erase blanks the whole medium and takes longer than a quick one.
      /// </summary>
      public bool EraseDisc(bool quickErase)
      {
         return Start(1, () =>
         {
            foreach (string path in Directory.GetDirectories(Disc))
               Directory.Delete(path, true);
            foreach (string path in Directory.GetFiles(Disc))
               File.Delete(path);
            return true;
         }, (sink, failed) => sink.OnEraseDone(0, failed));
      }

      public void AbortOperation()
      {
         abort = state != 0;
      }

      private bool Start(short operation, Func<bool> work, Action<_IMCDBControlEvents, bool> done)
      {
         if (state != 0)
            return false;
         error = "";
         abort = false;
         Interlocked.Exchange(ref bytesDone, 0);
         state = operation;
         new Thread(() =>
         {
            bool ok;
            try
            {
               Thread.Sleep(LeadInMilliseconds);
               ok = work();
            }
            catch (Exception ex)
            {
               error = ex.Message;
               ok = false;
            }
            if (abort)
               error = "Aborted by user";
            state = 0;
            // Like a COM control's events, they reach the sinks on the thread that made the control.
            SendOrPostCallback raise = _ =>
            {
               foreach (_IMCDBControlEvents sink in sinks.Values.ToList())
                  done(sink, !ok);
            };
            if (owner != null)
               owner.Post(raise, null);
            else
               raise(null);
         }) { IsBackground = true }.Start();
         return true;
      }

      // The outgoing event interface, as a COM connection point
      void IConnectionPointContainer.EnumConnectionPoints(out IEnumConnectionPoints ppEnum) { ppEnum = null; }

      void IConnectionPointContainer.FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP)
      {
         ppCP = riid == typeof(_IMCDBControlEvents).GUID ? this : null;
      }

      void IConnectionPoint.GetConnectionInterface(out Guid pIID) { pIID = typeof(_IMCDBControlEvents).GUID; }
      void IConnectionPoint.GetConnectionPointContainer(out IConnectionPointContainer ppCPC) { ppCPC = this; }
      void IConnectionPoint.EnumConnections(out IEnumConnections ppEnum) { ppEnum = null; }

      void IConnectionPoint.Advise(object pUnkSink, out int pdwCookie)
      {
         pdwCookie = ++nextCookie;
         sinks[pdwCookie] = (_IMCDBControlEvents)pUnkSink;
      }

      void IConnectionPoint.Unadvise(int dwCookie) { sinks.Remove(dwCookie); }
   }
}
