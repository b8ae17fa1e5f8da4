namespace AxMCDBURNERCONLib
{
    /// <summary>
    /// Wrapper class for the _DMCDBurnerEvents_OnWriteDoneEvent event
    /// </summary>
    public class _DMCDBurnerEvents_OnWriteDoneEvent
    {
        /// <summary>
        /// method parameter.
        /// </summary>
        public bool failed;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="failed">method parameter.</param>
        public _DMCDBurnerEvents_OnWriteDoneEvent(bool failed)
        {
            // Stores the control's flag as given, so true means the write did not succeed;
            // handlers receive it unchanged through the OnWriteDone event arguments.
            this.failed = failed;
        }
    }

    /// <summary>
    /// Handler for the OnWriteDone event.
    /// </summary>
    public delegate void _DMCDBurnerEvents_OnWriteDoneEventHandler(object sender, _DMCDBurnerEvents_OnWriteDoneEvent e);
}
