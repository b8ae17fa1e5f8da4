' Drives the form's file list view: view-mode buttons, the folder-tree dropdown, right-click shell
' context menus, network listings and column sorting. lvrefresh takes a node tag and refills the
' list from the tree, drives, the Personal folder, a shell namespace or a plain path. Each listing
' routine clears the list view, which also removes its columns, so it adds its own headers again.
' After a click or key press, btnOk is re-evaluated from the selected items' tags ("MC", "MN",
' "EN") and their Type column. Column clicks keep the sort column in m_SortingColumn and mark it
' with a "> " or "< " text prefix, which the next click reads back to flip the direction.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Partial Public Class frmOpenDesk
    Inherits DevExpress.XtraEditors.XtraForm


    ''' <summary>
    ''' Switches the list to List mode; BeginUpdate and EndUpdate hold off repainting until the
    ''' change is done.
    ''' </summary>
    Private Sub btnList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnList.Click
        Try
            lvdrfl.BeginUpdate()
            lvdrfl.View = View.List
            lvdrfl.EndUpdate()
        Catch ex As Exception
            ' Exceptions in these handlers are shown only when Show_Error is set; otherwise they
            ' are swallowed and the handler just returns.
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub btnDet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDet.Click
        Try
            lvdrfl.BeginUpdate()
            lvdrfl.View = View.Details
            lvdrfl.EndUpdate()
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the folder tree that drops down under the image combo; ExpandAll runs on every
    ''' click, whether the tree is being shown or hidden.
    ''' </summary>
    Private Sub imgCmbdrfl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imgCmbdrfl.Click
        Try

            If trvFold.Visible = False Then
                trvFold.Visible = True
            Else
                trvFold.Visible = False
            End If
            trvFold.ExpandAll()
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' A right click builds the path array for the shell context menu and then reloads the list.
    ''' The btnOk check further down runs for every mouse button.
    ''' </summary>
    Private Sub lvdrfl_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvdrfl.MouseUp
        Try


            If e.Button = MouseButtons.Right Then

                Dim intcnt As Short = 0

                Dim boa As Boolean = False

                Dim strcmd() As String
                ' With one item selected, the pseudo-tags are translated: "MC" and "MN" become
                ' shell namespace strings, and "MD" becomes the user's Personal folder path. Any
                ' other tag is passed on unchanged.
                If lvdrfl.SelectedItems.Count = 1 Then
                    ReDim strcmd(0)
                    strcmd(0) = lvdrfl.SelectedItems(0).Tag.ToString
                    Select Case strcmd(0)
                        Case "MC"
                            strcmd(0) = "::{20D04FE0-3AEA-1069-A2D8-08002B30309D}"
                        Case "MN"
                            strcmd(0) = "::{208D2C60-3AEA-1069-A2D7-08002B30309D}"
                        Case "MD"
                            strcmd(0) = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                    End Select
                ElseIf lvdrfl.SelectedItems.Count > 1 Then
                    ' With several items selected, each tag is copied as it is, so pseudo-tags are
                    ' not translated here. intcnt and intcount rise together, so both always index
                    ' the same slot.
                    ReDim strcmd(lvdrfl.SelectedItems.Count - 1)

                    For intcount As Short = 0 To lvdrfl.SelectedItems.Count - 1

                        strcmd(intcnt) = lvdrfl.SelectedItems(intcount).Tag.ToString

                        intcnt += 1
                    Next
                End If
                ' strcmd stays Nothing when nothing is selected, and then no menu is shown.
                If Not strcmd Is Nothing Then


                    Dim shellcontext As New DVShellContext.ShellContextClass
                    ' The click position is converted from pixels to twips before it is passed,
                    ' together with the list view's window handle, to the shell context menu.
                    shellcontext.ShellContextMenu(strcmd, Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsX(e.X), Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(e.Y), lvdrfl.Handle.ToInt64, False, False, "LICENSE-KEY-PLACEHOLDER")
                    ' After the menu call returns, the list is rebuilt from the focused tree
                    ' node's tag.
                    lvrefresh(trvFold.FocusedNode.Tag.ToString)
                    shellcontext = Nothing
                End If
            End If

            ' btnOk is disabled at the first selected item that is a pseudo-entry (MC, MN, EN), or
            ' that has more than four sub-items and a Type column of "Folder Shortcut" or empty.
            ' This handler never enables it again.
            If lvdrfl.SelectedItems.Count > 0 Then
                For intcot As Integer = 0 To lvdrfl.SelectedItems.Count - 1
                    If lvdrfl.SelectedItems(intcot).Tag = "MC" Or lvdrfl.SelectedItems(intcot).Tag = "MN" Or lvdrfl.SelectedItems(intcot).Tag = "EN" Then
                        btnOk.Enabled = False
                        Exit For
                    ElseIf lvdrfl.SelectedItems(intcot).SubItems.Count > 4 Then
                        If lvdrfl.SelectedItems(intcot).SubItems(2).Text = "Folder Shortcut" Or lvdrfl.SelectedItems(intcot).SubItems(2).Text = "" Then
                            btnOk.Enabled = False
                            Exit For
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' "DT" rebuilds the tree from scratch and lists the desktop, and "MC" lists the drives. "MN"
    ''' and "MWN" leave the list as it is. Any other tag is treated as a folder path, unless the
    ''' focused node's caption is "Entire Network" or its third column reads "Shell"; in that case
    ''' the node's tag is opened as a shell namespace.
    ''' </summary>
    Private Sub lvrefresh(ByVal strntag As String)
        Try
            Select Case strntag
                Case "DT"
                    trvFold.ClearNodes()
                    initsystem()
                    deskfolder()
                    btnHome.Enabled = False
                    btnNew.Enabled = True
                Case "MC"
                    fillmycomputer()
                Case "MN"
                Case "MWN"
                Case "MD"
                    Childfolder(Environment.GetFolderPath(Environment.SpecialFolder.Personal))
                Case Else
                    If trvFold.FocusedNode.GetDisplayText(0) = "Entire Network" Then
                        entirenetwork()

                    ElseIf trvFold.FocusedNode.GetDisplayText(2) = "Shell" Then
                        mynetwork(trvFold.FocusedNode.Tag)
                    Else
                        Childfolder(strntag)
                    End If
            End Select

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Lists a shell namespace folder in two passes, folders first and then files, so folders come
    ''' before files until the user sorts. An empty strnet opens the network root. Items whose path
    ''' contains "::" are skipped in both passes.
    ''' </summary>
    Private Sub mynetwork(Optional ByVal strnet As String = "")
        Dim blnfile As Boolean
        Dim shell As New Shell32.Shell

        Dim myfold As Shell32.Folder
        Dim fi As Shell32.FolderItem
        Dim lvitems As ListViewItem
        Dim fileitem As Shell32.FolderItem
        Dim lvfiles As ListViewItem
        Dim KBytes As Integer
        Try
            lvdrfl.Clear()
            If strnet = "" Then
                myfold = shell.NameSpace(Shell32.ShellSpecialFolderConstants.ssfNETWORK)
            Else
                myfold = shell.NameSpace(strnet)
            End If

            ' If the namespace cannot be opened, a message names the focused node and the list is
            ' left empty.
            If myfold Is Nothing Then
                XtraMessageBox.Show(Message("A78") & "'" & trvFold.FocusedNode(1) & "'.", strDPETitle, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation)
                Exit Sub
            End If


            For Each fi In myfold.Items


                If fi.IsFolder AndAlso InStr(fi.Path, "::", CompareMethod.Text) = 0 Then
                    lvitems = New ListViewItem(fi.Name)

                    ' The tag and image of a folder row depend on its name, and for ordinary
                    ' entries also on the focused tree node and the node visible just above it.
                    Select Case fi.Name
                        Case "Entire Network"
                            lvitems.Tag = "EN"
                            lvitems.ImageIndex = 8
                        Case "Computers Near Me"
                            lvitems.Tag = fi.Path
                            lvitems.ImageIndex = 11
                        Case Else
                            lvitems.Tag = fi.Path
                            Select Case trvFold.FocusedNode.GetDisplayText(0)
                                Case "Computers Near Me"
                                    lvitems.ImageIndex = 5
                                Case Else
                                    If trvFold.FocusedNode.PrevVisibleNode Is Nothing Then
                                        lvitems.ImageIndex = 16
                                    ElseIf trvFold.FocusedNode.PrevVisibleNode.GetDisplayText(0) = "Computers Near Me" Then
                                        lvitems.ImageIndex = 16
                                    ElseIf trvFold.FocusedNode.PrevVisibleNode.Tag = "MWN" Then
                                        lvitems.ImageIndex = 16
                                    ElseIf trvFold.FocusedNode.GetDisplayText(0) = "My Network Places" Then
                                        lvitems.ImageIndex = 16
                                    Else
                                        lvitems.ImageIndex = 0
                                    End If
                            End Select
                    End Select
                    ' blnfile is set as soon as any folder has an empty Type. The check further
                    ' down then leaves out the Size, Type and Modified headers, and only Name is
                    ' added.
                    If fi.Type = "" Then
                        blnfile = True
                    End If

                    ' Columns are name, size (blank for folders), type, modified date and a
                    ' "Shell" marker. That gives five sub-items, so the "more than four sub-items"
                    ' check in the btnOk logic applies to these rows.
                    lvitems.SubItems.Add("")
                    lvitems.SubItems.Add(fi.Type)
                    lvitems.SubItems.Add(fi.ModifyDate)
                    lvitems.SubItems.Add("Shell")
                    lvdrfl.Items.Add(lvitems)
                End If

            Next
            For Each fileitem In myfold.Items
                If Not fileitem.IsFolder AndAlso InStr(fileitem.Path, "::", CompareMethod.Text) = 0 Then
                    lvfiles = New ListViewItem(fileitem.Name)
                    lvfiles.Tag = fileitem.Path

                    ' The size is converted to whole KB using VB's rounding on the Integer
                    ' assignment. For example, 1500 bytes gives 1.46, which becomes 1 KB. 300
                    ' bytes gives 0.29, which rounds to 0 and is then raised to 1 KB, so no file
                    ' shows 0 KB.
                    KBytes = (fileitem.Size / 1024)
                    If KBytes = 0 Then KBytes = 1
                    lvfiles.SubItems.Add(KBytes.ToString & " KB")
                    lvfiles.SubItems.Add(fileitem.Type)
                    lvfiles.SubItems.Add(fileitem.ModifyDate)
                    lvfiles.SubItems.Add("Shell")
                    ' The finished row and the file name are passed to filliconitem before the row
                    ' is added.
                    filliconitem(lvfiles, fileitem.Name)
                    lvdrfl.Items.Add(lvfiles)
                End If
            Next
            ' Headers are added only when there are rows, so an empty folder leaves the list with
            ' no columns.
            If lvdrfl.Items.Count > 0 Then
                lvdrfl.Columns.Add("Name", 200, HorizontalAlignment.Left)

                If blnfile = False Then
                    blnfile = True
                    lvdrfl.Columns.Add("Size", 75, HorizontalAlignment.Right)
                    lvdrfl.Columns.Add("Type", 100, HorizontalAlignment.Left)
                    lvdrfl.Columns.Add("Modified", 150, HorizontalAlignment.Left)
                End If
            End If

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Whatever the selection, the list is replaced by one fixed entry tagged "MWN" with image 9
    ''' and a single Name column.
    ''' </summary>
    Private Sub entirenetwork()
        Try
            If lvdrfl.SelectedItems.Count > 0 Then
                lvdrfl.Clear()

                Dim lvitems As New ListViewItem("Microsoft Windows Network")
                lvitems.Tag = "MWN"
                lvdrfl.Items.Add(lvitems)
                lvitems.ImageIndex = 9
                lvdrfl.Columns.Add("Name", 200, HorizontalAlignment.Left)
            Else
                lvdrfl.Clear()

                Dim lvitems As New ListViewItem("Microsoft Windows Network")
                lvitems.Tag = "MWN"
                lvdrfl.Items.Add(lvitems)
                lvitems.ImageIndex = 9

                lvdrfl.Columns.Add("Name", 200, HorizontalAlignment.Left)

            End If


        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' listarr is a flat list in which each group name is followed by its "\\"-prefixed machine
    ''' names. With blnListGroups set, only the group names are shown. Otherwise the entry equal to
    ''' strName is found, and the "\\" entries after it are listed until the next group name. For
    ''' example, with ["GroupA","\\PC1","\\PC2","GroupB","\\PC3"] and strName "GroupA", the rows are
    ''' PC1 and PC2.
    ''' </summary>
    Private Sub micronet(ByVal listarr As ArrayList, ByVal blnListGroups As Boolean)
        Try
            Dim icnt As Short
            Dim strName As String
            Dim lvitems As ListViewItem
            ' strName is read before Clear, because clearing the list also drops the selection.
            If lvdrfl.SelectedItems.Count > 0 Then
                strName = lvdrfl.SelectedItems(0).Text
            Else
                strName = trvFold.FocusedNode.GetDisplayText(0)
            End If
            lvdrfl.Clear()

            For icnt = 0 To listarr.Count - 1
                If blnListGroups = True Then

                    If listarr(icnt).ToString.StartsWith("\\") = False Then
                        lvitems = New ListViewItem(listarr(icnt).ToString)

                        lvitems.Tag = "MWN"
                        lvitems.SubItems.Add("MWN1")
                        lvdrfl.Items.Add(lvitems)
                        lvitems.ImageIndex = 11
                    End If

                Else
                    If listarr(icnt).ToString = strName Then
                        Dim intcom As Short
                        For intcom = icnt + 1 To listarr.Count - 1
                            If listarr(intcom).ToString.StartsWith("\\") = False Then
                                Exit For
                            End If

                            ' Substring(2) strips the leading "\\" for the caption, while the tag
                            ' keeps the full "\\name" for opening it later.
                            lvitems = New ListViewItem(listarr(intcom).ToString.Substring(2).ToString)
                            lvitems.Tag = listarr(intcom).ToString
                            lvitems.SubItems.Add("")
                            lvitems.SubItems.Add("")
                            lvitems.SubItems.Add("")
                            lvitems.SubItems.Add("Shell")
                            lvdrfl.Items.Add(lvitems)
                            lvitems.ImageIndex = 5
                        Next
                    End If

                End If

            Next
            lvdrfl.Columns.Add("Name", 200, HorizontalAlignment.Left)
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    'removing placeholder child nodes
    Private Sub delnodes()
        Try
            ' Focuses the root node and walks its direct children. For the "MC" child, the first
            ' child under each drive node is removed, for as many drive nodes as GetLogicalDrives
            ' reports. Any error here is ignored without a message.
            trvFold.SetFocusedNode(trvFold.MoveFirst)
            Dim intdrivecount As Short = System.IO.Directory.GetLogicalDrives.Length
            Dim lngcnt, lngcnt1 As Long

            For lngcnt = 0 To trvFold.FocusedNode.Nodes.Count - 1
                If trvFold.FocusedNode.Nodes(lngcnt).Tag = "MC" Then

                    If trvFold.FocusedNode.Nodes(lngcnt).HasChildren Then
                        For lngcnt1 = 0 To intdrivecount - 1
                            If trvFold.FocusedNode.Nodes(lngcnt).Nodes(lngcnt1).HasChildren Then
                                trvFold.DeleteNode(trvFold.FocusedNode.Nodes(lngcnt).Nodes(lngcnt1).Nodes(0))
                            End If
                        Next
                    End If
                Else
                    ' For any other node with children, only its first child is removed. "MN"
                    ' nodes are handled below.
                    If trvFold.FocusedNode.Nodes(lngcnt).Tag <> "MN" AndAlso trvFold.FocusedNode.Nodes(lngcnt).HasChildren Then trvFold.DeleteNode(trvFold.FocusedNode.Nodes(lngcnt).Nodes(0))

                End If
                ' "MN" nodes are skipped in the branch above, so their first child is removed
                ' here.
                If trvFold.FocusedNode.Nodes(lngcnt).Tag = "MN" Then
                    If trvFold.FocusedNode.Nodes(lngcnt).HasChildren Then trvFold.DeleteNode(trvFold.FocusedNode.Nodes(lngcnt).Nodes(0))
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Replaces the combo item at index 1 with a new item for strname and selects it. RemoveAt(1)
    ''' and then AddRange append the new item at the end. With items [A, B], for example, this gives
    ''' [A, new], so index 1 is the new item only when there were exactly two items before.
    ''' </summary>
    Private Sub setimage(ByVal strname As String, ByVal intImageIndex As Short)
        Try
            imgCmbdrfl.Properties.Items.RemoveAt(1)

            imgCmbdrfl.Properties.Items.AddRange( _
            New Object() _
            {New DevExpress.XtraEditors.Controls.ImageComboBoxItem(strname, strname, intImageIndex) _
            })
            imgCmbdrfl.SelectedIndex = 1
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub lvdrfl_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvdrfl.MouseMove
    End Sub

    ''' <summary>
    ''' Up, Down or Space opens and expands the tree and moves focus into it, so the keyboard can
    ''' browse it; Escape hides it.
    ''' </summary>
    Private Sub imgCmbdrfl_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles imgCmbdrfl.KeyUp
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Space Or e.KeyCode = Keys.Down Then
            trvFold.Visible = True
            trvFold.ExpandAll()
            trvFold.Focus()
        End If
        If e.KeyCode = Keys.Escape Then
            trvFold.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Enter in the tree does the same as a click on the focused node.
    ''' </summary>
    Private Sub trvFold_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles trvFold.KeyUp
        Try
            If e.KeyCode = Keys.Enter Then

                trvFold_Click(sender, e)
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' For example, the first click on "Size" marks it "&gt; Size" and sorts ascending. A second
    ''' click sees the "&gt; " prefix and switches to "&lt; Size", descending. A click on "Name"
    ''' then strips the prefix from Size and marks "&gt; Name".
    ''' </summary>
    Private Sub lvdrfl_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvdrfl.ColumnClick
        ' Get the new sorting column.
        Dim new_sorting_column As ColumnHeader = lvdrfl.Columns(e.Column)

        ' Figure out the new sorting order.
        Dim sort_order As System.Windows.Forms.SortOrder
        If m_SortingColumn Is Nothing Then
            ' New column. Sort ascending
            sort_order = Windows.Forms.SortOrder.Ascending
        Else
            ' See if this is the same column.
            If new_sorting_column.Equals(m_SortingColumn) Then
                ' Same column. Switch the sort order.
                If m_SortingColumn.Text.StartsWith("> ") Then
                    ' A "> " prefix means the column is currently sorted ascending, so this click
                    ' switches to descending.
                    sort_order = Windows.Forms.SortOrder.Descending
                Else
                    sort_order = Windows.Forms.SortOrder.Ascending
                End If
            Else
                ' New column. Sort ascending.
                sort_order = Windows.Forms.SortOrder.Ascending
            End If

            ' Remove the old sort indicator.
            m_SortingColumn.Text = m_SortingColumn.Text.Substring(2)
        End If

        ' Display the new sort order.
        m_SortingColumn = new_sorting_column
        If sort_order = Windows.Forms.SortOrder.Ascending Then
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
    ''' Enter opens the selection through setfolders, Ctrl+A selects items, and Backspace triggers
    ''' the Up button only when it is enabled. btnOk is then re-evaluated from the selection.
    ''' </summary>
    Private Sub lvdrfl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvdrfl.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                setfolders()
            End If
            If e.Control = True And e.KeyCode = Keys.A Then
                For intta As Short = 0 To lvdrfl.Items.Count - 1
                    ' Ctrl+A stops at the first "MC" or "MN" row, so later rows stay unselected
                    ' and btnOk ends disabled.
                    If lvdrfl.Items(intta).Tag = "MC" Or lvdrfl.Items(intta).Tag = "MN" Then
                        btnOk.Enabled = False
                        Exit For
                    Else
                        lvdrfl.Items(intta).Selected = True
                        btnOk.Enabled = True
                    End If
                Next
            End If
            If e.KeyCode = Keys.Back Then
                If btnUp.Enabled Then
                    btnUp.PerformClick()
                End If
            End If
            If lvdrfl.SelectedItems.Count > 0 Then
                For intcot As Integer = 0 To lvdrfl.SelectedItems.Count - 1
                    If lvdrfl.SelectedItems(intcot).Tag = "MC" Or lvdrfl.SelectedItems(intcot).Tag = "MN" Or lvdrfl.SelectedItems(intcot).Tag = "EN" Then
                        btnOk.Enabled = False
                        Exit For
                    End If

                    ' btnOk is enabled for each item before the type check, and the loop exits at
                    ' the first item that fails. It therefore ends enabled only when no selected
                    ' item fails.
                    btnOk.Enabled = True
                    If lvdrfl.SelectedItems(intcot).SubItems.Count > 4 Then
                        If lvdrfl.SelectedItems(intcot).SubItems(2).Text = "Folder Shortcut" Or lvdrfl.SelectedItems(intcot).SubItems(2).Text = "" Then
                            btnOk.Enabled = False
                            Exit For
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ' Used by ListViewComparer to sort ListView controls.
    Public Class ListViewComparer
        Implements IComparer


        ''' <summary>
        ''' The column index and direction are fixed for the comparer's lifetime; each column click
        ''' builds a new comparer.
        ''' </summary>
        Private m_ColumnNumber As Integer
        Private m_SortOrder As SortOrder

        Public Sub New(ByVal column_number As Integer, ByVal sort_order As SortOrder)
            m_ColumnNumber = column_number
            m_SortOrder = sort_order
        End Sub

        ' Compare the items in the appropriate column
        ' for objects x and y.
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim item_x As ListViewItem = DirectCast(x, ListViewItem)
            Dim item_y As ListViewItem = DirectCast(y, ListViewItem)

            ' Get the sub-item values.
            Dim string_x As String

            Try
                ' An item with fewer sub-items than the sort column compares as an empty string.
                If item_x.SubItems.Count <= m_ColumnNumber Then
                    string_x = ""
                Else
                    string_x = item_x.SubItems(m_ColumnNumber).Text
                End If

                Dim string_y As String
                If item_y.SubItems.Count <= m_ColumnNumber Then
                    string_y = ""
                Else
                    string_y = item_y.SubItems(m_ColumnNumber).Text
                End If

                ' Column 1 holds sizes such as "10 KB". The " KB" suffix is stripped so that Val
                ' compares numbers, and "10 KB" sorts after "9 KB" rather than before it as text
                ' would.
                If m_ColumnNumber = 1 AndAlso string_x.EndsWith(" KB") Then
                    string_x = item_x.SubItems(m_ColumnNumber).Text.Substring(0, item_x.SubItems(m_ColumnNumber).Text.Length - 3)
                End If

                If m_ColumnNumber = 1 AndAlso string_y.EndsWith(" KB") Then
                    string_y = item_y.SubItems(m_ColumnNumber).Text.Substring(0, item_y.SubItems(m_ColumnNumber).Text.Length - 3)
                End If

                ' Compare them.
                If m_SortOrder = Windows.Forms.SortOrder.Ascending Then
                    If m_ColumnNumber = 1 Then

                        Return Comparer.Default.Compare(Val(string_x), Val(string_y))
                    Else

                        Return String.Compare(string_x, string_y)
                    End If
                Else
                    If m_ColumnNumber = 1 Then

                        ' Descending order is produced by swapping the arguments rather than
                        ' negating the result.
                        Return Comparer.Default.Compare(Val(string_y), Val(string_x))
                    Else

                        ' Columns other than 1 use String.Compare, which is culture-sensitive. If
                        ' any exception occurs, the function falls through and returns the default
                        ' 0, so the two items count as equal.
                        Return String.Compare(string_y, string_x)

                    End If

                End If

            Catch ex As Exception

            End Try

        End Function

    End Class
End Class
