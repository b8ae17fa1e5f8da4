/*
 * Managed handler type matching the OnWriteDone callback signature.
 */
using System.Runtime.InteropServices;

namespace MCDBURNERCONLib
{
	[ComVisible(false)]
	public delegate void _DMCDBurnerEvents_OnWriteDoneEventHandler(bool Failed);
}
