// Stand-in for the Windows shell's context-menu component (DVShellContext): a host. The shell's
// menu of verbs for local files does not exist here, so ShellContextMenu shows nothing and no
// item counts as chosen; the caller's flags all read False and it goes on.
namespace DVShellContext
{
    public class ShellContextClass
    {
        public bool NewTabClick { get; private set; }
        public bool CutClick { get; private set; }
        public bool CopyClick { get; private set; }
        public bool PasteClick { get; private set; }
        public bool DeleteClick { get; private set; }
        public bool BurnCDClick { get; private set; }

        public void ShellContextMenu(string[] paths, float xTwips, float yTwips, long hwnd,
            bool bit, bool mainPath, string licenseKey)
        {
        }
    }

    // Named by an Imports line in the program (frmMain.MenuCommands.vb); nothing is called on it.
    public class clsShellContext { }
}
