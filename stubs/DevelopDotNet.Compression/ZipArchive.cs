// Stand-in for DevelopDotNet.Compression's ZipArchive (backup zips each file, restore extracts
// them): hands on to System.IO.Compression.
using System.IO;
using System.IO.Compression;

namespace DevelopDotNet.Compression
{
    public class ZipArchive
    {
        readonly System.IO.Compression.ZipArchive zip;

        public ZipArchive(string fileName, FileMode mode) : this(fileName, mode, FileAccess.ReadWrite) { }

        public ZipArchive(string fileName, FileMode mode, FileAccess access)
        {
            var stream = new FileStream(fileName, mode, access);
            var zipMode = access == FileAccess.Read ? ZipArchiveMode.Read
                : stream.Length == 0 ? ZipArchiveMode.Create : ZipArchiveMode.Update;
            zip = new System.IO.Compression.ZipArchive(stream, zipMode);
        }

        // Adds the file under its own name. The flag is passed by one caller; for a single
        // file it changes nothing.
        public void Add(string fileName, bool flag = true) =>
            zip.CreateEntryFromFile(fileName, Path.GetFileName(fileName));

        // Extracts every entry into the folder, replacing files already there.
        public void ExtractTo(string folder)
        {
            foreach (var e in zip.Entries)
            {
                string dest = Path.Combine(folder, e.FullName);
                if (e.FullName.EndsWith("/")) { Directory.CreateDirectory(dest); continue; }
                Directory.CreateDirectory(Path.GetDirectoryName(dest));
                e.ExtractToFile(dest, true);
            }
        }

        public void Close() => zip.Dispose();
    }
}

namespace DevelopDotNet.Compression.Zip
{
    // The program imports this namespace; nothing in it is called.
    internal static class NamespaceMarker { }
}
