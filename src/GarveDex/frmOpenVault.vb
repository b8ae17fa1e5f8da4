' Lets the user browse a tree of drawers and folders read from a Firebird database and pick one
' item, reporting the choice through the public fields strfolid (backslash-joined ids) and
' strnamepath (backslash-joined names rooted at "Melranex"). Navigation runs through filldrawer
' for the root level and setdrawfold for a drawer or folder level. The up buttons go back one
' level. The list view lvdrfl, the drop-down tree trvFold and the image combo imgCmbdrfl are all
' redrawn from that shared path state on each step. The two path strings must grow and shrink
' together, one segment per level. OK keeps them, while Cancel or closing the form clears them.
Imports DevExpress.XtraEditors
Imports FirebirdSql.Data.Firebird
Imports System.IO

Public Class frmOpenVault
    ''' <summary>
    ''' When False, setdrawfold also appends a tree node for the level it opens. Callers set it to
    ''' False around folder navigation and back to True afterwards.
    ''' </summary>
    Public blndra As Boolean = True
    ''' <summary>
    ''' The root tree node, rebuilt by each call to filldrawer. Drawer nodes are appended under its
    ''' Id.
    ''' </summary>
    Public Node As DevExpress.XtraTreeList.Nodes.TreeListNode
    ''' <summary>
    ''' The focused tree node saved when the drop-down tree opens. Hovering moves focus in
    ''' trvFold_MouseMove, so the navigation handlers put focus back here when the focused node no
    ''' longer matches the current path.
    ''' </summary>
    Public node1 As DevExpress.XtraTreeList.Nodes.TreeListNode
    ''' <summary>
    ''' Backslash-joined ids of the open levels, for example "\" &amp; drawerId &amp; "\" &amp;
    ''' folderId. btnOk_Click strips the leading backslash, and Cancel or close sets it to Nothing.
    ''' </summary>
    Public strfolid As String
    ''' <summary>
    ''' The name path shown in txtPath, starting at "Melranex" while browsing and set to "" on
    ''' cancel.
    ''' </summary>
    Public strnamepath As String
    Private strMaxTag As String
    Public blnfile As Boolean = True
    Public folImagelist As New ImageList
    Private idx As Short = -1
    Private nidx As Integer = -1
    Dim blnMode As Boolean
    Dim blnMail As Boolean
    ''' <summary>
    ''' Set True only by btnOk_Click. The Closed handler clears the results when it is still False,
    ''' so closing the window any other way counts as a cancel.
    ''' </summary>
    Dim blnOkCancel As Boolean


    Public Sub New()
        MyBase.New()

        Application.DoEvents()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' The mode and mail flags only decide whether the OK button is labelled "Save" (both False) in
    ''' the Load handler.
    ''' </summary>
    Public Sub New(ByVal mode As Boolean, ByVal mail As Boolean)
        MyBase.New()


        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        blnMode = mode
        blnMail = mail
    End Sub

    ''' <summary>
    ''' Any exception in loading is swallowed, which leaves the form partly set up and still usable.
    ''' </summary>
    Private Sub frmOpenVault_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            Text = " " & strDPETitle
            DevExpress.LookAndFeel.UserLookAndFeel.Default.SetSkinStyle("Caramel")
            txtPath.Properties.ReadOnly = True
            ' This copies the reference rather than the list, so the drawer icons added below also
            ' land in imgFolder. Their indexes follow the images already in it, which is why
            ' drawer rows can use the "iconid" column as an image index.
            folImagelist = imgFolder
            Dim myds1 As New DataSet()
            Dim daIcons As New FbDataAdapter("select icon from drawericon", fbcon)
            daIcons.Fill(myds1)
            Dim ib As Short
            ' Rows with a NULL icon are skipped without adding a placeholder, so each later icon
            ' index shifts down by one for every NULL before it.
            For ib = 0 To myds1.Tables(0).Rows.Count - 1
                If IsDBNull(myds1.Tables(0).Rows(ib).Item("icon")) = False Then
                    Dim mybyt1() As Byte = CType(myds1.Tables(0).Rows(ib).Item("icon"), Byte())
                    Dim msIcon As New MemoryStream(mybyt1)
                    folImagelist.Images.Add(Image.FromStream(msIcon))
                End If
            Next ib

            myds1.Dispose()
            daIcons.Dispose()
            trvFold.Visible = False
            imgCmbdrfl.Properties.SmallImages = folImagelist
            imgCmbdrfl.Properties.LargeImages = folImagelist
            ' Index 1 of the combo is the "current location" slot. Every navigation step removes
            ' it and appends a new item, which lands at index 1 again only while exactly one item
            ' stays in front of it.
            imgCmbdrfl.Properties.Items.AddRange(New Object() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Melranex", "Melranex", 2)})
            imgCmbdrfl.SelectedIndex = 1
            imgCmbdrfl.Properties.ReadOnly = True
            lvdrfl.SmallImageList = folImagelist
            lvdrfl.View = View.List
            trvFold.StateImageList = folImagelist
            trvFold.SelectImageList = folImagelist
            filldrawer()
            btnUp.Enabled = False
            strnamepath = "Melranex"
            txtPath.Text = "Melranex"
            cmbFilter.SelectedIndex = 0
            ' Both flags False means the dialog picks a place to save rather than an item to open.
            If blnMode = False And blnMail = False Then
                Me.btnOk.Text = "Save"

            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Clicking anywhere outside the drop-down tree hides it. Several handlers below do the same
    ''' for their own controls.
    ''' </summary>
    Private Sub frmOpenVault_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        trvFold.Visible = False
    End Sub

    Private Sub popList_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles popList.ItemClick
        Try
            lvdrfl.BeginUpdate()
            lvdrfl.View = View.List
            lvdrfl.EndUpdate()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub popsicons_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles popSicons.ItemClick

        Try
            lvdrfl.BeginUpdate()
            lvdrfl.View = View.SmallIcon
            lvdrfl.EndUpdate()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub poplicons_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles popLicons.ItemClick
        Try
            lvdrfl.BeginUpdate()
            lvdrfl.View = View.LargeIcon
            lvdrfl.EndUpdate()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub popdetails_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles popDetails.ItemClick
        Try
            lvdrfl.BeginUpdate()
            lvdrfl.View = View.Details
            lvdrfl.EndUpdate()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the clicked item's name after the current path without committing it. strnamepath only
    ''' changes on OK or navigation.
    ''' </summary>
    Private Sub lvdrfl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvdrfl.Click
        trvFold.Visible = False

        Try
            If lvdrfl.SelectedItems.Count > 0 Then

                Dim strtag As String = lvdrfl.SelectedItems(0).Tag
                Dim strtxt As String = lvdrfl.SelectedItems(0).Text
                btnOk.Enabled = True
                txtPath.Text = strnamepath & "\" & lvdrfl.SelectedItems(0).Text


            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Double-click opens a drawer or folder. drawfolenter ignores items whose tag starts with
    ''' "FL".
    ''' </summary>
    Private Sub lvdrfl_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvdrfl.DoubleClick

        Try
            drawfolenter()
        Catch ex As Exception

        End Try

    End Sub


    Private Sub lvdrfl_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvdrfl.Enter
        trvFold.Visible = False
    End Sub
    ''' <summary>
    ''' Enter on an "FL" item acts like OK, and Enter on anything else opens it. Ctrl+A selects
    ''' every row. Backspace goes up one level, but only while btnUp is enabled (not at the root).
    ''' </summary>
    Private Sub lvdrfl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvdrfl.KeyDown
        Try

            If lvdrfl.SelectedItems.Count > 0 Then


                If e.KeyCode = Keys.Enter Then
                    If lvdrfl.SelectedItems(0).Tag.ToString.StartsWith("FL") Then
                        Call btnOk_Click(sender, e)
                    Else

                        Call drawfolenter()

                    End If

                End If
            End If
            If e.Control And e.KeyCode = Keys.A Then

                Dim i As Short
                For i = 0 To lvdrfl.Items.Count - 1
                    lvdrfl.Items(i).Selected = True
                Next
            End If
            If e.KeyCode = Keys.Back Then
                If btnUp.Enabled = True Then
                    btnUp.PerformClick()
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub



    ''' <summary>
    ''' With a selection, the item's tag and name are appended to the current path. For example,
    ''' strfolid "\D1" plus tag "F2" gives "\D1\F2", which is stored as "D1\F2". With no selection,
    ''' the currently open folder itself becomes the result, unless the dialog is at the root
    ''' (strfolid "" or "0"), in which case both results are cleared and the user is asked to pick
    ''' something.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Try
            If lvdrfl.SelectedItems.Count > 0 Then

                strfolid &= "\" & lvdrfl.SelectedItems(0).Tag
                If strfolid.StartsWith("\") Then
                    strfolid = strfolid.Substring(1)
                End If
                strnamepath = strnamepath & "\" & lvdrfl.SelectedItems(0).Text
                blnOkCancel = True
                Me.Close()
            Else
                If strfolid = "0" Or strfolid = "" Then
                    strfolid = ""
                    strnamepath = ""
                    Call XtraMessageBox.Show("Select atleast one item", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                ' strnamepath can hold a path without the root name, as built by setdrawfold for a
                ' node directly under the root. The root name is added in front so the result
                ' always starts with "Melranex".
                If Not strnamepath.StartsWith("Melranex") Then strnamepath = "Melranex" & strnamepath
                If strfolid.StartsWith("\") Then
                    strfolid = strfolid.Substring(1)
                End If
                blnOkCancel = True
                Me.Close()
            End If
            Application.DoEvents()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub barDockControlTop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles barDockControlTop.Click
        trvFold.Visible = False
    End Sub

    Private Sub barView_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles barView.ItemClick

        trvFold.Visible = False
    End Sub


    ''' <summary>
    ''' Hovering moves focus to the node under the mouse, so the node clicked in trvFold_Click is
    ''' the one under the pointer.
    ''' </summary>
    Private Sub trvFold_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trvFold.MouseMove

        Try
            If Not Me.trvFold.CalcHitInfo(New Point(e.X, e.Y)).Node Is Nothing Then
                Me.trvFold.FocusedNode = Me.trvFold.CalcHitInfo(New Point(e.X, e.Y)).Node
                Me.trvFold.FocusedNode.SelectImageIndex = -1
            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Reads the clicked node's columns (3 drawer id, 1 id path, 2 name path) before any tree
    ''' changes. It then trims stale child nodes and reloads the list for that node. The id path
    ''' decides what happens: "0" is the root, and otherwise the part before the last backslash
    ''' becomes the parent path in strfolid. setdrawfold then appends the clicked id again.
    ''' </summary>
    Private Sub trvFold_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trvFold.Click
        Try
            Dim strDrawerId As String = trvFold.FocusedNode.GetValue(3)
            Dim strIdPath As String = trvFold.FocusedNode.GetValue(1)
            Dim strNodeNamePath As String = trvFold.FocusedNode.GetValue(2)
            Dim flindx As Integer = trvFold.FocusedNode.StateImageIndex

            ' The root needs no trimming. A node with children loses its first child. Otherwise
            ' the root's first child that has children loses its first grandchild, and focus goes
            ' back to the clicked node.
            If trvFold.FocusedNode.Tag = "0" Then

            ElseIf trvFold.FocusedNode.HasChildren Then
                trvFold.DeleteNode(trvFold.FocusedNode.Nodes(0))
            Else
                Dim n As Integer
                Dim crfocNode As DevExpress.XtraTreeList.Nodes.TreeListNode = trvFold.FocusedNode
                trvFold.SetFocusedNode(trvFold.MoveFirst)

                For n = 0 To trvFold.FocusedNode.Nodes.Count - 1
                    If trvFold.FocusedNode.Nodes(n).HasChildren Then
                        trvFold.DeleteNode(trvFold.FocusedNode.Nodes(n).Nodes(0))
                        Exit For
                    End If
                Next n
                trvFold.SetFocusedNode(crfocNode)

            End If

            lvdrfl.Clear()

            ' The root was clicked, so the tree and list are rebuilt from scratch and both path
            ' strings go back to their root values.
            If strIdPath = "0" Then
                trvFold.ClearNodes()
                filldrawer()
                strnamepath = "Melranex"
                strfolid = ""

                imgCmbdrfl.Properties.Items.RemoveAt(1)
                imgCmbdrfl.Properties.Items.AddRange(New Object() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Melranex", "Melranex", 2)})
                imgCmbdrfl.SelectedIndex = 1
                btnUp.Enabled = False

            ElseIf "\" & strIdPath = strfolid Then
                btnOk.Enabled = True
            Else
                strnamepath = "Melranex"
                ' For an id path "\D1\F2" this keeps "\D1" as strfolid and takes "F2" as the
                ' folder id. The same cut on the name path gives the folder name.
                strfolid = strIdPath.Substring(0, strIdPath.LastIndexOf("\"))
                Dim strFolderId As String = strIdPath.Substring(strIdPath.LastIndexOf("\") + 1)
                Dim strFolderName As String = strNodeNamePath.Substring(strNodeNamePath.LastIndexOf("\") + 1)
                ' With VB's = operator a string equals Nothing when it is Nothing or empty, so
                ' folders (no drawer id in column 3) take this branch.
                If strDrawerId = Nothing Then
                    blndra = False
                    setdrawfold(strFolderId, strFolderName)
                    blndra = True
                    imgCmbdrfl.Properties.Items.RemoveAt(1)
                    imgCmbdrfl.Properties.Items.AddRange(New Object() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem(strFolderName, strFolderName, flindx)})
                    imgCmbdrfl.SelectedIndex = 1

                    btnOk.Enabled = True
                    ' setdrawfold appended and focused a new node for this folder, and that node
                    ' is deleted here. The clicked node keeps the focus, and strnamepath is
                    ' replaced by the node's own stored name path, which undoes the "Melranex"
                    ' prefix added just above.
                    Dim curNode As DevExpress.XtraTreeList.Nodes.TreeListNode = trvFold.FocusedNode
                    trvFold.DeleteNode(trvFold.FocusedNode)
                    trvFold.SetFocusedNode(curNode)
                    strnamepath = strNodeNamePath
                Else
                    blndra = True
                    setdrawfold(strFolderId, strFolderName, strDrawerId)
                    imgCmbdrfl.Properties.Items.RemoveAt(1)
                    imgCmbdrfl.Properties.Items.AddRange(New Object() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem(strFolderName, strFolderName, flindx)})
                    imgCmbdrfl.SelectedIndex = 1
                    If trvFold.FocusedNode.HasChildren = True Then
                        Dim j As Integer
                        ' Children are deleted from the last index down so the remaining indexes
                        ' stay valid while the collection shrinks.
                        For j = trvFold.FocusedNode.Nodes.Count - 1 To 0 Step -1
                            trvFold.DeleteNode(trvFold.FocusedNode.Nodes(j))
                        Next
                    End If

                End If
                btnOk.Enabled = True
            End If

            txtPath.Text = strnamepath
            trvFold.Visible = False
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Opens the selected list item as the next level. It first puts tree focus back on node1 if
    ''' hovering moved it away from the node that matches the last segment of strnamepath, because
    ''' setdrawfold appends its node under the focused node.
    ''' </summary>
    Private Sub drawfolenter()
        Try
            trvFold.Visible = False
            If lvdrfl.SelectedItems.Count > 0 Then

                Dim strtag As String = lvdrfl.SelectedItems(0).Tag
                Dim strtxt As String = lvdrfl.SelectedItems(0).Text
                Dim fl As Short = lvdrfl.SelectedItems(0).ImageIndex


                If strnamepath <> Nothing Then
                    If trvFold.FocusedNode.GetDisplayText(0).ToString = strnamepath.Substring(strnamepath.LastIndexOf("\") + 1) Then
                    Else
                        trvFold.FocusedNode = node1
                    End If
                Else
                    If node1 Is Nothing = False Then

                        trvFold.FocusedNode = node1
                    End If

                End If
                If strtag.StartsWith("FL") Then
                    Exit Sub
                Else

                    ' Only rows added by filldrawer carry five sub-items (name, description, size,
                    ' created, drawer id), so five means a drawer. Rows from setdrawfold have four
                    ' and are folders.
                    If lvdrfl.SelectedItems(0).SubItems.Count = 5 Then
                        Dim strDrawerId As String = lvdrfl.SelectedItems(0).SubItems(4).Text
                        setdrawfold(strtag, strtxt, strDrawerId)
                        Dim i As Integer
                        ' After a drawer opens, focus moves to the tree child with the same
                        ' display name so later steps start from the drawer's node.
                        For i = 0 To trvFold.FocusedNode.Nodes.Count - 1
                            If strtxt = trvFold.FocusedNode.Nodes(i).GetDisplayText(0) Then
                                trvFold.SetFocusedNode(trvFold.FocusedNode.Nodes(i))
                                Exit For

                            End If

                        Next
                        imgCmbdrfl.Properties.Items.RemoveAt(1)
                        imgCmbdrfl.Properties.Items.AddRange(New Object() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem(strtxt, strtxt, fl)})
                        imgCmbdrfl.SelectedIndex = 1
                    Else
                        ' For folders, blndra False makes setdrawfold add a tree node for the
                        ' folder and focus it.
                        blndra = False
                        setdrawfold(strtag, strtxt)
                        imgCmbdrfl.Properties.Items.RemoveAt(1)
                        imgCmbdrfl.Properties.Items.AddRange(New Object() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem(strtxt, strtxt, fl)})
                        imgCmbdrfl.SelectedIndex = 1
                        blndra = True
                    End If
                End If

            End If
            txtPath.Text = strnamepath
        Catch ex As Exception

        End Try

    End Sub
    Private Sub filldrawer()
        Try

            lvdrfl.Clear()
            trvFold.BeginUnboundLoad()
            ' The root node has Tag "0", column 1 "0" and column 2 "Melranex". Other handlers
            ' recognise the root by these values. Node columns are: 0 the shown name, 1 the
            ' backslash-joined id path, 2 the name path, and 3 result column 0 for drawers.
            Node = trvFold.AppendNode(New Object() {"Melranex"}, -1, -1, -1, 2)
            Node.Tag = "0"
            Node(1) = "0"
            Node(2) = "Melranex"
            trvFold.SetFocusedNode(Node)
            trvFold.EndUnboundLoad()

            Dim cmd As New FbCommand
            With cmd
                .CommandText = "SELECTDRFL"
                .CommandType = CommandType.StoredProcedure
                .Connection = fbcon
                .Parameters.Add("@INTID", 4)

                .Parameters.Add("@FLID", FbDbType.Array)

            End With
            Dim dr As FbDataReader
            dr = cmd.ExecuteReader

            While dr.Read

                ' Rows whose column 1 equals this literal are left out of both the list and the
                ' tree.
                If dr.Item(1) <> "DR00000001" Then
                    Dim item As New ListViewItem(dr.Item(1).ToString)

                    item.ImageIndex = dr.Item("iconid")
                    ' The list row and the tree node both carry result column 3 as their tag. The
                    ' node's id path is "\" plus that value, and its name path is the bare name
                    ' with no leading backslash.
                    item.Tag = dr.Item(3).ToString
                    item.SubItems.Add(dr.Item(4))
                    item.SubItems.Add("")
                    item.SubItems.Add(dr.Item(5).ToString)
                    ' The fifth sub-item holds result column 0, the drawer id that drawfolenter
                    ' passes on to setdrawfold. It is not shown because only four columns are
                    ' created below.
                    item.SubItems.Add(dr.Item(0).ToString)
                    lvdrfl.Items.Add(item)

                    Dim nde As DevExpress.XtraTreeList.Nodes.TreeListNode
                    nde = trvFold.AppendNode(New Object() {dr.Item(1).ToString}, Node.Id, -1, -1, dr.Item("iconid"))


                    nde.Tag = dr.Item(3).ToString
                    nde(1) = "\" & dr.Item(3).ToString
                    nde(2) = dr.Item(1).ToString
                    nde(3) = dr.Item(0).ToString
                End If

            End While
            dr.Close()
            cmd.Dispose()
            ' Clearing the ListView earlier also removed its columns, so the four headers are
            ' added again after the rows.
            lvdrfl.Columns.Clear()
            lvdrfl.Columns.Add("Name", 150, HorizontalAlignment.Left)
            lvdrfl.Columns.Add("Description", 150, HorizontalAlignment.Left)
            lvdrfl.Columns.Add("Size", 75, HorizontalAlignment.Right)
            lvdrfl.Columns.Add("Created", 150, HorizontalAlignment.Left)
            btnOk.Enabled = False
        Catch ex As Exception

        End Try

    End Sub

    Private Function setdrawfold(ByVal flid As String, ByVal flname As String, _
        Optional ByVal drid As String = Nothing)

        Try
            Dim cmd As New FbCommand("SELECTDRFL", fbcon)

            With cmd
                .CommandType = CommandType.StoredProcedure


                If drid = Nothing Then
                    .Parameters.Add("@INTID", 2)
                    .Parameters.Add("@FLID", flid)
                Else
                    .Parameters.Add("@INTID", 3)
                    .Parameters.Add("@FLID", drid)
                    btnUp.Enabled = False
                End If
            End With
            Dim dr As FbDataReader
            dr = cmd.ExecuteReader
            strfolid = strfolid & "\" & flid
            strnamepath = strnamepath & "\" & flname
            If blndra = False Then
                Dim nde As DevExpress.XtraTreeList.Nodes.TreeListNode
                nde = trvFold.AppendNode(New Object() {flname}, trvFold.FocusedNode.Id, -1, -1, 1)
                nde.Tag = flid
                ' When the focused node is not the root, the new node's id and name paths extend
                ' its parent's. Under the root they start from a bare backslash, which btnOk_Click
                ' later fixes by adding "Melranex" in front.
                If StrComp(trvFold.FocusedNode.Tag, 0, CompareMethod.Text) <> 0 Then
                    nde(1) = trvFold.FocusedNode(1) & "\" & nde.Tag
                    nde(2) = trvFold.FocusedNode(2) & "\" & flname

                Else
                    nde(1) = "\" & nde.Tag
                    nde(2) = "\" & flname
                    nde(3) = drid
                End If
                trvFold.SetFocusedNode(nde)

            End If
            lvdrfl.Clear()

            While dr.Read
                Dim item As New ListViewItem(dr.Item(1).ToString)
                ' Every child row gets image 0 and is tagged with result column 0. These rows have
                ' four sub-items, which drawfolenter uses to tell them apart from drawer rows.
                item.ImageIndex = 0
                item.Tag = dr.Item(0).ToString
                item.SubItems.Add(dr.Item(4).ToString)
                item.SubItems.Add("")
                item.SubItems.Add(dr.Item(5).ToString)
                lvdrfl.Items.Add(item)

            End While

            ' Any level opened here can be left, so Up is enabled, even after the drawer case
            ' disabled it above.
            btnUp.Enabled = True
            dr.Close()
            cmd.Dispose()
            If blnfile = True Then

            End If
            lvdrfl.Columns.Clear()
            lvdrfl.Columns.Add("Name", 150, HorizontalAlignment.Left)
            lvdrfl.Columns.Add("Description", 150, HorizontalAlignment.Left)
            lvdrfl.Columns.Add("Size", 75, HorizontalAlignment.Right)
            lvdrfl.Columns.Add("Created", 150, HorizontalAlignment.Left)

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Toggles the drop-down tree. On opening it expands every node and remembers the focused node
    ''' in node1 so focus can be put back after hovering.
    ''' </summary>
    Private Sub cmbSelectOpen_ButtonPressed(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles cmbSelectOpen.ButtonPressed
        Try
            If trvFold.Visible = False Then
                trvFold.Visible = True
                trvFold.ExpandAll()
                node1 = trvFold.FocusedNode
                trvFold.Select()
                Exit Sub
            End If

            trvFold.Visible = False
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Goes up one level using SELECTDRFL1. slash is the position of the last backslash in
    ''' strfolid. A value of 0 means only one level ("\D1") is open, so the root is rebuilt.
    ''' Otherwise the 10 characters before that backslash are taken as the parent id. For
    ''' "\D000000001\F000000002", slash is 11 and Substring(1, 10) gives "D000000001".
    ''' </summary>
    Private Sub barUp_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles barUp.ItemClick

        trvFold.Visible = False
        Try
            Dim focusedAttributeDrid As String
            ' Enabled at the start and disabled again only when the root is reached below.
            barUp.Enabled = True

            Dim cmd As New FbCommand("SELECTDRFL1", fbcon)
            Dim slash As Integer
            slash = strfolid.LastIndexOf("\")
            If strnamepath <> Nothing Then
                If trvFold.FocusedNode.GetDisplayText(0).ToString = strnamepath.Substring(strnamepath.LastIndexOf("\") + 1) Then
                Else
                    trvFold.FocusedNode = node1
                End If
            Else
                If node1 Is Nothing = False Then
                    trvFold.FocusedNode = node1
                End If
            End If
            With cmd
                .CommandType = CommandType.StoredProcedure

                If slash = 0 Then
                    .Parameters.Add("@INTID", 1)

                    .Parameters.Add("@FLID", "0")


                    strfolid = strfolid.Substring(0, strfolid.LastIndexOf("\"))
                    strnamepath = strnamepath.Substring(0, strnamepath.LastIndexOf("\"))
                    focusedAttributeDrid = trvFold.FocusedNode.GetValue(3)
                    trvFold.DeleteNode(trvFold.FocusedNode)
                Else
                    .Parameters.Add("@INTID", 2)
                    ' This takes exactly ten characters, so it only finds the parent id when that
                    ' id is ten characters long.
                    .Parameters.Add("@FLID", strfolid.Substring(slash - 10, 10))
                    strfolid = strfolid.Substring(0, strfolid.LastIndexOf("\"))
                    strnamepath = strnamepath.Substring(0, strnamepath.LastIndexOf("\"))

                    Dim Acurrnode As DevExpress.XtraTreeList.Nodes.TreeListNode
                    Acurrnode = trvFold.FocusedNode
                    ' Focus moves to the parent before the current node is deleted, so FocusedNode
                    ' stays valid for the list and label updates below.
                    trvFold.SetFocusedNode(trvFold.FocusedNode.ParentNode)
                    trvFold.DeleteNode(Acurrnode)
                End If


            End With
            Dim dr As FbDataReader
            dr = cmd.ExecuteReader

            lvdrfl.Clear()
            ' At the top level the reader's rows are not used. The root view comes from filldrawer
            ' instead.
            If slash = 0 Then
                dr.Close()
                cmd.Dispose()
                trvFold.ClearNodes()
                filldrawer()
                barUp.Enabled = False
            Else
                While dr.Read
                    Dim item1 As New ListViewItem(dr.Item(1).ToString)
                    ' slash is never 0 inside this loop, so each row takes the second branch and
                    ' gets image 1.
                    If slash = 0 Then
                        item1.ImageIndex = 0
                    Else
                        item1.ImageIndex = 1
                        item1.Tag = dr.Item(0).ToString
                        item1.SubItems.Add(dr.Item(4).ToString)
                        item1.SubItems.Add("")
                        item1.SubItems.Add(dr.Item(5).ToString)

                        lvdrfl.Items.Add(item1)

                    End If


                End While
                dr.Close()
                cmd.Dispose()
                If blnfile = True Then

                End If
            End If
            lvdrfl.Columns.Clear()
            lvdrfl.Columns.Add("Name", 125, HorizontalAlignment.Left)
            lvdrfl.Columns.Add("Description", 125, HorizontalAlignment.Left)
            lvdrfl.Columns.Add("Size", 75, HorizontalAlignment.Right)
            lvdrfl.Columns.Add("Created", 150, HorizontalAlignment.Left)

            ' Each of the three branches below replaces the first entry of lbxctrl with the
            ' focused node's name and state image.
            If trvFold.FocusedNode.Tag.ToString.StartsWith("0") Then
                lbxctrl.Items.RemoveAt(0)
                lbxctrl.Items.Add(trvFold.FocusedNode.GetValue(0), trvFold.FocusedNode.StateImageIndex)
            ElseIf trvFold.FocusedNode(1).ToString.LastIndexOf("\") = 0 Then
                lbxctrl.Items.RemoveAt(0)
                lbxctrl.Items.Add(trvFold.FocusedNode.GetValue(0), trvFold.FocusedNode.StateImageIndex)
            Else
                lbxctrl.Items.RemoveAt(0)
                lbxctrl.Items.Add(trvFold.FocusedNode.GetValue(0), trvFold.FocusedNode.StateImageIndex)

            End If
            txtPath.Text = strnamepath


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Toggles the drop-down tree without saving node1, unlike the combo handlers.
    ''' </summary>
    Private Sub lbxctrl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbxctrl.Click
        Try


            If trvFold.Visible = False Then
                trvFold.Visible = True

            Else
                trvFold.Visible = False
            End If
            trvFold.ExpandAll()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPath.Click
        trvFold.Visible = False
    End Sub

    Private Sub barcmbItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles barcmbItem.ItemClick

        trvFold.Visible = False
    End Sub

    Private Sub barListitem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles barListitem.ItemClick

        trvFold.Visible = False
    End Sub

    ''' <summary>
    ''' Sets both results to empty values and leaves blnOkCancel False, so the Closed handler treats
    ''' this as a cancel.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        blnOkCancel = False
        strnamepath = ""
        strfolid = Nothing
        Me.Close()
    End Sub



    ''' <summary>
    ''' Same one-level-up logic as barUp_ItemClick, but it uses SELECTDRFL and refreshes the combo's
    ''' location slot instead of lbxctrl. slash 0 returns to the root through filldrawer. Otherwise
    ''' the ten characters before the last backslash give the parent id, and the last segment is cut
    ''' from both strfolid and strnamepath.
    ''' </summary>
    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        trvFold.Visible = False
        Try
            Dim focusdrid As String
            btnUp.Enabled = True
            Dim cmd As New FbCommand("SELECTDRFL", fbcon)
            Dim slash As Integer
            slash = strfolid.LastIndexOf("\")

            If strnamepath <> Nothing Then
                If trvFold.FocusedNode.GetDisplayText(0).ToString = strnamepath.Substring(strnamepath.LastIndexOf("\") + 1) Then
                Else
                    trvFold.FocusedNode = node1
                End If
            Else
                If node1 Is Nothing = False Then
                    trvFold.FocusedNode = node1
                End If
            End If
            With cmd
                .CommandType = CommandType.StoredProcedure
                ' A slash of -1 (strfolid empty, at the root) makes the Substring below throw. The
                ' empty Catch then ends the handler with nothing changed. btnUp is normally
                ' disabled at the root, which keeps Backspace from getting here.
                If slash = 0 Then

                    .Parameters.Add("@INTID", 1)

                    .Parameters.Add("@FLID", "0")

                    strfolid = strfolid.Substring(0, strfolid.LastIndexOf("\"))
                    strnamepath = strnamepath.Substring(0, strnamepath.LastIndexOf("\"))
                    focusdrid = trvFold.FocusedNode.GetValue(3)
                    trvFold.DeleteNode(trvFold.FocusedNode)

                Else

                    .Parameters.Add("@INTID", 2)
                    ' For strfolid "\D000000001\F000000002" this passes "D000000001" and leaves
                    ' "\D000000001" as strfolid.
                    .Parameters.Add("@FLID", strfolid.Substring(slash - 10, 10))
                    strfolid = strfolid.Substring(0, strfolid.LastIndexOf("\"))
                    strnamepath = strnamepath.Substring(0, strnamepath.LastIndexOf("\"))

                    Dim currnode As DevExpress.XtraTreeList.Nodes.TreeListNode
                    currnode = trvFold.FocusedNode
                    trvFold.SetFocusedNode(trvFold.FocusedNode.ParentNode)
                    trvFold.DeleteNode(currnode)

                End If
            End With
            Dim dr As FbDataReader
            dr = cmd.ExecuteReader

            lvdrfl.Clear()
            If slash = 0 Then
                dr.Close()
                cmd.Dispose()
                trvFold.ClearNodes()
                filldrawer()
                btnUp.Enabled = False

            Else

                While dr.Read
                    Dim item1 As New ListViewItem(dr.Item(1).ToString)
                    If slash = 0 Then
                        item1.ImageIndex = 0

                    Else
                        item1.ImageIndex = 1
                        item1.Tag = dr.Item(0).ToString
                        item1.SubItems.Add(dr.Item(4).ToString)
                        item1.SubItems.Add("")
                        item1.SubItems.Add(dr.Item(5).ToString)


                        lvdrfl.Items.Add(item1)

                    End If
                End While
                dr.Close()
                cmd.Dispose()
                If blnfile = True Then

                End If
                ' The headers are added without clearing first. lvdrfl.Clear above already removed
                ' the old columns, so the four are not doubled.
                lvdrfl.Columns.Add("Name", 150, HorizontalAlignment.Left)
                lvdrfl.Columns.Add("Description", 150, HorizontalAlignment.Left)
                lvdrfl.Columns.Add("Size", 75, HorizontalAlignment.Right)
                lvdrfl.Columns.Add("Created", 150, HorizontalAlignment.Left)
            End If

            ' The combo's location slot shows the node now focused, which is the parent after the
            ' deletion above or the root after filldrawer.
            imgCmbdrfl.Properties.Items.RemoveAt(1)
            imgCmbdrfl.Properties.Items.AddRange(New Object() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem(trvFold.FocusedNode.GetValue(0), trvFold.FocusedNode.GetValue(0), trvFold.FocusedNode.StateImageIndex)})
            imgCmbdrfl.SelectedIndex = 1
            txtPath.Text = strnamepath
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Returns to the root. The tree and list are rebuilt, Up is disabled and both path strings go
    ''' back to their root values.
    ''' </summary>
    Private Sub btnHome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHome.Click

        Try
            trvFold.ClearNodes()
            filldrawer()
            btnUp.Enabled = False

            imgCmbdrfl.Properties.Items.RemoveAt(1)
            imgCmbdrfl.Properties.Items.AddRange(New Object() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem(trvFold.FocusedNode.GetValue(0), trvFold.FocusedNode.GetValue(0), trvFold.FocusedNode.StateImageIndex)})
            imgCmbdrfl.SelectedIndex = 1
            strnamepath = "Melranex"
            txtPath.Text = "Melranex"
            strfolid = ""
        Catch ex As Exception

        End Try


    End Sub

    Private Sub imgCmbdrfl_ButtonPressed(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles imgCmbdrfl.ButtonPressed

    End Sub



    Private Sub btnList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnList.Click

        Try
            lvdrfl.BeginUpdate()
            lvdrfl.View = View.List
            lvdrfl.EndUpdate()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnDet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDet.Click
        Try
            lvdrfl.BeginUpdate()
            lvdrfl.View = View.Details
            lvdrfl.EndUpdate()
        Catch ex As Exception

        End Try


    End Sub

    Private Sub cmbFilter_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFilter.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Same toggle as cmbSelectOpen_ButtonPressed, for clicks on the combo itself.
    ''' </summary>
    Private Sub imgCmbdrfl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles imgCmbdrfl.Click
        Try
            If trvFold.Visible = False Then
                trvFold.Visible = True
                trvFold.ExpandAll()
                node1 = trvFold.FocusedNode
                trvFold.Select()
                Exit Sub
            End If

            trvFold.Visible = False
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Runs however the form closes. Unless OK set blnOkCancel, the results are cleared so a
    ''' half-browsed path is never left in the public fields.
    ''' </summary>
    Private Sub frmOpenVault_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Try
            If blnOkCancel = False Then
                strnamepath = ""
                strfolid = Nothing

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A selection always enables OK. With nothing selected it is disabled only at the root. Inside
    ''' a drawer or folder, OK stays enabled so the open level itself can be chosen.
    ''' </summary>
    Private Sub lvdrfl_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvdrfl.MouseUp
        If lvdrfl.SelectedItems.Count > 0 Then
            btnOk.Enabled = True
        Else
            If trvFold.FocusedNode.Tag = "0" Then
                btnOk.Enabled = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sorts ListView rows by one sub-item column in a fixed direction. Column 2 (Size) is compared
    ''' as a number and other columns as text.
    ''' </summary>
    Public Class ListViewComparer
        Implements IComparer

        Private m_ColumnNumber As Integer
        Private m_SortOrder As SortOrder

        Public Sub New(ByVal column_number As Integer, _
            ByVal sort_order As SortOrder)
            m_ColumnNumber = column_number
            m_SortOrder = sort_order
        End Sub

        ' Compare the items in the appropriate column
        ' for objects x and y.
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            ' A missing sub-item is treated as empty text. If anything throws, the function ends
            ' without a Return and yields 0, so the two rows count as equal.
            Dim item_x As ListViewItem = DirectCast(x, ListViewItem)
            Dim item_y As ListViewItem = DirectCast(y, ListViewItem)
            Dim string_x As String
            Dim string_y As String

            ' Get the sub-item values.
            Try

                If item_x.SubItems.Count <= m_ColumnNumber Then
                    string_x = ""
                Else
                    string_x = item_x.SubItems(m_ColumnNumber).Text
                End If

                If item_y.SubItems.Count <= m_ColumnNumber Then
                    string_y = ""
                Else
                    string_y = item_y.SubItems(m_ColumnNumber).Text
                End If
                ' In the Size column, text ending in " KB" has the unit cut off before
                ' comparing, so "120 KB" becomes "120". Other text is left as it is.
                If m_ColumnNumber = 2 AndAlso string_x.EndsWith(" KB") Then
                    string_x = item_x.SubItems(m_ColumnNumber).Text.Substring(0, item_x.SubItems(m_ColumnNumber).Text.Length - 3)
                End If
                If m_ColumnNumber = 2 AndAlso string_y.EndsWith(" KB") Then
                    string_y = item_y.SubItems(m_ColumnNumber).Text.Substring(0, item_y.SubItems(m_ColumnNumber).Text.Length - 3)
                End If
                ' Compare them.
                If m_SortOrder = SortOrder.Ascending Then
                    If m_ColumnNumber = 2 Then
                        Return Comparer.Default.Compare(Val(string_x), Val(string_y))
                    Else
                        Return String.Compare(string_x, string_y)
                    End If

                Else
                    If m_ColumnNumber = 2 Then
                        Return Comparer.Default.Compare(Val(string_y), Val(string_x))
                    Else
                        Return String.Compare(string_y, string_x)
                    End If

                End If
            Catch ex As Exception

            End Try
        End Function
    End Class
    ' The ColumnClick event handler.
    Private Sub lvdrfl_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvdrfl.ColumnClick
        ' Get the new sorting column.
        Dim new_sorting_column As ColumnHeader = lvdrfl.Columns(e.Column)

        ' Figure out the new sorting order.
        Dim sort_order As System.Windows.Forms.SortOrder
        ' The sort direction is stored in the header text itself. "> " means ascending and "< "
        ' means descending. A second click on the same column reads that prefix and flips it, and
        ' the old header always loses its two-character prefix before the new one is marked.
        If m_SortingColumn Is Nothing Then
            ' New column. Sort ascending.
            sort_order = System.Windows.Forms.SortOrder.Ascending
        Else
            ' See if this is the same column.
            If new_sorting_column.Equals(m_SortingColumn) Then
                ' Same column. Switch the sort order.

                If m_SortingColumn.Text.StartsWith("> ") Then
                    sort_order = System.Windows.Forms.SortOrder.Descending
                Else
                    sort_order = System.Windows.Forms.SortOrder.Ascending
                End If
            Else
                ' New column. Sort ascending.
                sort_order = System.Windows.Forms.SortOrder.Ascending
            End If

            ' Remove the old sort indicator.
            m_SortingColumn.Text = _
                m_SortingColumn.Text.Substring(2)
        End If


        ' Display the new sort order.
        m_SortingColumn = new_sorting_column
        If sort_order = System.Windows.Forms.SortOrder.Ascending Then
            m_SortingColumn.Text = "> " & m_SortingColumn.Text
        Else
            m_SortingColumn.Text = "< " & m_SortingColumn.Text
        End If

        ' Create a comparer.
        lvdrfl.ListViewItemSorter = New ListViewComparer(e.Column, sort_order)

        ' Sort.
        lvdrfl.Sort()
    End Sub

    ''' <summary>
    ''' The header that currently carries the "&gt; " or "&lt; " marker, or Nothing before the first
    ''' column click.
    ''' </summary>
    Private m_SortingColumn As ColumnHeader



    ''' <summary>
    ''' Same rule as lvdrfl_MouseUp, applied after keyboard selection changes.
    ''' </summary>
    Private Sub lvdrfl_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvdrfl.KeyUp
        If lvdrfl.SelectedItems.Count > 0 Then
            btnOk.Enabled = True
        Else
            If trvFold.FocusedNode.Tag = "0" Then
                btnOk.Enabled = False
            End If
        End If
    End Sub
End Class
