' Starts the desktop program and holds the state its forms share. main runs any pending first-run
' installers, stops a second copy, loads messages, decrypts the database password, checks
' registration, makes sure the per-user settings file DVP.xml exists and is filled, restores or
' discards backup folders, opens the shared Firebird connection and then runs frmMain. The order
' in main matters: DVP.xml must exist before PromptForDataFolder and getXml run, dbPwd must be
' decrypted before OpenDB or Default_Cabinet_Task connect, and xmldoc must be loaded before
' Message is used. The settings helpers load DVP.xml from disk on every call, and those that
' change it save it at once, so no copy of the settings is kept in memory.
Imports System.IO
Imports System.Security
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices
Imports FirebirdSql.Data.Firebird
Imports System.Collections.ObjectModel
Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.Drawing
Imports System.Management
Imports System.Threading
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Columns
Imports System.Reflection
Imports Microsoft.Win32

Partial Module MainModule
    ''' <summary>
    ''' When True, the Catch blocks in this module show the exception text; when False, errors are
    ''' swallowed silently and execution continues after the Try.
    ''' </summary>
    Public Show_Error As Boolean = False
    Public frmTemp As Form
    ''' <summary>
    ''' The shared connection that OpenDB opens. GetMaxNo runs its queries on it, so OpenDB must
    ''' have run before GetMaxNo is called.
    ''' </summary>
    Public fbcon As FbConnection
    Public strDPETitle As String = "ZenneRix"
    Public strUser As String
    Public strUserId As String
    Public strMsg As String
    Public blnVersion As Boolean 'Variable to know the version
    Public blnChrLimit As Boolean 'Variable to know the Character Limit check

    Public clsFS As clsFileServer
    Public blnRefreshFlag As Boolean = False 'Variable for refresh the grid every time after some operation
    Public blnGroupDisp As Boolean 'Boolean variable to validate whether the  Identification fields are grouped or not
    Public dbpath As String 'To locate the Path of the IDB and Tab databases
    Public fileCount As Integer
    Public intInxno As Short 'Variable to store Index no of the field name which matches the Property Name string
    ''' <summary>
    ''' Declared with upper bound 4, so it holds five entries, indexes 0 to 4.
    ''' </summary>
    Public strSC(4) As String 'Array to store SubCabinet info
    Dim blnShowMsg4Cabinet As Boolean = False 'Variable to know whether Subcabinet Message can be displayed in more than one cabinet
    Public fobjFile As frmAddFileFolder 'Access File details in the Form
    ''' <summary>
    ''' main reads this from the registry value DBpwd and decrypts it before OpenDB. Both connection
    ''' strings in this module append it as the SYSDBA password.
    ''' </summary>
    Public dbPwd As String 'Variable for database Password
    Public strEmpFld() As String 'Temp Fields data
    Public blnFileExpError As Boolean 'Variable to know File Expiry has been crossed
    Public dsetTaskManager As DataSet
    Public fbdaTaskManager As New FbDataAdapter 'Variable for Personal Task Manager Grid
    Public fbcomTaskManager As New FbCommand
    Public dtPersonalTask As New DataTable 'Data table to store Personal tasks
    Public msgForm As DevExpress.XtraEditors.XtraMessageBox
    Dim sa As Integer
    Public strMaxTag As String
    Public objMain As frmMain
    Public blnClickOnGrid As Boolean = False
    Public blnclprof As Boolean = False
    Public WithEvents cdi As New CDIntfEx.CDIntfExClass
    Dim strPdfFolderpath As String
    Dim strPdfFilepath As String
    Public blnSafeFirst As Boolean
    Dim objFileSystem As Scripting.FileSystemObject = New Scripting.FileSystemObjectClass
    Public blnPrintPdf As Boolean

    <DllImport("kernel32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Function SetProcessWorkingSetSize(ByVal procHandle As IntPtr, ByVal min As Integer, ByVal max As Integer) As Boolean
    End Function
    ''' <summary>
    ''' DocavaultRunning uses this to bring the window of the copy already running to the front. The
    ''' window handle is read from the registry.
    ''' </summary>
    Declare Function ShowWindow Lib "user32" (ByVal hwnd As Integer, ByVal nCmdShow As Integer) As Integer 'uses the ShowWindow API function
    Private Const SW_SHOWMAXIMIZED As Short = 3 'Displays a window in its maximized form

    Public iconList As New ImageList
    Public IconArray As New ArrayList
    Public fileListcoll As New Collection
    Public dtSS As New DataTable
    Public dsCutCopy As New DataSet
    Public dsDragDrop As New DataSet

    ''' <summary>
    ''' ImageCollection is declared with upper bound NoofImg, so it has NoofImg + 1 slots, indexes 0
    ''' to 3, while ImageFileName lists three names.
    ''' </summary>
    Public Const NoofImg As Integer = 3
    Dim blnOpendialog As Boolean
    Public ImageCollection(NoofImg) As Bitmap
    Public ImageFileName() As String = New String() {"Up.png", "Down.png", "Bullet.png"}
    Public copyTable As New DataTable
    Public TabPageCol As New Collection
    Public frmReg As frmRegister
    Public blnActivation As Boolean
    Public HActivationValue As New Hashtable
    Public leftDays As Short
    ''' <summary>
    ''' ProductRegistration fills both keys from the registry value DVPKEY. The decrypted key is
    ''' read as five groups of five characters.
    ''' </summary>
    Public strEncryptedKey As String = ""
    Public strDecryptedKey As String = ""
    Public strUserName As String = ""
    Public xmldoc As New XmlDocument
    Dim MaxFileFolID As String
    Public blnPDF As Boolean
    Public newimage As Icon
    Private regEx As Regex
    Public blnRegistration As Boolean
    Public blnFilltab As Boolean
    Public blnClosetab As Boolean
    Public blnRegIn As Boolean = False
    Public blnRegister As Boolean = False
    Public blnSearchCont As Boolean = False
    Public blnArchive As Boolean
    Public blnArchiveCancelled As Boolean
    Public dsRep As DataSet
    ''' <summary>
    ''' main sets this to the full path of DVP.xml once it knows the file exists.
    ''' </summary>
    Public xmlDocsRepo As String
    ''' <summary>
    ''' Set by GetServerPathLength to the character length of docslocation &amp; "Docs".
    ''' </summary>
    Public intSvrPathLength As Short
    Public blnCancelProg As Boolean
    Public WT As Single = 95
    Public HT As Single = 120

    Public NewTasksIn As Short
    Public NewTaskInNotes As Short
    Public NewTaskOutNotes As Short
    ''' <summary>
    ''' Starts at 2, but main overwrites it with the Explorer "Hidden" registry value.
    ''' </summary>
    Public ShowHiddenFolder As Short = 2
    Public UserSkin As Short
    Public blncolor As Boolean
    Public strMainPath As String
    Public strIdxPath As String
    Public strFileDescription As String
    Public taskId As String
    Public HitArea As String
    Public passPhrase As String
    Public blnLoginFlag As Boolean
    Public blnDecrypt As Boolean
    Public blnRemPass As Boolean
    ''' <summary>
    ''' True only when the program is started with the argument "S".
    ''' </summary>
    Public blnStartup As Boolean
    Public blnthumbnail As Boolean = False
    ''' <summary>
    ''' main reads this from the previewsize setting; DefaultEntry writes "630,700" as its default.
    ''' </summary>
    Public PreviewSize As String
    Public curCursor As Cursor
    Public hstLargeIconList As New Hashtable
    Public useDVPDFView As Boolean = True

    ''' <summary>
    ''' Entry point of the program. STAThread is needed for Windows Forms and the COM objects used
    ''' here. Any exception not caught by an inner Try lands in the outer Catch, and the program
    ''' then ends without showing frmMain.
    ''' </summary>
    <STAThread()> _
    Public Sub main(ByVal cmdPara() As String)
        Try
            ' FirstRun is set while the first-run work is still pending. After it is rewritten as
            ' the string "False", the late-bound comparison with True fails, so this block is
            ' skipped on later launches. If the DVSingleUser key is missing, OpenSubKey returns
            ' Nothing and the call throws into the outer Catch.
            If Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser").GetValue("FirstRun") = True Then
                Dim waitDialog As New WaitDialogForm("", "Preparing to run Melranex for the first time", New Size(300, 60))
                Try
                    Dim p As Process
                    ' The three installers run one after another, and each is waited for, so they
                    ' never overlap. If one fails to start, the Catch skips the rest and leaves
                    ' FirstRun set, so all of them are tried again on the next launch.
                    p = System.Diagnostics.Process.Start(Application.StartupPath & "\extensibilityMSM.msi", "/Quiet")
                    p.WaitForExit()
                    p.Dispose()
                    p = System.Diagnostics.Process.Start(Application.StartupPath & "\lockbackRegKey.msi", "/Quiet")
                    p.WaitForExit()
                    p.Dispose()
                    p = System.Diagnostics.Process.Start(Application.StartupPath & "\office2003-kb907417sfxcab-ENU.exe", "/Quiet")
                    p.WaitForExit()
                    p.Dispose()
                    ' Cleared only after all three installers have finished.
                    Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser", True).SetValue("FirstRun", "False")
                Catch ex As Exception
                    If Show_Error Then
                        MsgBox(ex.ToString)
                    End If
                End Try

                'Adds the default scan and view settings to an existing XML file
                Try
                    Dim xmlDocDVP As New XmlDocument
                    Dim strDVPPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex\DVP.xml"
                    ' This only runs when an older DVP.xml already exists. A file without a
                    ' duplexscan tag is taken to lack all these scan and view settings. On a fresh
                    ' install the file does not exist yet, and DefaultEntry writes these settings
                    ' later.
                    If File.Exists(strDVPPath) Then
                        xmlDocDVP.Load(strDVPPath)
                        Dim nodeList As XmlNodeList = xmlDocDVP.GetElementsByTagName("duplexscan".ToLower)
                        If nodeList.Count = 0 Then
                            ' Each addXmlDVP call loads and saves DVP.xml again, so these twelve
                            ' calls give twelve separate load and save cycles.
                            addXmlDVP("duplexscan", "False")
                            addXmlDVP("correctcrookedpages", "True")
                            addXmlDVP("skipblankpages", "False")
                            addXmlDVP("multipagefile", "True")
                            addXmlDVP("makenewfile", "False")
                            addXmlDVP("noofpages", "")
                            addXmlDVP("scanthreashold", "0")
                            addXmlDVP("scanbright", "0")
                            addXmlDVP("scancontrast", "0")
                            addXmlDVP("PreviewSize", "630,700")
                            addXmlDVP("useDVPDFView", "True")
                            addXmlDVP("VerifyDisk", "False")
                        End If
                    End If
                Catch ex As Exception
                End Try

                'Enables the Office add-ins for all users or the current user
                Try
                    ' AllUser chooses between the machine-wide and the per-user Office add-in
                    ' keys. LoadBehavior is set to 3 for Word, Excel, PowerPoint and Outlook. If
                    ' one key is missing, the first failure silently skips the ones after it.
                    If Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser").GetValue("AllUser") = True Then
                        Registry.LocalMachine.OpenSubKey("Software\Microsoft\Office\word\Addins\GarveDex.Connect", True).SetValue("LoadBehavior", 3)
                        Registry.LocalMachine.OpenSubKey("Software\Microsoft\Office\excel\Addins\GarveDex.Connect", True).SetValue("LoadBehavior", 3)
                        Registry.LocalMachine.OpenSubKey("Software\Microsoft\Office\PowerPoint\Addins\GarveDex.Connect", True).SetValue("LoadBehavior", 3)
                        Registry.LocalMachine.OpenSubKey("Software\Microsoft\Office\outlook\Addins\GarveDex.Connect", True).SetValue("LoadBehavior", 3)
                    Else
                        Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\word\Addins\GarveDex.Connect", True).SetValue("LoadBehavior", 3)
                        Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\excel\Addins\GarveDex.Connect", True).SetValue("LoadBehavior", 3)
                        Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\PowerPoint\Addins\GarveDex.Connect", True).SetValue("LoadBehavior", 3)
                        Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\outlook\Addins\GarveDex.Connect", True).SetValue("LoadBehavior", 3)
                    End If
                Catch ex As Exception
                End Try
                waitDialog.Dispose()
            End If

            ' "S" (started at logon) and any other argument both exit when another copy is
            ' running. "D" skips that check, so a second copy may start. With no argument, the
            ' check also runs. End stops the process at once.
            If cmdPara.Length > 0 Then
                If cmdPara(0) = "S" Then
                    blnStartup = True
                    If DocavaultRunning() Then
                        End
                    End If
                ElseIf cmdPara(0) = "D" Then
                    blnStartup = False
                Else
                    blnStartup = False
                    If DocavaultRunning() Then
                        End
                    End If
                End If
            Else
                If DocavaultRunning() Then
                    End
                End If
            End If

            'Loads the Message xml file and assigns nodes to its Global variables
            xmldoc.Load(New StreamReader(Assembly.GetExecutingAssembly.GetManifestResourceStream(GetType(ZenneRix.MainModule), "message.xml")))
            ' Must come before OpenDB, PromptForDataFolder and Default_Cabinet_Task, because all
            ' of them put dbPwd into a connection string.
            dbPwd = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser").GetValue("DBpwd")
            dbPwd = Decrypt(dbPwd, "1m22vvv5", "s@1tValue", "MD5", 9, "@1B2c3D4e5F6g7H8", 192)
            ' A start with "S" skips the registration check; every other start runs it.
            If cmdPara.Length > 0 Then
                If cmdPara(0) = "S" Then
                Else
                    ProductRegistration()
                End If
            Else
                ProductRegistration()
            End If

            'Check XML file existence. If it is not present, create one
            If Not File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex\DVP.xml") Then
                If Not Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex") Then
                    Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex")
                    'Create this folder if not exists
                End If
                If Not System.IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\Melranex") Then
                    System.IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\Melranex")
                End If
                xmlWriteFirst()
                DefaultEntry()
            End If
            xmlDocsRepo = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex\DVP.xml"
            ' Called only after DVP.xml is sure to exist, because it reads DocsLocation through
            ' getXml.
            PromptForDataFolder()

            ' docslocation is expected to end in a backslash, since "Docs" is appended directly.
            ' For example, "C:\Melranex Data\" gives "C:\Melranex Data\Docs".
            strMainPath = getXml("docslocation") & "Docs"
            strIdxPath = getXml("docslocation") & "Idx Data"
            PreviewSize = getXml("previewsize")
            ' Path.GetDirectoryName(strMainPath) is the data folder without its trailing
            ' backslash, e.g. "C:\Melranex Data". Only when all three "1" copies exist is the safe
            ' point restored; otherwise any leftover safe point is deleted.
            If Directory.Exists(Path.GetDirectoryName(strMainPath) & "\Docs1") And Directory.Exists(Path.GetDirectoryName(strMainPath) & "\Idx Data1") And Directory.Exists(Path.GetDirectoryName(strMainPath) & "\Tab1") Then
                Dim frmBackupRestore1 As New frmBackupRestore
                frmBackupRestore1.RestoreSafePoint()
                frmBackupRestore1.Dispose()
            Else
                Dim frmBackupRestore1 As New frmBackupRestore
                frmBackupRestore1.DeleteSafePoint()
                frmBackupRestore1.Dispose()
            End If


            ' A leftover Idx Data_Backup folder replaces the current Idx Data folder: the current
            ' one is deleted first, then the backup is renamed into its place.
            If Directory.Exists(Path.GetDirectoryName(strMainPath) & "\Idx Data_Backup") Then
                DeleteFolder(Path.GetDirectoryName(strMainPath) & "\Idx Data")
                Rename(Path.GetDirectoryName(strMainPath) & "\Idx Data_Backup", Path.GetDirectoryName(strMainPath) & "\Idx Data")
            End If
            InitializePrinter()
            ' In the same way, a saved copy of folder FD00000001 replaces the current one. The
            ' current folder is deleted recursively before the move, because Directory.Move fails
            ' if the target already exists.
            If Directory.Exists(strMainPath & "\FD00000001_SavePoint") Then
                Directory.Delete(strMainPath & "\FD00000001", True)

                Directory.Move(strMainPath & "\FD00000001_SavePoint", strMainPath & "\FD00000001")
            End If

            ' The extra skins are registered before any form is created, so a stored skin can be
            ' applied.
            DevExpress.UserSkins.BonusSkins.Register()

            ' Needs docslocation and dbPwd, both set above.
            OpenDB()
            CheckLatestVersion()

            ' A missing Explorer "Hidden" value comes back as Nothing and converts to 0.
            ShowHiddenFolder = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\Advanced").GetValue("Hidden")
            GetServerPathLength()
            AutoFileTasks()

            ExportTable()
            ' frmMain is created before the icon is loaded, because GetManifestResourceStream uses
            ' the form's type to find the namespace of FormIcon.ico.
            objMain = New frmMain
            newimage = New Icon(Assembly.GetExecutingAssembly.GetManifestResourceStream(objMain.GetType(), "FormIcon.ico"))
            LoadImages(objMain)
            optimize1()
            Application.DoEvents()
            optimizeMemory()
            ' Blocks until the main form closes, which ends the program.
            Application.Run(objMain)
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Always appends a new lower-case element under DVP and never checks whether one exists, so
    ''' calling it twice for the same tag leaves two elements; getXml then reads the first. The file
    ''' is loaded and saved on every call.
    ''' </summary>
    Public Sub addXmlDVP(ByVal tagname As String, ByVal value As String, Optional ByVal fileName As String = Nothing)
        Try
            Dim xmlDoc1 As New XmlDocument
            xmlDoc1.Load(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex\DVP.xml")
            Dim xmlRoot As XmlNode = xmlDoc1.DocumentElement("DVP")
            Dim xmlelementpath As XmlElement = xmlDoc1.CreateElement(tagname.ToLower)
            xmlelementpath.InnerText = value
            xmlRoot.AppendChild(xmlelementpath)
            xmlDoc1.Save(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex\DVP.xml")
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' A missing DataFolder value is written as "True", but the local variable stays Nothing, which
    ''' does not equal "True". So on that launch no prompt appears, and it shows on the next launch.
    ''' </summary>
    Public Sub PromptForDataFolder()
        Try
            ' Check for value for 'datafolder', if not present, create value and set it to true
            Dim datafolder As String = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser").GetValue("DataFolder")
            If datafolder Is Nothing Then
                Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser", True).SetValue("DataFolder", "True")
                'Set it to true
            End If

            'If 'datafolder' is true, prompt the user for location of the data folder
            If datafolder = "True" Then
                ' After the dialog closes, getXml reads the DocsLocation that DVP.xml holds at
                ' that moment.
                Dim docslocation As New frmDocsLocation
                docslocation.ShowDialog()
                Application.DoEvents()
                ' Set to "False" right after the dialog, so the prompt appears only once.
                Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser", True).SetValue("DataFolder", "False")
                Dim dataFldPath As String = getXml("DocsLocation")
                ' CreateDirectory does nothing for folders that already exist, so an existing data
                ' folder is kept.
                Directory.CreateDirectory((dataFldPath & "Docs"))
                Directory.CreateDirectory((dataFldPath & "Idx Data"))
                Directory.CreateDirectory((dataFldPath & "Tab"))
                ' The template database is copied only when the chosen folder has none. Only a
                ' newly copied database gets the default cabinet; an existing one is left as it
                ' is.
                If Not File.Exists(dataFldPath & "Tab\DVPSDB.FDB") Then
                    File.Copy(System.Windows.Forms.Application.StartupPath & "\Tab\DVPSDB.FDB", (dataFldPath & "Tab\DVPSDB.FDB"), True)
                    Default_Cabinet_Task(dataFldPath)
                End If
                ' The template Tab folder in the program folder is removed after use, so later
                ' prompts find no template to copy.
                If Directory.Exists(Application.StartupPath & "\Tab") Then
                    Directory.Delete(Application.StartupPath & "\Tab", True)
                End If
            End If
        Catch ex As Exception
            If Show_Error Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Opens its own connection instead of fbcon and runs the DEFAULTCABINET stored procedure on
    ''' the newly copied database. It uses dbPwd, so main must have decrypted the password first.
    ''' </summary>
    Private Sub Default_Cabinet_Task(ByVal databasePath As String)
        Try
            'It will create Default cabinet while installing
            Dim cabinetCon As New FirebirdSql.Data.Firebird.FbConnection
            cabinetCon.ConnectionString = "Local Server=" & Environment.MachineName & _
            ";Database=" + databasePath + "\Tab\DVPSDB.FDB;User=SYSDBA;Password=" & dbPwd
            cabinetCon.Open()
            Dim FbCom As New FbCommand
            ' CREATE THE COMMAND
            With FbCom
                .CommandText = "DEFAULTCABINET"
                .CommandType = CommandType.StoredProcedure
                .Connection = cabinetCon
            End With
            ' EXECUTE THE COMMAND
            FbCom.ExecuteNonQuery()
            FbCom.Dispose()
            cabinetCon.Close()
            cabinetCon.Dispose()
        Catch ex As System.Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' An empty DVPKEY means the trial path. A missing value also counts, because Nothing = "" is
    ''' True in Visual Basic.
    ''' </summary>
    Public Sub ProductRegistration()
        Try
            'To check Registration
            If Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser").GetValue("DVPKEY") = "" Then
                frmReg = New frmRegister
                'If not registered, it will check the date for 30 days trial period
                If IsTrialPeriodExpired() = False Then
                    ' Shows leftDays as it stands after IsTrialPeriodExpired returns.
                    frmReg.lblTrialPeriod.Text = "This trial period will expire in " & leftDays & " days" 'If trial period is active, then it will show days remaining
                    frmReg.lblTrialPeriod1.Text = "This trial period will expire in " & leftDays & " days" 'If trial period is active, then it will show days remaining
                    frmReg.ShowDialog()
                    frmReg = Nothing
                Else
                    'If trial period has expired, then it will show message that trial period has expired
                    frmReg.btnTrail.Visible = False
                    frmReg.lblTrialPeriod.Text = "Your trial period has expired"
                    frmReg.lblTrialPeriod1.Text = "Your trial period has expired"
                    frmReg.btnSupport.Location = New Point(310, 7)
                    frmReg.btnOk.Location = New Point(392, 7)
                    frmReg.ShowDialog()
                    frmReg = Nothing
                End If
            Else
                strEncryptedKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser").GetValue("DVPKEY")
                ' Uses the same decryption arguments as dbPwd and DVPUSER. When blnDecrypt is set,
                ' the registration form is shown instead of checking the key.
                strDecryptedKey = Decrypt(strEncryptedKey, "1m22vvv5", "s@1tValue", "MD5", 9, "@1B2c3D4e5F6g7H8", 192)
                If blnDecrypt = True Then
                    frmReg = New frmRegister
                    frmReg.ShowDialog()
                    frmReg = Nothing
                    'Check if the key is valid or not
                ElseIf ValidateKey(strDecryptedKey.Substring(0, 5), strDecryptedKey.Substring(5, 5), strDecryptedKey.Substring(10, 5), strDecryptedKey.Substring(15, 5), strDecryptedKey.Substring(20, 5)) = False Then
                    End
                Else
                    ' Only a key that passes validation sets blnRegister and loads the decrypted
                    ' user name from DVPUSER.
                    blnRegister = True
                    strUserName = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser").GetValue("DVPUSER")
                    strUserName = Decrypt(strUserName, "1m22vvv5", "s@1tValue", "MD5", 9, "@1B2c3D4e5F6g7H8", 192)
                End If
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Looks for processes with this process's name. UBound &gt; 0 means at least two entries, this
    ''' one included. It brings the earlier window forward and returns True. Any exception, such as
    ''' a missing RegHandle value, leaves the default False, and startup goes on.
    ''' </summary>
    Public Function DocavaultRunning() As Boolean
        Try
            If UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0 Then
                'ShowWindow() API function is used to display the running window
                If Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser").GetValue("RegHandle").ToString <> "Nothing" Then
                    ShowWindow(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser").GetValue("RegHandle"), 1)

                Else
                    ShowWindow(Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser", False).GetValue("DVHandle"), SW_SHOWMAXIMIZED)

                End If
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function
    Public Sub GetServerPathLength()
        Try
            ' For example, a docslocation of "C:\Melranex Data\" (17 characters) plus "Docs" gives
            ' 21.
            intSvrPathLength = (getXml("DocsLocation") & "Docs").ToString.Length   'Gets the length of the server path
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub

    Public Enum FileIconSize
        Large = 0 ' the plain icon, with no overlay (GetDefaultIcon's flgMode 0)
    End Enum
    Public Enum IconType
        select_file = 0 : Selectedcheck = 1 : CheckoutOthers = 2 ' GetDefaultIcon's flgMode: plain, checked out by me, by another
    End Enum

    ''' <summary>
    ''' Opens fbcon on the data folder's Tab\DVPSDB.FDB with the decrypted dbPwd. An open
    ''' connection is left as it is.
    ''' </summary>
    Public Sub OpenDB()
        If fbcon Is Nothing Then fbcon = New FbConnection
        ' Only a Closed connection gets a new connection string and is opened.
        If fbcon.State = ConnectionState.Closed Then
            ' With docslocation "C:\Melranex Data\", the database is "C:\Melranex
            ' Data\Tab\DVPSDB.FDB".
            fbcon.ConnectionString = "Local Server=" & Environment.MachineName & ";Database=" & getXml("docslocation") & "Tab\DVPSDB.FDB;User=SYSDBA;Password=" & dbPwd
            fbcon.Open()
        End If
    End Sub

    ''' <summary>
    ''' The text of a setting in DVP.xml; tags are kept in lower case. A missing tag gives "".
    ''' </summary>
    Public Function getXml(ByVal tag As String) As String
        Dim doc As New XmlDocument
        ' Loads the file from disk on each call, so changes made by editXml are seen at once.
        doc.Load(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex\DVP.xml")
        ' Takes the first DVP element under the root, then its first child with the lower-cased
        ' tag, so "DocsLocation" and "docslocation" read the same value. There is no Try here: a
        ' missing file or DVP element throws to the caller.
        Dim node As XmlNode = doc.DocumentElement("DVP")(tag.ToLower)
        If node Is Nothing Then Return ""
        Return node.InnerText
    End Function

    ''' <summary>
    ''' Sets a setting in DVP.xml, adding its tag when it is not there yet.
    ''' </summary>
    Public Sub editXml(ByVal tag As String, ByVal value As String)
        Dim doc As New XmlDocument
        doc.Load(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex\DVP.xml")
        Dim node As XmlNode = doc.DocumentElement("DVP")(tag.ToLower)
        ' A missing tag is added under DVP, so editXml never creates duplicates, unlike addXmlDVP.
        If node Is Nothing Then node = doc.DocumentElement("DVP").AppendChild(doc.CreateElement(tag.ToLower))
        node.InnerText = value
        doc.Save(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex\DVP.xml")
    End Sub

    ''' <summary>
    ''' Creates DVP.xml as the data set the program reads: the DVP row of settings (and later the
    ''' tbRep rows of repositories).
    ''' </summary>
    Public Sub xmlWriteFirst()
        Dim doc As New XmlDocument
        ' Replaces any existing file with an empty skeleton. main calls this only when DVP.xml is
        ' missing.
        doc.LoadXml("<NewDataSet><DVP /></NewDataSet>")
        doc.Save(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex\DVP.xml")
    End Sub

    ''' <summary>
    ''' Writes the default settings into a new DVP.xml, with the data folder the installer or
    ''' frmDocsLocation put in the registry as the current repository.
    ''' </summary>
    Public Sub DefaultEntry()
        ' Falls back to "C:\Melranex Data\" when the registry has no DocsLocation.
        Dim strDocs As String = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser").GetValue("DocsLocation", "C:\Melranex Data\")
        Dim strMy As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\Melranex"
        ' Holds tag and value pairs in turn, so the array must keep an even length: even indexes
        ' are tags, odd indexes are their values.
        Dim strEntry() As String = {"docslocation", strDocs, "checkoutpath", strMy & "\Melranex Checked Out Files", "backuplocation", strMy, "restorelocation", "", _
            "burningdevice", "-1", "cdwritespeed", "", "dvdwritespeed", "", "showcdform", "True", "verifydisk", "False", "skin", "0", "showcolor", "False", _
            "showprofile", "True", "previewimage", "True", "previewsize", "630,700", "usedvpdfview", "True", "opencheckout", "False", "checkoutopen", "N", _
            "checkoutsubfld", "N", "showcheckout", "N", "checkinnewversion", "N", "checkindelete", "N", "checkinupdate", "N", "checkoptimize", "False", _
            "optdate", "", "optmonth", "", "applicationclosetime", "", "donotpopupreminder", "False", "filetaskduration", "0", "startdocs", "False", _
            "dvaddins", "False", "safevaultpassword", "False", "wia", "False", "scanmode", "Black & White", "scanquality", "Normal                    150 DPI", _
            "scanpapersize", "Paper A4 Letter", "scanfileformat", "PDF File (*.pdf)", "multipagefile", "True", "makenewfile", "False", "noofpages", "0", _
            "scanthreashold", "0", "scanbright", "0", "scancontrast", "0", "skipblankpages", "False", "correctcrookedpages", "True", "duplexscan", "False"}
        Dim doc As New XmlDocument
        doc.Load(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex\DVP.xml")
        ' Steps by two. At i = 0 it writes docslocation with strDocs, and at i = 2 it writes
        ' checkoutpath, and so on.
        For i As Integer = 0 To strEntry.Length - 1 Step 2
            doc.DocumentElement("DVP").AppendChild(doc.CreateElement(strEntry(i))).InnerText = strEntry(i + 1)
        Next
        ' tbRep is added to the root next to DVP. CURR "1" marks it as the current repository.
        Dim rep As XmlNode = doc.DocumentElement.AppendChild(doc.CreateElement("tbRep"))
        rep.AppendChild(doc.CreateElement("CURR")).InnerText = "1"
        ' Because strDocs ends in a backslash, the first GetDirectoryName drops only that
        ' backslash and the second moves one level up. "C:\Melranex Data\" gives "C:\Melranex
        ' Data" and then "C:\".
        rep.AppendChild(doc.CreateElement("LOCATION")).InnerText = Path.GetDirectoryName(Path.GetDirectoryName(strDocs))
        rep.AppendChild(doc.CreateElement("DESCRIPTION")).InnerText = "Default Repository"
        doc.Save(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex\DVP.xml")
    End Sub

    ''' <summary>
    ''' The text of a message id from message.xml, which main loads into xmldoc:
    ''' &lt;messages&gt;&lt;message id="A10"&gt;text&lt;/message&gt;...&lt;/messages&gt;. An unknown id gives "".
    ''' </summary>
    Public Function Message(ByVal id As String) As String
        ' Scans every child of the root on each call. Nodes without attributes, or without an id,
        ' are skipped. xmldoc must already be loaded, or DocumentElement is Nothing and this
        ' throws.
        For Each node As XmlNode In xmldoc.DocumentElement.ChildNodes
            If node.Attributes IsNot Nothing AndAlso node.Attributes("id") IsNot Nothing AndAlso node.Attributes("id").Value = id Then Return node.InnerText
        Next
        Return ""
    End Function

    ''' <summary>
    ''' The next id for fld in table tb: PFix and the number after the highest one, padded with
    ''' zeros to IntIdLength ("FD" and 10 give FD00000042). An id still in the recycle bin is taken.
    ''' </summary>
    Public Function GetMaxNo(ByVal fld As String, ByVal tb As String, ByVal PFix As String, ByVal IntIdLength As Short, ByVal myTran As FbTransaction) As String
        ' fld and tb are placed directly into the SQL text, so only column and table names should
        ' be passed here; PFix is sent as a parameter. The query runs inside myTran, so it also
        ' sees rows that transaction has not committed.
        Dim cmd As New FbCommand("select max(" & fld & ") from " & tb & " where " & fld & " like @PFIX", fbcon, myTran)
        cmd.Parameters.Add("@PFIX", PFix & "%")
        ' With no matching row, ExecuteScalar gives a null, & "" turns it into "", and Val("") is
        ' 0. The first id is then PFix followed by 1 with zero padding, e.g. FD00000001 for "FD"
        ' and 10.
        Dim lngNo As Long = Val(Mid(cmd.ExecuteScalar & "", PFix.Length + 1))
        cmd = New FbCommand("select count(*) from recyclebin where file_folderid = @ID", fbcon, myTran)
        cmd.Parameters.Add("@ID", "")
        ' Keeps counting up while the candidate is still in recyclebin. If FD00000042 is there,
        ' FD00000043 is tried next.
        Do
            lngNo += 1
            GetMaxNo = PFix & lngNo.ToString.PadLeft(IntIdLength - PFix.Length, "0"c)
            cmd.Parameters("@ID").Value = GetMaxNo
        Loop While CInt(cmd.ExecuteScalar) > 0
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' The display texts from the tree's root down to node, joined by "\" (Melranex\Cabinet\Folder).
    ''' </summary>
    Public Function GetDisplayTextPath(ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode) As String
        ' Takes the text of column 0 of each node. Starting from node, it prefixes each parent's
        ' text until it reaches a node with no parent.
        GetDisplayTextPath = node.GetDisplayText(0)
        Do While node.ParentNode IsNot Nothing
            node = node.ParentNode
            GetDisplayTextPath = node.GetDisplayText(0) & "\" & GetDisplayTextPath
        Loop
    End Function

End Module
