' Fills the explorer grid with one of four listings: a folder chosen in the tree with a filter for
' one system folder, a plain folder, the local computer's shortcut rows, or the logical drives.
' Each method builds a new table from GridTable and fills fixed column positions: 0 holds the
' shown name, 6 the full path, 9 the icon index, 11 a letter for the row kind and 13 the type
' text. It then wraps the table in a DataSet, binds it to gdExplorer, and shows, hides and sizes
' gvExplorer's columns for that listing. File rows share an icon cache made of IconArray, iconList
' and the items of objMain.iconCombo. The two folder listings read ShowHiddenFolder, and on
' failure they move the tree focus to the parent node and call treeClickEvent.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraTreeList
Imports System.IO
Imports System.Management

Partial Public Class clsExplorerGridFill

#Region "Grid Fill"

    ''' <summary>
    ''' Lists the directory whose path is in node.Item(1). A ".." row comes first, then the
    ''' subfolders, then the files, and the result is bound to gdExplorer.
    ''' </summary>
    Private Sub gdfillMycomputerFolder(ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode)
        Dim strEntryPath As String
        ' Declare an instance of DataSet 
        Dim drnew As DataRow
        Dim objDs As New DataSet
        Try
            Dim dir As DirectoryInfo
            Dim objfiles As FileInfo
            Dim entriesArray As String()


            Dim strDirectoryName As String
            Dim strExtension As String
            Dim dtGrid As DataTable

            Dim strSize As String

            ' node.Item(1) must hold a full directory path. If the folder is missing or cannot be
            ' read, GetDirectories throws and the Catch block handles it.
            strDirectoryName = node.Item(1)
            entriesArray = Directory.GetDirectories(strDirectoryName)
            dtGrid = GridTable()
            ' The ".." row has kind letter "a" and icon value 7 but no path in column 6, so code
            ' that reads column 6 gets nothing for this row.
            drnew = dtGrid.NewRow
            drnew.Item(0) = ".."
            drnew.Item(11) = "a"
            drnew.Item(9) = 7

            drnew("Picture") = drnew.Item(9)
            drnew("Thumbnail") = System.DBNull.Value

            dtGrid.Rows.Add(drnew)

            For Each strEntryPath In entriesArray
                dir = New DirectoryInfo(strEntryPath)
                ' CompareMethod.Text ignores case, so this folder name is skipped in any casing.
                ' Its files are never listed, because only the folder row is dropped.
                If StrComp(dir.Name, "System Volume Information", CompareMethod.Text) <> 0 Then
                    If (ShowHiddenFolder = 2) Then
                        ' A folder with the Hidden flag is skipped, whatever other flags it
                        ' carries. Any setting other than 2 lists every folder.
                        If (dir.Attributes And FileAttributes.Hidden) = 0 Then
                            drnew = dtGrid.NewRow
                            drnew.Item(0) = (dir.Name)
                            drnew.Item(3) = dir.CreationTime
                            drnew.Item(4) = dir.LastWriteTime
                            drnew.Item(5) = dir.LastAccessTime
                            drnew.Item(6) = strEntryPath
                            ' Each folder row gets image index 0 in column 9 and kind letter "b".
                            ' This gives folders one shared icon instead of a lookup by extension.
                            objMain.iconCombo.SmallImages = iconList
                            drnew(9) = 0
                            drnew(11) = "b"
                            drnew("Picture") = objMain.imglstThumbnail.Images(2)
                            drnew("Thumbnail") = System.DBNull.Value
                            dtGrid.Rows.Add(drnew)
                        End If
                    Else
                        drnew = dtGrid.NewRow
                        drnew.Item(0) = (dir.Name)
                        drnew.Item(3) = dir.CreationTime
                        drnew.Item(4) = dir.LastWriteTime
                        drnew.Item(5) = dir.LastAccessTime
                        drnew.Item(6) = strEntryPath
                        objMain.iconCombo.SmallImages = iconList
                        drnew(9) = 0
                        drnew(11) = "b"
                        drnew("Picture") = objMain.imglstThumbnail.Images(2)
                        drnew("Thumbnail") = System.DBNull.Value
                        dtGrid.Rows.Add(drnew)

                    End If
                End If
            Next
            entriesArray = Directory.GetFiles(strDirectoryName)
            For Each strEntryPath In entriesArray
                objfiles = New FileInfo(strEntryPath)
                ' And binds tighter than Or, so this reads (setting is 2 and the file lacks the
                ' Hidden flag) Or (setting is 1). Any setting other than 1 or 2
                ' lists no files at all.
                If (ShowHiddenFolder = 2) And ((objfiles.Attributes And FileAttributes.Hidden) = 0) Or (ShowHiddenFolder = 1) Then
                    drnew = dtGrid.NewRow
                    drnew.Item(0) = (objfiles.Name)
                    ' Column 2 first gets the byte count and is then overwritten with KB text
                    ' below. Column 12 keeps the exact byte count.
                    drnew.Item(2) = objfiles.Length
                    drnew.Item(12) = objfiles.Length
                    strSize = CStr(objfiles.Length)
                    ' CInt rounds half to even. For example, 1500 bytes gives 1.46, which becomes
                    ' "1 KB", and 2560 bytes gives 2.5, which becomes "2 KB". Anything up to 512
                    ' bytes becomes "0 KB" and is then shown as "1 KB", so a non-empty row never
                    ' reads zero. A result above Integer.MaxValue KB makes CInt throw, which sends
                    ' the whole listing to the Catch block.
                    strSize = CInt(Val(strSize) / 1024).ToString & " KB"
                    If strSize = "0 KB" Then
                        drnew.Item(2) = "1 KB"
                    Else
                        drnew.Item(2) = strSize
                    End If
                    drnew.Item(3) = objfiles.CreationTime
                    drnew.Item(4) = objfiles.LastWriteTime
                    drnew.Item(5) = objfiles.LastAccessTime
                    drnew.Item(6) = strEntryPath
                    drnew(11) = "c"
                    ' The icon lookup and the type text run only while the shared field idx is -1.
                    ' Otherwise column 13 stays empty and column 9 gets whatever value nidx
                    ' already holds.
                    If idx = -1 Then
                        strExtension = objfiles.Extension
                        ' A file with no extension is cached under the key "Dirgh", so all such
                        ' files share one icon, and its type is shown as "File". An extension with
                        ' no description from GetExtensionInfo is also typed as "File".
                        If strExtension = "" Then
                            strExtension = "Dirgh"
                            drnew.Item(13) = "File"
                        ElseIf GetExtensionInfo(objfiles.Extension) = "" Then
                            drnew.Item(13) = "File"
                        Else
                            drnew.Item(13) = GetExtensionInfo(objfiles.Extension)
                        End If
                        ' IconArray and iconList.Images are extended together, one entry per new
                        ' extension. The position IndexOf returns therefore stays the image index
                        ' only while the two lists grow in step.
                        nidx = IconArray.IndexOf(strExtension)
                        If nidx = -1 Then
                            iconList.Images.Add(objmyimg.GetDefaultIcon(strExtension, IconType.select_file, True))
                            iconList.ColorDepth = ColorDepth.Depth32Bit
                            objMain.iconCombo.SmallImages = iconList
                            IconArray.Add(strExtension)
                            ' The new combo item uses iconList.Images.Count - 1 as both its value
                            ' and its image. This is the index of the icon just added, which is
                            ' the same number IndexOf returns on the next line.
                            objMain.iconCombo.Items.AddRange(New DevExpress.XtraEditors.Controls.ImageComboBoxItem() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", iconList.Images.Count - 1, iconList.Images.Count - 1)})
                            nidx = IconArray.IndexOf(strExtension)
                        End If
                    End If
                    drnew(9) = nidx
                    ' nidx is reset to idx after each file, so the next file starts from the same
                    ' value whether or not the lookup runs for it.
                    nidx = idx
                    dtGrid.Rows.Add(drnew)
                End If
            Next
            objDs.Tables.Add(dtGrid)
            gdExplorer.RepositoryItems.Add(objMain.iconCombo)

            ' The grid is bound to the table inside objDs. The column calls below assume GridTable
            ' supplies the named columns "Version", "Check Out", "Picture", "Thumbnail", "Type",
            ' "Size1" and the others.
            gdExplorer.DataSource = objDs.Tables(0)
            gvExplorer.Columns(9).ColumnEdit = objMain.iconCombo
            gvExplorer.Columns(9).OptionsColumn.AllowEdit = True
            ' Column 9 holds the icon index drawn through iconCombo. It is moved to the far left
            ' and given width 3.
            gvExplorer.Columns(9).VisibleIndex = 0
            gvExplorer.Columns(9).Width = 3
            ' In XtraGrid, setting VisibleIndex to -1 hides a column. This listing shows only
            ' icon, name, type, size and modified date.
            gvExplorer.Columns("Version").VisibleIndex = -1
            gvExplorer.Columns("Check Out").VisibleIndex = -1
            gvExplorer.Columns("Picture").VisibleIndex = -1
            gvExplorer.Columns("Thumbnail").VisibleIndex = -1
            gvExplorer.Columns("Created Date").VisibleIndex = -1
            gvExplorer.Columns("Accessed Date").VisibleIndex = -1
            gvExplorer.Columns("Description").VisibleIndex = -1
            gvExplorer.Columns("Type").VisibleIndex = 2
            gvExplorer.Columns("Size1").VisibleIndex = 3
            gvExplorer.Columns("Modified Date").VisibleIndex = 4
            gvExplorer.Columns("Type").Width = 150
            gvExplorer.Columns("Size1").Width = 100
            gvExplorer.Columns("Name").Width = 200
            gvExplorer.Columns("Modified Date").Width = 150
            ' The column settings above were applied to the view gvExplorer pointed to before this
            ' assignment. Only the OptionsView lines that follow go to gdExplorer.DefaultView.
            gvExplorer = gdExplorer.DefaultView
            gvExplorer.OptionsView.ShowIndicator = False
            gvExplorer.OptionsView.ShowIndicator = False
            gvExplorer.OptionsView.ShowVertLines = False
            gvExplorer.OptionsView.ShowHorzLines = False
            dtGrid.Dispose()
        Catch ex As Exception
            ' Error number 5 shows the message text "A56", and any other error shows the exception
            ' message. Both branches then move the tree focus to the parent node and call
            ' treeClickEvent, so the grid is rebuilt for the parent.
            If Err.Number = 5 Then
                XtraMessageBox.Show(Message("A56"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                objMain.trvExplorer.FocusedNode = objMain.trvExplorer.FocusedNode.ParentNode
                treeClickEvent()
            Else
                XtraMessageBox.Show((ex.Message), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                objMain.trvExplorer.FocusedNode = objMain.trvExplorer.FocusedNode.ParentNode
                treeClickEvent()
            
            End If
        Finally
            ' The DataSet is disposed whether the fill succeeds or fails. The grid is still bound
            ' to the table it contained.
            objDs.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Builds four fixed rows, in this order: Desktop, a documents entry, My Computer and My
    ''' Network Places. Each has kind letter "a" and its own icon and picture index.
    ''' </summary>
    Private Sub gdfillLocalComputer(ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode)
        Dim drnew As DataRow
        Dim dtGrid As DataTable
        Dim objDs As New DataSet
        Try
            dtGrid = GridTable()
            drnew = dtGrid.NewRow
            drnew.Item(0) = "Desktop"
            drnew.Item(6) = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            drnew.Item(9) = 3
            drnew.Item(11) = "a"

            drnew("Picture") = objMain.imglstThumbnail.Images(3)
            drnew("Thumbnail") = System.DBNull.Value

            dtGrid.Rows.Add(drnew)
            drnew = dtGrid.NewRow
            ' This branch runs only when the OS version string matches this literal exactly. Any
            ' other version string takes the Else branch.
            If Environment.OSVersion.ToString = "Microsoft Windows NT 6.0.6000.0" Then
                Dim strDocumenttitle As String
                Dim strDocname As String
                Dim strPath As String
                strPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                strDocname = strPath
                ' This strips the last path segment, then keeps the segment before it. For
                ' example, "C:\Users\Guest\Documents" gives the title "Guest" and the row path
                ' "C:\Users\Guest". A path without a backslash makes Substring get -1 and throw.
                strPath = strPath.Substring(0, strPath.LastIndexOf(("\")))
                strPath = strPath.Substring(strPath.LastIndexOf(("\")) + 1)
                strDocumenttitle = strPath
                drnew.Item(0) = strDocumenttitle
                drnew.Item(6) = strDocname.Substring(0, strDocname.LastIndexOf("\"))
                drnew.Item(9) = 12
                drnew.Item(11) = "a"
                drnew("Picture") = objMain.imglstThumbnail.Images(9)
                drnew("Thumbnail") = System.DBNull.Value
                dtGrid.Rows.Add(drnew)
            Else
                drnew.Item(0) = "My Documents"
                drnew.Item(6) = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                drnew.Item(9) = 12
                drnew.Item(11) = "a"

                drnew("Picture") = objMain.imglstThumbnail.Images(9)
                drnew("Thumbnail") = System.DBNull.Value

                dtGrid.Rows.Add(drnew)
            End If
            drnew = dtGrid.NewRow
            drnew.Item(0) = "My Computer"
            ' For this row and the next, column 6 holds a literal string rather than a file-system
            ' path, so code that reads column 6 cannot open these rows as directories.
            drnew.Item(6) = "::{20D04FE0-3AEA-1069-A2D8-08002B30309D}"
            drnew.Item(9) = 5
            drnew.Item(11) = "a"

            drnew("Picture") = objMain.imglstThumbnail.Images(6)
            drnew("Thumbnail") = System.DBNull.Value

            dtGrid.Rows.Add(drnew)
            drnew = dtGrid.NewRow
            drnew.Item(0) = "My Network Places"
            drnew.Item(6) = "::{208D2C60-3AEA-1069-A2D7-08002B30309D}"
            drnew.Item(9) = 6
            drnew.Item(11) = "a"

            drnew("Picture") = objMain.imglstThumbnail.Images(8)
            drnew("Thumbnail") = System.DBNull.Value

            dtGrid.Rows.Add(drnew)
            objDs.Tables.Add(dtGrid)
            gdExplorer.RepositoryItems.Add(objMain.iconCombo)
            gdExplorer.DataSource = objDs.Tables(0)
            gvExplorer.Columns(9).ColumnEdit = objMain.iconCombo
            gvExplorer.Columns(9).Visible = True
            gvExplorer.Columns(9).VisibleIndex = 0
            gvExplorer.Columns(9).Width = 3
            ' Unlike the folder listings, this one leaves only the icon and name columns visible,
            ' and the icon column cannot be edited.
            gvExplorer.Columns(9).OptionsColumn.AllowEdit = False
            gvExplorer.Columns("Version").VisibleIndex = -1
            gvExplorer.Columns("Check Out").VisibleIndex = -1
            gvExplorer.Columns("Created Date").VisibleIndex = -1
            gvExplorer.Columns("Accessed Date").VisibleIndex = -1
            gvExplorer.Columns("Modified Date").VisibleIndex = -1
            gvExplorer.Columns("Size1").VisibleIndex = -1
            gvExplorer.Columns("Type").VisibleIndex = -1
            gvExplorer.Columns("Description").VisibleIndex = -1
            gvExplorer.Columns("Name").Width = 200
            gvExplorer.Columns("Picture").VisibleIndex = -1
            gvExplorer.Columns("Thumbnail").VisibleIndex = -1
        Catch ex As Exception
            ' Errors here are shown only when Show_Error is set. Otherwise the grid keeps whatever
            ' it showed before.
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
            objDs.Dispose()
            dtGrid.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Lists each logical drive with its type, total size and free space, all read from WMI. Each
    ''' drive row has kind letter "z".
    ''' </summary>
    Private Sub gdfillMycomputer()
        Dim objdrives As ManagementObject
        Dim drnew As DataRow
        Dim objDs As New DataSet
        Dim dtGrid As DataTable
        Try
            Dim i As Integer
            Dim strDrives As String()
            Dim strDrivesType As String
            ' Declare an instanceof DataSet 

            strDrives = Directory.GetLogicalDrives
            ' Construct a DataSet that the Explorer treeview can
            dtGrid = GridTable()
            For i = 0 To strDrives.Length - 1

                ' Left(..., 2) turns a root such as "C:\" into "C:", which is the deviceid key
                ' form win32_logicaldisk uses.
                objdrives = New ManagementObject("win32_logicaldisk.deviceid='" & Left(strDrives(i), 2) & "'")
                objdrives.Get()

                strDrivesType = objdrives("DriveType").ToString
                drnew = dtGrid.NewRow
                drnew.Item(0) = strDrives(i)
                ' The string is compared with the numbers 3 and 4 after numeric conversion. Any
                ' other drive type leaves column 13 empty.
                If strDrivesType = 3 Then
                    drnew.Item(13) = "Local Disk"
                ElseIf strDrivesType = 4 Then
                    drnew.Item(13) = "Network Drive"
                End If
                ' Bytes are divided by 1073741824 (2^30) and rounded to two places. For example,
                ' 500107862016 bytes becomes "465.76  GB", with two spaces before "GB".
                drnew.Item(2) = Math.Round(CLng(CULng(objdrives("Size")).ToString) / 1073741824, 2).ToString & "  GB"

                drnew.Item(6) = strDrives(i)
                ' Column 8 holds free space in the same GB format, computed the same way as total
                ' size in column 2.
                drnew.Item(8) = Math.Round(CLng(CULng(objdrives("FreeSpace")).ToString) / 1073741824, 2).ToString & "  GB"
                drnew.Item(9) = 4
                drnew("Thumbnail") = System.DBNull.Value
                drnew("Picture") = objMain.imglstThumbnail.Images(10)
                drnew(11) = "z"
                dtGrid.Rows.Add(drnew)
                ' Each WMI object is disposed and cleared inside the loop. This way the Finally
                ' block disposes only an object that was still open when an exception stopped the
                ' loop.
                objdrives.Dispose()
                objdrives = Nothing
            Next
            objDs.Tables.Add(dtGrid)

            gdExplorer.DataSource = objDs.Tables(0)
            gvExplorer.Columns(9).ColumnEdit = objMain.iconCombo
            gvExplorer.Columns(9).Visible = True
            gvExplorer.Columns(9).VisibleIndex = 0
            gvExplorer.Columns(9).Width = 3
            gvExplorer.Columns(9).OptionsColumn.AllowEdit = False

            gvExplorer.Columns("Type").VisibleIndex = 2
            gvExplorer.Columns("Version").VisibleIndex = 4
            gvExplorer.Columns("Size1").VisibleIndex = 3
            gvExplorer.Columns("Check Out").VisibleIndex = -1
            gvExplorer.Columns("Created Date").VisibleIndex = -1
            gvExplorer.Columns("Accessed Date").VisibleIndex = -1
            gvExplorer.Columns("Description").VisibleIndex = -1
            gvExplorer.Columns("Modified Date").VisibleIndex = -1
            gvExplorer.Columns("Name").Width = 150
            gvExplorer.Columns("Picture").VisibleIndex = -1
            gvExplorer.Columns("Thumbnail").VisibleIndex = -1
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
            If objdrives IsNot Nothing Then objdrives.Dispose()
            objDs.Dispose()
            dtGrid.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Works like gdfillMycomputerFolder but skips no folder by name. It also sets Picture to
    ''' DBNull for files, keeps icon column 9 read-only, and on error always shows "A56".
    ''' </summary>
    Private Sub gdfillFolder(ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode)
        ' Declare an instance of DataSet 
        Dim drnew As DataRow
        Dim objDs As New DataSet
        Dim dtGrid As DataTable
        Dim entriesArray As String()
        Dim objfiles As FileInfo
        Dim strEntryPath As String
        Dim strSize As String
        Dim dir As DirectoryInfo
        Dim strExtension As String
        Try

            dtGrid = GridTable()
            ' node.Item(1) must be a readable directory path. Otherwise this throws and the Catch
            ' block moves focus to the parent node.
            entriesArray = Directory.GetDirectories(node.Item(1))
            drnew = dtGrid.NewRow
            drnew.Item(0) = ".."
            drnew.Item(11) = "a"
            drnew.Item(9) = 7
            drnew("Picture") = drnew.Item(9)
            drnew("Thumbnail") = System.DBNull.Value
            dtGrid.Rows.Add(drnew)
            For Each strEntryPath In entriesArray
                dir = New DirectoryInfo(strEntryPath)
                If (ShowHiddenFolder = 2) Then
                    ' Same Hidden-bit rule as in gdfillMycomputerFolder.
                    If (dir.Attributes And FileAttributes.Hidden) = 0 Then
                        drnew = dtGrid.NewRow
                        drnew.Item(0) = (dir.Name)
                        drnew.Item(3) = dir.CreationTime
                        drnew.Item(4) = dir.LastWriteTime
                        drnew.Item(5) = dir.LastAccessTime
                        drnew.Item(6) = strEntryPath
                        objMain.iconCombo.SmallImages = iconList
                        drnew(9) = 0
                        drnew(11) = "b"
                        drnew("Picture") = objMain.imglstThumbnail.Images(2)
                        drnew("Thumbnail") = System.DBNull.Value
                        dtGrid.Rows.Add(drnew)
                    End If
                Else
                    If (dir.Attributes <> "&H2416") Then
                        drnew = dtGrid.NewRow
                        drnew.Item(0) = (dir.Name)
                        drnew.Item(3) = dir.CreationTime
                        drnew.Item(4) = dir.LastWriteTime
                        drnew.Item(5) = dir.LastAccessTime
                        drnew.Item(6) = strEntryPath
                        objMain.iconCombo.SmallImages = iconList
                        drnew(9) = 0
                        drnew(11) = "b"
                        drnew("Picture") = objMain.imglstThumbnail.Images(2)
                        drnew("Thumbnail") = System.DBNull.Value
                        dtGrid.Rows.Add(drnew)
                    End If
                End If
            Next
            entriesArray = Directory.GetFiles(node.Item(1))
            For Each strEntryPath In entriesArray
                objfiles = New FileInfo(strEntryPath)
                ' This uses the same And/Or precedence as the file test in gdfillMycomputerFolder,
                ' so a setting other than 1 or 2 lists no files.
                If (ShowHiddenFolder = 2) And ((objfiles.Attributes And FileAttributes.Hidden) = 0) Or (ShowHiddenFolder = 1) Then
                    drnew = dtGrid.NewRow
                    drnew.Item(0) = (objfiles.Name)
                    drnew.Item(2) = objfiles.Length
                    drnew.Item(12) = objfiles.Length
                    strSize = CStr(objfiles.Length)
                    strSize = CInt(Val(strSize) / 1024).ToString & " KB"
                    If strSize = "0 KB" Then
                        drnew.Item(2) = "1 KB"
                    Else
                        drnew.Item(2) = strSize
                    End If

                    drnew.Item(3) = objfiles.CreationTime
                    drnew.Item(4) = objfiles.LastWriteTime
                    drnew.Item(5) = objfiles.LastAccessTime
                    drnew.Item(6) = strEntryPath
                    ' Here IndexOf runs before any icon is added. For files without an extension
                    ' it looks up the "Dirgh" key, so those files share one cached icon.
                    If idx = -1 Then
                        If objfiles.Extension <> "" Then
                            nidx = IconArray.IndexOf(objfiles.Extension)
                            strExtension = objfiles.Extension
                            If GetExtensionInfo(objfiles.Extension) = "" Then
                                drnew.Item(13) = "File"
                            Else
                                drnew.Item(13) = GetExtensionInfo(objfiles.Extension)
                            End If
                        Else
                            strExtension = "Dirgh"
                            nidx = IconArray.IndexOf(strExtension)
                            drnew.Item(13) = "File"
                        End If
                        ' On a cache miss the icon is added, then the extension key, then a combo
                        ' item. Each one lands at the same new last index.
                        If nidx = -1 Then
                            iconList.Images.Add(objmyimg.GetDefaultIcon(strExtension, IconType.select_file, True))
                            objMain.iconCombo.SmallImages = iconList
                            iconList.ColorDepth = ColorDepth.Depth32Bit
                            IconArray.Add(strExtension)


                            objMain.iconCombo.Items.AddRange(New DevExpress.XtraEditors.Controls.ImageComboBoxItem() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", iconList.Images.Count - 1, iconList.Images.Count - 1)})
                            nidx = IconArray.IndexOf(strExtension)
                        End If
                    End If
                    drnew(11) = "c"
                    drnew(9) = nidx
                    drnew("Thumbnail") = System.DBNull.Value
                    ' Unlike gdfillMycomputerFolder, this listing sets Picture explicitly to
                    ' DBNull on every file row.
                    drnew("Picture") = System.DBNull.Value
                    ' nidx is reset to idx for the next file, as in gdfillMycomputerFolder.
                    nidx = idx
                    dtGrid.Rows.Add(drnew)
                End If
            Next
            objDs.Tables.Add(dtGrid)
            gdExplorer.RepositoryItems.Add(objMain.iconCombo)

            gdExplorer.DataSource = objDs.Tables(0)
            gvExplorer.Columns(9).ColumnEdit = objMain.iconCombo
            gvExplorer.Columns(9).VisibleIndex = 0
            gvExplorer.Columns(9).Width = 3
            gvExplorer.Columns("Version").VisibleIndex = -1
            gvExplorer.Columns("Check Out").VisibleIndex = -1
            gvExplorer.Columns("Created Date").VisibleIndex = -1
            gvExplorer.Columns("Accessed Date").VisibleIndex = -1
            gvExplorer.Columns("Description").VisibleIndex = -1
            gvExplorer.Columns("Type").VisibleIndex = 2
            gvExplorer.Columns("Size1").VisibleIndex = 3
            gvExplorer.Columns("Modified Date").VisibleIndex = 4
            gvExplorer.Columns(9).OptionsColumn.AllowEdit = False
            gvExplorer.Columns("Type").Width = 150
            gvExplorer.Columns("Size1").Width = 100
            gvExplorer.Columns("Name").Width = 200
            gvExplorer.Columns("Modified Date").Width = 150
            gvExplorer.Columns("Picture").VisibleIndex = -1
            gvExplorer.Columns("Thumbnail").VisibleIndex = -1
            ' Name is placed right after the icon column, at index 1. This is followed by Type,
            ' Size1 and Modified Date.
            gvExplorer.Columns("Name").VisibleIndex = 1
        Catch ex As Exception
            ' The full exception text appears only when Show_Error is set. Message "A56" is shown
            ' on every error.
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
            ' As in gdfillMycomputerFolder: the folder that cannot be listed is left for its parent.
            XtraMessageBox.Show(Message("A56"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' Focus moves to the parent node and treeClickEvent rebuilds the grid from there, so
            ' the listing falls back one level.
            objMain.trvExplorer.FocusedNode = objMain.trvExplorer.FocusedNode.ParentNode
            treeClickEvent()
        End Try
    End Sub
#End Region
End Class
