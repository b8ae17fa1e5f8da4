// Stand-in for Outlook's object model (Microsoft.Office.Interop.Outlook): the mail system is a
// host. Items are plain objects that a host (the add-in's example or a test) puts into the
// explorer's selection; a mail that is displayed or sent is recorded, with copies of its
// attachments, in the folder that the environment variable MAIL_OUTBOX_FOLDER names
// (default: <temp>/MailOutbox).
using System;
using System.Collections.Generic;
using System.IO;

namespace Microsoft.Office.Interop.Outlook
{
   public enum OlItemType
   {
      olMailItem = 0
   }

   public static class Outbox
   {
      /// <summary>Writes one message into a new folder of the outbox; returns that folder.</summary>
      public static string Record(string subject, string body, IEnumerable<string> attachments)
      {
         string root = Environment.GetEnvironmentVariable("MAIL_OUTBOX_FOLDER");
         root = string.IsNullOrEmpty(root) ? Path.Combine(Path.GetTempPath(), "MailOutbox") : root;
         string folder = Path.Combine(root, DateTime.Now.ToString("yyyyMMdd-HHmmss-fffffff"));
         Directory.CreateDirectory(folder);
         File.WriteAllText(Path.Combine(folder, "message.txt"), "Subject: " + subject + "\n\n" + body);
         foreach (string attachment in attachments)
            if (!string.IsNullOrEmpty(attachment))
            {
               string path = attachment.Replace('\\', '/');
               File.Copy(path, Path.Combine(folder, Path.GetFileName(path)), true);
            }
         return folder;
      }
   }

   public abstract class OutlookItem
   {
      public string Subject { get; set; } = "";
      public string Body { get; set; } = "";
   }

   public class Attachments
   {
      internal readonly List<string> Paths = new List<string>();

      public int Count { get { return Paths.Count; } }

      public object Add(object source)
      {
         Paths.Add(source.ToString());
         return source;
      }
   }

   public class MailItem : OutlookItem
   {
      public Attachments Attachments { get; } = new Attachments();

      public void Display()
      {
         Outbox.Record(Subject, Body, Attachments.Paths);
      }
   }

   public class NoteItem : OutlookItem { }
   public class TaskItem : OutlookItem { }
   public class JournalItem : OutlookItem { }
   public class ContactItem : OutlookItem { }
   public class AppointmentItem : OutlookItem { }

   public class Selection
   {
      private readonly List<object> items = new List<object>();

      public Selection(params object[] items)
      {
         this.items.AddRange(items);
      }

      public int Count { get { return items.Count; } }

      /// <summary>The items are numbered from 1.</summary>
      public object Item(int index)
      {
         return items[index - 1];
      }
   }

   public class Explorer
   {
      public Explorer()
      {
         CommandBars["File"].Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlPopup).Id = 30002;
      }

      public Selection Selection { get; set; } = new Selection();
      public Microsoft.Office.Core.CommandBars CommandBars { get; } = new Microsoft.Office.Core.CommandBars("File", "Standard");
   }

   public class Application
   {
      public Explorer Explorer { get; set; }

      public string Name { get { return "Outlook"; } }

      public Explorer ActiveExplorer()
      {
         return Explorer;
      }

      public object CreateItem(OlItemType itemType)
      {
         return new MailItem();
      }
   }

   public class ApplicationClass : Application { }
}
