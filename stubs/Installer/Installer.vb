' Stand-in for the Windows installer's part: the registry values under
' HKLM\Software\Melranex\DVSingleUser that the program reads, the template database
' Tab/DVPSDB.FDB beside DVProf.exe (made by make-template-db.sh) and the default data folder's
' parent, the Windows start-up Run key, the Office add-in's registration, the user's Desktop and
' check-out folders. It writes no licence or trial value.
' Usage: mono Installer.exe [<folder of DVProf.exe>] [<data folder>]
Public Module Installer
    Sub Main(ByVal args() As String)
        Environment.Exit(Install(If(args.Length > 0, args(0), AppDomain.CurrentDomain.BaseDirectory), _
            If(args.Length > 1, args(1), Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "/Melranex Data")))
    End Sub

    ''' <summary>Installs for the program in appPath, with its data folder to be dataFolder; returns the exit code.</summary>
    Public Function Install(ByVal appPath As String, ByVal dataFolder As String) As Integer
        appPath = IO.Path.GetFullPath(appPath).TrimEnd("/"c) & "/"
        Dim key As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\Melranex\DVSingleUser")
        key.SetValue("FirstRun", "True")
        key.SetValue("AllUser", "False")
        key.SetValue("DataFolder", "True")
        key.SetValue("DocsLocation", dataFolder.TrimEnd("/"c) & "/")
        key.SetValue("AppPath", appPath)
        key.SetValue("Version", "2.0")
        key.SetValue("RegHandle", "Nothing")
        key.SetValue("DBpwd", ZenneRix.MainModule.Encrypt("masterkey", "1m22vvv5", "s@1tValue", "MD5", 9, "@1B2c3D4e5F6g7H8", 192))
        ' Office's add-in registration, in the hive AllUser selects: each Office program loads the add-in at its start.
        Registry.CurrentUser.CreateSubKey("Software\Melranex").SetValue("Addins", "True")
        Dim hive As RegistryKey = If(CStr(key.GetValue("AllUser")) = "True", Registry.LocalMachine, Registry.CurrentUser)
        For Each office As String In {"word", "excel", "PowerPoint", "outlook"}
            Dim addin As RegistryKey = hive.CreateSubKey("Software\Microsoft\Office\" & office & "\Addins\GarveDex.Connect")
            addin.SetValue("FriendlyName", "Melranex")
            addin.SetValue("Description", "Melranex Add-in")
            addin.SetValue("LoadBehavior", 3)
        Next
        ' Windows always has the user's Desktop folder; the program lists and imports from it. The
        ' check-out folder is the one the program's first settings name.
        IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Desktop))
        IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "/Melranex/Melranex Checked Out Files")
        Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\Advanced").SetValue("Hidden", 2)
        ' Windows has the start-up Run key; Preferences opens it under this spelling.
        Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\currentversion\run")
        Dim script As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "make-template-db.sh")
        Dim make As Process = Process.Start("sh", """" & script & """ """ & appPath & "Tab/DVPSDB.FDB""")
        make.WaitForExit()
        Return make.ExitCode
    End Function
End Module
