/*
 * Declares the late-bound dispatch interface through which managed code drives a COM disc-burner
 * component. Because the interface is IDispatch-only, each call goes through IDispatch::Invoke
 * using the member's DispId, so the DispId values, not the member order, must match the component.
 * The DispIds run without gaps from 34 to 61, plus -552 for AboutBox. Several operations have two
 * forms: one takes strings by value, and a W form takes the same strings by reference as BSTRs.
 * With the reference form, the component can write back into the caller's string variables.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace MCDBURNERCONLib
{
	[Guid("3AC84F5C-4A20-4890-A807-489913B9023B")]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
	[ComImport]
	public partial interface _DMCDBurner
	{
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(34)]
		void ClearAll();

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(35)]
		bool SelectDevice([In] short Id);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(36)]
		bool DeviceCan([In] short cID);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(37)]
		bool LockMedium();

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(38)]
		bool UnlockMedium();

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(39)]
		bool LoadMedium();

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(40)]
		bool EjectMedium();

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(41)]
		bool TestUnitReady();

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(42)]
		bool DeviceIsBurner();

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(43)]
		bool EraseDisc([In] bool Quick);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(44)]
		int ImportSession([In] short SessionNo, [In][MarshalAs(UnmanagedType.BStr)] string dest_dir);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(45)]
		int Prepare();

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(46)]
		bool Burn();

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(47)]
		bool BurnISOImage([In][MarshalAs(UnmanagedType.BStr)] string FileName);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(48)]
		bool BuildISOImage([In][MarshalAs(UnmanagedType.BStr)] string ISOFileName);

		/// <summary>
		/// Returns nothing, so it gives the caller no result about the abort. The write outcome
		/// instead arrives through OnWriteDone on the events interface.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(49)]
		void AbortBurn();

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(50)]
		bool CreateDir([In][MarshalAs(UnmanagedType.BStr)] string dest_path, [In][MarshalAs(UnmanagedType.BStr)] string dir_name);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(51)]
		bool InsertDir([In][MarshalAs(UnmanagedType.BStr)] string dest_path, [In][MarshalAs(UnmanagedType.BStr)] string file_path, [In][MarshalAs(UnmanagedType.BStr)] string file_specs, [In] bool Recursive, [In] bool SavePath);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(52)]
		bool InsertFile([In][MarshalAs(UnmanagedType.BStr)] string dest_path, [In][MarshalAs(UnmanagedType.BStr)] string file_name);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(53)]
		bool InsertFileWithName([In][MarshalAs(UnmanagedType.BStr)] string DestPath, [In][MarshalAs(UnmanagedType.BStr)] string FileName, [In][MarshalAs(UnmanagedType.BStr)] string LongNameOnDisc, [In][MarshalAs(UnmanagedType.BStr)] string ShortNameOnDisc);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(54)]
		bool InsertDirW([MarshalAs(UnmanagedType.BStr)] ref string DestPath, [MarshalAs(UnmanagedType.BStr)] ref string FilePath, [MarshalAs(UnmanagedType.BStr)] ref string FileSpecs, [In] bool Recursive, [In] bool SavePath);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(55)]
		void SetVolumeIDW([MarshalAs(UnmanagedType.BStr)] ref string VolumeId);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(56)]
		bool CreateDirW([MarshalAs(UnmanagedType.BStr)] ref string DestPath, [MarshalAs(UnmanagedType.BStr)] ref string DirName);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(57)]
		bool InsertFileW([MarshalAs(UnmanagedType.BStr)] ref string DestPath, [MarshalAs(UnmanagedType.BStr)] ref string FileName);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(58)]
		bool InsertFileWithNameW([MarshalAs(UnmanagedType.BStr)] ref string DestPath, [MarshalAs(UnmanagedType.BStr)] ref string FileName, [MarshalAs(UnmanagedType.BStr)] ref string LongNameOnDisc, [MarshalAs(UnmanagedType.BStr)] ref string ShortNameOnDisc);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(59)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetVolumeIDW();

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(60)]
		int ImportSessionW([In] short SessionNo, [MarshalAs(UnmanagedType.BStr)] ref string DestinationDirectory);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(61)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetErrorStringW();

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(-552)]
		void AboutBox();
	}
}
