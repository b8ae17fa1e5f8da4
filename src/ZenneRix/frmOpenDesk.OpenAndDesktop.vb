' Builds and drives a folder browser made of a DevExpress tree list (trvFold) and a Windows Forms
' list view (lvdrfl): initsystem seeds the tree with a Desktop root and fixed children, deskfolder
' fills the list with the desktop's contents, and setfolders opens the selected list item and
' moves the tree focus to match it. Each list item and tree node carries a Tag that is either a
' short code ("DT", "MC", "MN", "MD", "MWN", "EN") or a full path, and tree nodes also keep a path
' in column 1; setfolders matches on both. Form fields such as node1, tempnode1, strnamepath,
' strdfid, blnfocus and blnfloppy carry state from one call to the next. setfolders searches the
' children of the first tree node, so it expects the layout that initsystem builds.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports System.IO
Imports System.Management
Imports DevExpress.XtraEditors
Partial Public Class frmOpenDesk
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Opens the first selected list item. Its Tag feeds both strnamepath (the whole tag) and
    ''' strdfid (the last path segment). The Select then picks a branch that refills the list, sets
    ''' the header image and focuses or appends the matching tree node. When nothing is selected,
    ''' nothing happens. Exceptions are shown only when Show_Error is True.
    ''' </summary>
    Private Sub setfolders()
        Try
            Dim b As Integer
            Dim i As Integer
            trvFold.Visible = False
            If lvdrfl.SelectedItems.Count > 0 Then
                strdfid = lvdrfl.SelectedItems(0).Tag.ToString
                ' Only the last path segment is kept. For example, "C:\Data\Reports" gives
                ' "Reports", and a drive root such as "D:\" gives "". A tag with no separator,
                ' such as "DT", stays whole.
                strdfid = Path.GetFileName(strdfid)
                strnamepath = lvdrfl.SelectedItems(0).Tag
                ' The image index is read before any branch runs, because the folder branches
                ' below pass it to setimage as imgid.
                Dim imgid As Short = CShort(lvdrfl.SelectedItems(0).ImageIndex)
                ' When blnfocus is set, focus returns to node1 as saved by an earlier call, and
                ' the flag is cleared so this happens only once.
                If blnfocus = True Then
                    trvFold.FocusedNode = node1
                    blnfocus = False
                End If
                ' Tags that are codes are matched by the fixed cases. A path tag, or any other
                ' tag, falls through to Case Else.
                Select Case lvdrfl.SelectedItems(0).Tag.ToString
                    Case "DT"
                        ' Desktop is the top of the tree. Up and Home are therefore disabled, and
                        ' deskfolder refills the list.
                        node1 = trvFold.FocusedNode
                        deskfolder()
                        setimage("Desktop", 3)
                        btnUp.Enabled = False
                        btnNew.Enabled = True
                        btnHome.Enabled = False
                    Case "MC"
                        Me.barNew.Enabled = False
                        Me.Cursor = Cursors.WaitCursor
                        fillmycomputer()
                        setimage("My Computer", 3)
                        btnUp.Enabled = True
                        btnHome.Enabled = True
                        btnNew.Enabled = False
                        ' The tree is synced to the list by focusing the root and then its child
                        ' tagged "MC". node1 keeps that node for later calls.
                        trvFold.SetFocusedNode(trvFold.MoveFirst)
                        For b = 0 To trvFold.FocusedNode.Nodes.Count
                            If trvFold.FocusedNode.Nodes(b).Tag = "MC" Then
                                trvFold.SetFocusedNode(trvFold.FocusedNode.Nodes(b))
                                node1 = trvFold.FocusedNode
                                Exit For
                            End If
                        Next
                        Me.Cursor = Cursors.Arrow
                    Case "MN"
                        node1 = trvFold.FocusedNode
                        Me.Cursor = Cursors.WaitCursor
                        mynetwork("")
                        setimage("My Network Places", 6)
                        ' As with My Computer, the child of the root tagged "MN" becomes the
                        ' focused node and node1.
                        trvFold.SetFocusedNode(trvFold.MoveFirst)
                        For b = 0 To trvFold.FocusedNode.Nodes.Count
                            If trvFold.FocusedNode.Nodes(b).Tag = "MN" Then
                                trvFold.SetFocusedNode(trvFold.FocusedNode.Nodes(b))
                                node1 = trvFold.FocusedNode
                                Exit For
                            End If
                        Next
                        Me.Cursor = Cursors.Arrow
                        btnUp.Enabled = True
                        btnNew.Enabled = False
                        btnHome.Enabled = True
                    Case "MD"
                        If System.Environment.OSVersion.ToString = "Microsoft Windows NT 6.0.6000.0" Then
                            Dim mydoc As String
                            Dim strPersonalPath As String
                            Me.Cursor = Cursors.WaitCursor
                            strPersonalPath = Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)
                            ' A Personal path with no backslash gives LastIndexOf = -1, so
                            ' Substring throws and the outer Catch handles it.
                            mydoc = strPersonalPath.Substring(0, strPersonalPath.LastIndexOf("\"))
                            Childfolder(strPersonalPath.Substring(0, strPersonalPath.LastIndexOf("\")))
                            btnUp.Enabled = True
                            btnHome.Enabled = True
                            setimage(mydoc.Substring(mydoc.LastIndexOf("\") + 1), 12)
                            trvFold.SetFocusedNode(trvFold.MoveFirst)
                            For b = 0 To trvFold.FocusedNode.Nodes.Count
                                If trvFold.FocusedNode.Nodes(b).Tag = "MD" Then
                                    trvFold.SetFocusedNode(trvFold.FocusedNode.Nodes(b))
                                    node1 = trvFold.FocusedNode
                                    Exit For
                                End If
                            Next
                            Me.Cursor = Cursors.Arrow
                        Else
                            Me.Cursor = Cursors.WaitCursor
                            ' On any other version, the Personal folder itself is shown under the
                            ' fixed label "My Documents".
                            Childfolder(Environment.GetFolderPath(System.Environment.SpecialFolder.Personal))
                            btnUp.Enabled = True
                            btnHome.Enabled = True
                            setimage("My Documents", 12)
                            trvFold.SetFocusedNode(trvFold.MoveFirst)
                            For b = 0 To trvFold.FocusedNode.Nodes.Count
                                If trvFold.FocusedNode.Nodes(b).Tag = "MD" Then
                                    trvFold.SetFocusedNode(trvFold.FocusedNode.Nodes(b))
                                    node1 = trvFold.FocusedNode
                                    Exit For
                                End If
                            Next
                            Me.Cursor = Cursors.Arrow
                        End If
                    Case "MWN"
                        ' tempnode1 keeps the node that had focus, and the new network node is
                        ' appended beneath it.
                        tempnode1 = trvFold.FocusedNode
                        ' An item with more than one subitem is a named entry. It is listed
                        ' through micronet from the gridList it already has, with False. Otherwise
                        ' a "Microsoft Windows Network" node is made, and a fresh list from
                        ' clsEntireNetwork is passed with True.
                        If lvdrfl.SelectedItems(0).SubItems.Count > 1 Then
                            btnNew.Enabled = False
                            btnUp.Enabled = True
                            btnHome.Enabled = True
                            Me.Cursor = Cursors.WaitCursor
                            setimage(lvdrfl.SelectedItems(0).Text, 11)
                            trvFold.FocusedNode = trvFold.AppendNode(New Object() {lvdrfl.SelectedItems(0).Text}, tempnode1.Id, -1, 11, 11)
                            trvFold.FocusedNode.HasChildren = True
                            ' strnamepath here is the tag itself, "MWN", so the new node's Tag and
                            ' column 1 both hold "MWN".
                            trvFold.FocusedNode.Tag = strnamepath
                            trvFold.FocusedNode(1) = strnamepath
                            node1 = trvFold.FocusedNode
                            micronet(gridList, False)
                            Me.Cursor = Cursors.Arrow
                        Else
                            btnNew.Enabled = False
                            btnUp.Enabled = True
                            btnHome.Enabled = True
                            setimage("Microsoft Windows Network", 9)
                            Me.Cursor = Cursors.WaitCursor
                            trvFold.FocusedNode = trvFold.AppendNode(New Object() {"Microsoft Windows Network"}, tempnode1.Id, -1, 9, 9)
                            trvFold.FocusedNode.HasChildren = True
                            trvFold.FocusedNode.Tag = strnamepath
                            trvFold.FocusedNode(1) = strnamepath
                            node1 = trvFold.FocusedNode
                            Dim netuseradd As New clsEntireNetwork(True)
                            gridList = New ArrayList
                            gridList = netuseradd.EntireNetwork("Microsoft Windows Network")
                            micronet(gridList, True)
                            Me.Cursor = Cursors.Arrow
                        End If
                    Case Else
                        ' This branch handles path tags and the "EN" and "Shell" items. A desktop
                        ' folder from deskfolder has its text plus three added subitems, a count
                        ' of 4, so it skips the check below and goes straight to the path
                        ' handling.
                        btnNew.Enabled = True
                        btnHome.Enabled = True
                        tempnode1 = trvFold.FocusedNode
                        If lvdrfl.SelectedItems(0).SubItems.Count > 4 Then
                            If lvdrfl.SelectedItems(0).Tag = "EN" Then
                                btnNew.Enabled = False
                                btnUp.Enabled = True
                                setimage("Entire Network", 8)
                                ' The Entire Network node is appended under the previously focused
                                ' node, and entirenetwork fills the view. Exit Select skips the
                                ' path handling.
                                trvFold.FocusedNode = trvFold.AppendNode(New Object() {"Entire Network"}, tempnode1.Id, -1, 8, 8)
                                trvFold.FocusedNode.HasChildren = True
                                trvFold.FocusedNode.Tag = strnamepath
                                trvFold.FocusedNode(1) = strnamepath
                                node1 = trvFold.FocusedNode
                                entirenetwork()
                                Exit Select
                            ElseIf lvdrfl.SelectedItems(0).SubItems(4).Text = "Shell" Then
                                btnNew.Enabled = True
                                btnUp.Enabled = True
                                btnHome.Enabled = True
                                Me.Cursor = Cursors.WaitCursor
                                setimage(strdfid, CShort(lvdrfl.SelectedItems(0).ImageIndex))
                                trvFold.FocusedNode = trvFold.AppendNode(New Object() {strdfid}, tempnode1.Id, -1, lvdrfl.SelectedItems(0).ImageIndex, lvdrfl.SelectedItems(0).ImageIndex)
                                trvFold.FocusedNode.HasChildren = True
                                trvFold.FocusedNode.Tag = strnamepath
                                trvFold.FocusedNode(1) = strnamepath
                                trvFold.FocusedNode(2) = "Shell"
                                node1 = trvFold.FocusedNode
                                mynetwork(CStr(lvdrfl.SelectedItems(0).Tag))
                                Me.Cursor = Cursors.Arrow
                                Exit Select
                            End If
                        End If
                        ' Only "A:\" is probed. If GetDirectories throws, message A79 is shown and
                        ' the method exits before the tree or list changes.
                        Try
                            If strnamepath = "A:\" Then
                                System.IO.Directory.GetDirectories(strnamepath)
                            End If
                        Catch ex As Exception
                            XtraMessageBox.Show(Message("A79"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End Try
                        ' The path handling runs only for an existing directory or for "A:\". Any
                        ' other tag leaves the view unchanged.
                        If System.IO.Directory.Exists(strnamepath) Or strnamepath = "A:\" Then
                            trvFold.SetFocusedNode(trvFold.MoveFirst)
                            ' The root's children are searched, skipping the My Computer node, for
                            ' one whose column 1 equals the path. i becomes 1 on a match and stays
                            ' 0 otherwise.
                            For b = 0 To trvFold.FocusedNode.Nodes.Count - 1
                                If trvFold.FocusedNode.Nodes(b).Tag = "MC" Then
                                    Continue For
                                ElseIf trvFold.FocusedNode.Nodes(b)(1) = strnamepath Then
                                    trvFold.SetFocusedNode(trvFold.FocusedNode.Nodes(b))
                                    node1 = trvFold.FocusedNode
                                    i = i + 1
                                    Exit For
                                End If
                            Next
                            ' The target is already a direct child of the root, so no node is
                            ' appended. Only the header label and the list contents are set.
                            If i > 0 Then
                                Dim strDrivesexpand As String()
                                Dim strDriveexpand As String
                                ' GetLogicalDrives returns strings such as "C:\". An exact match
                                ' with the tag means a drive, and the drive string is used as the
                                ' label instead of strdfid.
                                strDrivesexpand = Directory.GetLogicalDrives()
                                For Each strDriveexpand In strDrivesexpand
                                    If strDriveexpand = lvdrfl.SelectedItems(0).Tag.ToString Then
                                        setimage(strDriveexpand, CShort(lvdrfl.SelectedItems(0).ImageIndex))
                                        Childfolder(strnamepath)
                                        Return
                                    End If
                                Next
                                setimage(strdfid, imgid)
                                Childfolder(strnamepath)
                            Else
                                Dim strDrives As String()
                                Dim strDrive As String
                                strDrives = Directory.GetLogicalDrives()
                                For Each strDrive In strDrives
                                    If strDrive = lvdrfl.SelectedItems(0).Tag.ToString Then
                                        trvFold.SetFocusedNode(tempnode1)
                                        If trvFold.FocusedNode.HasChildren = True Then
                                            For b = 0 To trvFold.FocusedNode.Nodes.Count - 1
                                                If trvFold.FocusedNode.Nodes(b)(1).ToString = strDrive Then
                                                    trvFold.SetFocusedNode(trvFold.FocusedNode.Nodes(b))
                                                    node1 = trvFold.FocusedNode
                                                    setimage(strDrive, CShort(lvdrfl.SelectedItems(0).ImageIndex))
                                                    Childfolder(strnamepath)
                                                    Return
                                                End If
                                            Next
                                        End If
                                    End If
                                Next
                                ' For a root path such as "D:\", strdfid is empty, so the full
                                ' path is used as the label.
                                If strdfid = "" Then
                                    setimage(strnamepath, imgid)
                                Else
                                    Childfolder(strnamepath)
                                    ' When blnfloppy is True, the label is skipped here and no
                                    ' node is appended below.
                                    If blnfloppy = False Then setimage(strdfid, imgid)
                                End If
                                If blnfloppy = False Then
                                    trvFold.SetFocusedNode(tempnode1)
                                    trvFold.FocusedNode = trvFold.AppendNode(New Object() {strdfid}, tempnode1.Id, -1, 0, 0)
                                    trvFold.FocusedNode.HasChildren = True
                                    trvFold.FocusedNode.Tag = strnamepath
                                    trvFold.FocusedNode(1) = strnamepath
                                    node1 = trvFold.FocusedNode
                                    Childfolder(strnamepath)
                                End If
                            End If
                            ' blnfloppy is cleared so the next call starts without it.
                            If blnfloppy = True Then blnfloppy = False
                            btnHome.Enabled = True
                            btnUp.Enabled = True
                        End If
                End Select
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the fixed top of the tree between BeginUnboundLoad and EndUnboundLoad. The tree has a
    ''' Desktop root with My Computer, My Network Places and My Documents beneath it. Those three
    ''' nodes are kept in ndMyComp, ndMyNetwork and ndMyDoc. EndUnboundLoad is called inside each
    ''' version branch, so an exception before it leaves the load unfinished.
    ''' </summary>
    Private Sub initsystem()
        Try
            Dim nd As DevExpress.XtraTreeList.Nodes.TreeListNode
            trvFold.BeginUnboundLoad()
            ' A parent id of -1 makes this the root node. Column 0 holds the displayed text.
            Node = trvFold.AppendNode(New Object() {"Desktop"}, -1, 3, -1, 3)
            Node.Tag = "DT"
            Node.HasChildren = True
            ' Column 1 holds the node's location. setfolders compares column 1 against list paths
            ' to find matching nodes.
            Node(1) = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            trvFold.SetFocusedNode(Node)
            nd = trvFold.AppendNode(New Object() {"My Computer"}, Node.Id, -1, 5, 5)
            nd.Tag = "MC"
            nd.HasChildren = True
            ' My Computer's column 1 holds a shell identifier string rather than a file path. The
            ' node is filled through InitMycomputer, and HasChildren shows it as expandable.
            nd(1) = "::{20D04FE0-3AEA-1069-A2D8-08002B30309D}"
            ndMyComp = nd
            InitMycomputer(nd)
            nd = trvFold.AppendNode(New Object() {"My Network Places"}, Node.Id, -1, 6, 6)
            nd.Tag = "MN"
            ' HasChildren False means My Network Places and My Documents start without an expand
            ' button.
            nd.HasChildren = False
            nd(1) = "::{208D2C60-3AEA-1069-A2D7-08002B30309D}"
            ndMyNetwork = nd
            ' This uses the same exact version comparison as setfolders and deskfolder, so all
            ' three agree on which folder My Documents means.
            If System.Environment.OSVersion.ToString = "Microsoft Windows NT 6.0.6000.0" Then
                Dim mydoc As String
                Dim strPersonalPath As String
                mydoc = Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)
                strPersonalPath = Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)
                mydoc = strPersonalPath.Substring(0, strPersonalPath.LastIndexOf("\"))
                nd = trvFold.AppendNode(New Object() {mydoc.Substring(mydoc.LastIndexOf("\") + 1)}, Node.Id, -1, 12, 12)
                nd.Tag = "MD"
                nd.HasChildren = False
                nd(1) = strPersonalPath.Substring(0, strPersonalPath.LastIndexOf("\"))
                ndMyDoc = nd
                ' IntiDesktopFolder receives the root only after the three fixed children exist,
                ' so they come first under Desktop.
                IntiDesktopFolder(Node)
                trvFold.EndUnboundLoad()
            Else
                nd = trvFold.AppendNode(New Object() {"My Documents"}, Node.Id, -1, 12, 12)
                nd.Tag = "MD"
                nd.HasChildren = False
                nd(1) = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                ndMyDoc = nd
                IntiDesktopFolder(Node)
                trvFold.EndUnboundLoad()
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the list with the desktop view. ListView.Clear removes both the items and the
    ''' columns. The method then adds three fixed system items, one item per desktop subfolder and
    ''' one per file, and finally adds the columns again.
    ''' </summary>
    Private Sub deskfolder()
        Try
            Dim listitems As ListViewItem
            Dim strpath As String
            Dim dire As New ArrayList
            Dim Fil As New ArrayList
            lvdrfl.Clear()
            If System.Environment.OSVersion.ToString = "Microsoft Windows NT 6.0.6000.0" Then
                Dim mydoc As String
                Dim strPersonalPath As String
                Dim strPersonalParent As String
                strPersonalPath = Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)
                strPersonalParent = strPersonalPath.Substring(0, strPersonalPath.LastIndexOf("\"))
                mydoc = strPersonalParent.Substring(strPersonalParent.LastIndexOf("\") + 1)
                listitems = New ListViewItem(mydoc)
                listitems.ImageIndex = 12
                listitems.Tag = "MD"
                ' Subitems follow the column order Name, Size, Type, Created. The My Documents
                ' item adds a fifth subitem holding its folder path. The setfolders cases still
                ' match it by its "MD" tag first.
                listitems.SubItems.Add("")
                listitems.SubItems.Add("System Folder")
                listitems.SubItems.Add("")
                listitems.SubItems.Add(strPersonalPath.Substring(0, strPersonalPath.LastIndexOf("\")))
                lvdrfl.Items.Add(listitems)
            Else
                listitems = New ListViewItem("My Documents")
                listitems.ImageIndex = 12
                listitems.Tag = "MD"
                listitems.SubItems.Add("")
                listitems.SubItems.Add("System Folder")
                listitems.SubItems.Add("")
                listitems.SubItems.Add(Environment.GetFolderPath(System.Environment.SpecialFolder.Personal))
                lvdrfl.Items.Add(listitems)
            End If
            listitem2 = New ListViewItem("My Computer")
            listitem2.ImageIndex = 5
            listitem2.Tag = "MC"
            listitem2.SubItems.Add("")
            listitem2.SubItems.Add("System Folder")
            listitem2.SubItems.Add("")
            listitem2.SubItems.Add("")
            lvdrfl.Items.Add(listitem2)
            ' My Network Places gets only four columns' worth of subitems, with no path.
            listitem3 = New ListViewItem("My Network Places")
            listitem3.ImageIndex = 6
            listitem3.Tag = "MN"
            listitem3.SubItems.Add("")
            listitem3.SubItems.Add("System Folder")
            listitem3.SubItems.Add("")
            lvdrfl.Items.Add(listitem3)
            strpath = Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop)
            ' If either call throws, the Catch leaves the list with only the three fixed items and
            ' no columns.
            dire.AddRange(System.IO.Directory.GetDirectories(strpath))
            Fil.AddRange(System.IO.Directory.GetFiles(strpath))
            Dim subdir As String
            Dim strFilePath As String
            For Each subdir In dire
                listitems = New ListViewItem(Path.GetFileName(subdir))
                ' The full path goes in Tag, so setfolders can open the folder. Size stays blank
                ' and Created shows the folder's creation time.
                listitems.Tag = subdir
                listitems.SubItems.Add("")
                listitems.SubItems.Add("File Folder")
                listitems.SubItems.Add(System.IO.Directory.GetCreationTime(subdir).ToString)
                listitems.ImageIndex = 0
                lvdrfl.Items.Add(listitems)
            Next
            Dim intSizeKB As Integer
            For Each strFilePath In Fil
                Dim strfilname As String = Path.GetFileName(strFilePath)
                listitems = New ListViewItem(strfilname)
                listitems.Tag = strFilePath
                Dim fileInfo1 As New System.IO.FileInfo(strFilePath)
                ' Length / 1024 is a Double, and CInt rounds it to the nearest value with halves
                ' going to even. For example, 1536 bytes is 1.5 and shows as 2 KB, while 2560
                ' bytes is 2.5 and also shows as 2 KB. Files under 512 bytes round to 0 and are
                ' shown as 1 KB.
                intSizeKB = CInt(fileInfo1.Length / 1024)
                If intSizeKB = 0 Then intSizeKB = 1
                listitems.SubItems.Add(intSizeKB.ToString & " " & "KB")
                ' The type comes from the text after the last dot. For example, "C:\x\report.pdf"
                ' passes ".pdf" to GetExtensionInfo, and a name with no dot shows "File".
                If strFilePath.LastIndexOf(".") <> -1 Then
                    listitems.SubItems.Add(GetExtensionInfo(strFilePath.Substring(strFilePath.LastIndexOf("."))))
                Else
                    listitems.SubItems.Add("File")
                End If
                listitems.SubItems.Add(fileInfo1.CreationTime.ToString)
                filliconitem(listitems, strfilname)
                lvdrfl.Items.Add(listitems)
            Next
            ' The columns are added after the items because Clear removed the earlier ones. Widths
            ' are in pixels, and Size is right-aligned.
            lvdrfl.Columns.Add("Name", 200, HorizontalAlignment.Left)
            lvdrfl.Columns.Add("Size", 75, HorizontalAlignment.Right)
            lvdrfl.Columns.Add("Type", 100, HorizontalAlignment.Left)
            lvdrfl.Columns.Add("Created", 150, HorizontalAlignment.Left)
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

End Class
