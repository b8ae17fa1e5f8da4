// Stand-in for the Windows shell's automation library (Shell32): a host. Shell.NameSpace opens a
// folder: the network neighbourhood (ssfNETWORK) has no items here; a file-system path yields its
// real subfolders and files; anything else gives null, as the shell does for a folder it can't open.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;

namespace Shell32
{
    public enum ShellSpecialFolderConstants
    {
        ssfNETWORK = 18,
    }

    public class Shell
    {
        public Folder NameSpace(object vDir)
        {
            if (vDir is ShellSpecialFolderConstants || vDir is int)
                return Convert.ToInt32(vDir) == (int)ShellSpecialFolderConstants.ssfNETWORK ? new Folder(null) : null;
            string path = Convert.ToString(vDir);
            if (string.IsNullOrEmpty(path)) return null;
            path = path.Replace('\\', Path.DirectorySeparatorChar);
            return Directory.Exists(path) ? new Folder(path) : null;
        }
    }

    public class ShellClass : Shell { }

    public class Folder
    {
        private readonly string path;
        internal Folder(string path) { this.path = path; }

        public FolderItems Items()
        {
            var list = new List<FolderItem>();
            if (path != null)
            {
                foreach (var d in new DirectoryInfo(path).GetDirectories()) list.Add(new FolderItem(d));
                foreach (var f in new DirectoryInfo(path).GetFiles()) list.Add(new FolderItem(f));
            }
            return new FolderItems(list);
        }
    }

    public class FolderItems : IEnumerable
    {
        private readonly List<FolderItem> items;
        internal FolderItems(List<FolderItem> items) { this.items = items; }
        public int Count => items.Count;
        public IEnumerator GetEnumerator() => items.GetEnumerator();
    }

    public class FolderItem
    {
        private readonly FileSystemInfo info;
        internal FolderItem(FileSystemInfo info) { this.info = info; }

        public string Name => info.Name;
        public string Path => info.FullName;
        public bool IsFolder => info is DirectoryInfo;
        public int Size => info is FileInfo f ? (int)Math.Min(f.Length, int.MaxValue) : 0;
        public DateTime ModifyDate => info.LastWriteTime;
        /// <summary>
        /// The type name is made up here from the extension ("TXT File"). The Windows shell gives
        /// the type's description as Explorer shows it, such as "Text Document" for .txt.
        /// </summary>
        public string Type => IsFolder ? "File Folder"
            : info.Extension.Length > 1 ? info.Extension.Substring(1).ToUpperInvariant() + " File" : "File";
    }
}
