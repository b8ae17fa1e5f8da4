/*
 * Managed handler type matching the OnEraseDone callback signature.
 */
using System.Runtime.InteropServices;

namespace MCDBURNERCONLib
{
	[ComVisible(false)]
	public delegate void _DMCDBurnerEvents_OnEraseDoneEventHandler(bool Failed);
}
