using System;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using AxMCDBURNERCONLib;
using Xunit;

// Each burner's tests set the process's BURNER_DISC_FOLDER and make forms: they run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

/// <summary>The second burner control's wrapper, on the device stand-in, as a form holds it.</summary>
public class AxMCDBurnerTests : IDisposable
{
    private readonly string work = Path.Combine(Path.GetTempPath(), "burner-test-" + Guid.NewGuid().ToString("N"));
    private readonly Form form = new Form();
    private readonly AxMCDBurner burner = new AxMCDBurner();
    private readonly ManualResetEvent written = new ManualResetEvent(false);
    /// <summary>
    /// Stays null until OnWriteDone fires, so Assert.False or Assert.True on it also fails when the
    /// event never came.
    /// </summary>
    private bool? writeFailed;

    public AxMCDBurnerTests()
    {
        Environment.SetEnvironmentVariable("BURNER_DISC_FOLDER", Path.Combine(work, "disc"));
        Directory.CreateDirectory(work);
        form.Controls.Add(burner);
        burner.OnWriteDone += (sender, e) => { writeFailed = e.failed; written.Set(); };
        form.Show();
        Assert.True(burner.SelectDevice(0));
        burner.ClearAll();
    }

    [Fact]
    public void BurnsAStagedFileIntoTheDiscFolder()
    {
        string file = Path.Combine(work, "letter.txt");
        File.WriteAllText(file, "Dear reader");
        // The disc path "\\" is the disc's root, so the file is expected at disc/letter.txt
        // directly under the disc folder.
        Assert.True(burner.InsertFile("\\", file));
        burner.Prepare();
        Assert.True(burner.Burn());
        Assert.True(BurnTests.WaitFor(written));
        Assert.False(writeFailed);
        Assert.Equal(0, burner.ErrorNumber);
        Assert.Equal("Dear reader", File.ReadAllText(Path.Combine(work, "disc", "letter.txt")));
    }

    [Fact]
    public void AnAbortedBurnEndsInAFailedWrite()
    {
        string file = Path.Combine(work, "big.bin");
        File.WriteAllBytes(file, new byte[4 * 1024 * 1024]);
        Assert.True(burner.InsertFile("\\", file));
        // The test needs the burn still running (CtlState 1) right after Burn returns, so that
        // AbortBurn has a burn to stop. The 4 MiB file and this WriteSpeed must keep it running
        // that long.
        burner.WriteSpeed = 176;
        Assert.True(burner.Burn());
        Assert.Equal(1, burner.CtlState);
        burner.AbortBurn();
        Assert.True(BurnTests.WaitFor(written));
        Assert.True(writeFailed);
        // By the time the write-done event is handled, the control must be back at state 0 and
        // report the abort in ErrorString.
        Assert.Equal(0, burner.CtlState);
        Assert.Equal("Aborted by user", burner.ErrorString);
    }

    public void Dispose()
    {
        form.Dispose();
        Directory.Delete(work, true);
    }
}
