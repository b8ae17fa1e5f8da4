/*
 * Passes each event call it receives to the matching internal Raise method on the AxMCDBControl it
 * was built with, which then fires the public event.
 */
namespace AxMCDBXLib{
   public class AxMCDBControlEventMulticaster
   { 

      /// <summary>
      /// Set once in the constructor, and every handler calls through it.
      /// </summary>
      private AxMCDBControl parent;



      public AxMCDBControlEventMulticaster(AxMCDBControl parent)
      {
         this.parent = parent;
      }
      public void OnOnWriteDone(object sender, _IMCDBControlEvents_OnWriteDoneEvent e)
      {
         parent.RaiseOnOnWriteDone(sender, e);
      }
      public void OnOnEraseDone(object sender, _IMCDBControlEvents_OnEraseDoneEvent e)
      {
         parent.RaiseOnOnEraseDone(sender, e);
      }
      public void OnOnVerifyDone(object sender, _IMCDBControlEvents_OnVerifyDoneEvent e)
      {
         parent.RaiseOnOnVerifyDone(sender, e);
      }
      public void OnOnSmartReferencesGenDone(object sender, _IMCDBControlEvents_OnSmartReferencesGenDoneEvent e)
      {
         parent.RaiseOnOnSmartReferencesGenDone(sender, e);
      }
   }
}
