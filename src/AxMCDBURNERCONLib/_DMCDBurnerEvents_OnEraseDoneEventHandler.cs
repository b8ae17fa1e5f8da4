namespace AxMCDBURNERCONLib
{
    /// <summary>
    /// Wrapper class for the _DMCDBurnerEvents_OnEraseDoneEvent event
    /// </summary>
    public class _DMCDBurnerEvents_OnEraseDoneEvent
    {
        /// <summary>
        /// method parameter.
        /// </summary>
        public bool failed;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="failed">method parameter.</param>
        public _DMCDBurnerEvents_OnEraseDoneEvent(bool failed)
        {
            // Stores the control's flag as given, so true means the erase did not succeed;
            // handlers receive it unchanged through the OnEraseDone event arguments.
            this.failed = failed;
        }
    }

    /// <summary>
    /// Handler for the OnEraseDone event.
    /// </summary>
    public delegate void _DMCDBurnerEvents_OnEraseDoneEventHandler(object sender, _DMCDBurnerEvents_OnEraseDoneEvent e);
}
