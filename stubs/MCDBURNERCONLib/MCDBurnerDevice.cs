// Stand-in for the second burner control's device (the COM class MCDBURNERCONLib.MCDBurner, CLSID
// 03F8C5EE-...), compiled into MCDBURNERCONLib's interop assembly beside its [ComImport] class, which the
// COM-hosting stand-in skips. It plays the control's dispatch interface on the burner device of
// stubs/MCDBXLib (staged files burnt into BURNER_DISC_FOLDER, drive Z:) and raises the control's
// write-done and erase-done events through its connection point.
using System;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using MCDBXLib;

namespace MCDBURNERCONLib
{
   [Guid("03F8C5EE-1B04-4BAB-A82E-B8CF7BED05ED")]
   public class MCDBurnerDevice : _DMCDBurner, IConnectionPointContainer, IConnectionPoint
   {
      private readonly MCDBControlClass device = new MCDBControlClass();

      /// <summary>Hands the device's events on to one advised _DMCDBurnerEvents sink.</summary>
      private class Relay : _IMCDBControlEvents
      {
         public _DMCDBurnerEvents Sink;
         public void OnWriteDone(short deviceId, bool failed) { Sink.OnWriteDone(failed); }
         public void OnEraseDone(short deviceId, bool failed) { Sink.OnEraseDone(failed); }
         public void OnVerifyDone(short deviceId, int fileId, bool failed) { }
         public void OnSmartReferencesGenDone(bool failed, int savedBytes) { }
      }

      // Properties
      public string VolumeId { get => device.VolumeId; set => device.VolumeId = value; }
      public bool Erasable { get => device.Erasable(); set => throw new NotSupportedException(); }
      public bool Writeable { get => device.Writable(); set => throw new NotSupportedException(); }
      public short DeviceMaxReadSpeed { get => (short)device.DeviceMaxReadSpeed(); set => throw new NotSupportedException(); }
      public short DeviceMaxWriteSpeed { get => (short)device.DeviceMaxWriteSpeed(); set => throw new NotSupportedException(); }
      public short MaxWriteSpeed { get => (short)device.MaxWriteSpeed(); set => throw new NotSupportedException(); }
      public short SessionsOnDisc { get => device.SessionsOnDisc(); set => throw new NotSupportedException(); }
      public int ImageSize { get => device.ImageSize(); set => throw new NotSupportedException(); }
      public int BlocksWritten { get => device.BlocksWritten(); set => throw new NotSupportedException(); }
      public short DiscIs { get => device.DiscIs(); set => throw new NotSupportedException(); }
      public int FreeBlocksOnDisc { get => device.FreeBlocksOnDisc(); set => throw new NotSupportedException(); }
      public int TotalBlocksOnDisc { get => device.TotalBlocksOnDisc(); set => throw new NotSupportedException(); }
      public int CacheSize { get => device.CacheSize; set => device.CacheSize = value; }
      public int CachePosition { get => device.CachePosition(); set => throw new NotSupportedException(); }
      /// <summary>
      /// The device ignores the read speed it is given, so setting this changes nothing, where the
      /// real control applies it.
      /// </summary>
      public short ReadSpeed { get => (short)device.ReadSpeed(); set => device.SetDeviceSpeed(value, device.WriteSpeed()); }
      public short WriteSpeed { get => (short)device.WriteSpeed(); set => device.SetDeviceSpeed(device.ReadSpeed(), value); }
      public bool TestWrite { get => device.TestWrite; set => device.TestWrite = value; }
      public bool BurnProof { get => device.BurnProof; set => device.BurnProof = value; }
      public bool PerformOPC { get => device.PerformOPC; set => device.PerformOPC = value; }
      public int DeviceBufferSize { get => device.DeviceBufferSize(); set => throw new NotSupportedException(); }
      public int DeviceBufferPosition { get => device.DeviceBufferPosition(); set => throw new NotSupportedException(); }
      public bool FinalizeDisc { get => device.FinalizeDisc; set => device.FinalizeDisc = value; }
      public short DeviceCount { get => device.DeviceCount(); set => throw new NotSupportedException(); }
      public bool JolietFileSystem { get => device.JolietFS; set => device.JolietFS = value; }
      /// <summary>
      /// Only stored here and never handed to the device, so no burn makes the disc bootable as the
      /// real control would.
      /// </summary>
      public string BootImage { get; set; }
      public bool PostGap { get; set; }
      public int ErrorNumber { get => device.ErrorNumber(); set => throw new NotSupportedException(); }
      public string ErrorString { get => device.ErrorString(); set => throw new NotSupportedException(); }
      public int State { get => device.State(); set => throw new NotSupportedException(); }
      public bool ReplaceFile { get => device.ReplaceFile; set => device.ReplaceFile = value; }
      public string MCDBVersion { get => device.MCDBVersion; set => device.MCDBVersion = value; }
      public string AuthorizationName { get => device.AuthorizationName; set => device.AuthorizationName = value; }
      public string AuthorizationKey { get => device.AuthorizationKey; set => device.AuthorizationKey = value; }
      public string get_DeviceName(short Id) { return device.DeviceName(Id); }

