// Stand-in for the MAPI session and messages controls (AxMSMAPI) on the main form: the mail system
// is a host, so a message sent through them is recorded, with copies of its attachments, in the
// outbox folder (see Microsoft.Office.Interop.Outlook.Outbox). Like the real controls, they are not
// seen at run time.
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using Microsoft.Office.Interop.Outlook;

namespace AxMSMAPI
{
   public class AxMAPISession : Control, ISupportInitialize
   {
      private static int lastSession;

      public AxMAPISession() { Visible = false; }

      [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
      public AxHost.State OcxState { get; set; }

      public int SessionID { get; private set; }

      public void BeginInit() { }
      public void EndInit() { }

      public void SignOn() { SessionID = ++lastSession; }
      public void SignOff() { SessionID = 0; }
   }

   public class AxMAPIMessages : Control, ISupportInitialize
   {
      private readonly List<string> attachments = new List<string>();

      public AxMAPIMessages() { Visible = false; }

      [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
      public AxHost.State OcxState { get; set; }

      public int SessionID { get; set; }
      public int AttachmentType { get; set; }
      public int AttachmentIndex { get; set; }

      public string AttachmentPathName
      {
         get { return AttachmentIndex < attachments.Count ? attachments[AttachmentIndex] : ""; }
         set
         {
            while (attachments.Count <= AttachmentIndex)
               attachments.Add(null);
            attachments[AttachmentIndex] = value;
         }
      }

      public void BeginInit() { }
      public void EndInit() { }

      public void Compose() { attachments.Clear(); }

      public void Send(bool dialog)
      {
         Outbox.Record("", "", attachments);
      }
   }
}
