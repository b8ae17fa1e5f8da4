/*
 * Carries completion notifications from a COM event source into .NET code. The multicaster
 * implements the _IMCDBControlEvents sink interface. Each callback wraps its raw arguments in the
 * matching event-argument object. It then hands that object to the corresponding RaiseOnOn method
 * of its parent control, passing the parent itself as sender. The four delegate types give handler
 * signatures for those argument objects.
 */
using Microsoft.Win32;
using MCDBXLib;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Windows.Forms;

namespace AxMCDBXLib
{
    /// <summary>
    /// Arguments for a finished write: the device it ran on and whether it failed; fields are
    /// public and writable.
    /// </summary>
    public class _IMCDBControlEvents_OnWriteDoneEvent
    {

        public short deviceId;

        public bool failed;

        public _IMCDBControlEvents_OnWriteDoneEvent(short deviceId, bool failed)
        {
            this.deviceId = deviceId;
            this.failed = failed;
        }
    }

    public class _IMCDBControlEvents_OnEraseDoneEvent
    {

        public short deviceId;

        public bool failed;

        public _IMCDBControlEvents_OnEraseDoneEvent(short deviceId, bool failed)
        {
            this.deviceId = deviceId;
            this.failed = failed;
        }
    }

    public class _IMCDBControlEvents_OnVerifyDoneEvent
    {

        public short deviceId;

        /// <summary>
        /// Only the verify callback reports a file identifier; write and erase carry just the
        /// device.
        /// </summary>
        public int fileId;

        public bool failed;

        public _IMCDBControlEvents_OnVerifyDoneEvent(short deviceId, int fileId, bool failed)
        {
            this.deviceId = deviceId;
            this.fileId = fileId;
            this.failed = failed;
        }
    }

    public class _IMCDBControlEvents_OnSmartReferencesGenDoneEvent
    {

        public bool failed;

        /// <summary>
        /// Passed through unchanged from the callback as a 32-bit int.
        /// </summary>
        public int savedBytes;

        public _IMCDBControlEvents_OnSmartReferencesGenDoneEvent(bool failed, int savedBytes)
        {
            this.failed = failed;
            this.savedBytes = savedBytes;
        }
    }

    /// <summary>
    /// With ClassInterfaceType.None, COM sees only the implemented _IMCDBControlEvents interface
    /// rather than a generated class interface.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public class AxMCDBControlEventMulticaster : MCDBXLib._IMCDBControlEvents
    {

        /// <summary>
        /// Every forwarded event goes to this control, which also serves as the sender.
        /// </summary>
        private AxMCDBControl parent;

        public AxMCDBControlEventMulticaster(AxMCDBControl parent)
        {
            this.parent = parent;
        }

        /// <summary>
        /// Callbacks are virtual, so a subclass can intercept an event before or instead of
        /// forwarding it.
        /// </summary>
        public virtual void OnWriteDone(short deviceId, bool failed)
        {
            this.parent.RaiseOnOnWriteDone(parent, new AxMCDBXLib._IMCDBControlEvents_OnWriteDoneEvent(deviceId, failed));
        }

        public virtual void OnEraseDone(short deviceId, bool failed)
        {
            this.parent.RaiseOnOnEraseDone(parent, new AxMCDBXLib._IMCDBControlEvents_OnEraseDoneEvent(deviceId, failed));
        }

        public virtual void OnVerifyDone(short deviceId, int fileId, bool failed)
        {
            this.parent.RaiseOnOnVerifyDone(parent, new AxMCDBXLib._IMCDBControlEvents_OnVerifyDoneEvent(deviceId, fileId, failed));
        }

        public virtual void OnSmartReferencesGenDone(bool failed, int savedBytes)
        {
            this.parent.RaiseOnOnSmartReferencesGenDone(parent, new AxMCDBXLib._IMCDBControlEvents_OnSmartReferencesGenDoneEvent(failed, savedBytes));
        }
    }

    /// <summary>
    /// Each handler receives the sender and the argument object built by the multicaster.
    /// </summary>
    public delegate void _IMCDBControlEvents_OnEraseDoneEventHandler(object sender, _IMCDBControlEvents_OnEraseDoneEvent e);

    public delegate void _IMCDBControlEvents_OnSmartReferencesGenDoneEventHandler(object sender, _IMCDBControlEvents_OnSmartReferencesGenDoneEvent e);

    public delegate void _IMCDBControlEvents_OnVerifyDoneEventHandler(object sender, _IMCDBControlEvents_OnVerifyDoneEvent e);

    public delegate void _IMCDBControlEvents_OnWriteDoneEventHandler(object sender, _IMCDBControlEvents_OnWriteDoneEvent e);
}
