/*
 * Connects managed handlers to a COM object's two completion callbacks (erase done and write done)
 * and declares a COM-imported class that exposes the burner operations. The event provider is
 * built around the object's connection-point container and looks up the events connection point
 * lazily, on the first handler added. Each added handler gets its own sink helper, which is
 * registered with Advise, and the cookie that comes back is stored on that helper. The COM side
 * then calls the sink's OnEraseDone or OnWriteDone method, which forwards the failed flag to that
 * one delegate. Removing the last registered handler unadvises it and releases the connection
 * point, so the next add starts over.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Reflection;
using System;
using System.Collections;
namespace MCDBURNERCONLib
{
    /// <summary>
    /// The COM object calls this sink when an operation completes. Each instance carries at most
    /// one delegate, set by the add method that created it; the other delegate stays null, so that
    /// callback is ignored.
    /// </summary>
    [ClassInterfaceAttribute(ClassInterfaceType.None)]
    public sealed class _DMCDBurnerEvents_SinkHelper : _DMCDBurnerEvents
    {
        public _DMCDBurnerEvents_OnEraseDoneEventHandler m_OnEraseDoneDelegate;
        public _DMCDBurnerEvents_OnWriteDoneEventHandler m_OnWriteDoneDelegate;
        /// <summary>
        /// The cookie from Advise; Unadvise needs it to detach this particular sink.
        /// </summary>
        public int m_dwCookie;
        /// <summary>
        /// Does nothing when no erase handler is attached, which is the case for sinks created by
        /// add_OnWriteDone.
        /// </summary>
        public void OnEraseDone(bool failed)
        {
            if (null != m_OnEraseDoneDelegate) m_OnEraseDoneDelegate(failed);
            return;
        }
        public void OnWriteDone(bool failed)
        {
            if (null != m_OnWriteDoneDelegate) m_OnWriteDoneDelegate(failed);
            return;
        }
        internal _DMCDBurnerEvents_SinkHelper()
        {
            m_dwCookie = 0;
            m_OnEraseDoneDelegate = null;
            m_OnWriteDoneDelegate = null;
        }
    }
    internal sealed partial class _DMCDBurnerEvents_EventProvider : _DMCDBurnerEvents_Event, IDisposable
    {
        /// <summary>
        /// Supplied by the constructor. Used only in Init, to look up the events connection point.
        /// </summary>
        private UCOMIConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Holds one sink helper per registration, in the order added. It is null until the first
        /// Init and is set back to null when the last sink is removed.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// The lazy-init flag. While it is null, the next add runs Init.
        /// </summary>
        private UCOMIConnectionPoint m_ConnectionPoint;
        /// <summary>
        /// Looks up the connection point for the events interface, whose IID is built from the 16
        /// bytes below by the Guid(byte[]) constructor, and starts an empty sink list. Any existing
        /// sink list is replaced.
        /// </summary>
        private void Init()
        {
            UCOMIConnectionPoint a_ConnectionPoint = null;
            Guid eventsIid;
            byte[] eventsIidBytes = new byte[16];
            eventsIidBytes[0] = 138;
            eventsIidBytes[1] = 102;
            eventsIidBytes[2] = 201;
            eventsIidBytes[3] = 222;
            eventsIidBytes[4] = 94;
            eventsIidBytes[5] = 73;
            eventsIidBytes[6] = 120;
            eventsIidBytes[7] = 79;
            eventsIidBytes[8] = 147;
            eventsIidBytes[9] = 26;
            eventsIidBytes[10] = 134;
            eventsIidBytes[11] = 16;
            eventsIidBytes[12] = 227;
            eventsIidBytes[13] = 230;
            eventsIidBytes[14] = 127;
            eventsIidBytes[15] = 201;
            eventsIid = new Guid(eventsIidBytes);
            m_ConnectionPointContainer.FindConnectionPoint(ref eventsIid, out a_ConnectionPoint);
            m_ConnectionPoint = a_ConnectionPoint;
            m_aEventSinkHelpers = new ArrayList();
        }
        /// <summary>
        /// Registers handlers per delegate, not per event. Adding the same delegate twice creates
        /// two sinks and two Advise calls, so the callback runs twice.
        /// </summary>
        public void add_OnEraseDone(_DMCDBurnerEvents_OnEraseDoneEventHandler a_Delegate)
        {
            lock (this)
            {
                // Covers both the first add and the first add after the last handler was removed,
                // which nulled the connection point.
                if (null == m_ConnectionPoint) Init();
                _DMCDBurnerEvents_SinkHelper a_SinkHelper = new _DMCDBurnerEvents_SinkHelper();
                int a_dwCookie = 0;
                // Advise runs before the delegate is assigned. If the object calls back during
                // Advise, OnEraseDone finds a null delegate and returns.
                m_ConnectionPoint.Advise(a_SinkHelper, out a_dwCookie);
                a_SinkHelper.m_dwCookie = a_dwCookie;
                a_SinkHelper.m_OnEraseDoneDelegate = a_Delegate;
                m_aEventSinkHelpers.Add(a_SinkHelper);
            }
        }
        /// <summary>
        /// Removes only the first sink whose erase delegate equals the argument, then stops. A
        /// delegate that was added twice needs two remove calls. Nothing happens if no sink
        /// matches.
        /// </summary>
        public void remove_OnEraseDone(_DMCDBurnerEvents_OnEraseDoneEventHandler a_Delegate)
        {
            lock (this)
            {
                // Null means there has been no add since construction or since the last sink was
                // released. In that case there is nothing to unadvise.
                if (null == m_aEventSinkHelpers) return;
                int arrayLen = m_aEventSinkHelpers.Count;
                for (int i = 0; i < arrayLen; i++)
                {
                    _DMCDBurnerEvents_SinkHelper a_SinkHelper = (_DMCDBurnerEvents_SinkHelper)m_aEventSinkHelpers[i];
                    // Write-only sinks have a null erase delegate and are skipped, so a write
                    // handler is never detached through this method.
                    if (null != a_SinkHelper.m_OnEraseDoneDelegate && true == a_SinkHelper.m_OnEraseDoneDelegate.Equals(a_Delegate))
                    {
                        m_aEventSinkHelpers.RemoveAt(i);
                        m_ConnectionPoint.Unadvise(a_SinkHelper.m_dwCookie);
                        // arrayLen is the count before RemoveAt, so the connection point is
                        // released only when the removed sink was the last one.
                        if (1 >= arrayLen)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }
        /// <summary>
        /// Works like add_OnEraseDone, but fills the write delegate of a new sink.
        /// </summary>
        public void add_OnWriteDone(_DMCDBurnerEvents_OnWriteDoneEventHandler a_Delegate)
        {
            lock (this)
            {
                if (null == m_ConnectionPoint) Init();
                _DMCDBurnerEvents_SinkHelper a_SinkHelper = new _DMCDBurnerEvents_SinkHelper();
                int a_dwCookie = 0;
                m_ConnectionPoint.Advise(a_SinkHelper, out a_dwCookie);
                a_SinkHelper.m_dwCookie = a_dwCookie;
                a_SinkHelper.m_OnWriteDoneDelegate = a_Delegate;
                m_aEventSinkHelpers.Add(a_SinkHelper);
            }
        }
        /// <summary>
        /// Works like remove_OnEraseDone, but matches on the write delegate. It also removes one
        /// sink per call.
        /// </summary>
        public void remove_OnWriteDone(_DMCDBurnerEvents_OnWriteDoneEventHandler a_Delegate)
        {
            lock (this)
            {
                if (null == m_aEventSinkHelpers) return;
                int arrayLen = m_aEventSinkHelpers.Count;
                for (int i = 0; i < arrayLen; i++)
                {
                    _DMCDBurnerEvents_SinkHelper a_SinkHelper = (_DMCDBurnerEvents_SinkHelper)m_aEventSinkHelpers[i];
                    // Sinks created for erase handlers have a null write delegate and never match
                    // here.
                    if (null != a_SinkHelper.m_OnWriteDoneDelegate && true == a_SinkHelper.m_OnWriteDoneDelegate.Equals(a_Delegate))
                    {
                        m_aEventSinkHelpers.RemoveAt(i);
                        m_ConnectionPoint.Unadvise(a_SinkHelper.m_dwCookie);
                        // The count was taken before removal, so this is true only when the list
                        // held a single sink.
                        if (1 >= arrayLen)
                        {
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }
        /// <summary>
        /// The cast throws InvalidCastException if the object does not implement the
        /// connection-point container interface. No lookup happens until the first add.
        /// </summary>
        public _DMCDBurnerEvents_EventProvider(Object container)
        {
            m_ConnectionPointContainer = (UCOMIConnectionPointContainer)container;
        }
        public void Dispose() { typeof(object).GetMethod("Finalize", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(this, null); GC.SuppressFinalize(this); }
    }
    [TypeLibType((short)38), Guid("03F8C5EE-1B04-4BAB-A82E-B8CF7BED05ED"), ComSourceInterfaces("MCDBURNERCONLib._DMCDBurnerEvents\0\0"), ClassInterface((short)0)]
    [ComImport]
    public partial class MCDBurnerClass : _DMCDBurner, MCDBurner, _DMCDBurnerEvents_Event
    {
        /// <summary>
        /// None of the members below has a managed body. Each call goes to the underlying COM
        /// object, and DispId gives the member's dispatch identifier.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(34)]
        public virtual extern void ClearAll();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(35)]
        public virtual extern bool SelectDevice(short Id);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(36)]
        public virtual extern bool DeviceCan(short cID);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(37)]
        public virtual extern bool LockMedium();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(38)]
        public virtual extern bool UnlockMedium();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(39)]
        public virtual extern bool LoadMedium();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(40)]
        public virtual extern bool EjectMedium();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(41)]
        public virtual extern bool TestUnitReady();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(42)]
        public virtual extern bool DeviceIsBurner();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(43)]
        public virtual extern bool EraseDisc(bool Quick);
        /// <summary>
        /// Returns an int, not the bool that most operations here return.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(44)]
        public virtual extern int ImportSession(short SessionNo, [MarshalAs(UnmanagedType.BStr)] string dest_dir);
        /// <summary>
        /// Also returns an int, unlike Burn, which reports only a bool.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(45)]
        public virtual extern int Prepare();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(46)]
        public virtual extern bool Burn();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(47)]
        public virtual extern bool BurnISOImage([MarshalAs(UnmanagedType.BStr)] string FileName);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(48)]
        public virtual extern bool BuildISOImage([MarshalAs(UnmanagedType.BStr)] string ISOFileName);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(49)]
        public virtual extern void AbortBurn();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(50)]
        public virtual extern bool CreateDir([MarshalAs(UnmanagedType.BStr)] string dest_path, [MarshalAs(UnmanagedType.BStr)] string dir_name);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(51)]
        public virtual extern bool InsertDir([MarshalAs(UnmanagedType.BStr)] string dest_path, [MarshalAs(UnmanagedType.BStr)] string file_path, [MarshalAs(UnmanagedType.BStr)] string file_specs, bool Recursive, bool SavePath);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(52)]
        public virtual extern bool InsertFile([MarshalAs(UnmanagedType.BStr)] string dest_path, [MarshalAs(UnmanagedType.BStr)] string file_name);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(53)]
        public virtual extern bool InsertFileWithName([MarshalAs(UnmanagedType.BStr)] string DestPath, [MarshalAs(UnmanagedType.BStr)] string FileName, [MarshalAs(UnmanagedType.BStr)] string LongNameOnDisc, [MarshalAs(UnmanagedType.BStr)] string ShortNameOnDisc);
        /// <summary>
        /// The W variants pass their strings by reference as BStr. The callee receives a pointer to
        /// each string, and any value it writes back is copied into the caller's variables.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(54)]
        public virtual extern bool InsertDirW([MarshalAs(UnmanagedType.BStr)] ref string DestPath, [MarshalAs(UnmanagedType.BStr)] ref string FilePath, [MarshalAs(UnmanagedType.BStr)] ref string FileSpecs, bool Recursive, bool SavePath);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(55)]
        public virtual extern void SetVolumeIDW([MarshalAs(UnmanagedType.BStr)] ref string VolumeId);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(56)]
        public virtual extern bool CreateDirW([MarshalAs(UnmanagedType.BStr)] ref string DestPath, [MarshalAs(UnmanagedType.BStr)] ref string DirName);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(57)]
        public virtual extern bool InsertFileW([MarshalAs(UnmanagedType.BStr)] ref string DestPath, [MarshalAs(UnmanagedType.BStr)] ref string FileName);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(58)]
        public virtual extern bool InsertFileWithNameW([MarshalAs(UnmanagedType.BStr)] ref string DestPath, [MarshalAs(UnmanagedType.BStr)] ref string FileName, [MarshalAs(UnmanagedType.BStr)] ref string LongNameOnDisc, [MarshalAs(UnmanagedType.BStr)] ref string ShortNameOnDisc);
        /// <summary>
        /// The returned BStr is marshaled into a managed string.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(59)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetVolumeIDW();
        /// <summary>
        /// Takes the destination directory by reference, unlike ImportSession, which passes it by
        /// value.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(60)]
        public virtual extern int ImportSessionW(short SessionNo, [MarshalAs(UnmanagedType.BStr)] ref string DestinationDirectory);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(61)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetErrorStringW();
        /// <summary>
        /// Unlike the consecutive ids 34 to 61 above, this member uses a negative dispatch id.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(-552)]
        public virtual extern void AboutBox();
    }
}
