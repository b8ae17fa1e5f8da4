' Runs an open-folder dialog that browses locations through a folder tree (trvFold) and a file
' list (lvdrfl). On load it reads a default location from the local-machine registry, falling back
' to the desktop. It then builds the tree and focuses or appends nodes for that location. Finally
' it runs the same tree click handler a user would trigger. That handler switches on the focused
' node's Tag to fill the list for the desktop, computer and drives, network places or plain folder
' paths, and it sets the navigation buttons and the breadcrumb image. Hovering focuses tree nodes,
' several handlers hide the tree, and the fields prvnode, node1, blnfocus and strnamepath carry
' state between handlers.
Imports System.ComponentModel
Imports System.Management
Imports Microsoft.Win32

Partial Public Class frmOpenDesk
    Inherits DevExpress.XtraEditors.XtraForm

#Region " Process Code "

    ''' <summary>
    ''' Any exception during loading is caught at the end and shown only when MainModule.Show_Error
    ''' is True, so a failure part way leaves the form open with whatever state was reached.
    ''' </summary>
    Private Sub frmOpenDesk_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            'For FileLocation From Registry
            Using regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\OpenDLG", False)
                ' When the key is absent, the code tries to create it with an empty DefaultLoc;
                ' lacking rights to write HKLM only skips that step, and DefaultLocation keeps its
                ' prior value.
                If regKey Is Nothing Then
                    'This will execute if there is no file in the local location of registry
                    Try
                        Using newKey As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\OpenDLG")
                            newKey.SetValue("DefaultLoc", "")
                        End Using
                    Catch regEx As UnauthorizedAccessException
                    Catch regEx As System.Security.SecurityException
                    End Try
                Else
                    DefaultLocation = CStr(regKey.GetValue("DefaultLoc")) 'Getting the default location from registry
                End If
            End Using
            ' Directory.Exists returns False for an empty or Nothing path, so a missing or empty
            ' registry value also ends on the desktop.
            If Not System.IO.Directory.Exists(DefaultLocation) Then
                'This will execute when the default location is not available and will set toavailable
                DefaultLocation = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            End If
            'For FileLocation From Registry
            Dim i As Integer
            Dim lngcnt As Short
            Dim strParts As String()
            Dim ndNew As DevExpress.XtraTreeList.Nodes.TreeListNode
            LoadApplicationIcon(Me)
            Me.Text = MainModule.strDPETitle.Trim
            txtPath.Properties.ReadOnly = True
            folImagelist = MainModule.objMain.imgFolder
            ' The icon collection is filled only while the shared folder image list has fewer than
            ' 22 images; with 20 images, an empty first entry is added and fillIconCollection runs
            ' for i = 0 to 18, so the last image is never passed.
            If folImagelist.Images.Count < 22 Then
                IconArray.Add("")
                For i = 0 To folImagelist.Images.Count - 2
                    fillIconCollection(i)
                Next
            End If
            trvFold.Visible = False
            imgCmbdrfl.Properties.SmallImages = folImagelist
            imgCmbdrfl.Properties.LargeImages = folImagelist
            imgCmbdrfl.Properties.Items.AddRange(New Object() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Desktop", "Desktop", 3)})
            imgCmbdrfl.SelectedIndex = 1
            imgCmbdrfl.Properties.ReadOnly = True
            lvdrfl.SmallImageList = folImagelist
            lvdrfl.LargeImageList = folImagelist
            lvdrfl.View = View.List
            trvFold.StateImageList = folImagelist
            ' The branch below relies on the tree and on ndMyDoc and ndMyComp, so initsystem has
            ' to run first.
            initsystem() 'this procedure by defualt opens the desktop
            ' Both sides are upper-cased, so the comparisons ignore case; a UNC path starting with
            ' two backslashes is shown like the desktop and builds no tree nodes.
            If DefaultLocation.ToUpper = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal).ToUpper Then
                'This will execute if the default location will be My Documents
                trvFold.FocusedNode = ndMyDoc
                Call trvFold_Click(sender, e)
            ElseIf DefaultLocation.ToUpper = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop).ToUpper Or DefaultLocation.Substring(0, 2) = "\\" Then
                'This will execute if the default location will be Desktop
                Call deskfolder()
                btnUp.Enabled = False : btnHome.Enabled = False
            ElseIf DefaultLocation.ToUpper = System.IO.Directory.GetDirectoryRoot(DefaultLocation).ToUpper Then
                'ALTER ROOT DRIVE
                trvFold.FocusedNode = ndMyComp
                ' For a drive root such as "C:\", GetDirectoryRoot returns the same text, so the
                ' drive child of My Computer is focused by its display text and then loaded
                ' through the click handler.
                SetNode(trvFold.FocusedNode, DefaultLocation)
                Call trvFold_Click(sender, e)
            Else
                'ALTER ALL OTHER LOCATIONS
                strParts = DefaultLocation.Split("\/".ToCharArray())
                Dim strLD As String()
                Dim strRemLetter As String
                strLD = System.IO.Directory.GetLogicalDrives
                For Each strRemLetter In strLD
                    ' This compares the first part plus the separator (for example "C:\", or "/"
                    ' for the empty first part of "/home/...") with each logical drive, ignoring
                    ' case. If no drive matches, FocusedNode stays where initsystem left it and
                    ' the parts are appended under that node.
                    If strParts(0).ToUpper & IO.Path.DirectorySeparatorChar = strRemLetter.ToUpper Then
                        trvFold.FocusedNode = ndMyComp
                        SetNode(trvFold.FocusedNode, strRemLetter)
                        Exit For
                    End If
                Next
                ' Each later part becomes a child of the node focused so far, and focus moves down
                ' to it, so the chain ends on the deepest folder. HasChildren = True shows an
                ' expand marker before any child is loaded, and prvnode ends as the parent of the
                ' deepest node.
                For lngcnt = 1 To strParts.Length - 1
                    ndNew = trvFold.AppendNode(New Object() {strParts(lngcnt)}, trvFold.FocusedNode.Id, -1, -1, 0)
                    ndNew.HasChildren = True
                    ' Tag and column 1 both hold the full path: Tag picks the Case in
                    ' trvFold_Click, and column 1 is what Childfolder lists. Example: "C:\" and
                    ' "Docs" give "C:\Docs" ("/" and "home" give "/home").
                    ndNew.Tag = IO.Path.Combine(trvFold.FocusedNode(1), strParts(lngcnt))
                    ndNew.Item(1) = IO.Path.Combine(trvFold.FocusedNode(1), strParts(lngcnt))
                    prvnode = trvFold.FocusedNode
                    trvFold.SetFocusedNode(ndNew)
                Next
                Call trvFold_Click(sender, e)
            End If
            ' node1 records the node the dialog opened on; trvFold_Click changes it later only
            ' after a hover-focused click.
            node1 = trvFold.FocusedNode
        Catch exp As Exception
            If MainModule.Show_Error = True Then
                MessageBox.Show(exp.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Only the direct children of ndParent are searched, matching column 0 display text against
    ''' strPath while ignoring case; if none matches, focus stays where it was, though the parent
    ''' remains expanded.
    ''' </summary>
    Private Sub SetNode(ByVal ndParent As DevExpress.XtraTreeList.Nodes.TreeListNode, ByVal strPath As String)
        'This will expand and select the node which is required
        Try
            ndParent.Expanded = True
            For Each ndChild As DevExpress.XtraTreeList.Nodes.TreeListNode In ndParent.Nodes
                If StrComp(ndChild.GetDisplayText(0).ToString().ToUpper(), strPath.ToUpper()) = 0 Then
                    trvFold.SetFocusedNode(ndChild)
                    Exit For
                End If
            Next
        Catch exp As Exception
            If MainModule.Show_Error = True Then
                MessageBox.Show(exp.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' This handler and the click and enter handlers below all hide trvFold, so the tree disappears
    ''' whenever the user acts elsewhere on the form.
    ''' </summary>
    Private Sub frmOpenVault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Click
        trvFold.Visible = False
    End Sub

    Private Sub popList_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles popList.ItemClick
        ' call to show the displayed files
        Try
            ' BeginUpdate and EndUpdate hold repainting while the view changes; the four view
            ' handlers differ only in the View value they set.
            lvdrfl.BeginUpdate()
            lvdrfl.View = View.List
            lvdrfl.EndUpdate()
        Catch exp As Exception
            If MainModule.Show_Error = True Then
                MessageBox.Show(exp.ToString())
            End If

        End Try
    End Sub

    Private Sub popsicons_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles popSicons.ItemClick
        ' call to show the displayed files
        Try
            lvdrfl.BeginUpdate()
            lvdrfl.View = View.SmallIcon
            lvdrfl.EndUpdate()
        Catch exp As Exception
            If MainModule.Show_Error = True Then
                MessageBox.Show(exp.ToString())
            End If

        End Try
    End Sub

    Private Sub poplicons_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles popLicons.ItemClick
        ' call to show the displayed files
        Try
            lvdrfl.BeginUpdate()
            lvdrfl.View = View.LargeIcon
            lvdrfl.EndUpdate()
        Catch exp As Exception
            If MainModule.Show_Error = True Then
                MessageBox.Show(exp.ToString())
            End If

        End Try
    End Sub

    Private Sub popdetails_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles popDetails.ItemClick
        ' call to show the displayed files
        Try
            lvdrfl.BeginUpdate()
            lvdrfl.View = View.Details
            lvdrfl.EndUpdate()
        Catch exp As Exception
            If MainModule.Show_Error = True Then
                MessageBox.Show(exp.ToString())
            End If

        End Try
    End Sub

    Private Sub lvdrfl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvdrfl.Click
        Try
            ' OK is enabled on any click on the list, even on empty space, and strdfid and
            ' strdfname then keep the last selected item's values; with several items selected,
            ' only the first is taken.
            btnOk.Enabled = True

            trvFold.Visible = False
            If lvdrfl.SelectedItems.Count > 0 Then
                strdfid = CStr(lvdrfl.SelectedItems(0).Tag)
                strdfname = lvdrfl.SelectedItems(0).Text
            End If

        Catch exp As Exception
            If MainModule.Show_Error = True Then
                MessageBox.Show(exp.ToString())
            End If
        End Try
    End Sub

    Private Sub lvdrfl_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvdrfl.DoubleClick
        Try
            setfolders()
        Catch exp As Exception
            If MainModule.Show_Error = True Then
                MessageBox.Show(exp.ToString())
            End If
        End Try
    End Sub

    Private Sub lvdrfl_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvdrfl.Enter
        trvFold.Visible = False
    End Sub

    Private Sub barDockControlTop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles barDockControlTop.Click
        trvFold.Visible = False
    End Sub

    Private Sub barView_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles barView.ItemClick
        trvFold.Visible = False

    End Sub

    Private Sub trvFold_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trvFold.MouseMove
        Try
            ' Hovering moves tree focus onto the node under the pointer, so a following click acts
            ' on that node; blnfocus tells trvFold_Click to store it in node1.
            If Not trvFold.CalcHitInfo(New Point(e.X, e.Y)).Node Is Nothing Then
                trvFold.FocusedNode = trvFold.CalcHitInfo(New Point(e.X, e.Y)).Node
                blnfocus = True
            End If
        Catch exp As Exception
            If MainModule.Show_Error = True Then
                MessageBox.Show(exp.ToString())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Load also calls this handler directly after setting FocusedNode, so it works from the
    ''' focused node rather than the click position; every path first hides the tree.
    ''' </summary>
    Private Sub trvFold_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles trvFold.Click
        Dim lngCnt As Integer
        Dim ndFocus As DevExpress.XtraTreeList.Nodes.TreeListNode
        Dim bndtemp As DevExpress.XtraTreeList.Nodes.TreeListNode
        Try
            trvFold.Visible = False
            ' strnamepath starts as the node's Tag, which holds a path only for folder nodes; the
            ' drive branch later replaces it with column 1.
            strnamepath = trvFold.FocusedNode.Tag.ToString
            ndFocus = trvFold.FocusedNode
            ' prvnode follows the last visited node, except one whose column 1 is "A:\", so a
            ' failed floppy load can return to where the user was before.
            If trvFold.FocusedNode Is prvnode = False Then
                If Not trvFold.FocusedNode(1) = "A:\" Then
                    prvnode = trvFold.FocusedNode
                End If
            End If

            Select Case trvFold.FocusedNode.Tag.ToString
                Case "DT"
                    Call deskfolder() ''Desktop tag
                    setimage("Desktop", 3)
                    bndtemp = trvFold.FocusedNode
                    ' The loop skips the MC child, and for the first other child that has children
                    ' it deletes that child's first node and stops; bndtemp then restores focus to
                    ' the desktop node.
                    For lngCnt = 0 To trvFold.FocusedNode.Nodes.Count - 1
                        If trvFold.FocusedNode.Nodes(lngCnt).Tag = "MC" Then
                            Continue For
                        End If
                        If trvFold.FocusedNode.Nodes(lngCnt).HasChildren Then
                            trvFold.DeleteNode(trvFold.FocusedNode.Nodes(lngCnt).Nodes(0))
                            Exit For
                        End If
                    Next lngCnt
                    trvFold.SetFocusedNode(bndtemp)
                    btnHome.Enabled = False : btnUp.Enabled = False
                    btnNew.Enabled = True
                Case "MC" ''My Computer Tag
                    ' Level 1 is the My Computer node itself and level 2 its drives; at any other
                    ' level this branch does nothing.
                    If trvFold.FocusedNode.Level = 1 Then
                        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                        Call fillmycomputer()
                        btnUp.Enabled = True : btnNew.Enabled = False
                        btnHome.Enabled = True : setimage("My Computer", 5)
                        ' delnodes runs with the first top-level node focused, and ndFocus is put
                        ' back afterwards so the clicked node stays selected; the MN and MD
                        ' branches use the same pattern with ndTemp.
                        trvFold.SetFocusedNode(trvFold.MoveFirst())
                        Call delnodes()
                        trvFold.SetFocusedNode(ndFocus)
                    ElseIf trvFold.FocusedNode.Level = 2 Then
                        Call Childfolder(trvFold.FocusedNode(1).ToString)
                        ' When blnfloppy is set after Childfolder, the flag is cleared and focus
                        ' returns to prvnode, or to the root when there is none; the early Exit
                        ' Sub also skips the node1 update at the end.
                        If blnfloppy = True Then
                            blnfloppy = False
                            If prvnode Is Nothing Then
                                trvFold.SetFocusedNode(trvFold.FocusedNode.RootNode)
                            Else
                                trvFold.SetFocusedNode(prvnode)
                            End If
                            System.Windows.Forms.Cursor.Current = Cursors.Arrow
                            Exit Sub
                        End If
                        setimage(trvFold.FocusedNode(1).ToString, trvFold.FocusedNode.StateImageIndex)
                        trvFold.SetFocusedNode(trvFold.MoveFirst())
                        Call delnodes()
                        trvFold.SetFocusedNode(ndFocus)
                        System.Windows.Forms.Cursor.Current = Cursors.Default
                        btnUp.Enabled = True : btnHome.Enabled = True
                        ' strnamepath becomes the drive path from column 1 instead of the MC Tag.
                        strnamepath = trvFold.FocusedNode(1).ToString
                    End If
                Case "MN" ''My Network Places tag
                    mynetwork("")
                    btnUp.Enabled = True : btnNew.Enabled = False : btnHome.Enabled = True
                    setimage("My Network Places", 16) '' to set image in breadcrumb

                    ' Only the first child of the clicked node is removed here, as in the MWN and
                    ' MD branches.
                    If trvFold.FocusedNode.HasChildren Then
                        trvFold.DeleteNode(trvFold.FocusedNode.Nodes(0))
                    End If
                    Dim ndTemp As DevExpress.XtraTreeList.Nodes.TreeListNode
                    ndTemp = trvFold.FocusedNode
                    Call delnodes()
                    trvFold.SetFocusedNode(ndTemp)
                Case "MWN" ''Microsoft Windows Network tag
                    ' The top "Microsoft Windows Network" node calls micronet with True under a
                    ' breadcrumb of that name; any other MWN node calls it with False and uses its
                    ' own display text.
                    If Not trvFold.FocusedNode.GetDisplayText(0) = "Microsoft Windows Network" Then
                        Call micronet(gridList, False)
                        setimage(trvFold.FocusedNode.GetDisplayText(0), 16) 'To set image in breadcrumb
                        If trvFold.FocusedNode.HasChildren Then
                            trvFold.DeleteNode(trvFold.FocusedNode.Nodes(0))
                        End If
                        btnNew.Enabled = False : btnUp.Enabled = True
                    Else
                        btnNew.Enabled = False : btnUp.Enabled = True
                        Call micronet(gridList, True)
                        setimage("Microsoft Windows Network", 16) 'To set image in breadcrumb

                        If trvFold.FocusedNode.HasChildren Then
                            trvFold.DeleteNode(trvFold.FocusedNode.Nodes(0))
                        End If
                    End If
                Case "MD" ''Childfolders tag
                    Call Childfolder(trvFold.FocusedNode(1).ToString)
                    btnUp.Enabled = True : btnHome.Enabled = True : btnNew.Enabled = True
                    setimage(trvFold.FocusedNode.GetValue(0), trvFold.FocusedNode.StateImageIndex) 'To set image in breadcrumb
                    If trvFold.FocusedNode.HasChildren Then
                        trvFold.DeleteNode(trvFold.FocusedNode.Nodes(0))
                    End If
                    Dim ndTemp As DevExpress.XtraTreeList.Nodes.TreeListNode
                    ndTemp = trvFold.FocusedNode
                    Call delnodes()
                    trvFold.SetFocusedNode(ndTemp)

                Case Else
                    ' Nodes with other Tags are first matched by text: "Entire Network" in column
                    ' 0, then nodes whose column 2 reads "Shell", which pass their Tag to
                    ' mynetwork. All remaining nodes are handled as folder paths held in Tag and
                    ' column 1.
                    If trvFold.FocusedNode.GetDisplayText(0) = "Entire Network" Then
                        entirenetwork()
                        If trvFold.FocusedNode.HasChildren Then
                            trvFold.DeleteNode(trvFold.FocusedNode.Nodes(0))
                        End If
                        setimage("Entire Network", 8)   'To set image in breadcrumb
                        btnNew.Enabled = False : btnUp.Enabled = True
                    ElseIf trvFold.FocusedNode.GetDisplayText(2) = "Shell" Then
                        mynetwork(trvFold.FocusedNode.Tag)
                        setimage(trvFold.FocusedNode.GetDisplayText(0), trvFold.FocusedNode.StateImageIndex) 'To set image in breadcrumb
                        If trvFold.FocusedNode.HasChildren Then
                            trvFold.DeleteNode(trvFold.FocusedNode.Nodes(0))
                        End If
                        btnNew.Enabled = True : btnUp.Enabled = True
                    Else
                        Dim ndTemp As DevExpress.XtraTreeList.Nodes.TreeListNode 'Defined variable to get the focusednode
                        Dim strtarget As String
                        ndTemp = trvFold.FocusedNode
                        ' The folder node's children are cleared before Childfolder lists column
                        ' 1, and only Up is enabled here; New and Home keep their previous state.
                        ndTemp.Nodes.Clear()
                        trvFold.SetFocusedNode(ndTemp)

                        strtarget = trvFold.FocusedNode.Tag.ToString
                        ' This keeps the last path segment. "C:\Docs" gives "Docs", while
                        ' "C:\" gives "", which falls back to the column 0 value.
                        strtarget = IO.Path.GetFileName(strtarget)

                        If strtarget = "" Then
                            setimage(trvFold.FocusedNode.GetValue(0), trvFold.FocusedNode.StateImageIndex) '' to set image in breadcrumb
                        Else
                            setimage(strtarget, ndTemp.StateImageIndex) '' to set image in breadcrumb
                        End If
                        Call Childfolder(trvFold.FocusedNode(1).ToString)
                        btnUp.Enabled = True
                    End If

            End Select
            ' node1 follows the tree only when the click came after hover focusing, and clearing
            ' the flag means a later click without hovering leaves node1 alone.
            If blnfocus = True Then
                blnfocus = False
                node1 = trvFold.FocusedNode
            End If
        Catch exp As Exception
            If MainModule.Show_Error = True Then
                MessageBox.Show(exp.ToString())
            End If
        End Try
    End Sub

#End Region

End Class
