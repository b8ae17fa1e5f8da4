' Helpers shared across the program that work on one Firebird connection, fbcon: string
' decryption, check-out and folder lookups, audit logging, task refresh, registry lookups,
' tab-header sizing and size formatting. Most database helpers run their commands on fbcon and
' accept an optional FbTransaction so that their reads and writes belong to the caller's unit of
' work. Errors are caught locally and shown in a message box only when Show_Error is True;
' otherwise the function returns its default value. State shared between calls includes
' blnDecrypt, fileCount, and the fbcomTaskManager command and fbdaTaskManager adapter used by both
' task routines.
Option Strict Off
Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports
Imports DevExpress.XtraNavBar
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid.Views
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraTreeList.Nodes
Imports System.Security
Imports System.Security.Permissions
Imports System.IO
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevelopDotNet.Compression
Partial Module MainModule

#Region " DECLARATION OF GLOBAL VARIABLE AND Objects----  "

#End Region
    ''' <summary>
    ''' Reverses the Base64, AES-CBC encryption done through EncryptFile. The key is derived from
    ''' the pass phrase, the ASCII salt, the hash name and the iteration count. The IV is the ASCII
    ''' bytes of initVector. The result is reported through blnDecrypt: False on success, True on
    ''' any failure, in which case the function returns Nothing.
    ''' </summary>
    Public Function Decrypt(ByVal cipherText As String, ByVal passPhrase As String, ByVal saltValue As String, ByVal hashAlgorithm As String, ByVal passwordIterations As Integer, ByVal initVector As String, ByVal keySize As Integer) As String

        Try
            ' Cleared on entry so that a failure flag left by an earlier call does not carry over.
            blnDecrypt = False
            Dim initVectorBytes As Byte()
            initVectorBytes = System.Text.Encoding.ASCII.GetBytes(initVector)

            Dim saltValueBytes As Byte()
            saltValueBytes = System.Text.Encoding.ASCII.GetBytes(saltValue)

            Dim cipherTextBytes As Byte()
            cipherTextBytes = System.Convert.FromBase64String(cipherText)

            Dim password As New System.Security.Cryptography.PasswordDeriveBytes(passPhrase, saltValueBytes, hashAlgorithm, passwordIterations)
            Dim keyBytes As Byte()
            ' The key length is given in bits, so a keySize of 256 asks for 32 bytes. Under Option
            ' Strict Off the Double quotient is converted to Integer.
            keyBytes = password.GetBytes(keySize / 8)

            Dim symmetricKey As New System.Security.Cryptography.RijndaelManaged()
            symmetricKey.Mode = System.Security.Cryptography.CipherMode.CBC
            Dim decryptor As System.Security.Cryptography.ICryptoTransform
            decryptor = symmetricKey.CreateDecryptor(keyBytes, initVectorBytes)

            Dim memoryStream As System.IO.MemoryStream

            memoryStream = New System.IO.MemoryStream(cipherTextBytes)
            Dim cryptoStream As System.Security.Cryptography.CryptoStream
            cryptoStream = New System.Security.Cryptography.CryptoStream(memoryStream, decryptor, System.Security.Cryptography.CryptoStreamMode.Read)

            Dim plainTextBytes As Byte()
            ' Padded ciphertext is never shorter than its plaintext, so a buffer the size of the
            ' ciphertext can hold the whole result of one Read.
            ReDim plainTextBytes(cipherTextBytes.Length)
            Dim decryptedByteCount As Integer
            decryptedByteCount = cryptoStream.Read(plainTextBytes, 0, plainTextBytes.Length)

            memoryStream.Close()
            cryptoStream.Close()

            Dim plainText As String
            ' Only the bytes Read reported are decoded, so the unused tail of the buffer does not
            ' become trailing characters.
            plainText = System.Text.Encoding.UTF8.GetString(plainTextBytes, 0, decryptedByteCount)
            Return plainText
        Catch ex As Exception
            ' A wrong pass phrase, salt or IV usually surfaces here as a padding error. Callers
            ' must check blnDecrypt because the return value is then Nothing.
            blnDecrypt = True
        End Try

    End Function
    ''' <summary>
    ''' The inverse of Decrypt, with the same parameters: the UTF-8 text encrypted and given as
    ''' Base64.
    ''' </summary>
    Public Function Encrypt(ByVal plainText As String, ByVal passPhrase As String, ByVal saltValue As String, ByVal hashAlgorithm As String, ByVal passwordIterations As Integer, ByVal initVector As String, ByVal keySize As Integer) As String
        Return System.Convert.ToBase64String(EncryptFile(System.Text.Encoding.UTF8.GetBytes(plainText), passPhrase, saltValue, hashAlgorithm, passwordIterations, initVector, keySize))
    End Function
    ''' <summary>
    ''' Reads checkoutflg from the container row of a file ID that begins with "FL". The result is
    ''' True when the flag is non-zero. It is False for a zero or missing flag, a DBNull value,
    ''' non-"FL" IDs, and IDs shorter than two characters, where Substring throws and the Catch
    ''' leaves the default False.
    ''' </summary>
    Public Function IsCheckOut(ByVal FileID As String, Optional ByRef bolcheck As Boolean = False) As Boolean
        Dim fbcomcheckout As FbCommand
        Try
            If FileID.Substring(0, 2) = "FL" Then
                fbcomcheckout = New FbCommand("select checkoutflg from container where fileid=@FILEID", fbcon)
                fbcomcheckout.Parameters.Add("@FILEID", FileID)
                ' The scalar is run up to three times here. Each run is a separate query against
                ' the current row state.
                If fbcomcheckout.ExecuteScalar IsNot DBNull.Value Then
                    If fbcomcheckout.ExecuteScalar = Nothing OrElse fbcomcheckout.ExecuteScalar = 0 Then
                        IsCheckOut = False
                    Else
                        IsCheckOut = True
                    End If

                End If
            End If
            If fbcomcheckout IsNot Nothing Then
                fbcomcheckout.Dispose()
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Function
    ''' <summary>
    ''' The same "FL" prefix test as IsCheckOut, but the check-out state comes from a flag the
    ''' caller already holds, so nothing is queried. Any value other than "0" counts as checked out.
    ''' </summary>
    Public Function IsCheckOut1(ByVal FileID As String, Optional ByVal strCheckout As String = "0") As Boolean
        Try
            If FileID.Substring(0, 2) = "FL" Then
                If strCheckout = "0" Then
                    Return False
                Else
                    Return True
                End If
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function
    ''' <summary>
    ''' Returns the folderid of a folderstructure row whose folderheader equals the given ID,
    ''' meaning a folder stored under it. With several matches ExecuteScalar gives the first row's
    ''' value. With none it gives Nothing.
    ''' </summary>
    Public Function getFolderId(ByVal strdrawerid As String) As String
        Dim fbcomDrawerfolderid As FbCommand
        Try
            fbcomDrawerfolderid = New FbCommand("select folderid from folderstructure where folderheader=@FOLDERHEADER", fbcon)
            fbcomDrawerfolderid.Parameters.Add("@FOLDERHEADER", strdrawerid)
            Return fbcomDrawerfolderid.ExecuteScalar
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Reloads dtPersonalTask from the FILL_PERSONAL_TASKS procedure through the shared task
    ''' command and adapter. The command's type, connection and parameters are reset first because
    ''' AutoFileTasks reuses the same command with other settings.
    ''' </summary>
    Public Sub refreshPersonalTasks()
        Try
            dtPersonalTask.Rows.Clear()
            fbcomTaskManager.CommandText = "FILL_PERSONAL_TASKS"
            fbcomTaskManager.CommandType = CommandType.StoredProcedure
            fbcomTaskManager.Connection = fbcon
            fbcomTaskManager.Parameters.Clear()
            fbdaTaskManager.SelectCommand = fbcomTaskManager
            fbdaTaskManager.Fill(dtPersonalTask)
            ' The key on taskid is set once, after the first fill supplies the columns. It makes
            ' later Rows.Find calls and keyed merges possible.
            If dtPersonalTask.PrimaryKey.GetLength(0) = 0 Then
                dtPersonalTask.PrimaryKey = New DataColumn() {dtPersonalTask.Columns("taskid")}
            End If
            If Not IsNothing(objMain.gvActiveView) Then

                ' The count comes from the active grid view, so it reflects the view's filter and
                ' not the raw table size.
                If objMain.gvActiveView.RowCount = 0 Then
                    objMain.Barbtnstatic.Caption = "0 Task"
                Else
                    objMain.Barbtnstatic.Caption = objMain.gvActiveView.RowCount & " Task(s)"
                End If

            End If
        Catch ex As Exception
            ' InvalidOperationException is dropped without a message even when Show_Error is on.
            ' Every other error is shown.
            If Not TypeOf ex Is InvalidOperationException Then
                If Show_Error = True Then
                    MessageBox.Show(ex.ToString)
                End If
            End If
        End Try
    End Sub
    Public Sub optimizeMemory()

        Try
            ' Passing -1 for both the minimum and maximum working-set size asks Windows to trim
            ' the process working set, paging out memory that is not in use.
            SetProcessWorkingSetSize(Process.GetCurrentProcess().Handle, -1, -1)
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Public Sub OpenConnection()
        Try
            ' Only a Closed connection is opened. A connection that is already open, or in any
            ' other state, is left alone, so repeated calls are harmless.
            If (fbcon.State = ConnectionState.Closed) Then
                fbcon.Open()
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub


    Public Sub CloseConnection()
        Try
            ' Mirrors OpenConnection: only an Open connection is closed.
            If (fbcon.State = ConnectionState.Open) Then
                fbcon.Close()
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub
    ''' <summary>
    ''' With exactly five tabs, padding is removed so headers fit. With fewer than five, every tab
    ''' but the last gets a fixed 30-character caption. More than five tabs are left unchanged.
    ''' </summary>
    Public Sub SetTabPageHeaderWidth()
        If objMain.tabcMain.TabPages.Count = 5 Then
            objMain.tabcMain.HeaderAutoFill = DefaultBoolean.False
            For Each tab As DevExpress.XtraTab.XtraTabPage In objMain.tabcMain.TabPages
                tab.Text = tab.Text.Trim
            Next
        ElseIf objMain.tabcMain.TabPages.Count < 5 Then
            objMain.tabcMain.HeaderAutoFill = DefaultBoolean.False
            For Each tab As DevExpress.XtraTab.XtraTabPage In objMain.tabcMain.TabPages
                If tab IsNot objMain.tabcMain.TabPages(objMain.tabcMain.TabPages.Count - 1) Then
                    ' Either branch yields 30 characters. "Inbox" is padded with spaces to 30, and
                    ' a 40-character title becomes its first 27 characters plus "...". The length
                    ' test uses the trimmed text, so a caption padded earlier is left as it is.
                    If tab.Text.Trim.Length < 30 Then
                        tab.Text = tab.Text.PadRight(30)
                    Else
                        tab.Text = tab.Text.Substring(0, 27) & "..."
                    End If
                End If

            Next
        End If

    End Sub

    ''' <summary>
    ''' Follows the registry association for an extension: the default value of
    ''' HKEY_CLASSES_ROOT\.ext names a class key, and that key's default value is the description
    ''' returned. An unknown extension returns Nothing. A missing or unreadable class key throws and
    ''' yields "File".
    ''' </summary>
    Public Function GetExtensionInfo(ByVal extension As String) As String
        Try
            Dim regkey As Microsoft.Win32.RegistryKey
            Dim subKey As Microsoft.Win32.RegistryKey
            regkey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(extension)
            If Not (regkey Is Nothing) Then
                subKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(regkey.GetValue(""))
                regkey.Close()
                GetExtensionInfo = subKey.GetValue("")
                subKey.Close()
            End If
        Catch ex As Exception
            Return "File"
        End Try

    End Function
    ''' <summary>
    ''' Where strFolder begins in strPath, both read as folders, or 0 when strPath does not lie in
    ''' strFolder. The test ignores case, reads "/" as "\" and gives both a closing "\", so "C:\Data"
    ''' lies in "C:\Data\Sub" (at 1) and in itself, but not in "C:\Data2".
    ''' </summary>
    Public Function FolderPosition(ByVal strPath As String, ByVal strFolder As String) As Integer
        Return InStr(Replace(strPath & "\", "/", "\"), Replace(strFolder & "\", "/", "\").TrimEnd("\"c) & "\", CompareMethod.Text)
    End Function
    ''' <summary>
    ''' Registers the add-in for the Office applications once per user and records that in the
    ''' program's own Addins value.
    ''' </summary>
    Private Sub RegisterAddin()
        ' HKEY_CURRENT_USER\Software\Microsoft\Office\Excel\Addins
        Try

            ' This runs only while the Addins value reads False. Writing "True" makes later calls
            ' skip it. If Software\Melranex is missing, OpenSubKey returns Nothing, the call
            ' throws, and nothing is registered.
            If Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Melranex").GetValue("Addins") = False Then
                Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Melranex", True).SetValue("Addins", "True")
                ' Each of the four Office applications gets the same three values. LoadBehavior 3
                ' tells the host to load the add-in at startup.
                Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Office\word\Addins\GarveDex.Connect").SetValue("FriendlyName", "Melranex")
                Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\word\Addins\GarveDex.Connect", True).SetValue("Description", "Melranex Add-in")
                Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\word\Addins\GarveDex.Connect", True).SetValue("LoadBehavior", 3)

                Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Office\excel\Addins\GarveDex.Connect").SetValue("FriendlyName", "Melranex")
                Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\excel\Addins\GarveDex.Connect", True).SetValue("Description", "Melranex Add-in")
                Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\excel\Addins\GarveDex.Connect", True).SetValue("LoadBehavior", 3)

                Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Office\PowerPoint\Addins\GarveDex.Connect").SetValue("FriendlyName", "Melranex")
                Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\PowerPoint\Addins\GarveDex.Connect", True).SetValue("Description", "Melranex Add-in")
                Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\PowerPoint\Addins\GarveDex.Connect", True).SetValue("LoadBehavior", 3)

                Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Office\outlook\Addins\GarveDex.Connect").SetValue("FriendlyName", "Melranex")
                Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\outlook\Addins\GarveDex.Connect", True).SetValue("Description", "Melranex Add-in")
                Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\outlook\Addins\GarveDex.Connect", True).SetValue("LoadBehavior", 3)
                ' Registers the add-in assembly for COM with its code base path. Shell waits with
                ' no time limit because Wait is True and the timeout is -1.
                Shell("regasm.exe GarveDex.dll /codebase", AppWinStyle.Hide, True, -1)
            End If

        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If


        End Try
    End Sub
    ''' <summary>
    ''' A FileFolderFlag of 0 treats the ID as a file and reads its folderid from container. Any
    ''' other value treats it as a folder and reads its folderheader. Running under myTran lets the
    ''' lookup see rows the caller's transaction has changed but not yet committed. No match returns
    ''' Nothing.
    ''' </summary>
    Public Function GetParentFolder(ByVal childFolderid As String, ByVal FileFolderFlag As Int16, Optional ByVal myTran As FbTransaction = Nothing) As String
        Try
            Dim fbcom As New FbCommand
            fbcom.Connection = fbcon
            If myTran IsNot Nothing Then
                fbcom.Transaction = myTran
            End If
            If FileFolderFlag = 0 Then
                fbcom.CommandText = "select folderid from container where fileid=@CHILDID"
                fbcom.Parameters.Add("@CHILDID", childFolderid)
                GetParentFolder = fbcom.ExecuteScalar
                fbcom.Dispose()
            Else
                fbcom.CommandText = "select folderheader from folderstructure where folderid=@CHILDID"
                fbcom.Parameters.Add("@CHILDID", childFolderid)
                GetParentFolder = fbcom.ExecuteScalar
                fbcom.Dispose()
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function
    ''' <summary>
    ''' The first 17 members take the numbers 0 to 16 in declaration order. AddEvent passes those
    ''' numbers to ADDAUDITEVENT as the event type, so reordering or inserting members changes what
    ''' gets logged.
    ''' </summary>
    Enum AuditEvent
        Add
        ChangedOwner
        ChangedSecurity
        CheckedIn
        CheckedOut
        Copy
        Move
        Delete
        PermanentDeleted
        ProfileChanged
        Renamed
        Restore
        Routed
        Scanned
        VersionChanged
        Viewed
        AuditTrail
        ' Other names the callers use, each given the number of the event it logs.
        AddFile = Add : Created = Add : Checkin = CheckedIn : Checkout = CheckedOut : Copied = Copy
        Modified = Move : PermanentOverWrite = Move : PermanentDelete = PermanentDeleted : Rename = Renamed : ModifyFolderName = Renamed
        Scaned = Scanned : Version = VersionChanged : View = Viewed : ViewFile = Viewed : opened = Viewed : FileOpened = Viewed : FileExport = Viewed
    End Enum
    ''' <summary>
    ''' Logs one audit event for a file, but only when the file's auditTrail row has a 1 in the
    ''' column for that event. For a permanent delete, it also copies the file's event history to
    ''' PERMANENT_DELTRAIL and removes its audit rows. Everything runs under myTran when one is
    ''' given.
    ''' </summary>
    Public Sub AddEvent(ByVal fileid As String, ByVal Ev As AuditEvent, Optional ByVal myTran As FbTransaction = Nothing, Optional ByRef OverWrite As Boolean = False)
        Dim flag As Integer
        Dim eventindex As Integer
        Dim strColumn As String
        ' IDs containing "FD" anywhere, in any case, are skipped, so folders are never audited
        ' here.
        If InStr(fileid, "FD", CompareMethod.Text) > 0 Then Exit Sub
        Select Case Ev
            Case MainModule.AuditEvent.Add
                strColumn = "AAdd"
                eventindex = AuditEvent.Add
            Case MainModule.AuditEvent.ChangedOwner
                strColumn = "ChangeOwner"
                eventindex = AuditEvent.ChangedOwner
            Case MainModule.AuditEvent.ChangedSecurity
                strColumn = "ChangeSecurity"
                eventindex = AuditEvent.ChangedSecurity
            Case MainModule.AuditEvent.CheckedIn
                strColumn = "CheckedIn"
                eventindex = AuditEvent.CheckedIn
            Case MainModule.AuditEvent.CheckedOut
                strColumn = "CheckedOut"
                eventindex = AuditEvent.CheckedOut
            Case MainModule.AuditEvent.Copy
                strColumn = "aCopy"
                eventindex = AuditEvent.Copy
            Case MainModule.AuditEvent.Move
                strColumn = "aMove"
                ' An overwrite is logged under the Move column's flag but with event number 17,
                ' one past the last named member, so it reads back as a distinct event.
                If OverWrite = False Then
                    eventindex = AuditEvent.Move
                Else
                    eventindex = 17
                End If
            Case MainModule.AuditEvent.Delete
                strColumn = "MovedtoTrash"
                eventindex = AuditEvent.Delete
            Case MainModule.AuditEvent.PermanentDeleted
                strColumn = "PermanentDeleted"
                eventindex = AuditEvent.PermanentDeleted
            Case MainModule.AuditEvent.ProfileChanged
                strColumn = "ProfileChanged"
                eventindex = AuditEvent.ProfileChanged
            Case MainModule.AuditEvent.Renamed
                strColumn = "ARename"
                eventindex = AuditEvent.Renamed
            Case MainModule.AuditEvent.Restore
                strColumn = "ARestoreD"
                eventindex = AuditEvent.Restore
            Case MainModule.AuditEvent.Routed
                strColumn = "ARouted"
                eventindex = AuditEvent.Routed
            Case MainModule.AuditEvent.Scanned
                strColumn = "AScanned"
                eventindex = AuditEvent.Scanned
            Case MainModule.AuditEvent.VersionChanged
                strColumn = "VersionChanged"
                eventindex = AuditEvent.VersionChanged
            Case MainModule.AuditEvent.Viewed
                strColumn = "AViewed"
                eventindex = AuditEvent.Viewed
            Case MainModule.AuditEvent.AuditTrail
                strColumn = "Changeaudit"
                eventindex = AuditEvent.AuditTrail
            ' Every named member has a branch, so only a number outside the enum reaches this
            ' case.
            Case Else
                Exit Sub
        End Select
        Dim fbcom As FbCommand
        Dim sqlstring As String
        sqlstring = "select " & strColumn & " from auditTrail where fileid= @FILEID"
        If myTran IsNot Nothing Then
            fbcom = New FbCommand(sqlstring, fbcon, myTran)
        Else
            fbcom = New FbCommand(sqlstring, fbcon)
        End If
        fbcom.Parameters.Add("@FILEID", fileid)

        ' When the file has no auditTrail row the scalar is Nothing and converts to 0, so no event
        ' is logged. This read sits outside the Try, so its errors reach the caller.
        flag = CType(fbcom.ExecuteScalar, Integer)
        fbcom.Dispose()
        fbcom = New FbCommand()
        Try
            If flag = 1 Then
                With fbcom
                    .Connection = fbcon
                    If myTran IsNot Nothing Then
                        .Transaction = myTran
                    End If

                    .CommandText = "ADDAUDITEVENT"
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.Add("@FILEID", fileid)
                    .Parameters.Add("@EVENTTYPE", eventindex)
                    .ExecuteNonQuery()
                End With
            End If

        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
        ' This cleanup runs whether or not the event was logged above, so a permanent delete
        ' clears the file's audit rows even when auditing of deletes is off.
        If strColumn = "PermanentDeleted" Then
            Dim i As Integer
            Dim dsrecyclebin As New DataSet
            Dim strPath As String
            Dim strIdPath As String

            Dim comcheck As FbCommand
            Dim adp As New FbDataAdapter
            Try
                ' Joins the file's events to its recyclebin entry, keeping only entries with
                ' folderflag '0', so each logged event becomes one archive row.
                Dim fbcommand As New FbCommand("select a.fileid,r.filefoldername,r.NamePath,a.eventtime,a.event,r.idpath from auditevent a,recyclebin r where a.fileid=r.file_folderid and r.folderflag='0' and a.fileid=@FILEID")
                With fbcommand
                    .Connection = fbcon
                    .Transaction = myTran
                End With
                fbcommand.Parameters.Add("@FILEID", fileid)
                adp = New FbDataAdapter(fbcommand)
                adp.Fill(dsrecyclebin)
                For i = 0 To dsrecyclebin.Tables(0).Rows.Count - 1
                    comcheck = New FbCommand
                    With comcheck
                        .CommandText = "PERMANENT_DELTRAIL"
                        .CommandType = CommandType.StoredProcedure
                        .Transaction = myTran
                        .Connection = fbcon
                        .Parameters.Add("@FILENAME", dsrecyclebin.Tables(0).Rows(i)("filefoldername"))
                        strPath = dsrecyclebin.Tables(0).Rows(i)("NamePath")
                        ' Drops the last segment, leaving the containing path:
                        ' "Docs\Reports\a.pdf" becomes "Docs\Reports". A NamePath with no "\"
                        ' makes Substring throw, and then the deletes below are skipped.
                        strPath = strPath.Substring(0, strPath.LastIndexOf("\"))
                        strIdPath = dsrecyclebin.Tables(0).Rows(i)("idpath")
                        ' An idpath starting with FD00000001 is filed under Safevault and any
                        ' other under Melranex. An idpath shorter than 10 characters throws.
                        If strIdPath.Substring(0, 10) = "FD00000001" Then
                            .Parameters.Add("@FILEPATH", "Safevault\" & strPath)
                        Else
                            .Parameters.Add("@FILEPATH", "Melranex\" & strPath)
                        End If
                        .Parameters.Add("@EVENTTYPE", dsrecyclebin.Tables(0).Rows(i)("event"))
                        .Parameters.Add("@EVENTDATE", dsrecyclebin.Tables(0).Rows(i)("eventtime"))
                        .ExecuteNonQuery()
                    End With
                    comcheck.Dispose()
                Next
                fbcommand.Dispose()
                Dim fbcom1 As FbCommand
                ' Both deletes run only after all archive rows are written. An error earlier in
                ' the loop jumps to the Catch and leaves the audit rows in place.
                fbcom1 = New FbCommand("delete from auditevent where fileid=@FILEID", fbcon, myTran)
                fbcom1.Parameters.Add("@FILEID", fileid)
                fbcom1.ExecuteNonQuery()
                fbcom1 = New FbCommand("delete from audittrail where fileid=@FILEID", fbcon, myTran)
                fbcom1.Parameters.Add("@FILEID", fileid)
                fbcom1.ExecuteNonQuery()
                fbcom1.Dispose()
            Catch ex As Exception
                If Show_Error = True Then
                    MessageBox.Show(ex.ToString)
                End If
            Finally
                adp.Dispose()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Asks the database server for its current timestamp, through the one-row RDB$DATABASE table,
    ''' so recorded times follow the server clock rather than the workstation's. On failure the Date
    ''' default is returned.
    ''' </summary>
    Public Function GetServerDateTime(Optional ByVal myTrans As FbTransaction = Nothing) As Date
        Try
            Dim fbcomServerDate As FbCommand
            If myTrans Is Nothing Then
                fbcomServerDate = New FbCommand("select CAST('NOW' AS TIMESTAMP)FROM RDB$DATABASE ", fbcon)
            Else
                fbcomServerDate = New FbCommand("select CAST('NOW' AS TIMESTAMP)FROM RDB$DATABASE ", fbcon, myTrans)
            End If
            Dim GetDate As Date = fbcomServerDate.ExecuteScalar
            fbcomServerDate.Dispose()
            Return GetDate
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function
    ''' <summary>
    ''' Adds to the shared fileCount the number of files in a folder and, by recursion, in all
    ''' folders below it. The caller must reset fileCount before the first call. A folder holding 3
    ''' files with one subfolder holding 2 adds 5.
    ''' </summary>
    Public Sub GetFileCount(ByVal strFDID As String)
        Dim fbcomContainer As FbCommand
        Dim dr As FbDataReader
        Dim fCount As Integer
        Try
            fbcomContainer = New FbCommand
            fbcomContainer.Connection = fbcon
            fbcomContainer.CommandText = "select count(*) from container where folderid=@FDID"
            fbcomContainer.Parameters.Add("@FDID", strFDID.ToString.Trim())
            fCount = fbcomContainer.ExecuteScalar
            If fCount > 0 Then
                fileCount = fileCount + fCount
            End If
            ' The command is reused: only the text changes, and the @FDID parameter stays bound to
            ' the same folder ID for the child-folder query.
            fbcomContainer.CommandText = "select folderid from folderstructure where folderheader =@FDID"
            dr = fbcomContainer.ExecuteReader
            While dr.Read
                GetFileCount(dr.Item("Folderid"))
            End While

        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Loads three bitmaps into ImageCollection(0) to (2) from resources embedded in this assembly.
    ''' Each name in ImageFileName is resolved within the namespace of the form's type.
    ''' </summary>
    Public Sub LoadImages(ByVal frm As Form)
        Dim i As Integer
        Dim myAssembly As System.Reflection.Assembly
        Try

            ' The inner Try swallows any load failure silently, so the outer message box never
            ' appears. Images loaded before the failure are kept.
            Try
                myAssembly = System.Reflection.Assembly.GetExecutingAssembly
                For i = 0 To 2
                    ImageCollection(i) = New Bitmap(myAssembly.GetManifestResourceStream(frm.GetType, ImageFileName(i)))
                Next
            Catch ex As Exception
            End Try

        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs the AUTO_FILE_TASK procedure with the configured filetaskduration, passed as text. A
    ''' setting of "0" turns the feature off.
    ''' </summary>
    Private Sub AutoFileTasks()
        Try

            If getXml("filetaskduration") = "0" Then
                Exit Sub
            End If
            fbcomTaskManager.CommandText = "AUTO_FILE_TASK"
            fbcomTaskManager.Connection = fbcon
            fbcomTaskManager.CommandType = CommandType.StoredProcedure
            ' Parameters are cleared because refreshPersonalTasks uses this same command and
            ' leaves its own settings on it.
            fbcomTaskManager.Parameters.Clear()
            fbcomTaskManager.Parameters.Add("@filetaksduration", getXml("filetaskduration"))
            fbcomTaskManager.ExecuteNonQuery()
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub
    ''' <summary>
    ''' Formats a byte count in the largest unit below 1024 with two decimals and a leading zero.
    ''' For example, 500 gives "500.00 Bytes", 1536 gives "1.50 KB" and 5368709120 gives "5.00 GB".
    ''' Sizes of 1024 GB or more match no branch and return Nothing.
    ''' </summary>
    Public Function ConvertSize(ByVal sSize As Long) As String
        Try
            If sSize < 1024 Then
                Return FormatNumber(sSize, 2, TriState.True) & " Bytes"
            ElseIf sSize < 1024 * 1024 Then
                Return FormatNumber(sSize / 1024, 2, TriState.True) & " KB"
            ElseIf sSize < 1024 * 1024 * 1024 Then
                Return FormatNumber(sSize / (1024 * 1024), 2, TriState.True) & " MB"
            ElseIf sSize < 1024L * 1024 * 1024 * 1024 Then
                Return FormatNumber(sSize / (1024 * 1024 * 1024), 2, TriState.True) & " GB"
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function


End Module
