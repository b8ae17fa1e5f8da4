// Stand-in for the Office programs that load the add-in (Word, Excel, PowerPoint): Office is the
// host, so each is a plain object with its name, its command bars and its open files, which an
// add-in drives late-bound. A file's content is kept in memory and written by Save/SaveAs.
using System.Collections.Generic;
using System.IO;
using Microsoft.Office.Core;

namespace OfficeHost
{
   public class OfficeFile
   {
      private byte[] content;

      /// <summary>A new, never saved file.</summary>
      public OfficeFile(string name, byte[] content)
      {
         Name = name;
         this.content = content;
      }

      /// <summary>A file opened from disk.</summary>
      public OfficeFile(string path) : this(Path.GetFileName(path), File.ReadAllBytes(path))
      {
         FullName = path;
         Saved = true;
      }

      public string Name { get; private set; }
      public string FullName { get; private set; }
      public bool Saved { get; set; }

      public void SaveAs(object FileName)
      {
         FullName = FileName.ToString().Replace('\\', '/');
         Name = Path.GetFileName(FullName);
         Save();
      }

      public void Save()
      {
         File.WriteAllBytes(FullName, content);
         Saved = true;
      }
   }

   public class OfficeFiles
   {
      internal readonly List<OfficeFile> Files = new List<OfficeFile>();

      public int Count { get { return Files.Count; } }
   }

   public abstract class OfficeApplication
   {
      protected readonly OfficeFiles Open = new OfficeFiles();

      protected OfficeApplication(string name)
      {
         Name = name;
      }

      public string Name { get; }
      public CommandBars CommandBars { get; } = new CommandBars("File", "Standard");

      /// <summary>Opens a file, or a new one when path is null; it becomes the active file.</summary>
      public OfficeFile OpenFile(string path, string newName = "Document1")
      {
         OfficeFile file = path == null ? new OfficeFile(newName, new byte[0]) : new OfficeFile(path);
         Open.Files.Add(file);
         return file;
      }

      protected OfficeFile Active { get { return Open.Count == 0 ? null : Open.Files[Open.Count - 1]; } }
   }

   public class WordApplication : OfficeApplication
   {
      public WordApplication() : base("Microsoft Word") { }
      public OfficeFiles Documents { get { return Open; } }
      public OfficeFile ActiveDocument { get { return Active; } }
   }

   public class ExcelApplication : OfficeApplication
   {
      public ExcelApplication() : base("Microsoft Excel") { }
      public OfficeFiles Workbooks { get { return Open; } }
      public OfficeFile ActiveWorkbook { get { return Active; } }
   }

   public class PowerPointApplication : OfficeApplication
   {
      public PowerPointApplication() : base("Microsoft PowerPoint") { }
      public OfficeFiles Presentations { get { return Open; } }
      public OfficeFile ActivePresentation { get { return Active; } }
   }
}