      // Device and medium
      public bool SelectDevice(short Id) { return device.SelectDevice(Id); }
      public bool DeviceCan(short cID) { return device.DeviceCan(cID); }
      public bool LockMedium() { return device.LockMedium(); }
      public bool UnlockMedium() { return device.UnlockMedium(); }
      public bool LoadMedium() { return device.LoadMedium(); }
      public bool EjectMedium() { return device.EjectMedium(); }
      public bool TestUnitReady() { return device.TestUnitReady(); }
      public bool DeviceIsBurner() { return device.DeviceIsBurner(); }
      /// <summary>
      /// Shows nothing, where the real control opens its about box.
      /// </summary>
      public void AboutBox() { }

      // The staged image; the W variants take the same strings by reference
      public void ClearAll() { device.ClearAll(); }
      public bool CreateDir(string dest_path, string dir_name) { return device.CreateDir(dest_path, dir_name) >= 0; }
      public bool InsertDir(string dest_path, string file_path, string file_specs, bool Recursive, bool SavePath) { return device.InsertDir(dest_path, file_path, file_specs, Recursive, SavePath) >= 0; }
      public bool InsertFile(string dest_path, string file_name) { return device.InsertFile(dest_path, file_name) >= 0; }
      public bool InsertFileWithName(string DestPath, string FileName, string LongNameOnDisc, string ShortNameOnDisc) { return device.InsertFileWithName(DestPath, FileName, LongNameOnDisc, ShortNameOnDisc) >= 0; }
      public bool InsertDirW(ref string DestPath, ref string FilePath, ref string FileSpecs, bool Recursive, bool SavePath) { return InsertDir(DestPath, FilePath, FileSpecs, Recursive, SavePath); }
      public bool CreateDirW(ref string DestPath, ref string DirName) { return CreateDir(DestPath, DirName); }
      public bool InsertFileW(ref string DestPath, ref string FileName) { return InsertFile(DestPath, FileName); }
      public bool InsertFileWithNameW(ref string DestPath, ref string FileName, ref string LongNameOnDisc, ref string ShortNameOnDisc) { return InsertFileWithName(DestPath, FileName, LongNameOnDisc, ShortNameOnDisc); }
      public void SetVolumeIDW(ref string VolumeId) { this.VolumeId = VolumeId; }
      public string GetVolumeIDW() { return VolumeId; }
      public string GetErrorStringW() { return ErrorString; }
      /// <summary>
      /// Both always throw, where the real control imports an earlier session of the disc.
      /// </summary>
      public int ImportSession(short SessionNo, string dest_dir) { throw new NotSupportedException(); }
      public int ImportSessionW(short SessionNo, ref string DestinationDirectory) { throw new NotSupportedException(); }
      public int Prepare() { return device.Prepare(); }

      // Operations: they end with OnWriteDone or OnEraseDone
      public bool Burn() { return device.Burn(); }
      public bool BurnISOImage(string FileName) { return device.BurnISOImage(FileName); }
      public bool BuildISOImage(string ISOFileName) { return device.BuildISOImage(ISOFileName); }
      public bool EraseDisc(bool Quick) { return device.EraseDisc(Quick); }
      public void AbortBurn() { device.AbortOperation(); }

      // The outgoing event interface, as a COM connection point on the device's own
      private IConnectionPoint DevicePoint
      {
         get
         {
            Guid iid = typeof(_IMCDBControlEvents).GUID;
            ((IConnectionPointContainer)device).FindConnectionPoint(ref iid, out IConnectionPoint point);
            return point;
         }
      }

      void IConnectionPointContainer.EnumConnectionPoints(out IEnumConnectionPoints ppEnum) { ppEnum = null; }

      void IConnectionPointContainer.FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP)
      {
         ppCP = riid == typeof(_DMCDBurnerEvents).GUID ? this : null;
      }

      void IConnectionPoint.GetConnectionInterface(out Guid pIID) { pIID = typeof(_DMCDBurnerEvents).GUID; }
      void IConnectionPoint.GetConnectionPointContainer(out IConnectionPointContainer ppCPC) { ppCPC = this; }
      void IConnectionPoint.EnumConnections(out IEnumConnections ppEnum) { ppEnum = null; }
      void IConnectionPoint.Advise(object pUnkSink, out int pdwCookie) { DevicePoint.Advise(new Relay { Sink = (_DMCDBurnerEvents)pUnkSink }, out pdwCookie); }
      void IConnectionPoint.Unadvise(int dwCookie) { DevicePoint.Unadvise(dwCookie); }
   }
}
