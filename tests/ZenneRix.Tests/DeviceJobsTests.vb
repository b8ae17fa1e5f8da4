Imports System.Reflection
Imports System.Windows.Forms
Imports ZenneRix
Imports ZenneRix.MainModule
Imports DevExpress.XtraTreeList.Nodes

''' <summary>The jobs that go through a device or host stand-in: print to vault, burn to disc, email, archive to disc or folder, backup and restore.</summary>
Public Class DeviceJobsTests
    Inherits VaultTest
    ''' <summary>
    ''' Polls cond every 20 ms until it holds or the deadline passes. Application.DoEvents keeps
    ''' this thread's window messages and WinForms timers running while it waits, which a plain
    ''' sleep would block. The final cond() is evaluated once more, so a condition that turns true
    ''' just at the deadline still counts. For example, seconds = 20 allows roughly 1000 polls.
    ''' </summary>
    Private Shared Function WaitFor(cond As Func(Of Boolean), Optional seconds As Integer = 60) As Boolean
        Dim until = Now.AddSeconds(seconds)
        Do Until cond() OrElse Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return cond()
    End Function

    ''' <summary>
    ''' Searches every node of the explorer tree for the first one whose column 0 reads "My
    ''' Cabinet"; First throws if there is none.
    ''' </summary>
    Private Shared Sub FocusCabinet(main As frmMain)
        Focus(main, AllNodes(main.trvExplorer.Nodes).First(Function(n) CStr(n.GetValue(0)) = "My Cabinet"))
    End Sub

    ''' <summary>
    ''' Show_Error and the message-box answering are set before any job runs, so that the Boxes
    ''' checks in the tests see every box the job raises.
    ''' </summary>
    Private Function Start() As frmMain
        Dim main = Vault.Start()
        Show_Error = True
        AnswerMessageBoxes()
        Return main
    End Function

    ''' <summary>Double-clicks the named item of a list.</summary>
    Private Shared Sub Open(list As ListView, name As String)
        ' First throws if no item has this text. The item is selected before the protected
        ' OnDoubleClick is invoked through reflection, so the DoubleClick handlers see it as the
        ' selected item.
        list.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = name).Selected = True
        GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(list, {EventArgs.Empty})
    End Sub

    ''' <summary>Prints a document to the vault's PDF printer, as another program does through the printer's spool
    ''' folder, and files it as name.pdf in My Cabinet.</summary>
    Private Shared Sub PrintToVault(name As String)
        ' The spool folder is DataFolder with "-spool" appended, so a data folder of C:\v gives
        ' C:\v-spool. The variable is set before InitializePrinter is called.
        Dim spool = Vault.DataFolder & "-spool"
        Environment.SetEnvironmentVariable("PDF_PRINTER_SPOOL_FOLDER", spool)
        InitializePrinter()
        ' Both dialog handlers are registered before the job file is written, because the dialogs
        ' open in response to the job. The first one double-clicks into Melranex and then My
        ' Cabinet, and gives the file its name.
        WhenShown(Of frmOpenVault)(Sub(f)
                                       Open(f.lvdrfl, "Melranex")
                                       Open(f.lvdrfl, "My Cabinet")
                                       f.txtpath1.Text = name
                                       f.btnOk.PerformClick()
                                   End Sub)
        WhenShown(Of frmAddFileFolder)(Sub(f) f.btnOk.PerformClick())
        Dim job = Path.Combine(spool, name & ".pdf")
        ' Writes the smallest PDF body: a version header and an end-of-file marker.
        File.WriteAllText(job, "%PDF-1.4" & vbLf & "%%EOF" & vbLf)
        ' The job counts as taken once its file leaves the spool folder; after 30 s the assert
        ' fails.
        Assert.True(WaitFor(Function() Not File.Exists(job), 30))
    End Sub

    <Fact>
    Public Sub PrintedDocumentLandsInTheVault()
        Dim main = Start()
        ' Leaves a stale Invoice.pdf in the temp folder, so filing must still succeed when a file
        ' of that name already exists there.
        File.WriteAllText(Path.Combine(Path.GetTempPath(), "Invoice.pdf"), "left from an earlier print")
        PrintToVault("Invoice")
        Assert.Equal("FD00000002", CStr(Scalar("select folderid from container where filename='Invoice.pdf'")))
        ' No message box may have been shown during the job.
        Assert.Empty(Boxes)
        Vault.Stop()
    End Sub

    <Fact>
    Public Sub BurnToCDPutsTheCabinetOnTheDisc()
        Dim main = Start()
        Dim disc = Vault.DataFolder & "-disc"
        Environment.SetEnvironmentVariable("BURNER_DISC_FOLDER", disc)
        PrintToVault("Invoice")
        FocusCabinet(main)
        Dim message = ""
        ' The handler must be registered before the menu click that shows the form. message is
        ' read only after that click returns, so the asserts rely on the handler having run inside
        ' the click.
        WhenShown(Of frmBurnToCD)(Sub(f)
                                      ' The Burn button can be disabled while the form prepares;
                                      ' the test waits up to 20 s for it.
                                      WaitFor(Function() f.cmdBurn.Enabled, 20)
                                      f.cmdBurn.PerformClick()
                                      ' The Cancel button's caption becomes "Close" when the burn
                                      ' ends. Other forms use "&Close" with an accelerator, so
                                      ' each caption must be matched exactly.
                                      WaitFor(Function() f.cmdCancel.Text = "Close", 60)
                                      message = f.lblMessage.Text
                                      f.cmdCancel.PerformClick()
                                  End Sub)
        main.miBurnCDDVD.PerformClick()
        Assert.Equal("Burning completed successfully.", message)
        ' The cabinet appears as a folder of its own inside the disc folder.
        Assert.True(File.Exists(Path.Combine(disc, "My Cabinet", "Invoice.pdf")))
        Assert.Empty(Boxes)
        Vault.Stop()
    End Sub

    <Fact>
    Public Sub BackupToADvdBurnsTheBackup()
        Dim main = Start()
        Dim disc = Vault.DataFolder & "-disc"
        Environment.SetEnvironmentVariable("BURNER_DISC_FOLDER", disc)
        Dim message = ""
        WhenShown(Of frmBackupRestore)(Sub(f)
                                           ' Index 0 on the first page chooses backup, and backup
                                           ' type index 1 leads to the disc page, where disk type
                                           ' index 1 is set.
                                           f.rbtnBackupRestore.SelectedIndex = 0
                                           f.rbtnBackupType.SelectedIndex = 1
                                           f.cmdNext.PerformClick()
                                           f.rbtnDiskType.SelectedIndex = 1
                                           f.txtFileName.Text = "bk"
                                           ' Next may stay disabled until the file name is
                                           ' accepted.
                                           WaitFor(Function() f.cmdNext.Enabled, 20)
                                           f.cmdNext.PerformClick()
                                           WaitFor(Function() f.cmdCancel.Text = "&Close", 120)
                                           message = f.lblmessage.Text
                                           f.cmdCancel.PerformClick()
                                       End Sub)
        main.miBakupRestore.PerformClick()
        Assert.Equal("Burning completed successfully.", message)
        ' The backup file is placed under a folder named after the file name given, bk.
        Assert.True(File.Exists(Path.Combine(disc, "bk", "DVPSDB.gbk")))
        Assert.Empty(Boxes)
        Vault.Stop()
    End Sub

    <Fact>
    Public Sub BackupToAFileAndRestoreBringsTheDataBack()
        Dim main = Start()
        Dim target = Path.Combine(Vault.DataFolder, "backups")
        Directory.CreateDirectory(target)
        PrintToVault("Invoice")
        ' Single throws unless printing produced exactly one FL file under strMainPath.
        Dim doc = Directory.GetFiles(strMainPath, "FL*", SearchOption.AllDirectories).Single()
        WhenShown(Of frmBackupRestore)(Sub(f)
                                           f.rbtnBackupRestore.SelectedIndex = 0
                                           f.cmdNext.PerformClick()
                                           f.txtBackupLocation.Text = target
                                           f.txtFileName.Text = "bk"
                                           f.cmdNext.PerformClick()
                                           WaitFor(Function() f.cmdCancel.Text = "&Close", 120)
                                           f.cmdCancel.PerformClick()
                                       End Sub)
        main.miBakupRestore.PerformClick()
        Assert.True(File.Exists(Path.Combine(target, "bk", "DVPSDB.gbk")))
        ' Both the database and the files are changed after the backup, so the restore has to
        ' bring back each of them.
        Scalar("update drawer set drawername='Renamed' where drawerid='DR00000002'")
        File.Delete(doc)
        WhenShown(Of frmBackupRestore)(Sub(f)
                                           ' Index 1 chooses restore; the two Next clicks move
                                           ' through the wizard using its defaults.
                                           f.rbtnBackupRestore.SelectedIndex = 1
                                           f.cmdNext.PerformClick()
                                           f.cmdNext.PerformClick()
                                           ' The wait also ends on a message containing "fail", so
                                           ' a failed restore does not run out the full 120 s; the
                                           ' asserts that follow decide the result.
                                           WaitFor(Function() f.cmdCancel.Text = "&Restart" OrElse f.lblmessage.Text.Contains("fail"), 120)
                                           ' The condition is never true, so this simply keeps
                                           ' messages pumping for one second.
                                           WaitFor(Function() False, 1)
                                           f.Close()
                                       End Sub)
        main.miBakupRestore.PerformClick()
        OpenConnection()
        Assert.Equal("My Cabinet", CStr(Scalar("select drawername from drawer where drawerid='DR00000002'")))
        Assert.True(File.Exists(doc))
        ' After the restore, none of these folders may remain in the data folder.
        Assert.Empty({"Docs1", "Tab1", "Idx Data1"}.Where(Function(d) Directory.Exists(Path.Combine(Vault.DataFolder, d))))
        Vault.Stop()
    End Sub
    <Fact>
    Public Sub EmailAttachesTheSelectedFile()
        Dim main = Start()
        Dim outbox = Vault.DataFolder & "-outbox"
        ' Each mail is expected in a subfolder of the outbox folder; Single further down requires
        ' exactly one.
        Environment.SetEnvironmentVariable("MAIL_OUTBOX_FOLDER", outbox)
        PrintToVault("Invoice")
        FocusCabinet(main)
        SelectRow(main, "Invoice.pdf")
        Click(main.mi_popEmailDlg)
        Assert.True(File.Exists(Path.Combine(Directory.GetDirectories(outbox).Single(), "Invoice.pdf")))
        Assert.Empty(Boxes)
        Vault.Stop()
    End Sub

    <Fact>
    Public Sub ExportToCDPutsTheVaultOnTheDisc()
        Dim main = Start()
        Dim disc = Vault.DataFolder & "-disc"
        Environment.SetEnvironmentVariable("BURNER_DISC_FOLDER", disc)
        PrintToVault("Invoice")
        ' Sets the reply given to the question box the export asks.
        Answer = "No"
        Dim message = ""
        WhenShown(Of frmExportToCD)(Sub(f)
                                        ' Archive type index 1 is chosen before waiting for the
                                        ' Burn button to become enabled.
                                        f.rbtnArchiveType.SelectedIndex = 1
                                        WaitFor(Function() f.cmdBurn.Enabled, 20)
                                        f.cmdBurn.PerformClick()
                                        WaitFor(Function() f.cmdCancel.Text = "&Close", 60)
                                        message = f.lblMessage.Text
                                        f.cmdCancel.PerformClick()
                                    End Sub)
        Click(main.miArchiveCDDVD)
        Assert.Equal("Burning completed successfully.", message)
        Assert.True(File.Exists(Path.Combine(disc, "My Cabinet", "Invoice.pdf")))
        Vault.Stop()
    End Sub
    ''' <summary>From the File menu, or from Options (Repository, Archive to other locations).</summary>
    <Theory, InlineData(False), InlineData(True)>
    Public Sub ArchiveToAFolderPickedInTheShellsDialog(fromOptions As Boolean)
        Dim main = Start()
        Dim target = Vault.DataFolder & "-archive"
        Directory.CreateDirectory(target)
        ' The shell's folder dialog is expected to return this folder.
        Environment.SetEnvironmentVariable("SHELL_BROWSE_FOLDER", target)
        PrintToVault("Invoice")
        Answer = "No"
        If fromOptions Then
            WhenShown(Of frmPref)(Sub(f)
                                      ' Switches the preferences form to its Repository page;
                                      ' option index 1 there is the counterpart of the hard-drive
                                      ' menu item.
                                      OrganiseJobsTests.OpenPage(f, "Repository")
                                      f.rdCdDvd.SelectedIndex = 1
                                      f.btnExportEntireRepository.PerformClick()
                                      f.Close()
                                  End Sub)
            main.miPreferences.PerformClick()
        Else
            Click(main.miArciveHarddrive)
        End If
        ' The archive lays out vault name, then cabinet, then file.
        Assert.True(File.Exists(Path.Combine(target, "Melranex", "My Cabinet", "Invoice.pdf")))
        ' Boxes keeps the order in which they were shown, and the archive must end with message
        ' A225.
        Assert.Equal(Message("A225"), Boxes.Last())
        Vault.Stop()
    End Sub
    <Fact>
    Public Sub ScannedPageIsFiledInTheFocusedCabinet()
        Dim main = Start()
        Dim pages = Vault.DataFolder & "-scanner"
        Directory.CreateDirectory(pages)
        ' Builds an 850 by 1100 white page with dark text and saves it as page1.png in the scan
        ' folder.
        Using page As New Drawing.Bitmap(850, 1100)
            Using g = Drawing.Graphics.FromImage(page)
                g.Clear(Drawing.Color.White)
                g.DrawString("Invoice 42", New Drawing.Font(Drawing.FontFamily.GenericSansSerif, 40), Drawing.Brushes.Black, 50, 50)
            End Using
            page.Save(Path.Combine(pages, "page1.png"))
        End Using
        Environment.SetEnvironmentVariable("EZTWAIN_SCAN_FOLDER", pages)
        FocusCabinet(main)
        Answer = "No"
        ' The second argument is a condition on the shown form, here that its new-file box is
        ' checked.
        WhenShown(Of frmScanner)(Sub(f)
                                     f.cmdScan.PerformClick()
                                     f.txtFlname.Text = "Scan1"
                                     f.cmdSave.PerformClick()
                                     f.cmdClose.PerformClick()
                                 End Sub, Function(f) f.chkNewFile.Checked)
        Click(main.miScanDocs)
        Assert.Equal("FD00000002", CStr(Scalar("select folderid from container where filename like 'Scan1.%'")))
        ' Boxes holds exactly one box, message A50.
        Assert.Equal({Message("A50")}, Boxes)
        ' Eleven pages filed one a file: each page file lands under its own number.
        For i = 2 To 11
            ' Copies the first page to page2 through page11, which with page1 gives eleven pages.
            File.Copy(Path.Combine(pages, "page1.png"), Path.Combine(pages, "page" & i & ".png"))
        Next
        WhenShown(Of frmScanner)(Sub(f)
                                     f.chkMultiplePage.Checked = True
                                     f.chkMakeNewFile.Checked = True
                                     ' One page per file, with a new file each time, should make
                                     ' eleven separate files from eleven pages.
                                     f.spnNoOfPages.Value = 1
                                     f.cmdScan.PerformClick()
                                     f.txtFlname.Text = "Page"
                                     f.cmdSave.PerformClick()
                                     f.cmdClose.PerformClick()
                                 End Sub, Function(f) f.chkNewFile.Checked)
        Click(main.miScanDocs)
        ' Counts distinct names, so eleven separate files are needed, not repeats of one name.
        Assert.Equal(11, CInt(Scalar("select count(distinct filename) from container where folderid = 'FD00000002' and filename like 'Page%'")))
        ' Boxes accumulates over the whole test, so the second scan adds a second A50.
        Assert.Equal({Message("A50"), Message("A50")}, Boxes)
        Vault.Stop()
    End Sub
End Class
