// Stand-in for the Scripting runtime's FileSystemObject (COM): the called members, through System.IO.
namespace Scripting
{
    public interface IFileSystem3
    {
        bool FileExists(string fileSpec);
    }

    public class FileSystemObject : IFileSystem3
    {
        public bool FileExists(string fileSpec) => System.IO.File.Exists(fileSpec);
    }

    public class FileSystemObjectClass : FileSystemObject { }
}
