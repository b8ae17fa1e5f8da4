' Lets the user pick a folder with the Windows shell folder dialog and, unless told otherwise,
' keeps asking until the choice passes local-drive checks. BrowseForFolder fills a BrowseInfo
' structure, calls SHBrowseForFolder in a loop and turns the returned item list into a path. It
' rejects UNC paths, NetHood paths, and drives that GetDriveType rejects after a WMI
' Win32_LogicalDisk query. Each rejection shows a plain or DevExpress message box, depending on
' blnDevExpress, and reopens the dialog.
Imports DevExpress.XtraEditors

Module modBrowseFolder

    Declare Function SHBrowseForFolder Lib "shell32" (ByRef lpbi As BrowseInfo) As Integer
    Declare Function SHGetPathFromIDList Lib "shell32" (ByVal pidList As Integer, ByVal lpBuffer As String) As Integer

    Declare Function lstrcat Lib "kernel32" Alias "lstrcatA" (ByVal lpString1 As String, ByVal lpString2 As String) As Integer
    Declare Sub CoTaskMemFree Lib "ole32.dll" (ByVal hMem As Integer)

    Public Const BIF_RETURNONLYFSDIRS As Short = &H1
    Private Const BIF_NEWDIALOGSTYLE As Long = &H40
    Public Const MAX_PATH As Short = 260

    ''' <summary>
    ''' Field order matches what SHBrowseForFolder reads from the structure passed ByRef. Only
    ''' hwndOwner, lpszTitle and ulFlags are set here; the other fields stay zero.
    ''' </summary>
    Public Structure BrowseInfo
        Dim hwndOwner As Integer
        Dim pIDLRoot As Integer
        Dim pszDisplayName As Integer
        Dim lpszTitle As String
        Dim ulFlags As Integer
        Dim lpfnCallback As Integer
        Dim lParam As Integer
        Dim iImage As Integer
    End Structure

    ''' <summary>
    ''' Returns the chosen path. It returns Nothing if the dialog is cancelled before any rejection
    ''' or if an exception is caught, and "" if the dialog is cancelled after a rejection. hwndOwner
    ''' and sPrompt are ByRef but are not changed.
    ''' </summary>
    Public Function BrowseForFolder _
       (ByRef hwndOwner As Integer, ByRef sPrompt As String, _
       Optional ByVal blnCheck As Boolean = False, Optional ByVal blnDevExpress As Boolean = False) As String
        Try
            Dim iNull As Short
            Dim lpIDList As Integer
            Dim lResult As Integer
            Dim sPath As String
            Dim udtBI As BrowseInfo
            Dim curPrevious As Cursor

            With udtBI
                .hwndOwner = hwndOwner
                .lpszTitle = sPrompt
                .ulFlags = BIF_RETURNONLYFSDIRS
                ' The new dialog style is combined with the file-system-only flag. With
                ' blnCheck set, the network checks below are skipped.
                If blnCheck = True Then
                    .ulFlags = BIF_RETURNONLYFSDIRS Or BIF_NEWDIALOGSTYLE
                End If
            End With

            Do
                lpIDList = SHBrowseForFolder(udtBI)
                ' DoEvents lets pending window messages run after the dialog closes and before the
                ' wait cursor is shown. curPrevious holds the prior cursor so every rejection,
                ' cancel and exit can restore it.
                System.Windows.Forms.Application.DoEvents()
                curPrevious = Cursor.Current
                Cursor.Current = Cursors.WaitCursor

                If (lpIDList <> 0) Then
                    ' The buffer is pre-filled with MAX_PATH null characters for
                    ' SHGetPathFromIDList to write into, then cut at the first null. The item list
                    ' is freed with CoTaskMemFree once the path has been read. For example,
                    ' "C:\Data" followed by nulls becomes "C:\Data".
                    sPath = New String(Chr(0), MAX_PATH)
                    lResult = SHGetPathFromIDList(lpIDList, sPath)
                    CoTaskMemFree(lpIDList)
                    iNull = InStr(sPath, vbNullChar)
                    If iNull Then
                        sPath = Left$(sPath, iNull - 1)
                    End If

                    If blnCheck = True Then
                        Exit Do
                    End If

                    ' UNC paths such as \\server\share are rejected; sPath is reset to "" and the
                    ' loop reopens the dialog.
                    If sPath.StartsWith("\\") Then
                        If blnDevExpress = False Then
                            MessageBox.Show("Melranex repository cannot reside on a network location. Select a location on a drive that is physically connected to this computer.", strDPETitle, _
                                                      MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            XtraMessageBox.Show("Melranex repository cannot reside on a network location. Select a location on a drive that is physically connected to this computer.", strDPETitle, _
                                                      MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                        sPath = ""
                        Cursor.Current = curPrevious
                    ElseIf InStr(sPath, "NetHood", CompareMethod.Text) <> 0 AndAlso InStr(sPath, "Documents and Settings", CompareMethod.Text) <> 0 Then
                        If blnDevExpress = False Then
                            MessageBox.Show("Melranex repository cannot reside on a network location. Select a location on a drive that is physically connected to this computer.", strDPETitle, _
                                                      MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            XtraMessageBox.Show("Melranex repository cannot reside on a network location. Select a location on a drive that is physically connected to this computer.", strDPETitle, _
                                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                        sPath = ""
                        Cursor.Current = curPrevious
                    Else
                        ' The first two characters, such as "C:" from "C:\Data", name the logical
                        ' disk to query, and only a True answer ends the loop.
                        If GetDriveType(sPath.Substring(0, 2)) = True Then
                            Exit Do
                        Else
                            If blnDevExpress = False Then
                                MessageBox.Show("Melranex repository cannot reside on a network location. Select a location on a drive that is physically connected to this computer.", strDPETitle, _
                                                          MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Else
                                XtraMessageBox.Show("Melranex repository cannot reside on a network location. Select a location on a drive that is physically connected to this computer.", strDPETitle, _
                                            MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                            sPath = ""
                            Cursor.Current = curPrevious
                        End If
                    End If
                Else
                    Cursor.Current = curPrevious
                    Return sPath
                End If
            Loop

            Cursor.Current = curPrevious
            System.Windows.Forms.Application.DoEvents()
            ' A trailing backslash is dropped only when both flags are False, so "C:\" becomes
            ' "C:" while "D:\Data" is unchanged.
            If blnCheck = False AndAlso blnDevExpress = False AndAlso sPath.EndsWith("\") Then
                sPath = sPath.Substring(0, sPath.LastIndexOf("\"))
            End If

            Return sPath
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns True only for DriveType values "2" and "3"; every other value returns False. Under
    ''' On Error Resume Next, a failed lookup leaves ActualDrive as Nothing. Nothing matches none of
    ''' the listed strings, so a disk that cannot be queried also gives False.
    ''' </summary>
    Public Function GetDriveType(ByVal DriveLetter As String) As Boolean
        'Declarations as objects for WMI
        On Error Resume Next
        ' DriveLetter becomes the deviceid key in the WMI object path, so it must be in the "C:"
        ' form.
        Dim objLogDisk As New System.Management.ManagementObject("win32_logicaldisk.deviceid=""" & DriveLetter & """")
        Dim ActualDrive As String

        objLogDisk.Get()
        ActualDrive = objLogDisk("DriveType").ToString()
        objLogDisk.Dispose()
        Select Case ActualDrive
            Case "0"
                Return False
            Case "1"
                Return False
            Case "2"
                Return True
            Case "3"
                Return True
            Case "4"
                Return False
            Case "5"
                Return False
            Case "6"
                Return False
            Case Else
                Return False
        End Select

        objLogDisk = Nothing
    End Function

End Module
