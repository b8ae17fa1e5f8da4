// Stand-in for Lucene.Net 1.4's Lucene.Net.Store (FSDirectory.GetDirectory, Directory.Close),
// over Lucene.Net 4.8. It also keeps the 1.4 index layout's file `segments` in the index folder,
// which the program tests for to tell whether an index exists.
extern alias L48;
using System.IO;
using System.Linq;
using L48Store = L48::Lucene.Net.Store;

namespace Lucene.Net.Store
{
    public class Directory
    {
        internal readonly string Path;
        internal Directory(string path) { Path = Legacy.FullPath(path); }
        public void Close() { }
    }

    public class FSDirectory : Directory
    {
        FSDirectory(string path) : base(path) { }
        // create=True (erase the folder) is never called by the program.
        public static FSDirectory GetDirectory(string path, bool create) => new FSDirectory(path);
    }

    // A 4.8 directory that does not see the 1.4-style `segments` marker (4.8 would delete it as
    // a stale commit file).
    sealed class MarkerHidingDirectory : L48Store.FilterDirectory
    {
        public MarkerHidingDirectory(L48Store.Directory d) : base(d) { }
        public override string[] ListAll() => base.ListAll().Where(f => f != Legacy.Marker).ToArray();
    }

    static class Legacy
    {
        internal const string Marker = "segments";

        // The program's paths use backslashes.
        internal static string FullPath(string path)
        {
            if (System.IO.Path.DirectorySeparatorChar == '/') path = path.Replace('\\', '/');
            return System.IO.Path.GetFullPath(path).TrimEnd('/', '\\');
        }

        internal static L48Store.Directory Open(string fullPath) =>
            new MarkerHidingDirectory(L48Store.FSDirectory.Open(fullPath));

        // Called after every commit: the index exists, as the 1.4 `segments` file said.
        internal static void Mark(string fullPath)
        {
            string f = System.IO.Path.Combine(fullPath, Marker);
            if (!File.Exists(f)) File.WriteAllBytes(f, new byte[0]);
        }
    }
}
