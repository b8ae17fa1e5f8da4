using MCDBURNERCONLib;

namespace AxMCDBURNERCONLib
{
    /// <summary>
    /// The AxMCDBurnerEventMulticaster manages the event subscription for the typed COM control
    /// </summary>
    public class AxMCDBurnerEventMulticaster : MCDBURNERCONLib._DMCDBurnerEvents
    {
        /// <summary>
        /// Every notification is forwarded to this wrapper, so it must be set before the control
        /// can fire events.
        /// </summary>
        private AxMCDBurner parent;
        
        /// <summary>
        /// Constructor
        /// </summary>
        public AxMCDBurnerEventMulticaster(AxMCDBurner parent)
        {
            this.parent = parent;
        }
        
        /// <summary>
        /// Raises the OnEraseDone event.
        /// </summary>
        public virtual void OnEraseDone(bool failed)
        {
            // The wrapper itself is passed as sender, so handlers see the form component rather
            // than this multicaster.
            parent.RaiseOnOnEraseDone(parent, new _DMCDBurnerEvents_OnEraseDoneEvent(failed));
        }
        
        /// <summary>
        /// Raises the OnWriteDone event.
        /// </summary>
        public virtual void OnWriteDone(bool failed)
        {
            // A fresh argument object is built for each notification, so handlers never share
            // state between calls.
            parent.RaiseOnOnWriteDone(parent, new _DMCDBurnerEvents_OnWriteDoneEvent(failed));
        }
    }
}
