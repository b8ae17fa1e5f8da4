Imports Extensibility
Imports Microsoft.Office.Core

''' <summary>
''' The host's part of saving from Office into the vault, and no more: a stand-in Word, Excel or
''' PowerPoint with one file open, or a stand-in Outlook with one mail selected (the file attached),
''' loads the add-in (OnConnection, OnStartupComplete) and the user clicks "Save to Melranex" in
''' the File menu. The add-in's own forms then ask where and under what name.
''' Usage: SaveFromOffice.exe [word|excel|powerpoint|outlook] [document]  (default: word, and a
''' short file written to the temp folder)
''' </summary>
Module Program
    ''' <summary>The COM add-in object Office passes as AddInInst.</summary>
    Class AddIn
        Public ReadOnly Property ProgId As String = "GarveDex.Connect"
    End Class

    <STAThread>
    Sub Main(ByVal args As String())
        Dim hostName As String = If(args.Length > 0, args(0).ToLowerInvariant(), "word")
        Dim defaults As New Dictionary(Of String, String) From {{"word", "Letter.doc"}, {"excel", "Figures.xls"}, {"powerpoint", "Slides.ppt"}, {"outlook", "Minutes.txt"}}
        If Not defaults.ContainsKey(hostName) Then
            Console.Error.WriteLine("Usage: SaveFromOffice.exe [word|excel|powerpoint|outlook] [document]")
            Environment.Exit(2)
        End If
        Dim document As String = If(args.Length > 1, Path.GetFullPath(args(1)), Path.Combine(Path.GetTempPath(), "SaveFromOffice", defaults(hostName)))
        If args.Length < 2 Then
            Directory.CreateDirectory(Path.GetDirectoryName(document))
            File.WriteAllText(document, "This " & defaults(hostName) & " was saved from " & hostName & " into the vault.")
        End If

        Dim host As Object, opened As OfficeHost.OfficeFile = Nothing, menu As CommandBarControls
        If hostName = "outlook" Then
            Dim mail As New Outlook.MailItem With {.Subject = "Minutes of the May meeting", .Body = "The minutes are attached."}
            mail.Attachments.Add(document)
            Dim explorer As New Outlook.Explorer With {.Selection = New Outlook.Selection(mail)}
            host = New Outlook.Application With {.Explorer = explorer}
            menu = DirectCast(explorer.CommandBars.FindControl(Id:=30002), CommandBarPopup).Controls
        Else
            Dim office As OfficeHost.OfficeApplication = If(hostName = "word", New OfficeHost.WordApplication(), If(hostName = "excel", CType(New OfficeHost.ExcelApplication(), OfficeHost.OfficeApplication), New OfficeHost.PowerPointApplication()))
            opened = office.OpenFile(document)
            host = office
            menu = office.CommandBars("File").Controls
        End If

        Dim connect As New GarveDex.Connect()
        Dim custom As Array = New Object() {}
        connect.OnConnection(host, ext_ConnectMode.ext_cm_Startup, New AddIn(), custom)
        connect.OnStartupComplete(custom)
        Dim save = menu.OfType(Of CommandBarButton)().FirstOrDefault(Function(b) b.Caption = "Save to Melranex")
        If save Is Nothing Then
            Console.Error.WriteLine("The add-in added no ""Save to Melranex"" command (is the vault set up?).")
            Environment.Exit(1)
        End If
        save.Execute()
        If opened IsNot Nothing Then Console.WriteLine("The open file is now " & opened.FullName)
        connect.OnBeginShutdown(custom)
        connect.OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, custom)
    End Sub
End Module
