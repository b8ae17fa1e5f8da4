' Collects files and folders to import into a destination folder, lets the user set profile
' property values, and hands both to clsFileFolder for copying. The constructor keeps the
' destination path. Load then builds dsFileDetails through CallTableStruct, resolves a "DR" tag to
' a folder id in GetParentID, and fills the profile list and property grid in GetProfile.
' fileselect or the fillList overloads put paths into lbxFile, and AddFolderFile recurses through
' folders while updating shared counters, intPPathLen and strEmpFld. On OK, UpLoadFile turns each
' listed file into a Container row and each grid row into a Profile row, then calls
' CopyFileFolder.
Imports System.Data.OleDb
Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraEditors
''' <summary>
''' Dialog form whose fields are shared by the list-filling methods, the profile grid handlers and
''' UpLoadFile, so most methods depend on Load and a fill method having run first.
''' </summary>
Public Class frmAddFileFolder
    Inherits DevExpress.XtraEditors.XtraForm
    ''' <summary>
    ''' Paths returned by the picker, held in a 1-based VB Collection; fileselect empties and
    ''' refills it, and AddFolderFile walks it from index 1 to Count.
    ''' </summary>
    Public collFolder As New Collection
    Dim pnt As Integer
    ''' <summary>
    ''' Count of file entries added to lbxFile by the fill methods; it is reset at the start of each
    ''' fill, and a value above zero enables btnOk.
    ''' </summary>
    Public firstFileCount As Integer
    ''' <summary>
    ''' Running total in bytes of the files added to the list, increased by FileInfo.Length for each
    ''' one.
    ''' </summary>
    Dim filessize As Long
    ''' <summary>
    ''' Destination path given to the constructor. The text after its last "\" is bound as FOLDERID
    ''' in the queries, and GetParentID may replace the whole value with a looked-up folder id.
    ''' </summary>
    Dim strParentpath As String
    ''' <summary>
    ''' Profile id whose properties are shown in the grid; FillProfile(Integer) sets it and
    ''' FillProfile(Integer, String) stamps it on each Profile row.
    ''' </summary>
    Dim intPFID As Integer
    Dim blnStatus As Boolean
    ''' <summary>
    ''' Destination tag written to every Container row as parenttag; derived in the constructor and
    ''' possibly replaced in GetParentID.
    ''' </summary>
    Public strPTag As String
    ''' <summary>
    ''' Editors built afresh in GridViewProp_CustomRowCellEdit for Static, Date and Numeric property
    ''' cells.
    ''' </summary>
    Dim cmbTemp As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Dim dtpTemp As DevExpress.XtraEditors.Repository.RepositoryItemDateEdit
    Dim spnNum As DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
    Dim dsFileDetails As New DataSet
    ''' <summary>
    ''' When True, Load and fileselect skip the picker dialog; btnAddFile_Click sets it back to
    ''' False before picking.
    ''' </summary>
    Dim openFlg As Boolean
    ''' <summary>
    ''' Last segment of the top-level folder being walked, kept with its leading "\", for example
    ''' "\Docs" for "C:\Docs"; AddFolderFile uses it to cut subfolder paths.
    ''' </summary>
    Dim strSelectedFolderName As String
    Dim clone As DataView
    ''' <summary>
    ''' Grown along its second dimension only, because ReDim Preserve may resize just the last
    ''' dimension; each new column holds in row 0 an ArrayList with one subfolder path relative to
    ''' strSelectedFolderName.
    ''' </summary>
    Dim ar(1, 0) As ArrayList
    Dim strDestination As String
    ''' <summary>
    ''' Index of the last "\" in the first selected path, so a Substring from it yields paths
    ''' relative to the selection's parent. For "C:\Docs\A.txt" it is 7, and a file
    ''' "C:\Docs\Sub\x.doc" gets the relative directory "\Sub". It is stored as Int16, so a position
    ''' past 32767 would overflow.
    ''' </summary>
    Dim intPPathLen As Int16
    Public intFileCount As Integer
    Public intFldCount As Integer
    ''' <summary>
    ''' Row handle and flag recorded when a Date editor is supplied, so the next CellValueChanged
    ''' can strip the time part from that row.
    ''' </summary>
    Dim inthandle As Int16
    Dim blnhandle As Boolean
    ''' <summary>
    ''' Passed on to clsFileFolder.blnCancelBtn in UpLoadFile.
    ''' </summary>
    Public blnCancelProg As Boolean = False
    Private WithEvents lkpProperty As DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
    Dim blnshift As Boolean
    Dim strSql As String = ""
    Dim dsproperty As New DataSet
    Private WithEvents lkpEdit As DevExpress.XtraEditors.LookUpEdit
    Dim drProp As DataRowView
    Dim strPropValue As String = ""
    Dim intPropID, intPropValueId As Integer
    ''' <summary>
    ''' Command used by UpLoadFile to insert new PROPERTYVALUE rows.
    ''' </summary>
    Dim fbCmdTemp As FbCommand
    Dim blnshow As Boolean = False
    Public table As DataTable

    Public Sub New(ByVal strPath As String, Optional ByVal openFlag As Boolean = False)
        MyBase.New()
        '
        ' Required for Windows Form Designer support
        '
        InitializeComponent()
        ' strEmpFld starts as a one-element array holding an empty string; AddFolderFile grows it
        ' with entries for empty folders.
        ReDim strEmpFld(0)
        strEmpFld(0) = ""
        strParentpath = strPath
        strPTag = strPath
        ' A path of exactly 10 characters is kept whole, and any other length is cut to the part
        ' after its last "\", so "Root\Folder7" becomes "Folder7". With no "\" at all, LastIndexOf
        ' gives -1, the Substring starts at 0 and the whole text is kept.
        If strPTag.Length <> 10 Then
            strPTag = strPTag.Substring(strPTag.LastIndexOf("\") + 1)
        End If
        openFlg = openFlag

    End Sub

    Private Sub GetProfile()
        Dim fbCmd As FbCommand
        Dim fbDr As FbDataReader
        Dim fbDr1 As FbDataReader
        Dim strPname As String
        Dim intPID As Integer
        Try
            ' Reads every profile linked to the destination folder, ordered by DEFAULTPROFILE. The
            ' loop overwrites on each row, so the row sorting last is the one preselected; with no
            ' linked profile, strPname stays Nothing and intPID stays 0.
            fbCmd = New FbCommand("select PF.profileid,PF.profilename from PROFILE PF, FOLDERPROFILE FP where PF.profileid = FP.PROFILEID AND FP.FOLDERID =@FOLDERID ORDER BY  FP.DEFAULTPROFILE ", fbcon)
            fbCmd.Parameters.Add("@FOLDERID", strParentpath.Substring(strParentpath.LastIndexOf("\") + 1))
            fbDr = fbCmd.ExecuteReader
            While fbDr.Read = True
                strPname = fbDr.Item("PROFILENAME")
                intPID = fbDr.Item("PROFILEID")
            End While
            ' Every profile is offered in cmbProfile, not only those linked to this folder, each
            ' as a DataItem pairing its name with its id.
            fbCmd = New FbCommand
            fbCmd.Connection = fbcon
            fbCmd.CommandText = "Select PROFILEID,PROFILENAME from PROFILE"
            fbDr1 = fbCmd.ExecuteReader()
            cmbProfile.Properties.Items.Clear()
            While fbDr1.Read = True
                cmbProfile.Properties.Items.Add(New DataItem(fbDr1.Item("PROFILENAME"), fbDr1.Item("PROFILEID"), Nothing))
            End While

            ' Shows the preselected profile's name and loads its properties into the grid; intPFID
            ' is set here and again inside FillProfile.
            cmbProfile.Text = strPname
            intPFID = intPID
            FillProfile(intPID)
            fbCmd.Dispose()
            fbDr.Close()
            fbDr1.Close()

            ' The handle -99999 matches no row, so GridViewProp_FocusedRowChanged finds no "Text"
            ' DATATYPE and keeps the cmbtemp3 overlay hidden until the user picks a row.
            GridViewProp.FocusedRowHandle = -99999

            txtDesc.Focus()

        Catch ex As Exception
            ' Errors are shown only when Show_Error is on; otherwise they are swallowed and the
            ' form carries on. The same pattern recurs in most handlers below.
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try

    End Sub

    Private Sub GetParentID()
        Dim fbCmd As FbCommand

        Try

            ' Only a tag whose first two characters are "DR" is looked up. It is swapped for the
            ' FOLDERID of the FOLDERSTRUCTURE row with that header, and strParentpath becomes the
            ' same id, so later queries that take the text after the last "\" receive the id
            ' whole. A tag shorter than two characters throws in Substring and lands in the Catch.
            If strPTag.Substring(0, 2).Trim = "DR" Then
                fbCmd = New FbCommand("select FOLDERID from FOLDERSTRUCTURE where FOLDERHEADER =@FOLDERHEADER", fbcon)
                fbCmd.Parameters.Add("@FOLDERHEADER", strPTag.Trim)
                strPTag = fbCmd.ExecuteScalar
                strParentpath = strPTag
                fbCmd.Dispose()
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub


    Private Sub frmAddFileFolder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            LoadApplicationIcon(Me)
            Me.Text = strDPETitle.ToString & " - " & "Import Document(s)"
            ' Order matters here: dsFileDetails must exist before any fill clears or adds rows,
            ' and GetParentID must replace strParentpath before GetProfile binds it as FOLDERID.
            CallTableStruct()
            GetParentID()
            GetProfile()

            ' With openFlg set, no picker is shown and only btnOk is enabled.
            If openFlg Then
                If firstFileCount > 0 Or strEmpFld IsNot Nothing Then
                    btnOk.Enabled = True
                End If
            Else
                ' blnStatus is raised and then cleared around the picker, so lbxFile_GotFocus,
                ' which checks the same flag, does not open the picker a second time.
                blnStatus = True
                If blnStatus Then
                    Me.Cursor = Cursors.WaitCursor
                    blnStatus = False
                    fileselect()
                    openFlg = False
                    Me.Cursor = Cursors.Default
                End If
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub

    Private Sub btnAddFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddFile.Click
        Try
            ' Clearing openFlg is required, otherwise fileselect returns without showing the
            ' picker.
            openFlg = False
            Me.Cursor = Cursors.WaitCursor

            fileselect()

            Me.Cursor = Cursors.Default
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Shows frmOpenDesk and, when it returns paths, loads them through AddFolderFile. It returns
    ''' True only in that case, and the default False when openFlg is set, the dialog gives Nothing,
    ''' or an error is caught.
    ''' </summary>
    Public Function fileselect() As Boolean

        Dim fbd As frmOpenDesk
        Dim strArr() As String
        Dim addIndex As Int32

        If openFlg Then

        Else
            Try

                ' Removing from the end empties the 1-based Collection without shifting the
                ' remaining indexes.
                While collFolder.Count > 0
                    collFolder.Remove(collFolder.Count)
                End While

                fbd = New frmOpenDesk

                fbd.btnOk.Text = "OK"

                fbd.ShowDialog()
                fbd.Dispose()
                strArr = fbd.strPath
                ' A strPath of Nothing means nothing was chosen; an empty array instead throws at
                ' strArr(0) below and is caught.
                If strArr Is Nothing Then Exit Function
                strArr = Array.ConvertAll(strArr, Function(p) p.Replace("/", "\")) ' Mono's paths use "/"; names are split at "\" below
                ' The parent length comes from the first path alone, so all selected paths need
                ' that same parent for the relative paths in AddFolderFile to line up.
                intPPathLen = strArr(0).LastIndexOf("\")
                If strArr.Length > 0 Then

                    For i As Int32 = 0 To UBound(strArr)
                        collFolder.Add(strArr(i))
                    Next
                    fileselect = True
                    AddFolderFile()
                End If

            Catch ex As Exception
                If Show_Error Then
                    MessageBox.Show(ex.ToString)
                End If

            End Try
        End If
    End Function

    Public Sub AddFiileFolderForPaste(ByVal dsPaste As DataSet)
        Dim count As Int16
        Try

            ' The loop starts at 1, pairing row n of the pasted Container table with item n of the
            ' 1-based collFolder. The Size text is converted implicitly to Long when it is added
            ' to filessize, and the sizes are read from the Container table of dsCutCopy.
            For count = 1 To dsPaste.Tables("Container").Rows.Count - 1
                Me.lbxFile.Items.Add(collFolder(count))
                Me.firstFileCount += 1
                filessize += dsCutCopy.Tables("Container").Rows(count).Item("Size").ToString
                btnSelectAll.Enabled = True
            Next

        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds lbxFile from collFolder. The counters, the list, the first two tables of
    ''' dsFileDetails and strEmpFld are reset first, then each entry is added as a file or walked as
    ''' a folder.
    ''' </summary>
    Public Sub AddFolderFile()
        Dim result As Boolean
        Dim temp As New Collection
        Dim clsIcon As New clsGetIcon()
        Dim strFlNm As String
        Dim fsopath As New Scripting.FileSystemObject
        pnt = 0
        firstFileCount = 0
        intFldCount = 0
        intFileCount = 0
        lbxFile.Items.Clear()
        dsFileDetails.Tables(0).Rows.Clear()
        dsFileDetails.Tables(1).Rows.Clear()
        ReDim strEmpFld(0)
        strEmpFld(0) = ""
        Try
            For count As Int32 = 1 To collFolder.Count

                ' FileExists is False for a folder path, so anything that is not an existing file
                ' goes to the folder branch.
                If fsopath.FileExists(collFolder(count)) Then

                    ' Duplicates are detected by exact item text. The check runs only once the
                    ' list has items, and the Else branch below is the same file add without it.
                    If lbxFile.Items.Count > 0 Then
                        result = False
                        For chk As Integer = 0 To lbxFile.Items.Count - 1 Step 1
                            If lbxFile.Items(chk).Text = collFolder(count) Then
                                result = True
                                Exit For
                            End If
                        Next
                        If result = False Then
                            ' The icon key is the extension including its dot, so "report.pdf"
                            ' gives ".pdf"; a name with no dot uses the literal key "Dirgh"
                            ' instead.
                            strFlNm = collFolder(count).Substring(collFolder(count).LastIndexOf("\") + 1)
                            If InStr(strFlNm, ".") > 0 Then
                                strFlNm = strFlNm.Substring(strFlNm.LastIndexOf("."))
                            Else
                                strFlNm = "Dirgh"
                            End If

                            ' Each file gets its own image appended to ImageList1, and the new
                            ' item points at it through Images.Count - 1.
                            ImageList1.Images.Add(clsIcon.GetDefaultIcon(strFlNm, FileIconSize.Large, True))
                            ' The "\File" subitem marks a top-level file. UpLoadFile later passes
                            ' SubItems(1) to FillContainer as the ParentPath, whereas folder
                            ' contents carry their relative directory there.
                            lbxFile.Items.Add(collFolder(count), ImageList1.Images.Count - 1).SubItems.Add("\File")
                            firstFileCount = firstFileCount + 1
                            Dim objFile As New IO.FileInfo(collFolder(count))
                            filessize += objFile.Length
                            btnSelectAll.Enabled = True
                            intFileCount += 1
                        End If
                    Else
                        strFlNm = collFolder(count).Substring(collFolder(count).LastIndexOf("\") + 1)
                        If InStr(strFlNm, ".") > 0 Then
                            strFlNm = strFlNm.Substring(strFlNm.LastIndexOf("."))
                        Else
                            strFlNm = "Dirgh"
                        End If

                        ImageList1.Images.Add(clsIcon.GetDefaultIcon(strFlNm, FileIconSize.Large, True))
                        lbxFile.Items.Add(collFolder(count), ImageList1.Images.Count - 1).SubItems.Add("\File")
                        firstFileCount = firstFileCount + 1

                        Dim objFile As New IO.FileInfo(collFolder(count))
                        filessize += objFile.Length
                        btnSelectAll.Enabled = True
                        intFileCount += 1
                    End If
                Else
                    ' The folder's last segment, with its leading "\", is kept for the recursive
                    ' walk. intFldCount counts this folder only after the recursion has already
                    ' counted its subfolders.
                    strSelectedFolderName = CStr(collFolder(count)).Substring(CStr(collFolder(count)).LastIndexOf("\"))

                    AddFolderFile(collFolder(count))

                    intFldCount = intFldCount + 1

                End If
            Next
            If firstFileCount > 0 Or strEmpFld IsNot Nothing Then
                btnOk.Enabled = True
            Else
                btnOk.Enabled = False
            End If

            ' Builds the summary with singular or plural nouns. intFldCount includes nested
            ' subfolders and intFileCount includes the files inside them, so one folder with two
            ' subfolders holding five files in all shows "Import: 5 Files 3 Folders". With both
            ' counts at zero, the label keeps its previous text.
            If intFldCount > 0 And intFileCount > 0 Then
                If intFldCount = 1 And intFileCount = 1 Then
                    lblFileCount.Text = "Import: " & CStr(intFileCount) & " File " & CStr(intFldCount) & " Folder"
                ElseIf intFldCount > 1 And intFileCount = 1 Then
                    lblFileCount.Text = "Import: " & CStr(intFileCount) & " File " & CStr(intFldCount) & " Folders"
                ElseIf intFldCount > 1 And intFileCount > 1 Then
                    lblFileCount.Text = "Import: " & CStr(intFileCount) & " Files " & CStr(intFldCount) & " Folders"
                ElseIf intFldCount = 1 And intFileCount > 1 Then
                    lblFileCount.Text = "Import: " & CStr(intFileCount) & " Files " & CStr(intFldCount) & " Folder"
                End If
            ElseIf intFldCount = 0 And intFileCount > 0 Then
                If intFileCount = 1 Then
                    lblFileCount.Text = "Import: " & CStr(intFileCount) & " File"
                ElseIf intFileCount > 1 Then
                    lblFileCount.Text = "Import: " & CStr(intFileCount) & " Files"
                End If
            ElseIf intFldCount > 0 And intFileCount = 0 Then
                If intFldCount = 1 Then
                    lblFileCount.Text = "Import: " & CStr(intFldCount) & " Folder "
                ElseIf intFldCount > 1 Then
                    lblFileCount.Text = "Import: " & CStr(intFldCount) & " Folders "
                End If
            End If


        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Recursive walk of one folder: it lists the folder's files, records empty folders in
    ''' strEmpFld and records relative subfolder paths in ar.
    ''' </summary>
    Private Sub AddFolderFile(ByVal strFolderPath As String)
        Dim clsIcon As New clsGetIcon()
        ' Static locals keep their values between calls on the same form, including across
        ' recursion, so index and i keep growing from one fill to the next.
        Static index As Int16 = 0
        Static i As Int16 = 0

        Dim path As String

        Dim files As String(), dir As String()
        Try

            ' Mono lists with "/"; the names are split at "\" below.
            files = Array.ConvertAll(System.IO.Directory.GetFiles(strFolderPath), Function(p) p.Replace("/", "\"))

            dir = Array.ConvertAll(System.IO.Directory.GetDirectories(strFolderPath), Function(p) p.Replace("/", "\"))

            ' An empty folder is recorded as its path relative to the selection's parent, then ">"
            ' and strPTag. With intPPathLen 7, "C:\Docs\Empty" becomes "Empty>" followed by the
            ' tag.
            If files.Length = 0 And dir.Length = 0 Then
                ReDim Preserve strEmpFld(i)

                strEmpFld(i) = strFolderPath.ToString.Substring(intPPathLen + 1) & ">" & strPTag
                i = i + 1

            End If

            If files.Length > 0 Then

                For j As Int16 = 0 To files.Length() - 1

                    If System.IO.File.Exists(files(j)) Then

                        ' Folder contents are added without an icon. The subitem is the file's
                        ' directory relative to the selection's parent, so "C:\Docs\Sub\x.doc"
                        ' with intPPathLen 7 gets "\Sub".
                        lbxFile.Items.Add(files(j)).SubItems.Add(files(j).ToString.Substring(intPPathLen, files(j).LastIndexOf("\") - intPPathLen))

                        lbxFile.Items(j).Tag = strFolderPath
                        firstFileCount = firstFileCount + 1
                        Dim objFile As New IO.FileInfo(files(j))
                        filessize += objFile.Length

                        intFileCount += 1
                        btnSelectAll.Enabled = True
                    End If
                Next
            End If

            If dir.Length > 0 Then

                ' Each subfolder is counted, walked depth-first, and only then recorded in ar. Its
                ' entry is the text after the last occurrence of strSelectedFolderName, skipping
                ' that "\", so with "\Docs" the path "C:\Docs\Sub" gives "Docs\Sub".
                For j As Int16 = 0 To dir.Length - 1
                    intFldCount = intFldCount + 1
                    AddFolderFile(dir(j))
                    ReDim Preserve ar(1, index)
                    ar(0, index) = New ArrayList

                    ar(0, index).Add(dir(j).ToString.Substring(dir(j).ToString.LastIndexOf(strSelectedFolderName) + 1))
                    index = index + 1

                Next
            End If
        Catch ex As Exception

            ' Err.Number is filled from the caught exception, so Visual Basic runtime error
            ' numbers decide which message key is shown, and anything else falls through to the
            ' Show_Error dump. Because the error is caught at this level, a failure in one
            ' subfolder ends only that call, and the caller keeps walking its siblings.
            If Err.Number = 76 Then
                XtraMessageBox.Show(Message("A47"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            ElseIf Err.Number = 5 Then
                XtraMessageBox.Show(Message("A56"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            ElseIf ex.Message = "Out of memory." Then
                XtraMessageBox.Show(Message("Out of memory."))
            ElseIf Err.Number = 57 Then
                XtraMessageBox.Show(Message("A79"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                If Show_Error Then
                    MessageBox.Show(ex.ToString)
                End If

            End If
        End Try
    End Sub

    Private Sub btnRemoveFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveFile.Click
        Try
            RemoveFiles()

        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub

    Private Sub RemoveFiles()
        Try
            Dim i As Integer
            Dim listitemcount As Int16
            Dim Selectedcount As Int16

            Me.lbxFile.Select()
            listitemcount = lbxFile.Items.Count
            ' Each pass removes only the first selected item and then recounts. Selectedcount is
            ' taken before the removal, so three selected items give passes with 2, 1 and 0, and
            ' the loop ends after the last removal. With nothing selected, the For does not run
            ' and the loop ends at once.
            Do
                Selectedcount = lbxFile.SelectedItems.Count - 1
                For i = 0 To Selectedcount
                    lbxFile.SelectedItems(i).Remove()
                    Me.lbxFile.Refresh()
                    Exit For
                Next

            Loop While Selectedcount > 0

            'Refresh the list
            Me.lbxFile.Refresh()

            ' After removal, the label switches to a plain "File Count:" total of list rows, and
            ' the buttons follow whether any rows remain.
            Me.lblFileCount.Text = "File Count: " & Me.lbxFile.Items.Count


            If lbxFile.Items.Count > 0 Then
                Me.btnRemoveFile.Enabled = True
                Me.btnSelectAll.Enabled = True
                Me.btnOk.Enabled = True
            Else
                Me.btnRemoveFile.Enabled = False
                Me.btnSelectAll.Enabled = False
                Me.btnOk.Enabled = False
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Enables removal while any index is selected; this handler is wired to lbxFile1's event but
    ''' reads lbxFile's selection.
    ''' </summary>
    Private Sub lbxFile_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbxFile1.SelectedIndexChanged
        If lbxFile.SelectedIndices.Count > 0 Then
            btnRemoveFile.Enabled = True
        Else
            btnRemoveFile.Enabled = False

        End If
    End Sub

    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        Try
            Dim I As Integer
            ' The list is focused first so the selection is shown, and then every row is marked
            ' selected one by one.
            Me.lbxFile.Select()
            For I = 0 To lbxFile.Items.Count - 1 Step 1
                lbxFile.Items.Item(I).Selected = True
            Next
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub
    ''' <summary>
    ''' Closes with a Cancel result and leaves dsFileDetails uncopied.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim cur As System.Windows.Forms.Cursor
        Dim val As Short = 0
        Try
            ' The current cursor is saved and put back after Close. If UpLoadFile throws, the
            ' Catch resets the cursor to Default and the dialog stays open.
            If firstFileCount > 0 Or strEmpFld IsNot Nothing Then
                cur = Windows.Forms.Cursor.Current
                Me.Cursor = Cursors.WaitCursor
                ' strFileDescription is taken from the same trimmed text that clsFileFolder later
                ' receives as strDescription.
                strFileDescription = txtDesc.Text.Trim
                UpLoadFile()
                blnRefreshFlag = True
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
                Me.Cursor = cur
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub
    ''' <summary>
    ''' Builds dsFileDetails in two passes, Container rows from the list and then Profile rows from
    ''' the grid, and hands it to clsFileFolder.CopyFileFolder. Exceptions are shown and rethrown to
    ''' btnOk_Click.
    ''' </summary>
    Public Sub UpLoadFile()
        Dim stopFile As Boolean = True

        Dim intVersion, intpropID, i, k, x As Int32
        Dim fbCmdProp As FbCommand
        Dim strFileName, strPath, strPropValue As String
        Dim strDate As String
        Dim clsFolder As clsFileFolder
        Dim lngLength As Long
        Dim strdtprop() As String

        Dim pid As Integer
        Try
            strMsg = ""

            ' Each list entry is split into directory and name. An existing file becomes a
            ' Container row with both flag chars set to "T" and its subitem as ParentPath, while a
            ' missing file only clears stopFile.
            For i = 0 To lbxFile.Items.Count - 1 Step 1
                strFileName = lbxFile.Items.Item(i).Text
                strPath = IO.Path.GetDirectoryName(strFileName)
                strFileName = IO.Path.GetFileName(strFileName)

                If IO.File.Exists(lbxFile.Items.Item(i).Text) Then
                    lngLength = FileLen(lbxFile.Items.Item(i).Text)

                    FillContainer(strFileName, strPath, lngLength, "T"c, "T"c, lbxFile.Items.Item(i).SubItems(1).Text)
                Else
                    stopFile = False
                End If
            Next

            ' When any listed file has vanished, the user is asked with message A85. Answering No
            ' returns before any Profile row is written or anything is copied, but the Container
            ' rows already made for files that were found stay in dsFileDetails.
            If stopFile = False Then

                If XtraMessageBox.Show(Message("A85"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
                    Exit Sub
                End If

            End If
            ' Grid columns are read by index in the order FillProfile's SELECT returns them: 0
            ' PROPERTYID, 2 DEFAULTVALUE, 3 DATATYPE.
            For i = 0 To GridViewProp.RowCount - 1
                intpropID = GridViewProp.GetRowCellValue(i, GridViewProp.Columns(0))
                ' A Date value keeps only the text before its first space, which drops a time
                ' part; a null or empty value gives "".
                If GridViewProp.GetRowCellValue(i, GridViewProp.Columns(3)) = "Date" Then

                    If IsDBNull(GridViewProp.GetRowCellValue(i, GridViewProp.Columns(2))) Then
                        strPropValue = ""

                    Else
                        If GridViewProp.GetRowCellValue(i, GridViewProp.Columns(2)) = "" Then
                            strPropValue = ""

                        Else
                            strPropValue = CStr(GridViewProp.GetRowCellValue(i, GridViewProp.Columns(2)))

                            ReDim strdtprop(2)
                            strdtprop = strPropValue.Split(" ")
                            strPropValue = strdtprop(0).ToString

                        End If

                    End If

                Else
                    ' A non-empty Text value not yet stored for this property, compared
                    ' case-insensitively by CheckPropertyExists, is inserted into PROPERTYVALUE
                    ' with a new PID from Max_ID and flag '1', so the overlay list in
                    ' GridViewProp_FocusedRowChanged offers it later.
                    If GridViewProp.GetRowCellValue(i, GridViewProp.Columns(3)) = "Text" Then

                        If IsDBNull(GridViewProp.GetRowCellDisplayText(i, GridViewProp.Columns(2))) Then
                            strPropValue = ""

                        ElseIf GridViewProp.GetRowCellDisplayText(i, GridViewProp.Columns(2)) = "" Then
                            strPropValue = ""

                        Else
                            strPropValue = GridViewProp.GetRowCellDisplayText(i, GridViewProp.Columns(2))

                            If CheckPropertyExists(strPropValue, intpropID) Then
                                strPropValue = GridViewProp.GetRowCellDisplayText(i, GridViewProp.Columns(2))
                            Else
                                pid = Max_ID("PID", "PROPERTYVALUE", Nothing)
                                strSql = "Insert into PROPERTYVALUE(PID,PROPERTYID,PROPERTYVALUE,PROPERTYFLAG) values(" & CStr(pid) & "," & CStr(intpropID) & ",@PROPERTYVALUE,'1')"
                                fbCmdTemp = New FbCommand(strSql, fbcon)
                                fbCmdTemp.Parameters.Add("@PROPERTYVALUE", strPropValue)
                                fbCmdTemp.ExecuteNonQuery()
                            End If
                        End If
                    Else
                        ' Values of any type other than Date or Text pass through as their display
                        ' text.
                        strPropValue = GridViewProp.GetRowCellDisplayText(i, GridViewProp.Columns(2))
                    End If
                End If
                ' Writes one Profile row per grid row, stamped with intPFID.
                FillProfile(intpropID, strPropValue)
            Next i

            ' The cancel flag and the trimmed description are set on clsFileFolder before
            ' CopyFileFolder(False) runs.
            clsFolder = New clsFileFolder(dsFileDetails)
            If blnCancelProg Then
                clsFolder.blnCancelBtn = True
            Else
                clsFolder.blnCancelBtn = False
            End If
            clsFolder.strDescription = txtDesc.Text.Trim
            clsFolder.CopyFileFolder(False)

        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
            ' The OK handler does not close the dialog as if the import had succeeded.
            Throw
        Finally

        End Try
    End Sub

    Private Function CheckPropertyExists(ByVal strPropValue As String, ByVal intPropID As Integer) As Boolean
        Dim fbCmdSearch As FbCommand
        Try
            ' The value is trimmed, upper-cased and has its quotes doubled before it goes into the
            ' SQL text, so it matches Upper(PROPERTYVALUE) on the server. No row, or an error,
            ' leaves the default False.
            fbCmdSearch = New FbCommand("select PROPERTYVALUE from PROPERTYVALUE where PROPERTYID=" & CStr(intPropID) & " and " & " Upper(PROPERTYVALUE) = '" & Replace(UCase(Trim(strPropValue)), "'", "''") & "'", fbcon)
            If Not (fbCmdSearch.ExecuteScalar Is DBNull.Value Or fbCmdSearch.ExecuteScalar Is Nothing) Then
                fbCmdSearch.Dispose()
                Return True
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function

    Private Sub FileAuditTrail(ByVal fileid As String, ByVal strPTag As String)
        Dim SubevtFlg As String
        Dim fbCmd As FbCommand
        Dim FBDr As FbDataReader
        Dim strFolderid As String
        ' The destination folder id is bound to the FILEID parameter, so the audit settings row
        ' read is the folder's.
        strFolderid = strParentpath.ToString.Substring(strParentpath.ToString.LastIndexOf("\") + 1)
        fbCmd = New FbCommand("select subsettings,Aadd,acopy,amove,changesecurity,changeowner,aviewed,arename,movedtotrash,arestored,versionchanged,ascanned,arouted,checkedin,checkedout,profilechanged,permanentdeleted,subsettings from audittrail where fileid=@FILEID", fbcon)
        fbCmd.Parameters.Add("@FILEID", strFolderid)

        FBDr = fbCmd.ExecuteReader
        Try
            ' Builds 17 "0"/"1" flags joined by "-" in this fixed order: aadd, changeowner,
            ' checkedin, checkedout, acopy, amove, movedtotrash, permanentdeleted, profilechanged,
            ' arename, arestored, arouted, ascanned, changesecurity, versionchanged, aviewed,
            ' subsettings. With every setting on, the result is seventeen "1"s separated by 16
            ' dashes. Each row restarts the string, so with several rows the last one wins; with
            ' no row, SubevtFlg stays Nothing.
            While FBDr.Read
                If FBDr.Item("aadd") = 1 Then
                    SubevtFlg = "1" & "-"
                Else
                    SubevtFlg = "0" & "-"
                End If
                If FBDr.Item("changeowner") = 1 Then
                    SubevtFlg += "1" & "-"
                Else
                    SubevtFlg += "0" & "-"
                End If
                If FBDr.Item("checkedin") = 1 Then
                    SubevtFlg += "1" & "-"
                Else
                    SubevtFlg += "0" & "-"
                End If
                If FBDr.Item("checkedout") = 1 Then
                    SubevtFlg += "1" & "-"
                Else
                    SubevtFlg += "0" & "-"
                End If
                If FBDr.Item("acopy") = 1 Then
                    SubevtFlg += "1" & "-"
                Else
                    SubevtFlg += "0" & "-"
                End If
                If FBDr.Item("amove") = 1 Then
                    SubevtFlg += "1" & "-"
                Else
                    SubevtFlg += "0" & "-"
                End If
                If FBDr.Item("movedtotrash") = 1 Then
                    SubevtFlg += "1" & "-"
                Else
                    SubevtFlg += "0" & "-"
                End If
                If FBDr.Item("permanentdeleted") = 1 Then
                    SubevtFlg += "1" & "-"
                Else
                    SubevtFlg += "0" & "-"
                End If
                If FBDr.Item("Profilechanged") = 1 Then
                    SubevtFlg += "1" & "-"
                Else
                    SubevtFlg += "0" & "-"
                End If
                If FBDr.Item("arename") = 1 Then
                    SubevtFlg += "1" & "-"
                Else
                    SubevtFlg += "0" & "-"
                End If
                If FBDr.Item("arestored") = 1 Then
                    SubevtFlg += "1" & "-"
                Else
                    SubevtFlg += "0" & "-"
                End If

                If FBDr.Item("arouted") = 1 Then
                    SubevtFlg += "1" & "-"
                Else
                    SubevtFlg += "0" & "-"
                End If
                If FBDr.Item("ascanned") = 1 Then
                    SubevtFlg += "1" & "-"
                Else
                    SubevtFlg += "0" & "-"
                End If
                If FBDr.Item("changesecurity") = 1 Then
                    SubevtFlg += "1" & "-"
                Else
                    SubevtFlg += "0" & "-"
                End If
                If FBDr.Item("versionchanged") = 1 Then
                    SubevtFlg += "1" & "-"
                Else
                    SubevtFlg += "0" & "-"
                End If
                If FBDr.Item("aviewed") = 1 Then
                    SubevtFlg += "1" & "-"
                Else
                    SubevtFlg += "0" & "-"
                End If
                If FBDr.Item("subsettings") = 1 Then
                    SubevtFlg += "1"
                Else
                    SubevtFlg += "0"
                End If
            End While

            ' The flag string is saved with the new file's id, and an AddFile event is raised for
            ' it.
            Dim new_audit As New clsAudit_Trail
            new_audit.Save_AuditTrail(0, 1, fileid, SubevtFlg, Nothing)
            AddEvent(fileid, AuditEvent.AddFile, Nothing, False)

            new_audit = Nothing
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub

    Public Function DuplicteCheck(ByVal strFnm As String, ByVal intSize As Integer) As Boolean
        Dim fbcmd, fbcmd1 As FbCommand
        Dim fbDr, fbDr1 As FbDataReader
        Dim strFolderID As String
        Dim arDate As String
        Dim newFrm As frmCopy
        Try

            ' With no stored answer, the existing CONTAINER row of the same name in the
            ' destination folder is read, and frmCopy is shown for its FILEID. If no such row
            ' exists, Item throws and the Catch returns False.
            If strMsg = "" Then
                strFolderID = strParentpath.Substring(strParentpath.LastIndexOf("\") + 1)
                fbcmd = New FbCommand("select FILEID,FILENAME,FILESIZE,FILECREATEDDATE from CONTAINER where FOLDERID =@FOLDERID AND FILENAME =@FILENAME", fbcon)
                fbcmd.Parameters.Add("@FOLDERID", strFolderID)
                fbcmd.Parameters.Add("@FILENAME", strFnm)
                fbDr = fbcmd.ExecuteReader
                fbDr.Read()

                newFrm = New frmCopy(fbDr.Item("FILEID"), 0, 1, 0, Nothing, "")
                newFrm.ShowDialog()

                DuplicteCheck = True
                fbcmd.Dispose()
            ElseIf strMsg = "Yes All" Then
                ' A stored answer of "Yes All", "No" or "Cancel" returns True without asking
                ' again; any other non-empty strMsg leaves the default False.
                Return True
            ElseIf strMsg = "No" Then
                Return True
            ElseIf strMsg = "Cancel" Then
                Return True
            End If
        Catch ex As Exception
            DuplicteCheck = False
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Function

    Private Sub cmbProfile_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles cmbProfile.Leave
        Try
            ' Clearing the grid focus when the combo is left lets FocusedRowChanged hide the
            ' cmbtemp3 overlay.
            GridViewProp.FocusedRowHandle = -99999
        Catch ex As Exception
            If Show_Error Then
                MsgBox(ex.ToString)
            End If

        End Try
    End Sub

    Private Sub cmbProfile_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbProfile.SelectedIndexChanged
        Try

            ' Reloads the grid with the properties of the profile stored in the selected DataItem,
            ' then drops the overlay's old items and the grid focus.
            FillProfile(CType(cmbProfile.SelectedItem, DataItem).GetData)
            blnshow = False
            Me.cmbtemp3.Properties.Items.Clear()
            GridViewProp.FocusedRowHandle = -99999
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub

    Private Sub FillProfile(ByVal intProfID As Integer)
        Dim adpt As FbDataAdapter
        Dim ds As New DataSet
        Dim strsql As String
        Try
            ' Recording intPFID here keeps Profile rows tied to whichever profile was last loaded
            ' into the grid.
            intPFID = intProfID
            ' The SELECT order fixes the grid columns used by index elsewhere: 0 PROPERTYID and 3
            ' DATATYPE are hidden, 1 PROPERTYNAME is read-only and unfocusable, and 2 DEFAULTVALUE
            ' holds the editable value. Reordering it would shift what UpLoadFile and the cell
            ' editor handlers read.
            strsql = "select P.PROPERTYID,P.PROPERTYNAME,S.DEFAULTVALUE,P.DATATYPE  FROM PROPERTIES P, PROFILEPROPERTIES S, PROFILE  PF WHERE P.PROPERTYID=S.PROPERTYID  AND PF.PROFILEID=S.PROFILEID  AND PF.PROFILEID =" & CStr(intProfID)
            adpt = New FbDataAdapter(strsql, fbcon)
            adpt.Fill(ds, "Profile")

            gdProfile.DataSource = ds.Tables(0)

            GridViewProp.Columns(0).Visible = False
            GridViewProp.Columns(3).Visible = False

            GridViewProp.Columns(1).OptionsColumn.AllowEdit = False
            GridViewProp.Columns(1).Width = 45
            GridViewProp.Columns(1).OptionsColumn.AllowSize = True
            GridViewProp.Columns(3).OptionsColumn.AllowSize = False

            GridViewProp.Columns(1).Caption = "Property"
            GridViewProp.Columns(2).Caption = "Value"
            GridViewProp.OptionsCustomization.AllowSort = False
            GridViewProp.Columns(1).OptionsColumn.AllowFocus = False
            GridViewProp.FocusedColumn = GridViewProp.Columns(2)

            gdProfile.Refresh()
            adpt.Dispose()

        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub

    Private Sub chkreqfield_QueryCheckStateByValue(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.QueryCheckStateByValueEventArgs) Handles chkreqfield.QueryCheckStateByValue
        Dim val As String = e.Value.ToString()
        Try

            ' Maps the stored text "1" to checked, "0" to unchecked and anything else to
            ' indeterminate; Handled tells the editor to use this mapping.
            Select Case val
                Case "1"
                    e.CheckState = CheckState.Checked
                Case "0"
                    e.CheckState = CheckState.Unchecked
                Case Else
                    e.CheckState = CheckState.Indeterminate
            End Select
            e.Handled = True
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub

    Private Sub lbxFile_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbxFile1.GotFocus
        Try
            If (openFlg) Then
            Else
                ' Opens the picker on focus only while blnStatus is still True; errors here are
                ' dropped by the empty Catch.
                If blnStatus Then
                    Me.Cursor = Cursors.WaitCursor
                    blnStatus = False
                    fileselect()
                    openFlg = False
                    Me.Cursor = Cursor.Current
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub GridViewProp_CustomRowCellEdit(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventArgs) Handles GridViewProp.CustomRowCellEdit
        Dim fbCmd As FbCommand
        Dim fbDr As FbDataReader
        Dim type As String
        Dim strarrPropVal() As String
        Try
            ' Only the DEFAULTVALUE cell gets a custom editor, chosen by the row's DATATYPE in
            ' column 3. Text and other types keep the default editor and are edited through the
            ' cmbtemp3 overlay instead.
            If e.Column.FieldName = "DEFAULTVALUE" Then
                type = CType(Me.GridViewProp.GetRowCellValue(e.RowHandle, GridViewProp.Columns(3)), String)
                Select Case type
                    Case "Date"
                        dtpTemp = New DevExpress.XtraEditors.Repository.RepositoryItemDateEdit()
                        ' The Date row's handle is remembered so GridViewProp_CellValueChanged can
                        ' cut the time part after the user picks a date.
                        inthandle = e.RowHandle
                        blnhandle = True
                        e.RepositoryItem = Me.dtpTemp

                    Case "Numeric"
                        ReDim strarrPropVal(1)
                        spnNum = New DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit()
                        e.RepositoryItem = Me.spnNum

                    Case "Static"
                        cmbTemp = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
                        ' Hiding the text editor limits the cell to the stored values of this
                        ' property, which are loaded by the PROPERTYID in column 0.
                        cmbTemp.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
                        fbCmd = New FbCommand("Select PROPERTYVALUE from PROPERTYVALUE where PROPERTYID =" & Me.GridViewProp.GetRowCellValue(e.RowHandle, Me.GridViewProp.Columns(0)), fbcon)
                        fbDr = fbCmd.ExecuteReader()

                        While fbDr.Read() = True
                            cmbTemp.Items.Add(fbDr.Item("PROPERTYVALUE"))

                        End While

                        e.RepositoryItem = Me.cmbTemp
                        fbDr.Close()
                        fbCmd.Dispose()
                End Select
            End If

        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If


        End Try
    End Sub

    Public Sub CallTableStruct()
        ' Must run before any fill or FillContainer call, since those use the tables of
        ' dsFileDetails; replacing the dataset drops any rows gathered earlier.
        dsFileDetails = myDataset()

    End Sub

    Private Sub FillContainer(ByVal fname As String, ByVal fpath As String, ByVal filesize As Long, ByVal Auditflg As Char, ByVal versionflg As Char, ByVal ParentPath As String)
        Try
            ' Adds one Container row per file: DFilepath is the destination, SFilepath is the full
            ' source path, and ParentPath is the list subitem. The description and version notes
            ' are read from their text boxes at this moment.
            Dim nr As DataRow = dsFileDetails.Tables("Container").NewRow

            nr(dsFileDetails.Tables("Container").Columns("parenttag")) = strPTag
            nr(dsFileDetails.Tables("Container").Columns("filename")) = fname
            nr(dsFileDetails.Tables("Container").Columns("fileDesc")) = txtDesc.Text.Trim
            nr(dsFileDetails.Tables("Container").Columns("fileSize")) = filesize
            nr(dsFileDetails.Tables("Container").Columns("Auditflag")) = Auditflg
            nr(dsFileDetails.Tables("Container").Columns("versionFlag")) = versionflg
            nr(dsFileDetails.Tables("Container").Columns("versionNotes")) = txtVersionnote.Text.Trim
            nr(dsFileDetails.Tables("Container").Columns("DFilepath")) = strParentpath
            nr(dsFileDetails.Tables("Container").Columns("SFilepath")) = fpath & "\" & fname
            nr(dsFileDetails.Tables("Container").Columns("ParentPath")) = ParentPath.ToString.Trim
            ' A 95 by 120 thumbnail is stored when CreateThumbnail returns bytes, and Nothing
            ' becomes DBNull. An error skips only this row, so the loop in UpLoadFile goes on.
            Dim img As Byte() = CreateThumbnail(fpath & "\" & fname, 95, 120)
            If Not img Is Nothing Then
                nr(dsFileDetails.Tables("Container").Columns("Thumbnail")) = img
            Else
                nr(dsFileDetails.Tables("Container").Columns("Thumbnail")) = DBNull.Value
            End If

            dsFileDetails.Tables("Container").Rows.Add(nr)
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub

    Private Sub FillProfile(ByVal propertyid As Integer, ByVal propval As String)
        Try
            ' Pairs a property id and value with intPFID in the Profile table; the
            ' FillProfile(Integer) overload, by contrast, loads the grid.
            Dim nr As DataRow = dsFileDetails.Tables("Profile").NewRow

            nr(dsFileDetails.Tables("Profile").Columns("profileid")) = intPFID
            nr(dsFileDetails.Tables("Profile").Columns("PropertyId")) = propertyid
            nr(dsFileDetails.Tables("Profile").Columns("PropertyValue")) = propval

            dsFileDetails.Tables("Profile").Rows.Add(nr)
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub

    Public Sub fillList(ByVal myCLipboard As DataObject)

        Dim clsIcon As clsGetIcon
        Dim fso As Scripting.FileSystemObject
        Dim fso2 As Scripting.IFileSystem3
        Dim files As String()
        Dim val As Int32
        Dim objFile As System.IO.FileInfo
        Try
            lbxFile.Items.Clear()
            clsIcon = New clsGetIcon()
            fso = New Scripting.FileSystemObjectClass
            ' Paths come from the FileDrop data. If the object holds none, GetData gives Nothing,
            ' ConvertAll throws, and the Catch ends the fill.
            files = Array.ConvertAll(CType(myCLipboard.GetData(DataFormats.FileDrop), String()), Function(p) p.Replace("/", "\")) ' Mono's paths use "/"
            ' Works like AddFolderFile but without the duplicate check and without clearing
            ' dsFileDetails or strEmpFld. The icon key is "." plus the text after the last dot, so
            ' "a.txt" gives ".txt".
            intPPathLen = files(0).LastIndexOf("\")
            firstFileCount = 0
            intFldCount = 0
            intFileCount = 0
            lbxFile.Items.Clear()

            For val = 0 To files.Length - 1
                If fso.FileExists(files(val)) Then
                    ImageList1.Images.Add(clsIcon.GetDefaultIcon("." & files(val).Substring(files(val).LastIndexOf(".") + 1), FileIconSize.Large, True))
                    Me.lbxFile.Items.Add(files(val), ImageList1.Images.Count - 1).SubItems.Add("\File")
                    lbxFile.Items.Item(val).Tag = files(val)
                    firstFileCount = firstFileCount + 1

                    objFile = New System.IO.FileInfo(files(val))
                    filessize += objFile.Length
                    btnSelectAll.Enabled = True
                    intFileCount += 1
                Else
                    strSelectedFolderName = files(val).ToString.Substring(files(val).ToString.LastIndexOf("\"))

                    AddFolderFile(files(val).ToString)

                    intFldCount = intFldCount + 1
                End If
            Next

            ' Here btnOk depends only on firstFileCount, which folder walks also raise for each
            ' file found, so a drop made up only of empty folders leaves it disabled.
            If firstFileCount > 0 Then
                btnOk.Enabled = True
            Else
                btnOk.Enabled = False
            End If

            If intFldCount > 0 And intFileCount > 0 Then
                If intFldCount = 1 And intFileCount = 1 Then
                    lblFileCount.Text = "Import: " & CStr(intFileCount) & " File " & CStr(intFldCount) & " Folder"
                ElseIf intFldCount > 1 And intFileCount = 1 Then
                    lblFileCount.Text = "Import: " & CStr(intFileCount) & " File " & CStr(intFldCount) & " Folders"
                ElseIf intFldCount > 1 And intFileCount > 1 Then
                    lblFileCount.Text = "Import: " & CStr(intFileCount) & " Files " & CStr(intFldCount) & " Folders"
                ElseIf intFldCount = 1 And intFileCount > 1 Then
                    lblFileCount.Text = "Import: " & CStr(intFileCount) & " Files " & CStr(intFldCount) & " Folder"
                End If
            ElseIf intFldCount = 0 And intFileCount > 0 Then
                If intFileCount = 1 Then
                    lblFileCount.Text = "Import: " & CStr(intFileCount) & " File"
                ElseIf intFileCount > 1 Then
                    lblFileCount.Text = "Import: " & CStr(intFileCount) & " Files"
                End If
            ElseIf intFldCount > 0 And intFileCount = 0 Then
                If intFldCount = 1 Then
                    lblFileCount.Text = "Import: " & CStr(intFldCount) & " Folder "
                ElseIf intFldCount > 1 Then
                    lblFileCount.Text = "Import: " & CStr(intFldCount) & " Folders "
                End If
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub

    Private Sub lbxFile_SelectedIndexChanged1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbxFile.SelectedIndexChanged
        ' Enables removal whenever lbxFile has any selected item.
        If lbxFile.SelectedItems.Count > 0 Then
            btnRemoveFile.Enabled = True
        Else
            btnRemoveFile.Enabled = False
        End If
    End Sub

    Public Sub fillList(ByVal files() As String)

        Dim clsIcon As clsGetIcon
        Dim fso As Scripting.FileSystemObject
        Dim fso2 As Scripting.IFileSystem3
        Dim val As Int32
        Dim objFile As System.IO.FileInfo
        Try
            lbxFile.Items.Clear()
            clsIcon = New clsGetIcon()
            fso = New Scripting.FileSystemObjectClass
            ' Reassigning the ByVal parameter changes only this method's reference, so the
            ' caller's array keeps its original separators.
            files = Array.ConvertAll(files, Function(p) p.Replace("/", "\")) ' Mono's paths use "/"
            intPPathLen = files(0).LastIndexOf("\")
            firstFileCount = 0
            intFldCount = 0
            intFileCount = 0
            lbxFile.Items.Clear()

            ' Each path is listed or walked as in the DataObject overload, and the button and
            ' label rules below match it too.
            For val = 0 To files.Length - 1
                If fso.FileExists(files(val)) Then
                    ImageList1.Images.Add(clsIcon.GetDefaultIcon("." & files(val).Substring(files(val).LastIndexOf(".") + 1), FileIconSize.Large, True))
                    Me.lbxFile.Items.Add(files(val), ImageList1.Images.Count - 1).SubItems.Add("\File")
                    lbxFile.Items.Item(val).Tag = files(val)
                    firstFileCount = firstFileCount + 1
                    objFile = New System.IO.FileInfo(files(val))
                    filessize += objFile.Length
                    btnSelectAll.Enabled = True

                    intFileCount += 1
                Else
                    strSelectedFolderName = files(val).ToString.Substring(files(val).ToString.LastIndexOf("\"))

                    AddFolderFile(files(val).ToString)

                    intFldCount = intFldCount + 1
                End If
            Next

            If firstFileCount > 0 Then
                btnOk.Enabled = True
            Else
                btnOk.Enabled = False
            End If

            If intFldCount > 0 And intFileCount > 0 Then
                If intFldCount = 1 And intFileCount = 1 Then
                    lblFileCount.Text = "Import: " & CStr(intFileCount) & " File " & CStr(intFldCount) & " Folder"
                ElseIf intFldCount > 1 And intFileCount = 1 Then
                    lblFileCount.Text = "Import: " & CStr(intFileCount) & " File " & CStr(intFldCount) & " Folders"
                ElseIf intFldCount > 1 And intFileCount > 1 Then
                    lblFileCount.Text = "Import: " & CStr(intFileCount) & " Files " & CStr(intFldCount) & " Folders"
                ElseIf intFldCount = 1 And intFileCount > 1 Then
                    lblFileCount.Text = "Import: " & CStr(intFileCount) & " Files " & CStr(intFldCount) & " Folder"
                End If
            ElseIf intFldCount = 0 And intFileCount > 0 Then
                If intFileCount = 1 Then
                    lblFileCount.Text = "Import: " & CStr(intFileCount) & " File"
                ElseIf intFileCount > 1 Then
                    lblFileCount.Text = "Import: " & CStr(intFileCount) & " Files"
                End If
            ElseIf intFldCount > 0 And intFileCount = 0 Then
                If intFldCount = 1 Then
                    lblFileCount.Text = "Import: " & CStr(intFldCount) & " Folder "
                ElseIf intFldCount > 1 Then
                    lblFileCount.Text = "Import: " & CStr(intFldCount) & " Folders "
                End If
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub


    Private Sub GridViewProp_CellValueChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles GridViewProp.CellValueChanged
        Dim str As String
        Dim strdtprop() As String
        Try
            ' After a Date edit, the stored value is cut at its first space. blnhandle is cleared
            ' before SetRowCellValue because that call raises CellValueChanged again, and the
            ' cleared flag keeps the nested call from trimming a second time.
            If (blnhandle = True) Then
                If Not IsDBNull(GridViewProp.GetRowCellValue(inthandle, "DEFAULTVALUE")) Then
                    str = CStr(GridViewProp.GetRowCellValue(inthandle, "DEFAULTVALUE"))

                    If str <> Nothing Then
                        ReDim strdtprop(2)
                        strdtprop = str.Split(" ")
                        blnhandle = False
                        GridViewProp.SetRowCellValue(inthandle, "DEFAULTVALUE", strdtprop(0).ToString)

                    End If
                    blnhandle = False
                End If
                blnhandle = False

            End If

            ' Every new value, whatever its type, goes to CheckPropertyValue. When that returns
            ' True, the cell is blanked and message A33 is shown; blanking also re-enters this
            ' handler with "".
            If CheckPropertyValue(GridViewProp.GetRowCellValue(e.RowHandle, "DEFAULTVALUE").ToString()) Then
                GridViewProp.SetRowCellValue(e.RowHandle, "DEFAULTVALUE", "")
                XtraMessageBox.Show(Message("A33"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub

    Private Sub GridViewProp_TopRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridViewProp.TopRowChanged
        Try
            ' The overlay sits at fixed coordinates taken from one cell, so scrolling the grid
            ' hides it rather than leave it over the wrong row.
            cmbtemp3.Visible = False
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub
    Private Sub GridViewProp_MouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GridViewProp.MouseWheel
        Try
            ' Mouse-wheel scrolling hides the overlay for the same reason.
            Me.cmbtemp3.Visible = False
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Linear scan of the overlay's items by their string text; it returns True on the first match
    ''' and the default False otherwise.
    ''' </summary>
    Private Function ChkExists(ByVal rditem As String) As Boolean
        Dim result As Boolean
        Dim intCount As Int32
        Try
            result = False
            For intCount = 0 To cmbtemp3.Properties.Items.Count - 1
                If rditem = cmbtemp3.Properties.Items(intCount).ToString() Then
                    result = True

                    Return result
                End If

            Next

        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Function

    Private Sub GridViewProp_FocusedRowChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles GridViewProp.FocusedRowChanged
        Dim ds As DataSet
        Dim adp As FbDataAdapter
        Dim adp2 As FbDataAdapter
        Dim sqlcmd As FbCommand
        Dim sqlcmd2 As FbCommand
        Dim rect As Rectangle
        Dim strProName As String
        Dim strcmd As String
        Dim grdView As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridViewInfo
        Dim i, k As Integer
        Try
            If GridViewProp.Columns.Count <> 0 Then
                ' The overlay is built only when the value column is focused on a Text property.
                ' An invalid handle such as -99999 yields no DATATYPE, so the Else hides it.
                If GridViewProp.FocusedColumn Is GridViewProp.Columns("DEFAULTVALUE") And GridViewProp.GetRowCellValue(GridViewProp.FocusedRowHandle, GridViewProp.Columns("DATATYPE")) = "Text" Then
                    strProName = CType(GridViewProp.GetRowCellValue(GridViewProp.FocusedRowHandle, GridViewProp.Columns("PROPERTYNAME")), String)
                    cmbtemp3.Properties.Items.Clear()

                    ' Stored values are found through the property's name, with quotes doubled for
                    ' the SQL literal.
                    strcmd = "select  pid,propertyvalue from propertyvalue where propertyid= (select propertyid from properties where propertyname='" & Replace(strProName, "'", "''") & "')"

                    sqlcmd = New FbCommand(strcmd, fbcon)
                    adp = New FbDataAdapter(sqlcmd)
                    ds = New DataSet("ProValue")
                    adp.Fill(ds, "ProValue")

                    For i = 0 To ds.Tables(0).Rows.Count - 1
                        cmbtemp3.Properties.Items.Add(ds.Tables(0).Rows(i).Item(1))
                    Next
                    strcmd = "select propertyid, defaultvalue from profileproperties where propertyid= (select propertyid from properties where propertyname='" & Replace(strProName, "'", "''") & "')order by defaultvalue"

                    sqlcmd2 = New FbCommand(strcmd, fbcon)
                    adp2 = New FbDataAdapter(sqlcmd2)
                    ds = New DataSet("ProValueDef")
                    adp2.Fill(ds, "ProValueDef")

                    ' Profile defaults for the same property are added when they are non-empty and
                    ' not already listed. The While runs at most twice per row, since after an add
                    ' the second pass finds the value and exits; so defaults "A", "B", "A" over a
                    ' list already holding "A" add only "B".
                    For k = 0 To ds.Tables("ProValueDef").Rows.Count - 1
                        While Not (ds.Tables("ProValueDef").Rows(k).Item(1) Is DBNull.Value Or ds.Tables("ProValueDef").Rows(k).Item(1).ToString = "")
                            If ChkExists(ds.Tables("ProValueDef").Rows(k).Item(1).ToString) Then
                                Exit While
                            Else
                                cmbtemp3.Properties.Items.Add(ds.Tables("ProValueDef").Rows(k).Item(1))
                            End If
                        End While

                    Next
                    ds.Dispose()
                    sqlcmd.Dispose()
                    adp.Dispose()
                    adp2.Dispose()
                    ' The overlay takes the cell's text, the column's visible width, and the cell
                    ' bounds shifted by gdProfile's Location. That shift maps grid coordinates
                    ' into those of gdProfile's parent, which cmbtemp3 must share for the overlay
                    ' to line up.
                    Me.cmbtemp3.EditValue = GridViewProp.GetRowCellValue(GridViewProp.FocusedRowHandle, GridViewProp.Columns("DEFAULTVALUE")).ToString
                    cmbtemp3.Width = GridViewProp.Columns("DEFAULTVALUE").VisibleWidth
                    grdView = GetGridViewInfo(Me.GridViewProp)
                    rect = grdView.GetGridCellInfo(GridViewProp.FocusedRowHandle, 2).Bounds
                    cmbtemp3.Location = New Point(rect.X + gdProfile.Location.X, rect.Y + gdProfile.Location.Y)
                    Me.cmbtemp3.Visible = True
                    Me.cmbtemp3.Focus()
                Else
                    Me.cmbtemp3.Visible = False
                End If
            End If

        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub

    Private Sub GridViewProp_ColumnWidthChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.ColumnEventArgs) Handles GridViewProp.ColumnWidthChanged
        Dim grdView As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridViewInfo
        Dim rect As Rectangle
        Try
            ' Keeps a visible overlay sized and aligned with the value cell when the user resizes
            ' columns.
            If cmbtemp3.Visible = True Then
                Me.cmbtemp3.Width = GridViewProp.Columns("DEFAULTVALUE").VisibleWidth
                grdView = GetGridViewInfo(Me.GridViewProp)

                rect = grdView.GetGridCellInfo(GridViewProp.FocusedRowHandle, 2).Bounds
                Me.cmbtemp3.Location = New Point(rect.X + gdProfile.Location.X, rect.Y + gdProfile.Location.Y)
                Me.cmbtemp3.Focus()

            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub

    Public Function GetGridViewInfo(ByVal view As DevExpress.XtraGrid.Views.Grid.GridView) As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridViewInfo
        Dim fi As System.Reflection.FieldInfo
        Try
            ' Reads GridView's private fViewInfo field by reflection to reach cell bounds. If the
            ' field is absent, GetField gives Nothing, GetValue throws, and the function returns
            ' Nothing, which the callers' own Catch blocks then absorb.
            fi = GetType(DevExpress.XtraGrid.Views.Grid.GridView).GetField("fViewInfo", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)

            Return CType(fi.GetValue(view), DevExpress.XtraGrid.Views.Grid.ViewInfo.GridViewInfo)

        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Function

    Private Sub cmbtemp_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles cmbtemp3.Leave
        Try

            ' Commits the overlay's value to the focused row's DEFAULTVALUE when the overlay loses
            ' focus; this is how Text values reach the grid cells that UpLoadFile reads.
            Me.GridViewProp.SetRowCellValue(GridViewProp.FocusedRowHandle, GridViewProp.Columns("DEFAULTVALUE"), cmbtemp3.EditValue)
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub

    Private Sub btnOk_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.GotFocus
        Try
            ' Hides the overlay once OK takes focus, so it is not left drawn over the grid.
            cmbtemp3.Visible = False
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub

    Private Sub gdProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gdProfile.Click
        Try
            ' Clicking the grid while the overlay is showing sends focus back to the overlay.
            If cmbtemp3.Visible = True Then
                cmbtemp3.Focus()
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try

    End Sub
End Class
