Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports ZenneRix
Imports ZenneRix.MainModule
Imports DevExpress.XtraTreeList.Nodes

''' <summary>
''' A first start on a fresh machine: the installer stand-in, then what main does after
''' ProductRegistration, with the user accepting the data folder frmDocsLocation proposes.
''' Other tests start the program the same way.
''' </summary>
Public NotInheritable Class Vault
    Public Shared Property DataFolder As String

    ''' <summary>The tests' message-box answerers: stopped with the program.</summary>
    Public Shared ReadOnly Watchers As New List(Of Timer)

    Private Shared Sub RunPrivate(name As String)
        GetType(MainModule).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing)
    End Sub

    ''' <summary>Clicks the named button of the first open form of type T once it shows (from a modal loop too).</summary>
    Public Shared Sub ClickWhenShown(Of T As Form)(button As Func(Of T, Button))
        Dim wait As New Timer With {.Interval = 100}
        AddHandler wait.Tick, Sub()
                                  For Each f In Application.OpenForms.OfType(Of T)().ToList()
                                      wait.Stop()
                                      button(f).PerformClick()
                                  Next
                              End Sub
        wait.Start()
    End Sub

    ''' <summary>Installs into a fresh data folder and starts the program behind the registration check.</summary>
    Public Shared Function Start() As frmMain
        Hung = Nothing
        Show_Error = False
        DataFolder = Path.Combine(Path.GetTempPath(), "vault-" & Guid.NewGuid().ToString("N"))
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", DataFolder & "-config")
        Assert.Equal(0, Installer.Install(Application.StartupPath, DataFolder))

        xmldoc.Load(Assembly.GetAssembly(GetType(MainModule)).GetManifestResourceStream(GetType(MainModule), "message.xml"))
        dbPwd = Decrypt(CStr(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser").GetValue("DBpwd")), "1m22vvv5", "s@1tValue", "MD5", 9, "@1B2c3D4e5F6g7H8", 192)
        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex")
        xmlWriteFirst()
        DefaultEntry()
        xmlDocsRepo = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex\DVP.xml"
        ClickWhenShown(Of frmDocsLocation)(Function(f) f.btnNext)
        PromptForDataFolder()
        Open()
        ' No test takes this long: a dialog that nothing answers is closed for good, so the run goes on.
        Dim deadline = Now.AddSeconds(180), watchdog As New Timer With {.Interval = 1000}
        Watchers.Add(watchdog)
        AddHandler watchdog.Tick, Sub()
                                      If Now < deadline Then Return
                                      For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                                          Hung &= f.GetType().Name & " "
                                          f.Dispose()
                                      Next
                                  End Sub
        watchdog.Start()
        Return objMain
    End Function

    ''' <summary>What main does once the data folder is known: opens the repository DVP.xml names and shows the main window.</summary>
    Public Shared Function Open() As frmMain
        strMainPath = getXml("docslocation") & "Docs"
        strIdxPath = getXml("docslocation") & "Idx Data"
        PreviewSize = getXml("previewsize")
        OpenDB()
        RunPrivate("CheckLatestVersion")
        GetServerPathLength()
        RunPrivate("AutoFileTasks")
        If copyTable.Columns.Count = 0 Then RunPrivate("ExportTable") ' main runs it once a process
        dtPersonalTask = New DataTable ' a new process's: task grids an earlier start left (FillTabPage removes them undisposed) stop following it
        objMain = New frmMain
        LoadImages(objMain)
        objMain.Show()
        Application.DoEvents()
        Return objMain
    End Function

    ''' <summary>What the watchdog closed; the test fails when it stops.</summary>
    Private Shared Hung As String

    Public Shared Sub [Stop]()
        Watchers.ForEach(Sub(w) w.Dispose())
        Watchers.Clear()
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            f.Dispose()
        Next
        objMain.Dispose()
        fbcon.Close()
        Assert.True(Hung Is Nothing, "Left open until the watchdog closed it: " & Hung)
    End Sub
End Class

''' <summary>What the job tests share: a dialog answered once it shows, reads of the vault's database, the tree's nodes.</summary>
Public MustInherit Class VaultTest
    Implements IDisposable

    ''' <summary>A test that ends (or fails) before Vault.Stop leaves its windows, answerers and connection: they go, so the next one starts clean.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If objMain IsNot Nothing AndAlso Not objMain.IsDisposed Then Vault.Stop()
    End Sub

    ''' <summary>Runs act on the first visible open form of type T once it shows (from a modal loop too)
    ''' and, for a form that pumps events while it loads, once ready says its Load has run.</summary>
    Protected Shared Sub WhenShown(Of T As Form)(act As Action(Of T), Optional ready As Func(Of T, Boolean) = Nothing)
        Dim wait As New Timer With {.Interval = 100}
        AddHandler wait.Tick, Sub()
                                  Dim f = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible AndAlso (ready Is Nothing OrElse ready(x)))
                                  If f IsNot Nothing Then wait.Stop() : act(f)
                              End Sub
        wait.Start()
    End Sub

    ''' <summary>The texts of the message boxes seen since AnswerMessageBoxes, in order.</summary>
    Protected ReadOnly Boxes As New List(Of String)
    ''' <summary>The button each message box is answered with where it offers it; else OK, else its first button.</summary>
    Protected Answer As String = "Yes"

    ''' <summary>Answers every message box as Answer says, keeps its text in Boxes and writes it to the test output.</summary>
    Protected Sub AnswerMessageBoxes()
        Dim wait As New Timer With {.Interval = 100}
        Vault.Watchers.Add(wait)
        AddHandler wait.Tick, Sub()
                                  For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name = "MessageBoxForm").ToList()
                                      Dim field = Function(n As String) f.GetType().GetField(n, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                                      Boxes.Add(CStr(field("msgbox_text")))
                                      Console.WriteLine("MSG: " & Boxes.Last())
                                      Dim buttons = DirectCast(field("buttons"), Button()).Where(Function(b) b IsNot Nothing)
                                      buttons.OrderBy(Function(b) If(b.Text.Replace("&", "") = Answer, 0, If(b.Text.Replace("&", "") = "OK", 1, 2))).First().PerformClick()
                                  Next
                              End Sub
        wait.Start()
    End Sub

    Protected Shared Function Scalar(sql As String, ParamArray values() As Object) As Object
        Using cmd As New FirebirdSql.Data.Firebird.FbCommand(sql, fbcon)
            For i = 0 To values.Length - 1
                cmd.Parameters.Add("@p" & i, values(i))
            Next
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Protected Shared Function AllNodes(nodes As TreeListNodes) As IEnumerable(Of TreeListNode)
        Return nodes.Cast(Of TreeListNode)().SelectMany(Function(n) {n}.Concat(AllNodes(n.Nodes)))
    End Function

    ''' <summary>Clicks the node in the tree (focus moves there even when it was on it already).</summary>
    Protected Shared Sub Focus(main As frmMain, n As TreeListNode)
        main.trvExplorer.FocusedNode = If(n.ParentNode, n.PrevNode)
        main.trvExplorer.FocusedNode = n
        main.FillTabPage()
        Application.DoEvents()
    End Sub

    ''' <summary>A key pressed on the focused control c, handed on as the message loop does: its
    ''' command and dialog-key processing first, else the control's own key handling.</summary>
    Protected Shared Sub Press(c As Control, key As Keys)
        Dim m = System.Windows.Forms.Message.Create(c.Handle, &H100, New IntPtr(key), IntPtr.Zero)
        If Not c.PreProcessMessage(m) Then Deliver(c, m)
        Application.DoEvents()
    End Sub

    ''' <summary>The message m handed to c's own handling (its WndProc), as the message loop dispatches it.</summary>
    Protected Shared Sub Deliver(c As Control, m As System.Windows.Forms.Message)
        GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {m})
    End Sub

    ''' <summary>A left click (or right click) at (x, y) on c: the pointer's move there, the button's down and up
    ''' messages, handed to the control as the message loop does.</summary>
    Protected Shared Sub ClickAt(c As Control, x As Integer, y As Integer, Optional right As Boolean = False)
        Dim down = If(right, &H204, &H201)
        For Each msg In {&H200, down, down + 1}
            Deliver(c, System.Windows.Forms.Message.Create(c.Handle, msg, New IntPtr(If(msg = down, If(right, 2, 1), 0)), New IntPtr(y << 16 Or x)))
        Next
        Application.DoEvents()
    End Sub

    ''' <summary>A left click on the node's text in the tree, as the mouse makes it.</summary>
    Protected Shared Sub ClickNode(tree As DevExpress.XtraTreeList.TreeList, n As TreeListNode)
        Dim view = tree.Controls.OfType(Of TreeView)().Single()
        Dim shown As Func(Of TreeNodeCollection, IEnumerable(Of TreeNode)) = Nothing
        shown = Function(nodes) nodes.Cast(Of TreeNode)().SelectMany(Function(t) {t}.Concat(shown(t.Nodes)))
        Dim r = shown(view.Nodes).First(Function(t) t.Tag Is n).Bounds
        ClickAt(view, r.X + r.Width \ 2, r.Y + r.Height \ 2)
    End Sub

    ''' <summary>Opens the search dialog, lets set fill it, presses Find and waits until the search's thread ends.</summary>
    Protected Shared Sub RunSearch(main As frmMain, [set] As Action(Of frmSearch))
        Dim form As frmSearch = Nothing
        WhenShown(Of frmSearch)(Sub(f)
                                    form = f
                                    [set](f)
                                    f.btnResult.PerformClick()
                                End Sub)
        main.btnSearch.PerformClick()
        While form.thrResult IsNot Nothing AndAlso form.thrResult.IsAlive
            Application.DoEvents()
        End While
    End Sub

    Protected Shared Sub Click(item As DevExpress.XtraBars.BarItem)
        item.PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>Focuses and selects the grid row named name in the active tab, as a click on it does.</summary>
    Protected Shared Function SelectRow(main As frmMain, name As String) As Integer
        Dim v = main.gvActiveView
        Dim h = Enumerable.Range(0, v.RowCount).First(Function(i) CStr(v.GetRowCellValue(i, "Name")) = name)
        v.ClearSelection()
        v.FocusedRowHandle = h
        v.SelectRow(h)
        blnClickOnGrid = True
        Return h
    End Function
End Class

''' <summary>A job test class whose tests start the program with every message box answered and the
''' program's errors shown; VaultTest stops it after each test.</summary>
Public MustInherit Class AnsweredJobsTest
    Inherits VaultTest

    Protected Function Start() As frmMain
        AnswerMessageBoxes()
        Dim main = Vault.Start()
        Show_Error = True
        Return main
    End Function
End Class

Public Class StartTests
    Inherits VaultTest
    <Fact>
    Public Sub FirstStartOpensTheMainWindowWithTheDefaultCabinet()
        Dim main = Vault.Start()
        Assert.True(File.Exists(Path.Combine(Vault.DataFolder, "Tab", "DVPSDB.FDB")))
        Assert.Contains("My Cabinet", AllNodes(main.trvExplorer.Nodes).Select(Function(n) CStr(n.GetValue(0))))
        Vault.Stop()
    End Sub
End Class
