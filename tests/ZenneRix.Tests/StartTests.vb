Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports ZenneRix
Imports ZenneRix.MainModule
Imports DevExpress.XtraTreeList.Nodes

''' <summary>
''' A first start on a fresh machine: the installer stand-in, then what main does after
''' ProductRegistration, with the user accepting the data folder frmDocsLocation proposes.
''' </summary>
Public Class StartTests
    Private Shared Sub RunPrivate(name As String)
        GetType(MainModule).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing)
    End Sub

    Private Shared Function AllNodes(nodes As TreeListNodes) As IEnumerable(Of TreeListNode)
        Return nodes.Cast(Of TreeListNode)().SelectMany(Function(n) {n}.Concat(AllNodes(n.Nodes)))
    End Function

    <Fact>
    Public Sub FirstStartOpensTheMainWindowWithTheDefaultCabinet()
        Dim data = Path.Combine(Path.GetTempPath(), "vault-" & Guid.NewGuid().ToString("N"))
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", data & "-config")
        Assert.Equal(0, Installer.Install(Application.StartupPath, data))

        xmldoc.Load(Assembly.GetAssembly(GetType(MainModule)).GetManifestResourceStream(GetType(MainModule), "message.xml"))
        dbPwd = Decrypt(CStr(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser").GetValue("DBpwd")), "1m22vvv5", "s@1tValue", "MD5", 9, "@1B2c3D4e5F6g7H8", 192)
        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex")
        xmlWriteFirst()
        DefaultEntry()
        Dim accept As New Timer With {.Interval = 100}
        AddHandler accept.Tick, Sub()
                                    For Each f In Application.OpenForms.OfType(Of frmDocsLocation)().ToList()
                                        accept.Stop()
                                        f.btnNext.PerformClick()
                                    Next
                                End Sub
        accept.Start()
        PromptForDataFolder()
        Assert.True(File.Exists(Path.Combine(data, "Tab", "DVPSDB.FDB")))

        strMainPath = getXml("docslocation") & "Docs"
        strIdxPath = getXml("docslocation") & "Idx data"
        OpenDB()
        RunPrivate("CheckLatestVersion")
        GetServerPathLength()
        RunPrivate("AutoFileTasks")
        objMain = New frmMain
        LoadImages(objMain)
        objMain.Show()
        Application.DoEvents()
        Assert.Contains("My Cabinet", AllNodes(objMain.trvExplorer.Nodes).Select(Function(n) CStr(n.GetValue(0))))
        objMain.Dispose()
    End Sub
End Class
