using System;
using System.ComponentModel;
using System.IO;
using System.Windows.Forms;
using AxMCDBURNERCONLib;

/// <summary>
/// A caller's part of burning a folder with the second burner control, and no more: a form holds
/// the control, stages the files of the folder given at the root of the disc and burns them; when
/// the control's write-done event comes, it prints what the control reports and ends.
/// Usage: BurnFolder.exe folder
/// </summary>
static class Program
{
    [STAThread]
    static int Main(string[] args)
    {
        if (args.Length != 1)
        {
            Console.Error.WriteLine("Usage: BurnFolder.exe folder");
            return 2;
        }
        string folder = Path.GetFullPath(args[0]);
        var form = new Form { Text = "Burn " + folder };
        var burner = new AxMCDBurner();
        ((ISupportInitialize)burner).BeginInit();
        form.Controls.Add(burner);
        ((ISupportInitialize)burner).EndInit();
        bool failed = true;
        burner.OnWriteDone += (sender, e) =>
        {
            failed = e.failed;
            Console.WriteLine("Write done: failed = {0}, {1} blocks, error {2} \"{3}\"", e.failed, burner.ImageSize, burner.ErrorNumber, burner.ErrorString);
            form.Close();
        };
        form.Shown += (sender, e) =>
        {
            burner.SelectDevice(0);
            burner.ClearAll();
            if (!burner.InsertDir("\\", folder, "*.*", true, false))
                Console.WriteLine("Nothing staged from " + folder);
            burner.Prepare();
            Console.WriteLine("Burning {0} blocks to {1}", burner.ImageSize, burner.get_DeviceName(0));
            if (!burner.Burn())
            {
                Console.WriteLine("Burn refused: " + burner.ErrorString);
                form.Close();
            }
        };
        Application.Run(form);
        return failed ? 1 : 0;
    }
}
