// Stand-in for Windows' rundll32.exe as the program runs it when a document does not open by
// itself: "rundll32.exe shell32.dll,OpenAs_RunDLL <file>", the shell's Open With dialog. The
// desktop's part here is xdg-open: the file (backslashes read as folder separators) is handed to it,
// which opens it in the program the desktop has for its type. Like rundll32 it does not wait for
// that program. Shell finds it in the current folder (the program's, as README starts it) or on PATH.
using System;
using System.Diagnostics;
using System.Linq;

static class Rundll32
{
    static int Main(string[] args)
    {
        if (args.Length < 2 || !args[0].Equals("shell32.dll,OpenAs_RunDLL", StringComparison.OrdinalIgnoreCase))
            return 1;
        string file = string.Join(" ", args.Skip(1)).Replace('\\', '/');
        Process.Start(new ProcessStartInfo("xdg-open", "\"" + file + "\"") { UseShellExecute = false });
        return 0;
    }
}
