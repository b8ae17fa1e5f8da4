' Module-wide helpers covering a five-part key check, recursive folder deletion that leaves locked
' files in place, deletion of the rows selected in a DevExpress grid through clsDeleteFileFolders
' with wait and progress feedback, and smaller utilities for string tests, cursor save and
' restore, icon caching, date parsing and thumbnail decoding. The grid deletion is split in two:
' ExpGrid_DeleteFileFolder clears blnShowMsg4Cabinet and opens the shared frmTemp modally.
' Grid_DeleteFileFolder hides that same frmTemp, may set the flag, and the flag is read once the
' dialog closes. WaitCursor and Default_Cursor share the curCursor field, and getLargeIcon shares
' the hstLargeIconList cache. Most methods trap exceptions, show them only when Show_Error is set,
' and return the type's default value.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Drawing
Imports System.IO
Imports System.Diagnostics
Imports System.Data.SqlClient
Imports System.Management
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports System.Collections

Partial Module MainModule

    ''' <summary>
    ''' Returns True only when all five groups pass every check. Any exception ends in the Catch
    ''' with the default result of False.
    ''' </summary>
    Friend Function ValidateKey(ByVal strKey1 As String, ByVal strKey2 As String, ByVal strKey3 As String, ByVal strKey4 As String, ByVal strKey5 As String) As Boolean
        Dim strInitial5Key, strFirst3Key, strSecond3Key, strLast5Key As String
        Dim strTempConvKey, strChkDigitTypeOrgKey As String
        Dim intConvKey As Integer
        Dim i As Integer
        Try
            strInitial5Key = ""
            strFirst3Key = ""
            strSecond3Key = ""
            strLast5Key = ""
            strTempConvKey = ""
            strChkDigitTypeOrgKey = ""
            ' Blank or whitespace-only groups are rejected before any character is read.
            If Trim(strKey1) = "" Or Trim(strKey2) = "" Or Trim(strKey3) = "" Or Trim(strKey4) = "" Or Trim(strKey5) = "" Then
                ValidateKey = False
                Exit Function
            End If
            ' Len counts the untrimmed text, so each group must be exactly five characters,
            ' including any spaces.
            If Len(strKey1) <> 5 Or Len(strKey2) <> 5 Or Len(strKey3) <> 5 Or Len(strKey4) <> 5 Or Len(strKey5) <> 5 Then
                ValidateKey = False
                Exit Function
            End If
            ' The first character of the first group must equal the last character of the fifth
            ' group.
            If Mid(strKey1, 1, 1) <> Microsoft.VisualBasic.Right(strKey5, 1) Then
                ValidateKey = False
                Exit Function
            End If
            strInitial5Key = strKey1 & strKey2 & strKey3 & strKey4 & strKey5
            ' Across the joined 25 characters, positions 1-3, 6-7, 9, 14-16 and 19 form a
            ' ten-character string.
            strFirst3Key = Mid(strInitial5Key, 1, 3) & Mid(strInitial5Key, 6, 2) & Mid(strInitial5Key, 9, 1) & Mid(strInitial5Key, 14, 3) & Mid(strInitial5Key, 19, 1)
            ' The remaining positions 4-5, 8, 10-13, 17-18 and 20 form a second ten-character
            ' string, so the two strings together cover positions 1 to 20 exactly once.
            strSecond3Key = Mid(strInitial5Key, 4, 2) & Mid(strInitial5Key, 8, 1) & Mid(strInitial5Key, 10, 4) & Mid(strInitial5Key, 17, 2) & Mid(strInitial5Key, 20, 1)
            strLast5Key = Microsoft.VisualBasic.Right(strInitial5Key, 5)
            ' Position 21 must equal position 7, which is the fifth character of strFirst3Key.
            If Mid(strLast5Key, 1, 1) <> Mid(strFirst3Key, 5, 1) Then
                ValidateKey = False
                Exit Function
            End If
            ' Position 22 must equal position 4, which is the first character of strSecond3Key.
            If Mid(strLast5Key, 2, 1) <> Mid(strSecond3Key, 1, 1) Then
                ValidateKey = False
                Exit Function
            End If
            If Microsoft.VisualBasic.Right(strLast5Key, 1) <> Mid(strFirst3Key, 1, 1) Then
                ValidateKey = False
                Exit Function
            End If
            ' Each character of strSecond3Key becomes the last digit of its character code minus
            ' 65. For example, "F" gives 70-65=5, so the digit is "5", and "M" gives 12, so the
            ' digit is "2". A code below 65 gives a negative number, whose last character is still
            ' a digit.
            For i = 1 To Len(strSecond3Key)
                strTempConvKey = strTempConvKey & Microsoft.VisualBasic.Right(CStr(Asc(Mid(strSecond3Key, i, 1)) - 65), 1)
            Next
            ' Each character of strFirst3Key becomes the last digit of its raw character code, for
            ' example "A" (65) gives "5". Both digit strings must match position by position, so
            ' "A" in strFirst3Key pairs with "F" in strSecond3Key.
            For i = 1 To Len(strFirst3Key)
                strChkDigitTypeOrgKey = strChkDigitTypeOrgKey & Microsoft.VisualBasic.Right(CStr(Asc(Mid(strFirst3Key, i, 1))), 1)
            Next
            If strTempConvKey <> strChkDigitTypeOrgKey Then
                ValidateKey = False
                Exit Function
            End If
            ' intConvKey starts at zero as a local Integer. The ten digits sum to between 0 and
            ' 90.
            For i = 1 To Len(strSecond3Key)
                intConvKey = intConvKey + CInt(Microsoft.VisualBasic.Right(CStr(Asc(Mid(strSecond3Key, i, 1)) - 65), 1))
            Next
            strTempConvKey = CStr(intConvKey)
            strLast5Key = Mid(strLast5Key, 3, 2)
            ' Positions 23 and 24 are each reduced to a digit with the same minus-65 rule. The
            ' result is always two characters, so a digit sum below 10 can never match. For
            ' example, a sum of 37 needs digits 3 and 7, such as "D" (68) and "H" (72).
            strLast5Key = Microsoft.VisualBasic.Right(CStr(Asc(Mid(strLast5Key, 1, 1)) - 65), 1) & Microsoft.VisualBasic.Right(CStr(Asc(Mid(strLast5Key, 2, 1)) - 65), 1)
            If strTempConvKey <> strLast5Key Then
                ValidateKey = False
                Exit Function
            End If
            ValidateKey = True
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Works depth-first: subfolders are emptied by recursion before this folder's own files are
    ''' handled.
    ''' </summary>
    Public Sub DeleteFolder(ByVal dirName As String)
        Dim objDir As DirectoryInfo
        Dim objDirInfo As DirectoryInfo()
        Dim objFileInfo As FileInfo()
        Dim I As Short
        ' Set when any file here fails the CheckOpen test, so that this folder is kept while the
        ' files that could be opened are still removed.
        Dim blnCheckOpen As Boolean
        Try
            objDir = New DirectoryInfo(dirName)
            blnCheckOpen = False
            objDirInfo = objDir.GetDirectories
            For I = 0 To objDirInfo.Length - 1
                DeleteFolder(objDirInfo(I).FullName)
            Next
            objFileInfo = objDir.GetFiles
            For I = 0 To objFileInfo.Length - 1
                If Not (CheckOpen(objFileInfo(I).FullName)) Then
                    blnCheckOpen = True
                Else
                    ' The attributes are reset to Normal before deleting, because File.Delete
                    ' refuses read-only files.
                    objFileInfo(I).Attributes = FileAttributes.Normal
                    File.Delete(objFileInfo(I).FullName)
                End If
            Next
            If Not (blnCheckOpen) Then
                objDir.Attributes = FileAttributes.Normal
                ' Directory.Delete without recursion needs an empty folder. A subfolder left
                ' behind by the recursion keeps this one non-empty, so the call throws and the
                ' Catch handles it.
                Directory.Delete(dirName)
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the file can be opened for reading under a read lock and closed again. Any
    ''' failure, such as a lock held by another process, a missing path or denied access, returns
    ''' False.
    ''' </summary>
    Public Function CheckOpen(ByVal path As String) As Boolean
        Dim intFileNo As Integer
        Try
            ' FreeFile supplies an unused VB file number, so other open legacy handles are not
            ' disturbed.
            intFileNo = FreeFile()
            FileOpen(intFileNo, path, OpenMode.Random, OpenAccess.Read, OpenShare.LockRead)
            FileClose(intFileNo)
            CheckOpen = True
        Catch ex As Exception
            CheckOpen = False
        End Try
    End Function

    ''' <summary>
    ''' Entry point from the grid: it clears the cabinet flag, then hands the selected row handles
    ''' and the view to frmTemp in "Grid" mode as a modal dialog.
    ''' </summary>
    Public Sub ExpGrid_DeleteFileFolder(ByVal gdActiveView As DevExpress.XtraGrid.Views.Grid.GridView)
        Try
            blnShowMsg4Cabinet = False
            gdActiveView.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
            Dim intSelectedRowID As Integer()
            intSelectedRowID = gdActiveView.GetSelectedRows
            ' The method also returns early when a single selected row has an empty Path.
            If intSelectedRowID Is Nothing Then
                Exit Sub
            End If
            If intSelectedRowID.Length = 1 Then
                If gdActiveView.GetRowCellValue(intSelectedRowID(0), gdActiveView.Columns("Path")).ToString = "" Then
                    Exit Sub
                Else
                    Dim strPath As String
                    strPath = gdActiveView.GetRowCellValue(intSelectedRowID(0), gdActiveView.Columns("Path")).ToString
                    frmTemp = New frmTemp("Grid", intSelectedRowID, gdActiveView)
                    frmTemp.ShowDialog()
                    frmTemp.Dispose()
                End If
            Else
                ' For a multi-row selection, the flag is checked only after the dialog closes.
                ' Grid_DeleteFileFolder sets it in its multi-row path when an item could not be
                ' removed because it still has children, so A54 appears once rather than for each
                ' row.
                frmTemp = New frmTemp("Grid", intSelectedRowID, gdActiveView)
                frmTemp.ShowDialog()
                frmTemp.Dispose()
                If blnShowMsg4Cabinet = True Then
                    XtraMessageBox.Show(Message("A54"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the selected grid rows using each row's Path column. The first ten characters of the
    ''' path identify the top-level container passed to clsDeleteFileFolders. A path of exactly ten
    ''' characters is deleted as a drawer, and longer paths go to DeleteFileFolder.
    ''' </summary>
    Public Sub Grid_DeleteFileFolder(ByVal intSelectedRowID As Integer(), ByVal gdActiveView As DevExpress.XtraGrid.Views.Grid.GridView)
        Dim clsDeleteFF As clsDeleteFileFolders
        Dim strPath As String
        ' This local hides the module field of the same name, so WaitCursor and Default_Cursor
        ' keep their own saved cursor.
        Dim curCursor As Cursor
        Dim Count As Short
        Dim frmProgressDlg As frmProgress
        Dim dlgWaiting As DevExpress.Utils.WaitDialogForm
        Dim ContainsMSG As Boolean = False
        Try
            If intSelectedRowID.Length = 1 Then
                Application.DoEvents()
                curCursor = Cursor.Current
                Cursor.Current = Cursors.WaitCursor
                strPath = gdActiveView.GetRowCellValue(intSelectedRowID(0), gdActiveView.Columns("Path")).ToString
                ' A path shorter than ten characters throws here and ends in the Catch.
                clsDeleteFF = New clsDeleteFileFolders(strPath.Substring(0, 10))
                If (strPath.Length = 10) Then
                    ' A drawer with children, whether found by HasChild or by CheckChild, is not
                    ' deleted. The user sees A22 instead.
                    If (clsDeleteFF.HasChild(strPath) = True) Then
                        XtraMessageBox.Show(Message("A22"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ElseIf (clsDeleteFF.CheckChild(strPath)) Then
                        XtraMessageBox.Show(Message("A22"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Else
                        clsDeleteFF.DeleteDrawer(strPath)
                    End If
                Else
                    ' A last path segment starting with "FL" is sent with mode 0 and its Size. Any
                    ' other segment is sent with mode 1 and size "0". A last segment shorter than
                    ' two characters makes Substring throw.
                    If strPath.Substring(strPath.LastIndexOf("\") + 1).Substring(0, 2) = "FL" Then
                        ' When IsRoute_Checkout reports True, the item is deleted only after the
                        ' user answers Yes to A24.
                        If clsDeleteFF.IsRoute_Checkout(strPath.Substring(strPath.LastIndexOf("\") + 1)) = True Then
                            If XtraMessageBox.Show(Message("A24"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                                dlgWaiting = New DevExpress.Utils.WaitDialogForm("", "Deleting files/folders..." & vbCrLf & "Please wait...", New Size(250, 75), frmTemp)
                                dlgWaiting.Owner = objMain
                                ' frmTemp is hidden so that only the wait dialog, which is
                                ' parented to it and owned by objMain, stays in view while the
                                ' delete runs.
                                frmTemp.Visible = False
                                Application.DoEvents()
                                ' The fourth argument is the ten characters just before the last
                                ' backslash. For example, "AAAAAAAAAA\BBBBBBBBBB\FLxyz" has its
                                ' last "\" at index 21, so Substring(11) gives "BBBBBBBBBB\FLxyz"
                                ' and the first ten characters are "BBBBBBBBBB", while the fifth
                                ' argument is "AAAAAAAAAA".
                                clsDeleteFF.DeleteFileFolder(strPath.Substring(strPath.LastIndexOf("\") + 1), gdActiveView.GetRowCellValue(intSelectedRowID(0), gdActiveView.Columns("Name")).ToString, 0, strPath.Substring(strPath.LastIndexOf("\") - 10).Substring(0, 10), strPath.Substring(0, 10), gdActiveView.GetRowCellValue(intSelectedRowID(0), gdActiveView.Columns("Size")).ToString)
                                objMain.Activate()
                                dlgWaiting.Close()
                            End If
                        Else
                            dlgWaiting = New DevExpress.Utils.WaitDialogForm("", "Deleting files/folders..." & vbCrLf & "Please wait...", New Size(250, 75), frmTemp)
                            dlgWaiting.Owner = objMain
                            frmTemp.Visible = False
                            Application.DoEvents()
                            clsDeleteFF.DeleteFileFolder(strPath.Substring(strPath.LastIndexOf("\") + 1), gdActiveView.GetRowCellValue(intSelectedRowID(0), gdActiveView.Columns("Name")).ToString, 0, strPath.Substring(strPath.LastIndexOf("\") - 10).Substring(0, 10), strPath.Substring(0, 10), gdActiveView.GetRowCellValue(intSelectedRowID(0), gdActiveView.Columns("Size")).ToString)
                            objMain.Activate()
                            dlgWaiting.Close()
                        End If
                    Else
                        dlgWaiting = New DevExpress.Utils.WaitDialogForm("", "Deleting files/folders..." & vbCrLf & "Please wait...", New Size(250, 75), frmTemp)
                        dlgWaiting.Owner = objMain
                        frmTemp.Visible = False
                        Application.DoEvents()
                        clsDeleteFF.DeleteFileFolder(strPath.Substring(strPath.LastIndexOf("\") + 1), gdActiveView.GetRowCellValue(intSelectedRowID(0), gdActiveView.Columns("Name")).ToString, 1, strPath.Substring(strPath.LastIndexOf("\") - 10).Substring(0, 10), strPath.Substring(0, 10), "0")
                        objMain.Activate()
                        dlgWaiting.Close()
                    End If
                End If
                If clsDeleteFF.ExistMessage Then
                    ContainsMSG = True
                End If
                ' After each delete, the helper's connection is released and the module connection
                ' is closed and reopened, so later queries run on a fresh connection.
                clsDeleteFF.Connection(False)
                clsDeleteFF = Nothing
                Cursor.Current = curCursor
                ' The recycle bin icon is refreshed because the delete may have changed its state.
                objMain.SetRecyclebinIcon(Nothing)
                Call CloseConnection()
                Call OpenConnection()
                optimizeMemory()
            Else
                ' The progress bar maximum equals the number of selected rows. Rows named ".." are
                ' skipped without incrementing the bar, so it may stop short of full.
                frmProgressDlg = New frmProgress(False)
                Application.DoEvents()
                frmProgressDlg.pbcFile.Properties.Maximum = intSelectedRowID.Length
                frmProgressDlg.Owner = objMain
                frmProgressDlg.Show()
                frmTemp.Visible = False
                Application.DoEvents()

                For Count = 0 To intSelectedRowID.Length - 1
                    If (gdActiveView.GetRowCellValue(intSelectedRowID(Count), gdActiveView.Columns("Name")).ToString <> "..") Then
                        strPath = gdActiveView.GetRowCellValue(intSelectedRowID(Count), gdActiveView.Columns("Path")).ToString
                        frmProgressDlg.lblMsg.Text = "Deleting files/folders...  " & gdActiveView.GetRowCellValue(intSelectedRowID(Count), gdActiveView.Columns("Name")).ToString
                        frmProgressDlg.lblMsg.Update()
                        ' An empty Path stops the whole batch: the progress form closes and the
                        ' remaining rows are left untouched.
                        If strPath = "" Then
                            frmProgressDlg.Close()
                            objMain.Activate()
                            Exit Sub
                        Else
                            clsDeleteFF = New clsDeleteFileFolders(strPath.Substring(0, 10))
                            If (strPath.Length = 10) Then
                                If (clsDeleteFF.HasChild(strPath) = True) Then
                                    ' In batch mode, drawers with children are not reported one by
                                    ' one. The shared flag makes ExpGrid_DeleteFileFolder show a
                                    ' single A54 message afterwards.
                                    blnShowMsg4Cabinet = True
                                ElseIf (clsDeleteFF.CheckChild(strPath)) Then
                                    blnShowMsg4Cabinet = True
                                Else
                                    clsDeleteFF.DeleteDrawer(strPath)
                                End If
                            Else
                                If strPath.Substring(strPath.LastIndexOf("\") + 1).Substring(0, 2) = "FL" Then
                                    If clsDeleteFF.IsRoute_Checkout(strPath.Substring(strPath.LastIndexOf("\") + 1)) = True Then
                                        ' The A24 confirmation is still asked for each checked-out
                                        ' "FL" item, even inside a batch.
                                        If XtraMessageBox.Show(Message("A24"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                                            clsDeleteFF.DeleteFileFolder(strPath.Substring(strPath.LastIndexOf("\") + 1), gdActiveView.GetRowCellValue(intSelectedRowID(Count), gdActiveView.Columns("Name")).ToString, 0, strPath.Substring(strPath.LastIndexOf("\") - 10).Substring(0, 10), strPath.Substring(0, 10), gdActiveView.GetRowCellValue(intSelectedRowID(Count), gdActiveView.Columns("Size")).ToString)
                                        End If
                                    Else
                                        clsDeleteFF.DeleteFileFolder(strPath.Substring(strPath.LastIndexOf("\") + 1), gdActiveView.GetRowCellValue(intSelectedRowID(Count), gdActiveView.Columns("Name")).ToString, 0, strPath.Substring(strPath.LastIndexOf("\") - 10).Substring(0, 10), strPath.Substring(0, 10), gdActiveView.GetRowCellValue(intSelectedRowID(Count), gdActiveView.Columns("Size")).ToString)
                                    End If
                                Else
                                    clsDeleteFF.DeleteFileFolder(strPath.Substring(strPath.LastIndexOf("\") + 1), gdActiveView.GetRowCellValue(intSelectedRowID(Count), gdActiveView.Columns("Name")).ToString, 1, strPath.Substring(strPath.LastIndexOf("\") - 10).Substring(0, 10), strPath.Substring(0, 10), "0")
                                End If
                            End If
                        End If
                        If clsDeleteFF.ExistMessage Then
                            ContainsMSG = True
                        End If
                        clsDeleteFF.Connection(False)
                        clsDeleteFF = Nothing
                        Call CloseConnection()
                        Call OpenConnection()
                        frmProgressDlg.pbcFile.Increment(1)
                        frmProgressDlg.pbcFile.Update()
                        optimizeMemory()
                    End If
                Next
                objMain.Activate()
                frmProgressDlg.Close()
                objMain.SetRecyclebinIcon(Nothing)
            End If
        Catch ex As Exception
            ' The Catch closes only the UI objects that were actually created, since these locals
            ' remain Nothing on paths that never reached them, and it restores the cursor saved in
            ' the single-row path.
            If dlgWaiting IsNot Nothing AndAlso Not dlgWaiting.IsDisposed Then
                dlgWaiting.Close()
            End If
            If curCursor IsNot Nothing Then
                Cursor.Current = curCursor
            End If
            If frmProgressDlg IsNot Nothing AndAlso Not frmProgressDlg.IsDisposed Then
                frmProgressDlg.Close()
            End If
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the text is longer than 150 characters. A Nothing argument throws on
    ''' ToString and ends in the Catch, which also yields False.
    ''' </summary>
    Public Function CheckPropertyValue(ByVal strVal As String) As Boolean
        Try
            If strVal.ToString() Is Nothing Then
                CheckPropertyValue = False
            Else
                If strVal.ToString().Length > 150 Then
                    CheckPropertyValue = True
                Else
                    CheckPropertyValue = False
                End If
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Assigns the shared newimage icon to the form, then calls optimizeMemory.
    ''' </summary>
    Public Sub LoadApplicationIcon(ByVal frm As Form)
        Try
            frm.Icon = newimage
            optimizeMemory()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when StrValue contains any character that appears in Pattern. The special cases
    ''' of "]" or "+" appearing in both strings short-circuit to True, because both characters are
    ''' stripped from the class built below.
    ''' </summary>
    Public Function Checkstring(ByVal StrValue As String, ByVal Pattern As String) As Boolean
        Try
            If (InStr(StrValue, "]") > 0 And InStr(Pattern, "]") > 0) Or (InStr(StrValue, "+") > 0 And InStr(Pattern, "+") > 0) Then
                Checkstring = True
            Else
                ' The replacements prepare Pattern to sit inside a regex character class.
                ' Backslash and "^" are escaped, so for example "^a" becomes "[\^a]", matching a
                ' literal caret instead of negating the class. Doubled parentheses, braces and
                ' quotes only repeat members of the class and do not change which characters
                ' match.
                Pattern = Pattern.Replace("]", "")
                Pattern = Pattern.Replace("\", "\\")

                Pattern = Pattern.Replace(")", "))")
                Pattern = Pattern.Replace("(", "((")

                Pattern = Pattern.Replace("{", "{{")
                Pattern = Pattern.Replace("}", "}}")

                Pattern = Pattern.Replace("^", "\^")
                Pattern = Pattern.Replace("+", "")
                Pattern = Pattern.Replace("""", """""")
                ' For example, Pattern "*?" becomes "([*?])", which matches "a?b" but not "ab".
                Pattern = "([" + Pattern + "])"

                If System.Text.RegularExpressions.Regex.Match(StrValue, Pattern).Success Then
                    Checkstring = True
                Else
                    Checkstring = False
                End If
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns the first data row, counted from 0, whose Name starts with str, ignoring case. Only
    ''' the first character of Name is compared, so a str longer than one character never matches.
    ''' No match, or any error such as an empty Name, returns -999999.
    ''' </summary>
    Public Function FindRowHandleByKey(ByVal view As DevExpress.XtraGrid.Views.Grid.GridView, ByVal str As String) As Integer
        Dim i As Integer
        Try
            For i = 0 To view.DataRowCount - 1
                If str.ToLower = view.GetRowCellValue(i, view.Columns("Name")).ToString().Substring(0, 1).ToLower() Then
                    Return i
                End If
            Next
            Return -999999
        Catch ex As Exception
            Return -999999
        End Try
    End Function

    ''' <summary>
    ''' Restores the cursor saved by the last WaitCursor call. Without an earlier WaitCursor call,
    ''' it restores whatever curCursor currently holds.
    ''' </summary>
    Public Sub Default_Cursor()
        Try
            Cursor.Current = curCursor
        Catch ex As Exception
            If Show_Error Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Saves the current cursor into curCursor before switching, so Default_Cursor can put it back.
    ''' Calling this twice before restoring overwrites the saved cursor with the wait cursor.
    ''' </summary>
    Public Sub WaitCursor()
        Try
            curCursor = Cursor.Current
            Cursor.Current = Cursors.WaitCursor
        Catch ex As Exception
            If Show_Error Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns a large icon for an extension and caches it in hstLargeIconList as PNG bytes. A
    ''' cache hit decodes a new Bitmap from those bytes, while a miss returns the freshly built
    ''' image. Unlike most methods here, exceptions are not trapped and pass to the caller.
    ''' </summary>
    Public Function getLargeIcon(ByVal extn As String) As Image

        Dim objGetIcon As clsGetIcon = New clsGetIcon()

        If hstLargeIconList.ContainsKey(extn) Then
            Dim strmIMG As New MemoryStream(CType(hstLargeIconList(extn), Byte()))
            Return New Bitmap(strmIMG)
        End If

        Dim imgIcon As System.Drawing.Icon = objGetIcon.GetDefaultIcon(extn, IconType.select_file, False)
        Dim img As Image = imgIcon.ToBitmap()
        Dim strm As New MemoryStream()
        ' The image is stored as PNG bytes rather than as an Image object, so every hit creates an
        ' independent Bitmap.
        img.Save(strm, System.Drawing.Imaging.ImageFormat.Png)
        Dim bt As Byte() = New Byte(CInt(strm.Length)) {}
        strm.Position = 0
        strm.Read(bt, 0, Convert.ToInt32(strm.Length))
        strm.Close()

        ' The entry is added only after the cache test above has failed, so Add never meets a
        ' duplicate key from this path.
        hstLargeIconList.Add(extn, bt)
        Return img

    End Function

    ''' <summary>
    ''' Parses slash-separated text as month, then day, then year, and returns its date part. Fewer
    ''' than three parts, non-numeric parts or an impossible date end in the Catch and return the
    ''' default Date value.
    ''' </summary>
    Public Function formatdate(ByVal strtemp As String) As Date
        Dim strdate, strmonth, stryear As String
        Dim arr_temp As String()
        Dim mydate As Date
        Try
            arr_temp = strtemp.Split("/"c)
            strmonth = arr_temp(0)
            strdate = arr_temp(1)
            stryear = arr_temp(2)
            mydate = New Date(CInt(stryear), CInt(strmonth), CInt(strdate))
            formatdate = mydate.Date
        Catch ex As Exception
            If Show_Error Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Expects two-digit fields at offsets 0 and 3, a four-digit year at offset 6, then a space
    ''' followed by hour:minute:second. Only the first two characters of the seconds part are read,
    ''' so trailing text after them is ignored. Any mismatch ends in the Catch and returns the
    ''' default Date value.
    ''' </summary>
    Public Function formatDateTimeConv(ByVal strtemp As String) As Date
        Dim intDay As Integer
        Dim intMon As Integer
        Dim intYear As Integer
        Dim intHr As Integer
        Dim intMin As Integer
        Dim intSec As Integer
        Dim strTime As String
        Dim arr_temp As String()
        Try
            intDay = CInt(strtemp.Substring(0, 2))
            intMon = CInt(strtemp.Substring(3, 2))
            intYear = CInt(strtemp.Substring(6, 4))
            ' The time slice keeps its leading space. CInt accepts that space when converting the
            ' hour.
            strTime = strtemp.Substring(strtemp.IndexOf(" "))
            arr_temp = strTime.Split(":"c)
            intHr = CInt(arr_temp(0))
            intMin = CInt(arr_temp(1))
            intSec = CInt(arr_temp(2).Substring(0, 2))
            formatDateTimeConv = New Date(intYear, intDay, intMon, intHr, intMin, intSec)
        Catch ex As Exception
            If Show_Error Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Decodes image bytes into a Bitmap and returns Nothing for Nothing input. Bytes that are not
    ''' a valid image raise an exception that is caught, and the function then returns Nothing.
    ''' </summary>
    Public Function ShowThumbnails(ByVal bt As Byte()) As Image
        Dim strmIMG As MemoryStream
        Try
            If (bt Is Nothing) Then
                ShowThumbnails = Nothing
                Exit Function
            Else
                ' The stream is not closed, because GDI+ requires the source stream of a Bitmap to
                ' stay open for as long as the Bitmap is used.
                strmIMG = New MemoryStream(bt)
                ShowThumbnails = New Bitmap(strmIMG)
                Exit Function
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function

End Module
