/*
 * Burns through the AxMCDBControl wrapper, set up as the burn form's designer and Load do, into a
 * temp disc folder named by BURNER_DISC_FOLDER. Stage builds a source folder of zero-filled files,
 * adds it under a disc folder of the same name and prepares the compilation. The tests then burn,
 * wait for OnWriteDone by pumping messages, and check the copied files or the abort state. Dispose
 * closes the form and deletes the work folder.
 */
using System;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using AxMCDBXLib;
using Xunit;

public class BurnTests : IDisposable
{
    private readonly string work = Path.Combine(Path.GetTempPath(), "burn-test-" + Guid.NewGuid().ToString("N"));
    private readonly Form form = new Form();
    private readonly AxMCDBControl burner = new AxMCDBControl();
    private readonly ManualResetEvent written = new ManualResetEvent(false);
    private bool? writeFailed;

    public BurnTests()
    {
        Environment.SetEnvironmentVariable("BURNER_DISC_FOLDER", Path.Combine(work, "disc"));
        // As frmBurnToCD's designer and Load set the control up.
        ((System.ComponentModel.ISupportInitialize)burner).BeginInit();
        // These properties are set between BeginInit and EndInit, and the control is added to the
        // form there too, matching the designer's order.
        burner.Enabled = true;
        burner.Name = "MCDBurner";
        burner.Visible = false;
        form.Controls.Add(burner);
        ((System.ComponentModel.ISupportInitialize)burner).EndInit();
        burner.OnWriteDone += (sender, e) => { writeFailed = e.failed; written.Set(); };
        form.Show();
        // The authorization values are set after the form is shown and before SelectDevice, whose
        // success the constructor asserts.
        burner.AuthorizationName = "name";
        burner.AuthorizationKey = "key";
        Assert.True(burner.SelectDevice(0));
    }

    /// <summary>Like a COM control's, the events come through the form's message loop.</summary>
    internal static bool WaitFor(WaitHandle done)
    {
        var until = DateTime.Now.AddSeconds(10);
        // The events reach the handler only when this thread dispatches the form's messages. The
        // loop waits in 10 ms slices and runs DoEvents between them, giving up after about 10
        // seconds.
        while (!done.WaitOne(10) && DateTime.Now < until)
            Application.DoEvents();
        // A last check, so an event set during the final slice still counts. If the event never
        // came, the result is false after the deadline.
        return done.WaitOne(0);
    }

    /// <summary>
    /// Each size becomes one zero-filled file in work/name. For example, Stage("Docs", 1000, 5000)
    /// writes file0.bin of 1000 bytes and file1.bin of 5000 bytes, which the first test then finds
    /// under disc/Docs.
    /// </summary>
    private string Stage(string name, params int[] sizes)
    {
        string folder = Path.Combine(work, name);
        Directory.CreateDirectory(folder);
        for (int i = 0; i < sizes.Length; i++)
            File.WriteAllBytes(Path.Combine(folder, "file" + i + ".bin"), new byte[sizes[i]]);
        // The compilation is cleared first, so only this folder is burned.
        burner.ClearAll();
        burner.CreateDir("\\", name);
        burner.InsertDir("\\" + name, folder, "*.*", true, false);
        burner.Prepare();
        return folder;
    }

    [Fact]
    public void BurnsAStagedFolderIntoTheDiscFolder()
    {
        Stage("Docs", 1000, 5000);
        Assert.True(burner.Burn());
        Assert.True(WaitFor(written));
        Assert.False(writeFailed);
        Assert.Equal(0, burner.State());
        Assert.Equal(1000, new FileInfo(Path.Combine(work, "disc", "Docs", "file0.bin")).Length);
        Assert.Equal(5000, new FileInfo(Path.Combine(work, "disc", "Docs", "file1.bin")).Length);
    }

    [Fact]
    public void AbortStopsTheBurnAndSaysSo()
    {
        Stage("Big", 4 * 1024 * 1024);
        burner.SetDeviceSpeed(176, 176);
        Assert.True(burner.Burn());
        Assert.Equal(1, burner.State());
        burner.AbortOperation();
        // State is polled without pumping messages: the test expects the state to return to 0
        // without the message loop. Only afterwards does WaitFor pump messages for OnWriteDone.
        var until = DateTime.Now.AddSeconds(10);
        while (burner.State() != 0 && DateTime.Now < until)
            Thread.Sleep(10);
        Assert.Equal(0, burner.State());
        Assert.Equal("Aborted by user", burner.ErrorString());
        Assert.True(WaitFor(written));
        Assert.True(writeFailed);
    }

    public void Dispose()
    {
        form.Dispose();
        Directory.Delete(work, true);
    }
}
