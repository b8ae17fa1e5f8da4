/*
 * Declares the burner component's dispatch properties and its DeviceName getter, then the coclass
 * interface MCDBurner that joins the dispatch interface with the .NET event interface, the event
 * provider's explicit add and remove hooks, and the matching extern members of MCDBurnerClass.
 * Each property carries the same DispId on _DMCDBurner and on MCDBurnerClass, and every string
 * member is marshalled as a COM BSTR in both directions. The event interface names only
 * OnWriteDone and OnEraseDone, and handlers for them go through the provider's add_ and remove_
 * methods. The example program reaches these members through the AxMCDBurner wrapper: it reads
 * ImageSize, ErrorNumber and ErrorString and calls get_DeviceName.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace MCDBURNERCONLib
{
	/// <summary>
	/// The properties (DispIds 1-33) and the parameterised DeviceName getter of the dispatch
	/// interface, as the AxMCDBURNERCONLib wrapper reads and writes them.
	/// </summary>
	public partial interface _DMCDBurner
	{
		/// <summary>
		/// DispIds 1 to 33 run without gaps in declaration order, and MCDBurnerClass repeats each
		/// one on its matching member, so the two lists must be changed together, pair by pair.
		/// </summary>
		[DispId(1)]
		string VolumeId { [return: MarshalAs(UnmanagedType.BStr)] get; [param: MarshalAs(UnmanagedType.BStr)] set; }
		[DispId(2)]
		bool Erasable { get; set; }
		[DispId(3)]
		bool Writeable { get; set; }
		[DispId(4)]
		short DeviceMaxReadSpeed { get; set; }
		[DispId(5)]
		short DeviceMaxWriteSpeed { get; set; }
		[DispId(6)]
		short MaxWriteSpeed { get; set; }
		[DispId(7)]
		short SessionsOnDisc { get; set; }
		/// <summary>
		/// The example reads this after Prepare to print the number of blocks it is about to burn,
		/// and again in its write-done handler.
		/// </summary>
		[DispId(8)]
		int ImageSize { get; set; }
		[DispId(9)]
		int BlocksWritten { get; set; }
		[DispId(10)]
		short DiscIs { get; set; }
		[DispId(11)]
		int FreeBlocksOnDisc { get; set; }
		[DispId(12)]
		int TotalBlocksOnDisc { get; set; }
		[DispId(13)]
		int CacheSize { get; set; }
		[DispId(14)]
		int CachePosition { get; set; }
		[DispId(15)]
		short ReadSpeed { get; set; }
		[DispId(16)]
		short WriteSpeed { get; set; }
		[DispId(17)]
		bool TestWrite { get; set; }
		[DispId(18)]
		bool BurnProof { get; set; }
		[DispId(19)]
		bool PerformOPC { get; set; }
		[DispId(20)]
		int DeviceBufferSize { get; set; }
		[DispId(21)]
		int DeviceBufferPosition { get; set; }
		[DispId(22)]
		bool FinalizeDisc { get; set; }
		/// <summary>
		/// DeviceCount is a short, the same type as the Id taken by get_DeviceName, which the
		/// example calls with 0.
		/// </summary>
		[DispId(23)]
		short DeviceCount { get; set; }
		[DispId(24)]
		bool JolietFileSystem { get; set; }
		[DispId(25)]
		string BootImage { [return: MarshalAs(UnmanagedType.BStr)] get; [param: MarshalAs(UnmanagedType.BStr)] set; }
		[DispId(26)]
		bool PostGap { get; set; }
		/// <summary>
		/// ErrorNumber and ErrorString are what the example prints when Burn returns false and when
		/// the write-done event arrives.
		/// </summary>
		[DispId(27)]
		int ErrorNumber { get; set; }
		[DispId(28)]
		string ErrorString { [return: MarshalAs(UnmanagedType.BStr)] get; [param: MarshalAs(UnmanagedType.BStr)] set; }
		[DispId(29)]
		int State { get; set; }
		[DispId(30)]
		bool ReplaceFile { get; set; }
		[DispId(31)]
		string MCDBVersion { [return: MarshalAs(UnmanagedType.BStr)] get; [param: MarshalAs(UnmanagedType.BStr)] set; }
		[DispId(32)]
		string AuthorizationName { [return: MarshalAs(UnmanagedType.BStr)] get; [param: MarshalAs(UnmanagedType.BStr)] set; }
		[DispId(33)]
		string AuthorizationKey { [return: MarshalAs(UnmanagedType.BStr)] get; [param: MarshalAs(UnmanagedType.BStr)] set; }
		/// <summary>
		/// DispId 62 stands apart from the 1 to 33 run. The getter takes an argument, so it is
		/// declared as a get_ method with a short Id rather than as a property, and callers write
		/// get_DeviceName(0).
		/// </summary>
		[DispId(62)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string get_DeviceName([In] short Id);
	}

	/// <summary>
	/// The coclass interface that names the component's default and event interfaces.
	/// </summary>
	[Guid("3AC84F5C-4A20-4890-A807-489913B9023B")]
	[CoClass(typeof(MCDBurnerClass))]
	[ComImport]
	public interface MCDBurner : _DMCDBurner, _DMCDBurnerEvents_Event
	{
	}

	/// <summary>
	/// The .NET events of the outgoing _DMCDBurnerEvents interface.
	/// </summary>
	[ComEventInterface(typeof(_DMCDBurnerEvents), typeof(_DMCDBurnerEvents_EventProvider))]
	[ComVisible(false)]
	public interface _DMCDBurnerEvents_Event
	{
		/// <summary>
		/// Because MCDBurner inherits this interface and the ComEventInterface attribute names the
		/// provider type, a handler added through an MCDBurner reference is routed to
		/// _DMCDBurnerEvents_EventProvider rather than stored in a field.
		/// </summary>
		event _DMCDBurnerEvents_OnWriteDoneEventHandler OnWriteDone;
		event _DMCDBurnerEvents_OnEraseDoneEventHandler OnEraseDone;
	}

	internal sealed partial class _DMCDBurnerEvents_EventProvider
	{
		/// <summary>
		/// The explicit implementations only forward to add_OnWriteDone and remove_OnWriteDone, so
		/// removing a handler needs the same delegate instance that was added.
		/// </summary>
		event _DMCDBurnerEvents_OnWriteDoneEventHandler _DMCDBurnerEvents_Event.OnWriteDone { add { add_OnWriteDone(value); } remove { remove_OnWriteDone(value); } }
		event _DMCDBurnerEvents_OnEraseDoneEventHandler _DMCDBurnerEvents_Event.OnEraseDone { add { add_OnEraseDone(value); } remove { remove_OnEraseDone(value); } }
	}

	public partial class MCDBurnerClass
	{
		/// <summary>
		/// Extern members marked InternalCall have no managed body; the runtime supplies each
		/// accessor, and the DispId must match the one on _DMCDBurner.
		/// </summary>
		[DispId(1)]
		public virtual extern string VolumeId { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall)] get; [param: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(2)]
		public virtual extern bool Erasable { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(3)]
		public virtual extern bool Writeable { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(4)]
		public virtual extern short DeviceMaxReadSpeed { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(5)]
		public virtual extern short DeviceMaxWriteSpeed { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(6)]
		public virtual extern short MaxWriteSpeed { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(7)]
		public virtual extern short SessionsOnDisc { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		/// <summary>
		/// This is the class-side twin of DispId 8 on the interface, so a read through the class or
		/// through the interface asks the component for the same member.
		/// </summary>
		[DispId(8)]
		public virtual extern int ImageSize { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(9)]
		public virtual extern int BlocksWritten { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(10)]
		public virtual extern short DiscIs { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(11)]
		public virtual extern int FreeBlocksOnDisc { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(12)]
		public virtual extern int TotalBlocksOnDisc { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(13)]
		public virtual extern int CacheSize { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(14)]
		public virtual extern int CachePosition { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(15)]
		public virtual extern short ReadSpeed { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(16)]
		public virtual extern short WriteSpeed { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(17)]
		public virtual extern bool TestWrite { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(18)]
		public virtual extern bool BurnProof { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(19)]
		public virtual extern bool PerformOPC { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(20)]
		public virtual extern int DeviceBufferSize { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(21)]
		public virtual extern int DeviceBufferPosition { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(22)]
		public virtual extern bool FinalizeDisc { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(23)]
		public virtual extern short DeviceCount { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(24)]
		public virtual extern bool JolietFileSystem { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(25)]
		public virtual extern string BootImage { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall)] get; [param: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(26)]
		public virtual extern bool PostGap { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(27)]
		public virtual extern int ErrorNumber { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(28)]
		public virtual extern string ErrorString { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall)] get; [param: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(29)]
		public virtual extern int State { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(30)]
		public virtual extern bool ReplaceFile { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(31)]
		public virtual extern string MCDBVersion { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall)] get; [param: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(32)]
		public virtual extern string AuthorizationName { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall)] get; [param: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(33)]
		public virtual extern string AuthorizationKey { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall)] get; [param: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall)] set; }
		/// <summary>
		/// Unlike the property accessors, this method is also marked PreserveSig. The native call
		/// therefore returns the BSTR directly, with no HRESULT to check, so a failure cannot be
		/// turned into an exception by this signature.
		/// </summary>
		[DispId(62)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string get_DeviceName(short Id);
		/// <summary>
		/// These are the same two events as on _DMCDBurnerEvents_Event. The example handles
		/// OnWriteDone through the wrapper and takes the exit code from the args' failed flag: 1
		/// when it is set, 0 otherwise.
		/// </summary>
		public virtual extern event _DMCDBurnerEvents_OnWriteDoneEventHandler OnWriteDone;
		public virtual extern event _DMCDBurnerEvents_OnEraseDoneEventHandler OnEraseDone;
	}
}
