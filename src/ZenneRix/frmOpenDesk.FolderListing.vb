' Fills the list view lvdrfl and the tree list trvFold from the file system. ListFolderContents
' and Childfolder list a folder's subfolders and then its files as rows with size, type and
' creation time. fillmycomputer lists drives with sizes read through WMI, and fillMycomputerFolder
' lists bare paths. IntiDesktopFolder and InitMycomputer add child nodes to the tree, storing each
' full path in node column 1 so later calls can read it back. Per-extension icons come from
' filliconitem, which shares IconArray, folImagelist, idx and nidx with the rest of the form.
Imports System.Management
Imports DevExpress.XtraTreeList.Nodes

Partial Public Class frmOpenDesk
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Enumerates strflname and rebuilds lvdrfl with one row per subfolder and then one per file,
    ''' each carrying its full path in Tag. Childfolder follows the same steps.
    ''' </summary>
    Private Sub ListFolderContents(ByVal strflname As String)
        Me.Cursor = Cursors.WaitCursor

        Dim subdir As String
        Dim strFileName As String
        Dim strFileType As String
        Dim flsize As Integer
        'This is decleration section
        Dim arrayStringfile As System.Collections.ArrayList
        Dim arrayStringdir As System.Collections.ArrayList
        Dim lvi As ListViewItem
        Dim objfile As System.IO.FileInfo
        Dim ilist As ListViewItem
        Dim ilist1 As ListViewItem
        Dim ils As ListViewItem
        Dim strEntry As String
        'end of the decleration

        Try
            'looking for files and directory
            arrayStringdir = New System.Collections.ArrayList()
            arrayStringfile = New System.Collections.ArrayList()
            ' GetDirectories or GetFiles throw for a missing or unreadable path; control then
            ' jumps to the Catch before Clear runs, so the list keeps its previous contents.
            arrayStringdir.AddRange(System.IO.Directory.GetDirectories(strflname))
            arrayStringfile.AddRange(System.IO.Directory.GetFiles(strflname))
            ' ListView.Clear removes columns as well as items, which is why the four columns are
            ' added again after the rows.
            lvdrfl.Clear()

            ' A ShowHiddenFolder value of 2 turns on the Hidden filter; any other value lists
            ' every entry.
            Select Case ShowHiddenFolder
                Case 2
                    For Each strEntry In arrayStringdir
                        ' The filter tests the Hidden bit, so a folder is dropped whenever its
                        ' attributes include Hidden, whatever other attributes it also has.
                        If (FileSystem.GetAttr(strEntry) And FileAttribute.Hidden) = 0 Then
                            ' The row text is whatever follows the last backslash, e.g.
                            ' "C:\Data\Reports" gives "Reports".
                            ilist = New ListViewItem(strEntry.Substring(strEntry.LastIndexOf("\") + 1))
                            ilist.ImageIndex = 0

                            ilist.Tag = strEntry
                            ' The blank Size cell keeps folder rows in the same Size, Type,
                            ' Created column order as file rows.
                            ilist.SubItems.Add("")
                            ilist.SubItems.Add("File Folder")
                            ilist.SubItems.Add(System.IO.Directory.GetCreationTime(strEntry).ToString)
                            lvdrfl.Items.Add(ilist)
                        End If
                    Next

                    For Each strEntry In arrayStringfile
                        ' The same rule applies to files: any file whose attributes include
                        ' Hidden is left out.
                        If (FileSystem.GetAttr(strEntry) And FileAttribute.Hidden) = 0 Then
                            strFileName = strEntry.Substring(strEntry.LastIndexOf("\") + 1)
                            ilist1 = New ListViewItem(strFileName)
                            ilist1.Tag = strEntry

                            objfile = New System.IO.FileInfo(strEntry)
                            ' Length / 1024 is a Double, and storing it in an Integer rounds to
                            ' the nearest even number on a tie: 1536 bytes gives 2, 2560 gives 2,
                            ' and 512 gives 0.
                            flsize = (objfile.Length / 1024)
                            ' Any file that rounds to 0 KB, including empty files, is shown as 1
                            ' KB.
                            If flsize = 0 Then
                                flsize = 1
                            End If
                            ilist1.SubItems.Add(flsize.ToString + " KB")

                            If (InStr(strEntry, ".") > 0) Then
                                ' The key passed to GetExtensionInfo runs from the last dot to the
                                ' end and includes the dot, e.g. ".txt".
                                strFileType = GetExtensionInfo(strEntry.Substring(strEntry.LastIndexOf(".")))
                                ilist1.SubItems.Add(strFileType)
                            Else
                                ilist1.SubItems.Add("File")
                            End If
                            ilist1.SubItems.Add(objfile.CreationTime.ToString)
                            ' The icon is set last, from the per-extension image cache, using only
                            ' the file name.
                            filliconitem(ilist1, strFileName)
                            lvdrfl.Items.Add(ilist1)
                        End If
                    Next

                ' Nothing is filtered here, so hidden and system entries appear alongside the
                ' rest.
                Case Else
                    For Each strEntry In arrayStringdir
                        ils = New ListViewItem(strEntry.Substring(strEntry.LastIndexOf("\") + 1))
                        ils.ImageIndex = 0

                        ils.Tag = strEntry
                        ils.SubItems.Add("")
                        ils.SubItems.Add("File Folder")
                        ils.SubItems.Add(System.IO.Directory.GetCreationTime(strEntry).ToString)
                        lvdrfl.Items.Add(ils)
                    Next

                    For Each strEntry In arrayStringfile
                        strFileName = strEntry.Substring(strEntry.LastIndexOf("\") + 1)
                        ilist = New ListViewItem(strFileName)
                        ilist.Tag = strEntry

                        objfile = New System.IO.FileInfo(strEntry)
                        flsize = (objfile.Length / 1024)
                        If flsize = 0 Then
                            flsize = 1
                        End If
                        ilist.SubItems.Add(flsize.ToString + " KB")

                        If (InStr(strEntry, ".") > 0) Then
                            strFileType = GetExtensionInfo(strEntry.Substring(strEntry.LastIndexOf(".")))
                            ilist.SubItems.Add(strFileType)
                        Else
                            ilist.SubItems.Add("File")
                        End If
                        ilist.SubItems.Add(objfile.CreationTime.ToString)
                        filliconitem(ilist, strFileName)
                        lvdrfl.Items.Add(ilist)
                    Next
            End Select

            ' The widths are in pixels; only the Size column is right-aligned so the KB figures
            ' line up.
            lvdrfl.Columns.Add("Name", 200, HorizontalAlignment.Left)
            lvdrfl.Columns.Add("Size", 75, HorizontalAlignment.Right)
            lvdrfl.Columns.Add("Type", 100, HorizontalAlignment.Left)
            lvdrfl.Columns.Add("Created", 150, HorizontalAlignment.Left)

        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show(ex.Message, strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' Any error while reading or listing shows only the message text and sets blnfloppy to
            ' True.
            blnfloppy = True
        Finally
            ' The cursor goes back to the arrow whether the listing finished or failed.
            Me.Cursor = Cursors.Arrow
        End Try

    End Sub

    'Portion added to show mycomputer files in listview
    Private Sub fillmycomputer()
        ' Shows one row per logical drive with its type, total size and free space, read from
        ' Win32_LogicalDisk.
        Try
            Dim objdrives As ManagementObject
            Dim logicaldrivecollection As String()
            Dim intDrive As Int16
            Dim strdrType As String
            Dim lvittem As ListViewItem
            ' GetLogicalDrives returns root paths such as "C:\".
            logicaldrivecollection = System.IO.Directory.GetLogicalDrives()

            lvdrfl.Clear()

            ' Each drive has its own Try, so a failure on one drive does not skip the remaining
            ' drives or the column headers.
            For intDrive = 0 To logicaldrivecollection.Length - 1
                Try
                ' Strings.Left keeps the first two characters, "C:", which is the form the WMI
                ' DeviceID key takes.
                objdrives = New ManagementObject("win32_logicaldisk.deviceid=" & "'" + Strings.Left(logicaldrivecollection(intDrive), 2) + "'")
                ' Get fetches the drive's properties now; if it fails, the inner Catch skips just
                ' this drive.
                objdrives.Get()
                strdrType = objdrives("DriveType").ToString()

                lvittem = New ListViewItem(logicaldrivecollection(intDrive))
                lvittem.ImageIndex = 4

                ' strdrType is a String compared with numbers, so VB converts it before comparing;
                ' only the values 2 to 6 get a label.
                If strdrType = 2 Then
                    lvittem.SubItems.Add("Removable Disk")
                ElseIf strdrType = 3 Then
                    lvittem.SubItems.Add("Local Disk")
                ElseIf strdrType = 4 Then
                    lvittem.SubItems.Add("Network Drive")
                ElseIf strdrType = 5 Then
                    lvittem.SubItems.Add("Compact Disk")
                ElseIf strdrType = 6 Then
                    lvittem.SubItems.Add("RAM Disk")
                End If
                lvittem.Tag = logicaldrivecollection(intDrive)
                ' Size is in bytes and 1.073741824E+09 is 2^30, so the value is GiB rounded to two
                ' places, e.g. 536870912000 bytes gives "500  GB".
                lvittem.SubItems.Add((Math.Round((CType(CType(objdrives("Size"), ULong).ToString(), Long) / 1.073741824E+09), 2)).ToString + "  GB")
                lvittem.SubItems.Add((Math.Round((CType(CType(objdrives("FreeSpace"), ULong).ToString(), Long) / 1.073741824E+09), 2)).ToString + "  GB")
                lvdrfl.Items.Add(lvittem)
                Catch ex As Exception
                    If Show_Error = True Then
                        MessageBox.Show(ex.ToString)
                    End If
                End Try
            Next
            ' These columns are added after the loop, so they appear even when some or all drives
            ' failed.
            lvdrfl.Columns.Add("Name", 200, HorizontalAlignment.Left)
            lvdrfl.Columns.Add("Type", 100, HorizontalAlignment.Left)
            lvdrfl.Columns.Add("Total Size", 100, HorizontalAlignment.Left)
            lvdrfl.Columns.Add("Free Size", 100, HorizontalAlignment.Left)
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Lists subfolders and then files of strpath, with the full path as both the row text and its
    ''' only sub-item.
    ''' </summary>
    Private Sub fillMycomputerFolder(ByVal strpath As String)
        Dim arrayStringdir As New System.Collections.ArrayList
        Dim ilist1 As ListViewItem
        Dim strEntry As String

        Try

            ' A failure here or in GetFiles happens before Clear, so the old list stays on screen.
            arrayStringdir.AddRange(System.IO.Directory.GetDirectories(strpath))
            arrayStringdir.AddRange(System.IO.Directory.GetFiles(strpath))

            lvdrfl.Clear()
            For Each strEntry In arrayStringdir
                ilist1 = New ListViewItem(strEntry)
                ilist1.Tag = strEntry
                ilist1.SubItems.Add(strEntry)
                lvdrfl.Items.Add(ilist1)
            Next

        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Adds one child node under dtfnode for each subfolder of the desktop (level 1 node) or of the
    ''' path held in the node's column 1.
    ''' </summary>
    Public Sub IntiDesktopFolder(ByVal dtfnode As TreeListNode)

        Try
            Dim subfolders As String()
            Dim desktopnode As TreeListNode
            Dim desktopFolder As String
            Dim st As String
            If dtfnode.Level = 1 Then

                ' Level 1 nodes carry no path of their own, so the path comes from the Desktop
                ' special folder.
                desktopFolder = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                subfolders = System.IO.Directory.GetDirectories(desktopFolder)
            Else
                subfolders = System.IO.Directory.GetDirectories(dtfnode(1))
            End If

            ' BeginUnboundLoad and EndUnboundLoad wrap the appends so the tree updates once for
            ' the whole batch.
            trvFold.BeginUnboundLoad()
            For Each st In subfolders
                ' Column 0 shows only the folder name; the full path goes into Tag and column 1 so
                ' that expanding this child can call back here with its path.
                desktopnode = trvFold.AppendNode(New Object() {IO.Path.GetFileName(st)}, dtfnode.Id, -1, 0, 0)

                desktopnode.Tag = st
                desktopnode(1) = st
            Next

            trvFold.EndUnboundLoad()
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try


    End Sub

    ''' <summary>
    ''' Adds one node per logical drive under mcnode, with the drive root stored in column 1.
    ''' </summary>
    Public Sub InitMycomputer(ByVal mcnode As TreeListNode)

        Try

            Dim drivearray As String()
            Dim dvnode As TreeListNode
            Dim dvStr As String
            trvFold.BeginUnboundLoad()
            drivearray = System.IO.Directory.GetLogicalDrives()

            For Each dvStr In drivearray
                ' Each call appends drives without removing existing children, so calling it twice
                ' for the same node lists each drive twice.
                dvnode = trvFold.AppendNode(New Object() {dvStr}, mcnode.Id, 4, -1, 4)
                ' HasChildren makes the expand button appear before any folders under the drive
                ' have been loaded.
                dvnode.HasChildren = True
                ' Tag "MC" marks drive nodes, unlike folder nodes, whose Tag holds their full
                ' path.
                dvnode.Tag = "MC"
                dvnode(1) = dvStr

            Next

            trvFold.EndUnboundLoad()
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub

    'Fill the list with image collection
    Private Sub filliconitem(ByVal listitem As ListViewItem, ByVal filename As String)
        ' Sets the list item's ImageIndex from a cache keyed by extension, adding a new icon the
        ' first time an extension is seen.
        Dim fltype As String
        Try
            If (InStr(filename, ".") > 0) Then
                ' The key includes the dot, e.g. ".pdf"; names without a dot all share the single
                ' key "Dirgh" and so one icon.
                fltype = filename.Substring(filename.LastIndexOf("."))
            Else
                fltype = "Dirgh"
            End If

            ' The lookup runs only while idx is -1; otherwise the current nidx is used unchanged.
            If idx = -1 Then

                ' The position in IconArray is used directly as an image index, so IconArray must
                ' stay in step, entry for entry, with the images in folImagelist.
                nidx = IconArray.IndexOf(fltype)
                If nidx = -1 Then

                    ' The new icon and its IconArray key are appended together, which keeps that
                    ' one-to-one alignment.
                    folImagelist.Images.Add(objmyimg.GetDefaultIcon(fltype, IconType.select_file, True))
                    ' iconCombo on objMain gets a matching item whose image index is the icon just
                    ' added, the last one in folImagelist.
                    objMain.iconCombo.Items.AddRange(New Object() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", folImagelist.Images.Count - 1, folImagelist.Images.Count - 1)})

                    IconArray.Add(fltype)
                    ' fltype was absent before the Add, so IndexOf now returns the new last
                    ' position.
                    nidx = IconArray.IndexOf(fltype)

                End If
            End If

            listitem.ImageIndex = nidx
            ' nidx is set back to idx once the image has been assigned.
            nidx = idx

        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    'Following is for to can fill the empty string into acollectionIcon 
    Private Sub fillIconCollection(ByVal i As Int16)
        ' Appends one empty key, which takes a position in IconArray but matches no extension.
        IconArray.Add("")
    End Sub

    ''' <summary>
    ''' Toggles the folder tree; when shown, every node is expanded and the tree takes focus.
    ''' </summary>
    Private Sub cmbSelectOpen_ButtonPressed(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles cmbSelectOpen.ButtonPressed
        Try
            If trvFold.Visible = False Then

                trvFold.Visible = True
                trvFold.ExpandAll()
                trvFold.Select()
            Else

                trvFold.Visible = False

            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same listing as ListFolderContents: clears lvdrfl, adds folder rows then file rows, and
    ''' rebuilds the four columns.
    ''' </summary>
    Private Sub Childfolder(ByVal strflname As String)

        Me.Cursor = Cursors.WaitCursor

        Dim subdir As String
        Dim strFileName As String
        Dim strFileType As String
        Dim flsize As Integer
        'This is decleration section
        Dim arrayStringfile As System.Collections.ArrayList
        Dim arrayStringdir As System.Collections.ArrayList
        Dim lvi As ListViewItem
        Dim objfile As System.IO.FileInfo
        Dim ilist As ListViewItem
        Dim ilist1 As ListViewItem
        Dim ils As ListViewItem
        Dim strEntry As String
        'end of the decleration

        Try
            'looking for files and directory
            arrayStringdir = New System.Collections.ArrayList()
            arrayStringfile = New System.Collections.ArrayList()
            arrayStringdir.AddRange(System.IO.Directory.GetDirectories(strflname))
            arrayStringfile.AddRange(System.IO.Directory.GetFiles(strflname))
            ' As in ListFolderContents, Clear comes after both reads, so a failed read leaves the
            ' old rows and columns in place.
            lvdrfl.Clear()

            Select Case ShowHiddenFolder
                Case 2
                    For Each strEntry In arrayStringdir
                        ' This is the same Hidden-bit rule as in ListFolderContents.
                        If (FileSystem.GetAttr(strEntry) And FileAttribute.Hidden) = 0 Then
                            ' For backslash paths IO.Path.GetFileName gives the same name as the
                            ' Substring form used in the other branch.
                            ilist = New ListViewItem(IO.Path.GetFileName(strEntry))
                            ilist.ImageIndex = 0

                            ilist.Tag = strEntry
                            ilist.SubItems.Add("")
                            ilist.SubItems.Add("File Folder")
                            ilist.SubItems.Add(System.IO.Directory.GetCreationTime(strEntry).ToString)
                            lvdrfl.Items.Add(ilist)
                        End If
                    Next

                    For Each strEntry In arrayStringfile
                        If (FileSystem.GetAttr(strEntry) And FileAttribute.Hidden) = 0 Then
                            strFileName = IO.Path.GetFileName(strEntry)
                            ilist1 = New ListViewItem(strFileName)
                            ilist1.Tag = strEntry

                            objfile = New System.IO.FileInfo(strEntry)
                            ' Same KB rounding as in ListFolderContents: 1536 bytes shows 2 KB and
                            ' anything rounding to 0 shows 1 KB.
                            flsize = (objfile.Length / 1024)
                            If flsize = 0 Then
                                flsize = 1
                            End If
                            ilist1.SubItems.Add(flsize.ToString + " KB")

                            If (InStr(strEntry, ".") > 0) Then
                                strFileType = GetExtensionInfo(strEntry.Substring(strEntry.LastIndexOf(".")))
                                ilist1.SubItems.Add(strFileType)
                            Else
                                ilist1.SubItems.Add("File")
                            End If
                            ilist1.SubItems.Add(objfile.CreationTime.ToString)
                            ' Icon lookup goes through the same shared cache, so both listing
                            ' methods reuse one image per extension.
                            filliconitem(ilist1, strFileName)
                            lvdrfl.Items.Add(ilist1)
                        End If
                    Next

                Case Else
                    For Each strEntry In arrayStringdir
                        ils = New ListViewItem(strEntry.Substring(strEntry.LastIndexOf("\") + 1))
                        ils.ImageIndex = 0

                        ils.Tag = strEntry
                        ils.SubItems.Add("")
                        ils.SubItems.Add("File Folder")
                        ils.SubItems.Add(System.IO.Directory.GetCreationTime(strEntry).ToString)
                        lvdrfl.Items.Add(ils)
                    Next

                    For Each strEntry In arrayStringfile
                        strFileName = strEntry.Substring(strEntry.LastIndexOf("\") + 1)
                        ilist = New ListViewItem(strFileName)
                        ilist.Tag = strEntry

                        objfile = New System.IO.FileInfo(strEntry)
                        flsize = (objfile.Length / 1024)
                        If flsize = 0 Then
                            flsize = 1
                        End If
                        ilist.SubItems.Add(flsize.ToString + " KB")

                        If (InStr(strEntry, ".") > 0) Then
                            strFileType = GetExtensionInfo(strEntry.Substring(strEntry.LastIndexOf(".")))
                            ilist.SubItems.Add(strFileType)
                        Else
                            ilist.SubItems.Add("File")
                        End If
                        ilist.SubItems.Add(objfile.CreationTime.ToString)
                        filliconitem(ilist, strFileName)
                        lvdrfl.Items.Add(ilist)
                    Next
            End Select

            lvdrfl.Columns.Add("Name", 200, HorizontalAlignment.Left)
            lvdrfl.Columns.Add("Size", 75, HorizontalAlignment.Right)
            lvdrfl.Columns.Add("Type", 100, HorizontalAlignment.Left)
            lvdrfl.Columns.Add("Created", 150, HorizontalAlignment.Left)

        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show(ex.Message, strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' Errors end as in ListFolderContents: a message box with strDPETitle, blnfloppy set
            ' to True, and the cursor restored in Finally.
            blnfloppy = True
        Finally
            Me.Cursor = Cursors.Arrow
        End Try

    End Sub

End Class
