/*
 * Declares the outgoing dispatch interface that the burner component calls back on when an
 * operation finishes. A sink must answer these DispIds.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace MCDBURNERCONLib
{
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[TypeLibType(TypeLibTypeFlags.FDispatchable)]
	[Guid("DEC9668A-495E-4F78-931A-8610E3E67FC9")]
	[ComImport]
	public interface _DMCDBurnerEvents
	{
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(1)]
		void OnWriteDone([In] bool Failed);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(2)]
		void OnEraseDone([In] bool Failed);
	}
}
