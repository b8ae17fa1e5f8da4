Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Imports DevExpress.XtraEditors
Imports Extensibility
Imports FirebirdSql.Data.Firebird
Imports FirebirdSql.Data.Firebird.Isql
Imports Lucene.Net.Analysis.Standard
Imports Lucene.Net.QueryParsers
Imports Lucene.Net.Search
Imports Microsoft.Office.Core
Imports Microsoft.Win32
Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>
''' A vault as the add-in finds it: a data folder with Tab\DVPSDB.FDB made from
''' src/ZenneRix/NewDataScript.sql (as tests/ZenneRix.Tests' VaultDb makes it, then
''' DEFAULTCABINET as the program's first start runs it), DVP.xml in %APPDATA%\Melranex with its
''' docslocation and checkoutpath, and the installer's registry key.
''' </summary>
Public Class Vault
    Implements IDisposable

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "garvedex-" & Guid.NewGuid().ToString("N")) & "/"
    Public ReadOnly Connection As FbConnection

    Public Sub New()
        Directory.CreateDirectory(Folder & "Tab")
        ' Mono's registry and %APPDATA% go under the vault folder, not the user's own.
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Folder & "registry")
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Folder & "config")
        ' The add-in can't read the installer's password (its key is not in the source): the
        ' database client takes SYSDBA's from the environment, as Firebird's own client does.
        Environment.SetEnvironmentVariable("ISC_PASSWORD", "masterkey")
        Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSingleUser").SetValue("DocsLocation", Folder)
        Directory.CreateDirectory(Folder & "config/Melranex")
        File.WriteAllText(Folder & "config/Melranex/DVP.xml", "<NewDataSet><DVP><docslocation>" & Folder & "</docslocation><checkoutpath>" & Folder & "Checked Out</checkoutpath></DVP></NewDataSet>")

        Dim cs = "Local Server=" & Environment.MachineName & ";Database=" & Folder & "Tab\DVPSDB.FDB;User=SYSDBA;Password=masterkey"
        FbConnection.CreateDatabase(cs)
        Dim script As New FbScript(Path.Combine(RepoRoot(), "src", "ZenneRix", "NewDataScript.sql"))
        script.Parse()
        Connection = New FbConnection(cs)
        Connection.Open()
        Dim batch As New FbBatchExecution(Connection)
        For Each st In script.Results
            batch.SqlStatements.Add(st)
        Next
        batch.Execute()
        Using cmd As New FbCommand With {.CommandText = "DEFAULTCABINET", .CommandType = CommandType.StoredProcedure, .Connection = Connection}
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Shared Function RepoRoot(<CallerFilePath> Optional source As String = "") As String
        Dim d = Path.GetDirectoryName(source)
        While Not Directory.Exists(Path.Combine(d, "src", "ZenneRix"))
            d = Path.GetDirectoryName(d)
        End While
        Return d
    End Function

    Public Function Scalar(sql As String, ParamArray values As Object()) As Object
        Using cmd As New FbCommand(sql, Connection)
            For i = 0 To values.Length - 1
                cmd.Parameters.Add("@p" & i, values(i))
            Next
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Connection.Close()
        FbConnection.ClearAllPools()
        Try
            Directory.Delete(Folder, True)
        Catch
        End Try
    End Sub
End Class

Public Class SaveFromOfficeTests
    Implements IClassFixture(Of Vault)

    Private ReadOnly vault As Vault

    Public Sub New(fixture As Vault)
        vault = fixture
    End Sub

    ''' <summary>The COM add-in object Office passes as AddInInst.</summary>
    Public Class AddIn
        Public ReadOnly Property ProgId As String = "GarveDex.Connect"
    End Class

    ''' <summary>
    ''' Clicks the button and answers the add-in's dialogs as a user would, in order: each answer
    ''' runs once its form is open (a timer ticks inside the dialogs' own message loops).
    ''' </summary>
    Private Shared Sub ClickAndAnswer(button As CommandBarButton, ParamArray answers As Action(Of Form)())
        Dim pending As New Queue(Of Action(Of Form))(answers)
        Dim unexpected As New List(Of String)
        Dim last As Form = Nothing, since = DateTime.Now
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   Dim f = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(o) o.Visible AndAlso o.Modal)
                                   If f Is Nothing Then Return
                                   If f Is last Then
                                       ' An answer that left its dialog open: closed, and the test fails.
                                       If (DateTime.Now - since).TotalSeconds > 10 Then unexpected.Add(f.Text & ": still open") : f.Close()
                                       Return
                                   End If
                                   last = f : since = DateTime.Now
                                   ' A dialog no answer is left for (a message box, say): closed, and the test fails.
                                   If pending.Count = 0 Then unexpected.Add(f.Text) : f.Close() : Return
                                   Dim answer = pending.Dequeue()
                                   ' Answered from the dialog's own message loop, so that a dialog it opens meets this timer too.
                                   f.BeginInvoke(New MethodInvoker(Sub()
                                                                       Try
                                                                           answer(f)
                                                                       Catch ex As Exception
                                                                           unexpected.Add(f.Text & ": " & ex.Message) : f.Close()
                                                                       End Try
                                                                   End Sub))
                               End Sub
        timer.Start()
        button.Execute()
        timer.Dispose()
        Assert.Empty(unexpected)
        Assert.True(pending.Count = 0, pending.Count & " dialog(s) never shown")
    End Sub

    Private Shared Function Find(Of T As Control)(f As Form, name As String) As T
        Return DirectCast(f.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>frmOpenVault: click the cabinet in the list, then Save.</summary>
    Private Shared Sub PickCabinet(f As Form, name As String)
        Dim list = Find(Of ListView)(f, "lvdrfl")
        list.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = name).Selected = True
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(list, {EventArgs.Empty})
        Find(Of Button)(f, "btnOk").PerformClick()
    End Sub

    ''' <summary>Word opens a document (name, text) of the vault's folder and loads the add-in: its "Save to
    ''' Melranex" button.</summary>
    Private Function SaveInWord(word As OfficeHost.WordApplication, name As String, text As String, connect As GarveDex.Connect, ByRef custom As Array) As CommandBarButton
        File.WriteAllText(vault.Folder & name, text)
        word.OpenFile(vault.Folder & name)
        connect.OnConnection(word, ext_ConnectMode.ext_cm_Startup, New AddIn(), custom)
        connect.OnStartupComplete(custom)
        Return word.CommandBars("File").Controls.OfType(Of CommandBarButton)().Single(Function(b) b.Caption = "Save to Melranex")
    End Function

    <Fact>
    Public Sub NewDocumentIsSavedIntoTheVaultAndSavedAgainAsVersion()
        Dim word As New OfficeHost.WordApplication()
        Dim connect As New GarveDex.Connect()
        Dim custom As Array = New Object() {}
        Dim save = SaveInWord(word, "Report.doc", "Quarterly figures for the northern region", connect, custom)

        ' Save: My Cabinet, the proposed name, a description.
        ClickAndAnswer(save,
            Sub(f) PickCabinet(f, "My Cabinet"),
            Sub(f)
                Find(Of TextEdit)(f, "txtDesc").Text = "northern figures"
                Find(Of Button)(f, "btnOk").PerformClick()
            End Sub)

        Dim fileId = CStr(vault.Scalar("select fileid from container where filename = @p0 and folderid = @p1", "Report.doc", "FD00000002"))
        Assert.Matches("^FL[0-9]{8}$", fileId)
        Assert.Equal("northern figures", CStr(vault.Scalar("select filedesc from container where fileid = @p0", fileId)))
        Dim stored = vault.Folder & "Docs/FD00000002/" & fileId & ".doc"
        Assert.Equal("Quarterly figures for the northern region", File.ReadAllText(stored))
        Assert.Equal(vault.Folder & "Checked Out/My Cabinet/Report.doc", word.ActiveDocument.FullName)
        Dim searcher As New IndexSearcher(vault.Folder & "Idx Data")
        Dim hits = searcher.Search(QueryParser.Parse("quarterly", "text", New StandardAnalyzer()))
        Assert.Equal(1, hits.Length())
        Assert.Equal(fileId, hits.Doc(0).Get("fileid"))
        searcher.Close()

        ' The saved document stays checked out to the user; checking it in (as the program does)
        ' lets the add-in save it over the vault's copy.
        vault.Scalar("update container set checkoutflg = '0' where fileid = @p0", fileId)
        ClickAndAnswer(save,
            Sub(f) PickCabinet(f, "My Cabinet"),
            Sub(f) Find(Of Button)(f, "btnOk").PerformClick(),
            Sub(f)
                Find(Of RadioGroup)(f, "rbtnVersion").SelectedIndex = 0
                Find(Of TextEdit)(f, "txtVersionNote").Text = "first draft"
                Find(Of Button)(f, "btnYes").PerformClick()
            End Sub)

        Dim versionId = fileId & "00001"
        Assert.Equal(1, CInt(vault.Scalar("select version from fileversion where fileid = @p0", versionId)))
        Assert.Equal("first draft", CStr(vault.Scalar("select versionnote from container where fileid = @p0", fileId)))
        Assert.True(File.Exists(vault.Folder & "Docs/FD00000002/" & versionId & ".doc"), "the old copy")
        Assert.True(File.Exists(stored))
        connect.OnBeginShutdown(custom)
    End Sub

    <Fact>
    Public Sub SubFolderPickedFromTheLocationTreeIsSavedInto()
        vault.Scalar("insert into folderstructure (folderid, folderheader, foldername) values ('FD00000901', 'FD00000002', 'Clients')")
        vault.Scalar("insert into folderstructure (folderid, folderheader, foldername) values ('FD00000902', 'FD00000901', 'Acme')")
        Dim connect As New GarveDex.Connect()
        Dim custom As Array = New Object() {}
        Dim save = SaveInWord(New OfficeHost.WordApplication(), "Offer.doc", "Offer for Acme", connect, custom)

        ' Save: the user opens My Cabinet, Clients and Acme, goes back to Clients in the location
        ' combo's tree and saves there with nothing selected.
        ClickAndAnswer(save,
            Sub(f)
                Dim list = Find(Of ListView)(f, "lvdrfl")
                Dim raise = Sub(c As Control, handler As String) GetType(Control).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
                For Each name In {"My Cabinet", "Clients", "Acme"}
                    list.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = name).Selected = True
                    raise(list, "OnDoubleClick")
                Next
                raise(Find(Of ImageComboBoxEdit)(f, "imgCmbdrfl"), "OnClick")
                Dim tree = Find(Of DevExpress.XtraTreeList.TreeList)(f, "trvFold").Controls.OfType(Of TreeView)().Single()
                ClickAt(tree, tree.Nodes(0).Nodes(0).Nodes(0).Bounds)
                Find(Of Button)(f, "btnOk").PerformClick()
            End Sub,
            Sub(f) Find(Of Button)(f, "btnOk").PerformClick())

        Dim fileId = CStr(vault.Scalar("select fileid from container where filename = @p0 and folderid = @p1", "Offer.doc", "FD00000901"))
        Assert.Equal("Offer for Acme", File.ReadAllText(vault.Folder & "Docs/FD00000002/FD00000901/" & fileId & ".doc"))
        connect.OnBeginShutdown(custom)
    End Sub

    ''' <summary>A window message handed to c as the message loop hands it (a key first to the dialog keys).</summary>
    Private Shared Sub Send(c As Control, msg As Integer, wParam As Integer, Optional x As Integer = 0, Optional y As Integer = 0)
        Dim m = Message.Create(c.Handle, msg, New IntPtr(wParam), New IntPtr(y << 16 Or x))
        If msg <> &H100 OrElse Not c.PreProcessMessage(m) Then GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {m})
        Application.DoEvents()
    End Sub

    ''' <summary>A left click at the middle of r on c.</summary>
    Private Shared Sub ClickAt(c As Control, r As System.Drawing.Rectangle)
        Send(c, &H201, 1, r.X + r.Width \ 2, r.Y + r.Height \ 2)
        Send(c, &H202, 0, r.X + r.Width \ 2, r.Y + r.Height \ 2)
    End Sub

    ''' <summary>Types text as the keyboard does: each key goes down on the focused control, then its character
    ''' goes to that same control.</summary>
    Private Shared Sub Type(f As Form, text As String)
        For Each ch In text
            Dim c As Control = f
            While c.Controls.Cast(Of Control)().Any(Function(x) x.ContainsFocus)
                c = c.Controls.Cast(Of Control)().First(Function(x) x.ContainsFocus)
            End While
            Send(c, &H100, AscW(Char.ToUpperInvariant(ch)))
            Send(c, &H102, AscW(ch))
        Next
    End Sub

    <Fact>
    Public Sub ProfileValueTypedIntoTheGridIsSaved()
        Dim connect As New GarveDex.Connect()
        Dim custom As Array = New Object() {}
        Dim save = SaveInWord(New OfficeHost.WordApplication(), "Minutes.doc", "Minutes of the board", connect, custom)

        ' Save: My Cabinet; the user clicks the value of the General profile's Keywords, types one
        ' (the vault has no value yet to pick) and clicks OK.
        ClickAndAnswer(save,
            Sub(f) PickCabinet(f, "My Cabinet"),
            Sub(f)
                Dim grid = Find(Of DevExpress.XtraGrid.GridControl)(f, "gdProfile").Controls.OfType(Of DataGridView)().Single()
                ClickAt(grid, grid.GetCellDisplayRectangle(1, 0, False))
                Type(f, "board")
                Dim ok = Find(Of Button)(f, "btnOk")
                ClickAt(ok, ok.ClientRectangle)
            End Sub)

        Dim fileId = CStr(vault.Scalar("select fileid from container where filename = @p0", "Minutes.doc"))
        Assert.Equal("board", CStr(vault.Scalar("select propertyvalue from fileprofile where fileid = @p0 and propertyid = 1", fileId)))
        Assert.Equal("board", CStr(vault.Scalar("select propertyvalue from propertyvalue where propertyid = 1")))
        connect.OnBeginShutdown(custom)
    End Sub

    <Fact>
    Public Sub SelectedMailIsSavedFromOutlook()
        Dim mail As New Outlook.MailItem With {.Subject = "Budget for May", .Body = "See the figures."}
        Dim host As New Outlook.Application With {.Explorer = New Outlook.Explorer With {.Selection = New Outlook.Selection(mail)}}
        Dim connect As New GarveDex.Connect()
        Dim custom As Array = New Object() {}
        connect.OnConnection(host, ext_ConnectMode.ext_cm_Startup, New AddIn(), custom)
        connect.OnStartupComplete(custom)
        Dim save = host.Explorer.CommandBars("Standard").Controls.OfType(Of CommandBarButton)().Single(Function(b) b.Caption = "Melranex")

        ' Save: My Cabinet, the mail's subject as the name.
        ClickAndAnswer(save, Sub(f) PickCabinet(f, "My Cabinet"), Sub(f) Find(Of Button)(f, "btnOk").PerformClick())

        Dim fileId = CStr(vault.Scalar("select fileid from container where filename = @p0 and folderid = @p1", "Budget for May.msg", "FD00000002"))
        Assert.Contains("See the figures.", File.ReadAllText(vault.Folder & "Docs/FD00000002/" & fileId & ".msg"))
        ' The save is audited against the new file.
        Assert.Equal(1, CInt(vault.Scalar("select count(*) from auditevent where fileid = @p0 and event = 0", fileId)))
        ' An item of a type not saved (a meeting request) comes first: the mail after it is still saved.
        host.Explorer.Selection = New Outlook.Selection(New Object(), New Outlook.MailItem With {.Subject = "Minutes", .Body = "Agreed."})
        ClickAndAnswer(save, Sub(f) PickCabinet(f, "My Cabinet"), Sub(f) Find(Of Button)(f, "btnOk").PerformClick())
        Assert.Equal(1, CInt(vault.Scalar("select count(*) from container where filename = @p0", "Minutes.msg")))
        connect.OnBeginShutdown(custom)
    End Sub
End Class
