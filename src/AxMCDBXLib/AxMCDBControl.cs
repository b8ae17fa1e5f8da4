/*
 * Wraps a COM ActiveX control as a Windows Forms control so managed code can set its options,
 * build and query a file list, drive devices and receive completion events. AxHost creates the COM
 * instance from the class id given to the base constructor, then calls AttachInterfaces, which
 * casts the instance to MCDBXLib.IMCDBControl and keeps it in ocx. Every property accessor and
 * method checks ocx first and throws InvalidActiveXStateException when it is null; otherwise it
 * forwards the call and returns the control's result unchanged. CreateSink then connects an
 * AxMCDBControlEventMulticaster to the control's _IMCDBControlEvents connection point, and the
 * multicaster calls back into the internal Raise methods that fire the four public events, while
 * DetachSink breaks that link.
 */
using System;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace AxMCDBXLib 
{
   /// <summary>
   /// Marks the COM class this wrapper hosts; the constructor passes the same id, without braces,
   /// to AxHost, which creates the instance from it.
   /// </summary>
   [AxHost.ClsidAttribute("{920109cd-79c7-44d6-aaf1-524615cb3ee2}")]
   [DesignTimeVisible(true)]
   [DefaultEvent("OnWriteDone")]
   public class AxMCDBControl : AxHost 
   {
      /// <summary>
      /// Typed interface to the live COM instance. It is null until AttachInterfaces succeeds and
      /// stays null if the cast there fails, in which case every member below throws
      /// InvalidActiveXStateException.
      /// </summary>
      private MCDBXLib.IMCDBControl ocx;
      /// <summary>
      /// Sink object handed to the control's connection point in CreateSink; it holds a reference
      /// back to this wrapper so that forwarded events reach the Raise methods.
      /// </summary>
      private AxMCDBControlEventMulticaster eventMulticaster;
      /// <summary>
      /// Connection returned when the sink is registered, which DetachSink disconnects through; it
      /// stays null if registration in CreateSink threw.
      /// </summary>
      private AxHost.ConnectionPointCookie cookie;

      /// <summary>
      /// The class id string lets AxHost create the COM instance; no typed interface or event sink
      /// exists yet, since AttachInterfaces and CreateSink set those up later.
      /// </summary>
      public AxMCDBControl()
            : base("920109cd-79c7-44d6-aaf1-524615cb3ee2") 
      {
      }

      /// <summary>
      /// Hidden from designer serialization, so generated setup code never assigns this property;
      /// it has to be set in code once the control exists, because before AttachInterfaces runs ocx
      /// is null and the setter throws. The same holds for every property below, and each DispId
      /// from 1 to 14 gives the COM dispatch id of the matching member.
      /// </summary>
      [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
      [DispId(1)]
      public virtual string AuthorizationName
      {
         get
         {
            // The PropertyGet kind in the exception tells the caller it was the read, not the
            // write, that found no live instance.
            if (ocx == null)
               throw new AxHost.InvalidActiveXStateException("AuthorizationName", AxHost.ActiveXInvokeKind.PropertyGet);
            return ocx.AuthorizationName;
         }
         set
         {            if (ocx == null)
               throw new AxHost.InvalidActiveXStateException("AuthorizationName", AxHost.ActiveXInvokeKind.PropertySet);
            // The wrapper does no validation of the string, null included, and passes it straight
            // to the control.
            ocx.AuthorizationName = value;
         }
      }
      [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
      [DispId(2)]
      public virtual string AuthorizationKey
      {
         get
         {
            if (ocx == null)
               throw new AxHost.InvalidActiveXStateException("AuthorizationKey", AxHost.ActiveXInvokeKind.PropertyGet);
            return ocx.AuthorizationKey;
         }
         set
         {            if (ocx == null)
               throw new AxHost.InvalidActiveXStateException("AuthorizationKey", AxHost.ActiveXInvokeKind.PropertySet);
            ocx.AuthorizationKey = value;
         }
      }
      /// <summary>
      /// Passed as a plain int in both directions; the wrapper applies no range, so a zero or
      /// negative size reaches the control unchanged.
      /// </summary>
      [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
      [DispId(3)]
      public virtual int CacheSize
      {
         get
         {
            if (ocx == null)
               throw new AxHost.InvalidActiveXStateException("CacheSize", AxHost.ActiveXInvokeKind.PropertyGet);
            return ocx.CacheSize;
         }
         set
         {            if (ocx == null)
               throw new AxHost.InvalidActiveXStateException("CacheSize", AxHost.ActiveXInvokeKind.PropertySet);
            ocx.CacheSize = value;
         }
      }
      /// <summary>
      /// Boolean options like this one are read and written straight through, and the wrapper keeps
      /// no copy, so every read asks the control again.
      /// </summary>
      [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
      [DispId(4)]
      public virtual bool TestWrite
      {
         get
         {
            if (ocx == null)
               throw new AxHost.InvalidActiveXStateException("TestWrite", AxHost.ActiveXInvokeKind.PropertyGet);
            return ocx.TestWrite;
         }
         set
         {            if (ocx == null)
               throw new AxHost.InvalidActiveXStateException("TestWrite", AxHost.ActiveXInvokeKind.PropertySet);
            ocx.TestWrite = value;
         }
      }
      /// <summary>
      /// Another int option forwarded with no bounds check or unit conversion.
      /// </summary>
      [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
      [DispId(5)]
      public virtual int PostGapSize
      {
         get
         {
            if (ocx == null)
               throw new AxHost.InvalidActiveXStateException("PostGapSize", AxHost.ActiveXInvokeKind.PropertyGet);
            return ocx.PostGapSize;
         }
         set
         {            if (ocx == null)
               throw new AxHost.InvalidActiveXStateException("PostGapSize", AxHost.ActiveXInvokeKind.PropertySet);
            ocx.PostGapSize = value;
         }
      }
      [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
      [DispId(6)]
      public virtual bool BurnProof
      {
         get
         {
            if (ocx == null)
               throw new AxHost.InvalidActiveXStateException("BurnProof", AxHost.ActiveXInvokeKind.PropertyGet);
            return ocx.BurnProof;
         }
         set
         {            if (ocx == null)
               throw new AxHost.InvalidActiveXStateException("BurnProof", AxHost.ActiveXInvokeKind.PropertySet);
            ocx.BurnProof = value;
         }
      }
      [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
      [DispId(7)]
      public virtual bool PerformOPC
      {
         get
         {
            if (ocx == null)
               throw new AxHost.InvalidActiveXStateException("PerformOPC", AxHost.ActiveXInvokeKind.PropertyGet);
            return ocx.PerformOPC;
         }
         set
         {            if (ocx == null)
               throw new AxHost.InvalidActiveXStateException("PerformOPC", AxHost.ActiveXInvokeKind.PropertySet);
            ocx.PerformOPC = value;
         }
      }
      [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
      [DispId(8)]
      public virtual bool FinalizeDisc
      {
         get
         {
            if (ocx == null)
               throw new AxHost.InvalidActiveXStateException("FinalizeDisc", AxHost.ActiveXInvokeKind.PropertyGet);
            return ocx.FinalizeDisc;
         }
         set
         {            if (ocx == null)
               throw new AxHost.InvalidActiveXStateException("FinalizeDisc", AxHost.ActiveXInvokeKind.PropertySet);
            ocx.FinalizeDisc = value;
         }
      }
      /// <summary>
      /// A string option forwarded as is; the wrapper imposes no length or character limit on it.
      /// </summary>
      [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
      [DispId(9)]
      public virtual string VolumeId
      {
         get
         {
            if (ocx == null)
               throw new AxHost.InvalidActiveXStateException("VolumeId", AxHost.ActiveXInvokeKind.PropertyGet);
            return ocx.VolumeId;
         }
         set
         {            if (ocx == null)
               throw new AxHost.InvalidActiveXStateException("VolumeId", AxHost.ActiveXInvokeKind.PropertySet);
            ocx.VolumeId = value;
         }
      }
      [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
      [DispId(10)]
      public virtual bool JolietFS
      {
         get
         {
            if (ocx == null)
               throw new AxHost.InvalidActiveXStateException("JolietFS", AxHost.ActiveXInvokeKind.PropertyGet);
            return ocx.JolietFS;
         }
         set
         {            if (ocx == null)
               throw new AxHost.InvalidActiveXStateException("JolietFS", AxHost.ActiveXInvokeKind.PropertySet);
            ocx.JolietFS = value;
         }
      }
      [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
      [DispId(11)]
      public virtual bool ReplaceFile
      {
         get
         {
            if (ocx == null)
               throw new AxHost.InvalidActiveXStateException("ReplaceFile", AxHost.ActiveXInvokeKind.PropertyGet);
            return ocx.ReplaceFile;
         }
         set
         {            if (ocx == null)
               throw new AxHost.InvalidActiveXStateException("ReplaceFile", AxHost.ActiveXInvokeKind.PropertySet);
            ocx.ReplaceFile = value;
         }
      }
      [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
      [DispId(12)]
      public virtual bool UDFBridge
      {
         get
         {
            if (ocx == null)
               throw new AxHost.InvalidActiveXStateException("UDFBridge", AxHost.ActiveXInvokeKind.PropertyGet);
            return ocx.UDFBridge;
         }
         set
         {            if (ocx == null)
               throw new AxHost.InvalidActiveXStateException("UDFBridge", AxHost.ActiveXInvokeKind.PropertySet);
            ocx.UDFBridge = value;
         }
      }
      [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
      [DispId(13)]
      public virtual bool SkipLongFilename
      {
         get
         {
            if (ocx == null)
               throw new AxHost.InvalidActiveXStateException("SkipLongFilename", AxHost.ActiveXInvokeKind.PropertyGet);
            return ocx.SkipLongFilename;
         }
         set
         {            if (ocx == null)
               throw new AxHost.InvalidActiveXStateException("SkipLongFilename", AxHost.ActiveXInvokeKind.PropertySet);
            ocx.SkipLongFilename = value;
         }
      }
      [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
      [DispId(14)]
      public virtual string MCDBVersion
      {
         get
         {
            if (ocx == null)
               throw new AxHost.InvalidActiveXStateException("MCDBVersion", AxHost.ActiveXInvokeKind.PropertyGet);
            return ocx.MCDBVersion;
         }
         set
         {            if (ocx == null)
               throw new AxHost.InvalidActiveXStateException("MCDBVersion", AxHost.ActiveXInvokeKind.PropertySet);
            ocx.MCDBVersion = value;
         }
      }

      /// <summary>
      /// These events fire only from the Raise methods at the end of the class, and handlers
      /// receive whatever sender and event object the multicaster passes on.
      /// </summary>
      public event _IMCDBControlEvents_OnWriteDoneEventHandler OnWriteDone;
      public event _IMCDBControlEvents_OnEraseDoneEventHandler OnEraseDone;
      public event _IMCDBControlEvents_OnVerifyDoneEventHandler OnVerifyDone;
      public event _IMCDBControlEvents_OnSmartReferencesGenDoneEventHandler OnSmartReferencesGenDone;

      /// <summary>
      /// Every method from here on has the same shape: check ocx, throw with the MethodInvoke kind
      /// if it is null, else call the control and return its result. Only the arguments and return
      /// types differ.
      /// </summary>
      public virtual int ImageSize()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("ImageSize", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.ImageSize();
      }

      /// <summary>
      /// quickErase is passed through unchanged, and the bool result is the control's own.
      /// </summary>
      public virtual bool EraseDisc(bool quickErase)
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("EraseDisc", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.EraseDisc(quickErase);
      }

      /// <summary>
      /// Both speeds go to the control in the given order, read first then write, with no check
      /// that they are positive or within what MaxWriteSpeed or DeviceMaxReadSpeed report.
      /// </summary>
      public virtual void SetDeviceSpeed(int readSpeed, int writeSpeed)
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("SetDeviceSpeed", AxHost.ActiveXInvokeKind.MethodInvoke);

         ocx.SetDeviceSpeed(readSpeed, writeSpeed);
      }

      /// <summary>
      /// Paired with ReadSpeed below; the wrapper holds no speed state of its own, so each call
      /// reads from the control.
      /// </summary>
      public virtual int WriteSpeed()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("WriteSpeed", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.WriteSpeed();
      }

      public virtual int ReadSpeed()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("ReadSpeed", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.ReadSpeed();
      }

      /// <summary>
      /// BlocksWritten, the buffer and cache position methods and the progress and size queries
      /// below each return a fresh int from the control on every call; a caller polling them gets
      /// no caching or smoothing from the wrapper.
      /// </summary>
      public virtual int BlocksWritten()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("BlocksWritten", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.BlocksWritten();
      }

      public virtual int DeviceBufferSize()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("DeviceBufferSize", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.DeviceBufferSize();
      }

      public virtual int DeviceBufferPosition()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("DeviceBufferPosition", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.DeviceBufferPosition();
      }

      public virtual int CachePosition()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("CachePosition", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.CachePosition();
      }

      public virtual int SmartReferencesProgress()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("SmartReferencesProgress", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.SmartReferencesProgress();
      }

      public virtual int VerifyDataSize()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("VerifyDataSize", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.VerifyDataSize();
      }

      public virtual int VerifyProgress()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("VerifyProgress", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.VerifyProgress();
      }

      public virtual int SmartReferencesSize()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("SmartReferencesSize", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.SmartReferencesSize();
      }

      /// <summary>
      /// sessionNo is Int16, so a caller holding an int session number must narrow it, and values
      /// above 32767 cannot be expressed.
      /// </summary>
      public virtual bool ImportSession(Int16 sessionNo, string destinationDir)
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("ImportSession", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.ImportSession(sessionNo, destinationDir);
      }

      /// <summary>
      /// FreeBlocksOnDisc and TotalBlocksOnDisc are separate calls, so a used-block figure worked
      /// out as total minus free, for example 1000 minus 250 giving 750, comes from two reads that
      /// are not taken together.
      /// </summary>
      public virtual int FreeBlocksOnDisc()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("FreeBlocksOnDisc", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.FreeBlocksOnDisc();
      }

      public virtual int TotalBlocksOnDisc()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("TotalBlocksOnDisc", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.TotalBlocksOnDisc();
      }

      /// <summary>
      /// All four strings are forwarded in order; swapping longFileName and shortFileName would
      /// still compile but would send each name to the wrong parameter of the control.
      /// </summary>
      public virtual int CreateSmartReference(string referenceToFile, string destinationDir, string longFileName, 
            string shortFileName)
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("CreateSmartReference", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.CreateSmartReference(referenceToFile, destinationDir, longFileName, shortFileName);
      }

      /// <summary>
      /// FilesCount, like DirsCount, returns the control's count, and the methods below that take
      /// fileId accept any int without checking it against this count.
      /// </summary>
      public virtual int FilesCount()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("FilesCount", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.FilesCount();
      }

      /// <summary>
      /// fileId is passed unchanged, so an id outside the range FilesCount implies reaches the
      /// control exactly as given.
      /// </summary>
      public virtual string SourcePath(int fileId)
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("SourcePath", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.SourcePath(fileId);
      }

      public virtual string FileName(int fileId)
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("FileName", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.FileName(fileId);
      }

      /// <summary>
      /// The int return tops out at 2147483647, so a size past that cannot be carried here, whereas
      /// FileSizeInDouble returns a double for the same fileId.
      /// </summary>
      public virtual int FileSize(int fileId)
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("FileSize", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.FileSize(fileId);
      }

      /// <summary>
      /// Returns the control's double value unchanged.
      /// </summary>
      public virtual double FileSizeInDouble(int fileId)
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("FileSizeInDouble", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.FileSizeInDouble(fileId);
      }

      /// <summary>
      /// Takes the same Int16 session number type as ImportSession.
      /// </summary>
      public virtual string ReadVolumeLabelOfDisc(Int16 sessionNo)
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("ReadVolumeLabelOfDisc", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.ReadVolumeLabelOfDisc(sessionNo);
      }

      /// <summary>
      /// The image path is forwarded without checking that the file exists.
      /// </summary>
      public virtual bool BootImage(string imageFile)
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("BootImage", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.BootImage(imageFile);
      }

      public virtual int DirsCount()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("DirsCount", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.DirsCount();
      }

      /// <summary>
      /// The parameter is named fileId here too and is forwarded unchanged.
      /// </summary>
      public virtual string DirName(int fileId)
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("DirName", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.DirName(fileId);
      }

      public virtual bool IsDirectory(int fileId)
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("IsDirectory", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.IsDirectory(fileId);
      }

      public virtual string DestinationPath(int fileId)
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("DestinationPath", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.DestinationPath(fileId);
      }

      /// <summary>
      /// Returns nothing, so no result from the control reaches the caller; the same applies to
      /// DisableSorting.
      /// </summary>
      public virtual void EnableSorting()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("EnableSorting", AxHost.ActiveXInvokeKind.MethodInvoke);

         ocx.EnableSorting();
      }

      public virtual void DisableSorting()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("DisableSorting", AxHost.ActiveXInvokeKind.MethodInvoke);

         ocx.DisableSorting();
      }

      /// <summary>
      /// Also guarded by the ocx check, so calling it before the instance exists throws rather than
      /// doing nothing.
      /// </summary>
      public virtual void AbortOperation()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("AbortOperation", AxHost.ActiveXInvokeKind.MethodInvoke);

         ocx.AbortOperation();
      }

      /// <summary>
      /// Forwards with no arguments; the wrapper holds no file list of its own, so nothing on this
      /// side needs resetting.
      /// </summary>
      public virtual void ClearAll()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("ClearAll", AxHost.ActiveXInvokeKind.MethodInvoke);

         ocx.ClearAll();
      }

      /// <summary>
      /// Argument order is destination first, then the file name, and the int result is returned
      /// just as the control gives it.
      /// </summary>
      public virtual int InsertFile(string destinationPath, string fileName)
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("InsertFile", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.InsertFile(destinationPath, fileName);
      }

      public virtual int CreateDir(string destinationPath, string dirName)
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("CreateDir", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.CreateDir(destinationPath, dirName);
      }

      /// <summary>
      /// filesSpecs, recursive and savePath go to the control together with the two paths; the
      /// wrapper does not expand wildcards or walk directories itself.
      /// </summary>
      public virtual int InsertDir(string destinationPath, string dirName, string filesSpecs, bool recursive, 
            bool savePath)
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("InsertDir", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.InsertDir(destinationPath, dirName, filesSpecs, recursive, savePath);
      }

      /// <summary>
      /// The Int16 result is not mapped to any enum, so callers compare raw numbers.
      /// </summary>
      public virtual Int16 DiscIs()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("DiscIs", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.DiscIs();
      }

      /// <summary>
      /// The int result is returned without interpretation.
      /// </summary>
      public virtual int Prepare()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("Prepare", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.Prepare();
      }

      /// <summary>
      /// reserved1 and reserved2 are forwarded like the real arguments; the wrapper does not fill
      /// them in, so callers have to supply values.
      /// </summary>
      public virtual bool InitializeASPI(bool dontUseInternalASPI, string wnASPIDLLPath, int reserved1, string reserved2)
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("InitializeASPI", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.InitializeASPI(dontUseInternalASPI, wnASPIDLLPath, reserved1, reserved2);
      }

      /// <summary>
      /// BuildISOImage and BurnISOImage each take a single file name and return the control's bool.
      /// </summary>
      public virtual bool BuildISOImage(string iSOFileName)
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("BuildISOImage", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.BuildISOImage(iSOFileName);
      }

      public virtual bool BurnISOImage(string iSOFileName)
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("BurnISOImage", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.BurnISOImage(iSOFileName);
      }

      /// <summary>
      /// deviceId is Int16 here and in SelectDevice, matching the Int16 type DeviceCount returns.
      /// </summary>
      public virtual string DeviceName(Int16 deviceId)
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("DeviceName", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.DeviceName(deviceId);
      }

      public virtual Int16 DeviceCount()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("DeviceCount", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.DeviceCount();
      }

      /// <summary>
      /// The parameter is named id rather than deviceId but has the same Int16 type and is passed
      /// unchanged.
      /// </summary>
      public virtual bool DeviceCan(Int16 id)
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("DeviceCan", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.DeviceCan(id);
      }

      public virtual bool SelectDevice(Int16 deviceId)
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("SelectDevice", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.SelectDevice(deviceId);
      }

      public virtual bool GenerateSmartReferences()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("GenerateSmartReferences", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.GenerateSmartReferences();
      }

      public virtual int DeviceOperationSpeed()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("DeviceOperationSpeed", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.DeviceOperationSpeed();
      }

      public virtual bool VerifyDisc(bool stopOnMismatch, bool fireEventOnAllFiles)
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("VerifyDisc", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.VerifyDisc(stopOnMismatch, fireEventOnAllFiles);
      }

      public virtual int InsertFileWithName(string destinationPath, string fileName, string longNameOnDisc, 
            string shortNameOnDisc)
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("InsertFileWithName", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.InsertFileWithName(destinationPath, fileName, longNameOnDisc, shortNameOnDisc);
      }

      /// <summary>
      /// driveLetter is a string, not a char, and the wrapper does not check its length or format.
      /// </summary>
      public virtual bool SelectDeviceByLetter(string driveLetter)
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("SelectDeviceByLetter", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.SelectDeviceByLetter(driveLetter);
      }

      /// <summary>
      /// LockMedium, UnlockMedium, LoadMedium and EjectMedium are independent forwards; the wrapper
      /// keeps no lock state, so pairing a lock with an unlock is up to the caller.
      /// </summary>
      public virtual bool LockMedium()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("LockMedium", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.LockMedium();
      }

      public virtual bool UnlockMedium()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("UnlockMedium", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.UnlockMedium();
      }

      public virtual bool LoadMedium()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("LoadMedium", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.LoadMedium();
      }

      public virtual bool EjectMedium()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("EjectMedium", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.EjectMedium();
      }

      /// <summary>
      /// Erasable, Writable and TestUnitReady are each a fresh call to the control, with nothing
      /// remembered between calls.
      /// </summary>
      public virtual bool Erasable()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("Erasable", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.Erasable();
      }

      public virtual bool Writable()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("Writable", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.Writable();
      }

      public virtual bool TestUnitReady()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("TestUnitReady", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.TestUnitReady();
      }

      public virtual bool DeviceIsBurner()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("DeviceIsBurner", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.DeviceIsBurner();
      }

      public virtual int DeviceMaxReadSpeed()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("DeviceMaxReadSpeed", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.DeviceMaxReadSpeed();
      }

      /// <summary>
      /// Same forward as the rest; only the exception construction is split across two lines.
      /// </summary>
      public virtual int DeviceMaxWriteSpeed()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("DeviceMaxWriteSpeed", 
                  AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.DeviceMaxWriteSpeed();
      }

      public virtual int MaxWriteSpeed()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("MaxWriteSpeed", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.MaxWriteSpeed();
      }

      public virtual Int16 SessionsOnDisc()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("SessionsOnDisc", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.SessionsOnDisc();
      }

      /// <summary>
      /// Burn returns the control's bool directly.
      /// </summary>
      public virtual bool Burn()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("Burn", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.Burn();
      }

      /// <summary>
      /// Returns an Int16 rather than an enum; like DiscIs, its numbers are passed on raw.
      /// </summary>
      public virtual Int16 State()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("State", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.State();
      }

      /// <summary>
      /// ErrorNumber and ErrorString are separate calls, each checked and forwarded on its own.
      /// </summary>
      public virtual int ErrorNumber()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("ErrorNumber", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.ErrorNumber();
      }

      public virtual string ErrorString()
      {
         if (ocx == null)
            throw new AxHost.InvalidActiveXStateException("ErrorString", AxHost.ActiveXInvokeKind.MethodInvoke);

         return ocx.ErrorString();
      }

      /// <summary>
      /// AxHost calls this after AttachInterfaces, so ocx is normally set by then and is used as
      /// the event source. If construction or registration throws, the exception is caught and
      /// ignored, which leaves eventMulticaster or cookie unset and no events arriving, while the
      /// other members keep working.
      /// </summary>
      protected override void CreateSink()
      {
         // Create the event multi-caster and connect it to the ActiveX control
         try
         {
            eventMulticaster = new AxMCDBControlEventMulticaster(this);
            // The multicaster is created first because the cookie constructor registers it
            // straight away with the connection point of ocx.
            cookie = new AxHost.ConnectionPointCookie(ocx, eventMulticaster, typeof(MCDBXLib._IMCDBControlEvents));
         }
         catch (Exception )
         {
         }
      }

      /// <summary>
      /// Reverses CreateSink through the cookie. Any exception, including the one raised by calling
      /// Disconnect when cookie was never set, is caught, so teardown does not fail here.
      /// </summary>
      protected override void DetachSink()
      {
         // Disconnect the event multi-caster from the ActiveX control
         try
         {
            cookie.Disconnect();
         }
         catch (Exception )
         {
         }
      }

      /// <summary>
      /// AxHost calls this once the COM instance exists; GetOcx returns it, and the cast picks out
      /// the typed interface every member relies on.
      /// </summary>
      protected override void AttachInterfaces()
      {
         try
         {
            // If the instance does not support IMCDBControl the cast throws, the catch below drops
            // the exception, and ocx stays null.
            ocx = (MCDBXLib.IMCDBControl)GetOcx();
         }
         catch (Exception )
         {
         }
      }

      /// <summary>
      /// Called by the multicaster; the null check skips the call when no handler is attached, so
      /// an event with no subscribers is simply dropped.
      /// </summary>
      internal void RaiseOnOnWriteDone(object sender, _IMCDBControlEvents_OnWriteDoneEvent e)
      {
         if (OnWriteDone != null) 
            OnWriteDone(sender, e);
      }
      /// <summary>
      /// Same forwarding as above, for OnEraseDone.
      /// </summary>
      internal void RaiseOnOnEraseDone(object sender, _IMCDBControlEvents_OnEraseDoneEvent e)
      {
         if (OnEraseDone != null) 
            OnEraseDone(sender, e);
      }
      /// <summary>
      /// Same forwarding, for OnVerifyDone.
      /// </summary>
      internal void RaiseOnOnVerifyDone(object sender, _IMCDBControlEvents_OnVerifyDoneEvent e)
      {
         if (OnVerifyDone != null) 
            OnVerifyDone(sender, e);
      }
      /// <summary>
      /// Same forwarding, for OnSmartReferencesGenDone.
      /// </summary>
      internal void RaiseOnOnSmartReferencesGenDone(object sender, _IMCDBControlEvents_OnSmartReferencesGenDoneEvent e)
      {
         if (OnSmartReferencesGenDone != null) 
            OnSmartReferencesGenDone(sender, e);
      }
   }
}
