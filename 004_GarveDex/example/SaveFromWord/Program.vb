Imports Extensibility
Imports Microsoft.Office.Core

''' <summary>
''' The host's part of saving a Word document into the vault, and no more: a stand-in Word with one
''' document open loads the add-in (OnConnection, OnStartupComplete) and the user clicks "Save to
''' Melranex" in the File menu. The add-in's own forms then ask where and under what name.
''' Usage: SaveFromWord.exe [document]  (default: a small letter written to the temp folder)
''' </summary>
Module Program
    ''' <summary>The COM add-in object Office passes as AddInInst.</summary>
    Class AddIn
        Public ReadOnly Property ProgId As String = "GarveDex.Connect"
    End Class

    <STAThread>
    Sub Main(ByVal args As String())
        Dim document As String = If(args.Length > 0, Path.GetFullPath(args(0)), Path.Combine(Path.GetTempPath(), "SaveFromWord", "Letter.doc"))
        If args.Length = 0 Then
            Directory.CreateDirectory(Path.GetDirectoryName(document))
            File.WriteAllText(document, "Dear reader, this letter was saved from Word into the vault.")
        End If
        Dim word As New OfficeHost.WordApplication()
        word.OpenFile(document)

        Dim connect As New GarveDex.Connect()
        Dim custom As Array = New Object() {}
        connect.OnConnection(word, ext_ConnectMode.ext_cm_Startup, New AddIn(), custom)
        connect.OnStartupComplete(custom)
        Dim save = word.CommandBars("File").Controls.OfType(Of CommandBarButton)().FirstOrDefault(Function(b) b.Caption = "Save to Melranex")
        If save Is Nothing Then
            Console.Error.WriteLine("The add-in added no ""Save to Melranex"" button (is the vault set up?).")
            Environment.Exit(1)
        End If
        save.Execute()
        Console.WriteLine("Word's document is now " & word.ActiveDocument.FullName)
        connect.OnBeginShutdown(custom)
        connect.OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, custom)
    End Sub
End Module
