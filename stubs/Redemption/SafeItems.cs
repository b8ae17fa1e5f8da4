// Stand-in for Redemption's safe Outlook items: the mail system is a host, so SaveAs writes the
// item's subject and body to the file as plain text (the .msg format is Outlook's own).
using System.IO;
using Microsoft.Office.Interop.Outlook;

namespace Redemption
{
   public abstract class SafeItem
   {
      public object Item { get; set; }

      public string Subject { get { return ((OutlookItem)Item).Subject; } }

      public void SaveAs(string Path)
      {
         File.WriteAllText(Path.Replace('\\', '/'), "Subject: " + Subject + "\r\n\r\n" + ((OutlookItem)Item).Body);
      }
   }

   public class SafeMailItem : SafeItem { }
   public class SafePostItem : SafeItem { }
   public class SafeTaskItem : SafeItem { }
   public class SafeJournalItem : SafeItem { }
   public class SafeContactItem : SafeItem { }
   public class SafeAppointmentItem : SafeItem { }
}
