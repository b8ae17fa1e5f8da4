' Lets the user move through a tree of locations, create a folder by editing a new list entry, and
' confirm a selection whose item paths are copied into strPath. Each toolbar command reads the
' focused node of trvFold and branches on its Tag marker ("DT", "MC", "MD", "MN", "MWN", or a
' filesystem path). The view is refilled for the parent through helpers such as deskfolder,
' Childfolder, setimage and mynetwork. The New commands must run before AfterLabelEdit, because
' they set strnew, strdrname and blnflgnew, and AfterLabelEdit reads these to build the directory
' path. Up moves focus to the parent before deleting the node it left, and node1 names the node
' whose contents are listed.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.Management
Imports System.Security.Permissions
Imports System.Resources

Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraBars

Partial Public Class frmOpenDesk
    Inherits DevExpress.XtraEditors.XtraForm

#Region " Windows Form Designer generated code "

#End Region

#Region "Variable Declaration"

#End Region

#Region "Button UP Click"
    ''' <summary>
    ''' Handles the bar's Up command. It keeps the node it is leaving, moves focus to that node's
    ''' parent, and refills the view for the parent. It also replaces the caption in lbxctrl and
    ''' switches barUp and barNew on or off for the new location.
    ''' </summary>
    Private Sub barUp_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles barUp.ItemClick
        ' Every toolbar action in this file hides the tree drop-down first, and lbxctrl_Click is
        ' the only handler that shows it again.
        trvFold.Visible = False
        Dim tempnode As TreeListNode
        Dim drivearray As String()
        Dim strflname As String
        Dim serdrivename As String
        Try
            ' The current node is kept so that it can be deleted once its parent has the focus and
            ' its contents are loaded.
            tempnode = trvFold.FocusedNode
            ' A node tagged "DT" is handled before any move: the caption is reset and the focus
            ' goes to its parent, but no node is deleted.
            If trvFold.FocusedNode.Tag = "DT" Then

                ' Index 0 is removed and one caption is added, so lbxctrl holds the same number of
                ' items afterwards. The image index goes with the caption.
                lbxctrl.Items.RemoveAt(0)
                lbxctrl.Items.Add("Desktop", 3)
                deskfolder()

                trvFold.SetFocusedNode(trvFold.FocusedNode.ParentNode)
            Else
                trvFold.SetFocusedNode(trvFold.FocusedNode.ParentNode)
                ' From here on, the branch is chosen by the parent's Tag, read after the focus has
                ' moved.
                Select Case trvFold.FocusedNode.Tag.ToString
                    Case "DT"
                        lbxctrl.Items.RemoveAt(0)
                        lbxctrl.Items.Add("Desktop", 3)
                        deskfolder()
                        barUp.Enabled = False
                        barNew.Enabled = True
                    Case "MC"
                        lbxctrl.Items.RemoveAt(0)
                        lbxctrl.Items.Add("My Computer", 5)
                        fillmycomputer()
                        ' In the "MC" case, the focus jumps to the tree's first node and
                        ' strnamepath is taken from that node's Tag, not from the "MC" node.
                        trvFold.SetFocusedNode(trvFold.MoveFirst)
                        strnamepath = trvFold.FocusedNode.Tag.ToString
                        barUp.Enabled = True
                        barNew.Enabled = False
                    Case "MD"
                        lbxctrl.Items.RemoveAt(0)
                        lbxctrl.Items.Add("My Documents", 1)
                        Childfolder(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments))
                        ' The child node that was left is removed only after the parent's folder
                        ' has been handed to Childfolder.
                        trvFold.DeleteNode(tempnode)
                        strnamepath = trvFold.FocusedNode.Tag.ToString
                        barUp.Enabled = True
                        barNew.Enabled = True
                    Case Else
                        barNew.Enabled = True
                        ' The Tag is compared with each logical drive root first, because the
                        ' substring taken after the last "\" would be empty for a root. For "C:\"
                        ' that substring is "", so a drive root shows its whole tag as the
                        ' caption.
                        drivearray = IO.Directory.GetLogicalDrives
                        For Each serdrivename In drivearray
                            If serdrivename = trvFold.FocusedNode.Tag.ToString Then
                                lbxctrl.Items.RemoveAt(0)
                                lbxctrl.Items.Add(trvFold.FocusedNode.Tag.ToString, trvFold.FocusedNode.StateImageIndex)
                                Childfolder(trvFold.FocusedNode.Tag.ToString)
                                trvFold.DeleteNode(tempnode)
                                Exit Sub
                            End If
                        Next
                        lbxctrl.Items.RemoveAt(0)
                        'update in the imagelistboxcontrol
                        strflname = trvFold.FocusedNode.Tag.ToString
                        ' Keeps the text after the last backslash, so "D:\Work\Reports" gives
                        ' "Reports".
                        strflname = (strflname.Substring((strflname.LastIndexOf("\")) + 1))
                        lbxctrl.Items.Add(strflname, trvFold.FocusedNode.StateImageIndex)
                        Childfolder(trvFold.FocusedNode.Tag.ToString)
                        trvFold.DeleteNode(tempnode)
                End Select
            End If
            Exit Sub
        Catch ex As Exception
            ' Exceptions are shown only when Show_Error is True; otherwise they are dropped
            ' without a message.
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
#End Region

#Region "Button New Click"
    ''' <summary>
    ''' Adds a placeholder item and opens it for editing. The folder itself is created later by
    ''' lvdrfl_AfterLabelEdit. The Tag "New Folder" is the value the catch block there looks for
    ''' when it removes a placeholder whose folder was not created.
    ''' </summary>
    Private Sub barNew_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles barNew.ItemClick
        Try
            lvdrfl.Select()
            ' LabelEdit has to be on before BeginEdit is called on the new item, or the edit
            ' cannot start.
            lvdrfl.LabelEdit = True
            trvFold.Visible = False
            Dim itmlistwiew As ListViewItem
            itmlistwiew = New ListViewItem("New Folder")
            itmlistwiew.Tag = "New Folder"
            itmlistwiew.SubItems.Add("New Folder")
            itmlistwiew.ImageIndex = 0
            lvdrfl.Items.Add(itmlistwiew)
            If lvdrfl.Items.Count > 1 Then
                lvdrfl.Items(lvdrfl.Items.Count - 1).Selected = True
                lvdrfl.Items(lvdrfl.Items.Count - 1).Focused = True
                ' With other items present, the parent path is taken from the item before the new
                ' one. AfterLabelEdit trims it to its folder (on the Desktop it uses node1's path).
                strdrname = lvdrfl.Items(lvdrfl.Items.Count - 2).Tag
                lvdrfl.Items(lvdrfl.Items.Count - 1).BeginEdit()
            Else
                ' With no other items, the parent path is node1's column 1, the listed folder's
                ' path; its tag may be a marker such as "MD".
                strdrname = CStr(node1(1))
                lvdrfl.Items(lvdrfl.Items.Count - 1).BeginEdit()
            End If
            ' blnflgnew is set last, after strdrname, so AfterLabelEdit sees both values for this
            ' edit.
            blnflgnew = True
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub
#End Region

#Region "Labelcontrol1 click"
    ''' <summary>
    ''' Toggles the tree drop-down. ExpandAll runs on every click, including the one that hides the
    ''' tree.
    ''' </summary>
    Private Sub lbxctrl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbxctrl.Click
        Try
            If trvFold.Visible = False Then
                trvFold.Visible = True
            Else
                trvFold.Visible = False
            End If
            trvFold.ExpandAll()
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
#End Region

#Region "Back Button ship"
    ''' <summary>
    ''' Clicking the path box hides the tree drop-down.
    ''' </summary>
    Private Sub txtPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPath.Click
        trvFold.Visible = False
    End Sub
#End Region

#Region "Combobox Click"
    ''' <summary>
    ''' Choosing the bar combo also hides the tree drop-down.
    ''' </summary>
    Private Sub barcmbItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles barcmbItem.ItemClick
        trvFold.Visible = False
    End Sub
#End Region

#Region "Cancel Button Click"
    ''' <summary>
    ''' Closes the form without touching strPath.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
#End Region

#Region "list view Mouse down event"
    ''' <summary>
    ''' When the focused node is tagged "MN" or "MWN", btnOk is disabled. No handler in this file
    ''' enables it again. The non-short-circuit Or compares the Tag with both markers.
    ''' </summary>
    Private Sub lvdrfl_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvdrfl.MouseDown
        Try
            If trvFold.FocusedNode.Tag = "MN" Or trvFold.FocusedNode.Tag = "MWN" Then
                btnOk.Enabled = False
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub
#End Region

#Region "Listview After lable edit"
    ''' <summary>
    ''' Creates the directory for a placeholder that has just been renamed, and only while blnflgnew
    ''' is set. The parent path comes from strdrname, or from node1's path for the "DT" case. The
    ''' name is e.Label, or strnew when the label is Nothing or empty, meaning the text was left
    ''' unchanged. The item's Tag is then set to the full path of the new directory.
    ''' </summary>
    Private Sub lvdrfl_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles lvdrfl.AfterLabelEdit
        Dim cnt As Int16

        Try
            If blnflgnew = True Then
                ' Cleared first so that the folder is created once per edit. It is set again only
                ' when a rejected name asks for another try.
                blnflgnew = False

                ' A label containing any of \ / : * ? | < > or " is rejected and the edit
                ' cancelled. The flag is set again so the next edit is taken as a new-folder name.
                If e.Label IsNot Nothing AndAlso Checkstring(e.Label, "\/:*?|<>""") Then
                    XtraMessageBox.Show(Me, "\/:*?<>|"" " & Message("A191"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    e.CancelEdit = True
                    blnflgnew = True
                    Exit Sub
                End If

                ' node1's Tag chooses how the parent path is built: "DT", "MD", or any other
                ' value.
                Select Case node1.Tag.ToString

                    Case "DT"
                        ' The duplicate check covers every item, including the placeholder itself.
                        ' A Nothing label compares as empty text, so it only matches an item whose
                        ' text is empty.
                        For cnt = 0 To lvdrfl.Items.Count - 1
                            If lvdrfl.Items(cnt).Text = e.Label Then
                                XtraMessageBox.Show("Folder " & Message("A9") & ". Specify a different Folder name", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                                blnflgnew = True
                                Exit Sub
                            End If
                        Next
                        ' The Desktop's own path with a trailing separator is the parent, since the
                        ' item before may be a marker such as "MN".
                        strdrname = CStr(node1(1)) & IO.Path.DirectorySeparatorChar
                        ' In Visual Basic, "= Nothing" on a string is True for both Nothing and
                        ' "". Both cases fall back to strnew, so "D:\Desk\" joined with "New
                        ' Folder(2)" gives "D:\Desk\New Folder(2)".
                        If e.Label = Nothing Then
                            lvdrfl.Items(lvdrfl.Items.Count - 1).Text = strnew
                            lvdrfl.EndUpdate()
                            IO.Directory.CreateDirectory(strdrname & strnew)
                            lvdrfl.Items(lvdrfl.Items.Count - 1).Tag = strdrname & strnew
                            ' In the "DT" case the whole tree is cleared and rebuilt by initsystem
                            ' after the directory is created, which the other cases do not do.
                            trvFold.ClearNodes()
                            initsystem()
                        Else
                            lvdrfl.Items(lvdrfl.Items.Count - 1).Text = e.Label
                            lvdrfl.EndUpdate()
                            IO.Directory.CreateDirectory(strdrname & e.Label)
                            lvdrfl.Items(lvdrfl.Items.Count - 1).Tag = strdrname & e.Label
                            trvFold.ClearNodes()
                            initsystem()
                        End If
                        lvdrfl.LabelEdit = False
                        blnflgnew = False
                    Case "MD"
                        ' When there are other items, strdrname holds the Tag of the item before
                        ' the placeholder, set by the New handlers.
                        lvdrfl.EndUpdate()
                        If lvdrfl.Items.Count > 1 Then

                            For cnt = 0 To lvdrfl.Items.Count - 1
                                If lvdrfl.Items(cnt).Text = e.Label Then
                                    XtraMessageBox.Show("Folder " & Message("A9") & ". Specify a different Folder name", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                                    ' On a duplicate, editing restarts on the placeholder and
                                    ' blnflgnew is set again, so the next label is also taken as a
                                    ' new-folder name.
                                    lvdrfl.Items(lvdrfl.Items.Count - 1).BeginEdit()
                                    lvdrfl.EndUpdate()
                                    blnflgnew = True
                                    Exit Sub
                                End If
                            Next
                            ' Cuts back to the last "\" or "/" and keeps it, so "C:\Docs\Old.txt"
                            ' gives "C:\Docs\". A Tag with no separator, such as "MD", gives an
                            ' empty prefix, so only the name reaches CreateDirectory.
                            strdrname = strdrname.Substring(0, strdrname.LastIndexOfAny("\/".ToCharArray()) + 1)
                            If e.Label = vbNullString Then
                                System.IO.Directory.CreateDirectory(strdrname & strnew)
                                lvdrfl.Items(lvdrfl.Items.Count - 1).Tag = strdrname & strnew
                            Else
                                System.IO.Directory.CreateDirectory(strdrname & e.Label)
                                lvdrfl.Items(lvdrfl.Items.Count - 1).Tag = strdrname & e.Label
                            End If
                            lvdrfl.LabelEdit = False
                        Else
                            ' With only the placeholder in the list, strdrname is node1's path
                            ' without a trailing separator, so "\" is added between it and the
                            ' name.
                            If e.Label = vbNullString Then

                                ' node1's path is joined with "\", so "C:\Docs" and "Report" give
                                ' "C:\Docs\Report".
                                System.IO.Directory.CreateDirectory(strdrname & "\" & strnew)
                                lvdrfl.Items(lvdrfl.Items.Count - 1).Tag = strdrname & "\" & strnew
                            Else
                                System.IO.Directory.CreateDirectory(strdrname & "\" & e.Label)
                                lvdrfl.Items(lvdrfl.Items.Count - 1).Tag = strdrname & "\" & e.Label
                            End If
                            lvdrfl.LabelEdit = False
                        End If
                    ' Every other node1 tag follows the same steps as "MD": trim the previous
                    ' item's Tag when there are other items, or join with "\" when the placeholder
                    ' is alone.
                    Case Else
                        lvdrfl.EndUpdate()
                        If lvdrfl.Items.Count > 1 Then
                            For cnt = 0 To lvdrfl.Items.Count - 1
                                If lvdrfl.Items(cnt).Text = e.Label Then
                                    XtraMessageBox.Show("Folder " & Message("A9") & ". Specify a different Folder name", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                                    lvdrfl.Items(lvdrfl.Items.Count - 1).BeginEdit()
                                    lvdrfl.EndUpdate()
                                    blnflgnew = True
                                    Exit Sub
                                End If
                            Next
                            ' The same trim as in the "MD" case: the text after the last "\" or
                            ' "/" is dropped and the separator is kept.
                            strdrname = strdrname.Substring(0, strdrname.LastIndexOfAny("\/".ToCharArray()) + 1)
                            If e.Label = vbNullString Then
                                IO.Directory.CreateDirectory(strdrname & strnew)
                                lvdrfl.Items(lvdrfl.Items.Count - 1).Tag = strdrname & strnew
                            Else
                                IO.Directory.CreateDirectory(strdrname & e.Label)
                                lvdrfl.Items(lvdrfl.Items.Count - 1).Tag = strdrname & e.Label
                            End If
                            lvdrfl.LabelEdit = False
                        Else
                            If e.Label = vbNullString Then

                                IO.Directory.CreateDirectory(strdrname & "\" & strnew)
                                lvdrfl.Items(lvdrfl.Items.Count - 1).Tag = strdrname & "\" & strnew
                            Else
                                IO.Directory.CreateDirectory(strdrname & "\" & e.Label)
                                lvdrfl.Items(lvdrfl.Items.Count - 1).Tag = strdrname & "\" & e.Label
                            End If
                            lvdrfl.LabelEdit = False
                        End If
                End Select
            End If
        Catch ex As Exception
            ' Unlike the other handlers, this one still shows the short exception message when
            ' Show_Error is False.
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            Else
                XtraMessageBox.Show(ex.Message, strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End If
            ' A placeholder whose folder was not created is taken off the list.
            If lvdrfl.Items.Count > 0 AndAlso CStr(lvdrfl.Items(lvdrfl.Items.Count - 1).Tag) = "New Folder" Then
                e.CancelEdit = True
                lvdrfl.Items.RemoveAt(lvdrfl.Items.Count - 1)
            End If
        End Try
    End Sub
#End Region

#Region "HomeButton Click"
    ''' <summary>
    ''' The bar's Home command. It clears the list and the tree, rebuilds the tree with initsystem,
    ''' and loads the deskfolder view. It then swaps the second imgCmbdrfl entry for a "Desktop"
    ''' entry.
    ''' </summary>
    Private Sub barbtnHome_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles barbtnHome.ItemClick
        Try
            lvdrfl.Clear()
            trvFold.ClearNodes()
            initsystem()
            lvdrfl.Refresh()
            deskfolder()
            btnHome.Enabled = False
            btnNew.Enabled = False
            ' The entry at index 1 is removed and "Desktop" is appended at the end. It is left at
            ' index 1, and so selected by the next line, only when the combo held exactly two
            ' items beforehand.
            Me.imgCmbdrfl.Properties.Items.RemoveAt(1)
            Me.imgCmbdrfl.Properties.Items.AddRange(New Object() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Desktop", "Desktop", 3)})
            Me.imgCmbdrfl.SelectedIndex = 1
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
#End Region

#Region "Button Ok click"
    ''' <summary>
    ''' Runs only when at least one item is selected. It copies each selected item's Tag into
    ''' strPath, tries to record the tree's current location in the registry, then closes the form.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Try
            If lvdrfl.SelectedItems.Count > 0 Then
                ' ReDim without Preserve drops the previous paths and sizes strPath to the
                ' selection, so three selected items give indices 0 to 2.
                ReDim strPath(0 To lvdrfl.SelectedItems.Count - 1)
                Dim strNewpath As String
                Dim N As Int32
                For N = 0 To strPath.Length - 1
                    strNewpath = lvdrfl.SelectedItems.Item(N).Tag.ToString
                    Try
                        ' Only the exact tag "A:\" is probed, by listing its subdirectories. If
                        ' that throws, message "A79" is shown and the handler returns before
                        ' closing the form, and strPath keeps only the entries filled before this
                        ' item.
                        If strNewpath = "A:\" Then IO.Directory.GetDirectories(strNewpath)
                    Catch ex As Exception
                        XtraMessageBox.Show(Message("A79"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        Exit Sub
                    End Try
                    If strNewpath = "MD" Then
                        ' An "MD" marker is replaced with the text of the item's fifth column
                        ' (SubItems index 4), which must exist for that item.
                        strNewpath = lvdrfl.SelectedItems.Item(N).SubItems.Item(4).Text
                    End If
                    strPath(N) = strNewpath
                Next
                Dim reg As RegistryKey
                Try
                    ' OpenSubKey returns Nothing when the key is missing, so DefaultLoc is written
                    ' only to a key that already exists. It is opened writable so SetValue can
                    ' work.
                    reg = Registry.LocalMachine.OpenSubKey("Software\OpenDLG", True)
                    If reg IsNot Nothing Then
                        Try
                            ' Stores the focused node's column 1 value, and the Finally block
                            ' closes the key even if SetValue throws.
                            reg.SetValue("DefaultLoc", trvFold.FocusedNode(1).ToString)
                        Finally
                            reg.Close()
                        End Try
                    End If
                Catch ex As Exception
                    ' Registry errors are caught here, so Me.Close still runs after a failed
                    ' write.
                    If Show_Error = True Then
                        MessageBox.Show(ex.ToString)
                    End If
                End Try
                Me.Close()
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
#End Region

    Private Sub imgCmbdrfl_ButtonPressed(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles imgCmbdrfl.ButtonPressed

    End Sub

#Region "Button UP Click"
    ''' <summary>
    ''' The button version of Up. It follows the same keep, move and delete order as
    ''' barUp_ItemClick, but shows the caption through setimage and also handles the network markers
    ''' and "MC" levels. It sets btnUp, btnNew and btnHome for each location.
    ''' </summary>
    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        trvFold.Visible = False
        Dim tempnode As TreeListNode
        Dim strMyDocsPath As String
        Dim drivearray As String()
        Dim strflname As String
        Dim strCaption As String
        Dim serdrivename As String
        Try
            tempnode = trvFold.FocusedNode
            ' As in the bar handler, a "DT" node only resets the view and moves the focus to its
            ' parent. Here Up and Home are also disabled.
            If trvFold.FocusedNode.Tag = "DT" Then
                setimage("Desktop", 3)

                deskfolder()

                trvFold.SetFocusedNode(trvFold.FocusedNode.ParentNode)
                btnUp.Enabled = False
                btnNew.Enabled = True
                btnHome.Enabled = False
            Else
                trvFold.SetFocusedNode(trvFold.FocusedNode.ParentNode)
                Select Case trvFold.FocusedNode.Tag.ToString
                    Case "DT"
                        setimage("Desktop", 3)
                        deskfolder()
                        btnUp.Enabled = False
                        btnHome.Enabled = False
                        btnNew.Enabled = True
                    Case "MC"
                        ' A parent at tree level 2 under the "MC" branch is opened through its
                        ' column 1 path.
                        If trvFold.FocusedNode.Level = 2 Then
                            Childfolder(trvFold.FocusedNode(1).ToString)
                            trvFold.DeleteNode(tempnode)
                            ' After a blnfloppy step, the flag is cleared and the focus goes back
                            ' to prvnode, or to the root when prvnode is Nothing. The handler then
                            ' returns before the caption and buttons are updated.
                            If blnfloppy = True Then
                                blnfloppy = False
                                If prvnode Is Nothing = True Then
                                    trvFold.SetFocusedNode(trvFold.FocusedNode.RootNode)
                                Else
                                    trvFold.SetFocusedNode(prvnode)
                                End If
                                Cursor.Current = Cursors.Arrow
                                Exit Sub
                            Else
                                setimage(trvFold.FocusedNode(1).ToString, CType(trvFold.FocusedNode.StateImageIndex, Int16))
                                Cursor.Current = Cursors.WaitCursor
                            End If
                            ' This branch enables the bar item barUp, not btnUp.
                            barUp.Enabled = True
                            btnHome.Enabled = True
                            strnamepath = trvFold.FocusedNode(1).ToString
                        Else
                            ' The other "MC" levels show the top-level view, with a wait cursor
                            ' while fillmycomputer runs.
                            Me.Cursor = Cursors.WaitCursor
                            setimage("My Computer", 5)
                            fillmycomputer()
                            strnamepath = trvFold.FocusedNode.Tag.ToString
                            btnUp.Enabled = True
                            btnNew.Enabled = False
                            btnHome.Enabled = True
                            Me.Cursor = Cursors.Arrow
                        End If

                    Case "MD"
                        Dim strMyDocsParent As String
                        ' The branch is taken only when the OS version string is exactly this
                        ' text. In that case the caption and the Childfolder argument come from
                        ' the documents folder's parent; otherwise the documents folder is used
                        ' directly.
                        If Environment.OSVersion.ToString = "Microsoft Windows NT 6.0.6000.0" Then
                            strMyDocsPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                            ' Strips the last path segment. If the documents path were
                            ' "C:\Users\Pat\Documents", this would give "C:\Users\Pat", and
                            ' strCaption would be "Pat".
                            strMyDocsParent = strMyDocsPath.Substring(0, strMyDocsPath.LastIndexOf("\"))
                            strCaption = strMyDocsParent.Substring(strMyDocsParent.LastIndexOf("\") + 1)
                            setimage(strCaption, 1)
                            Childfolder(strMyDocsPath.Substring(0, strMyDocsPath.LastIndexOf("\")))
                        Else
                            setimage("My Documents", 1)
                            Childfolder(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments))
                        End If
                        trvFold.DeleteNode(tempnode)
                        strnamepath = trvFold.FocusedNode.Tag.ToString
                        btnUp.Enabled = True
                        btnHome.Enabled = False
                        btnNew.Enabled = True
                    Case "MN"
                        ' node1 is moved to the parent before mynetwork runs, and AfterLabelEdit
                        ' and btnNew_Click read their parent path from node1.
                        node1 = trvFold.FocusedNode
                        mynetwork("")
                        trvFold.DeleteNode(tempnode)
                        btnUp.Enabled = True
                        btnNew.Enabled = False
                        btnHome.Enabled = False
                        setimage("My Network Places", CType(trvFold.FocusedNode.StateImageIndex, Int16))

                    Case "MWN"
                        btnNew.Enabled = False
                        btnUp.Enabled = True
                        btnHome.Enabled = False
                        ' tempnode1 keeps the "MWN" parent. micronet receives gridList and True
                        ' only when that node's display text is "Microsoft Windows Network".
                        tempnode1 = trvFold.FocusedNode
                        If trvFold.FocusedNode.GetDisplayText(0) <> "Microsoft Windows Network" Then
                            micronet(gridList, False)

                            trvFold.DeleteNode(tempnode)
                            setimage(trvFold.FocusedNode.GetDisplayText(0), CType(trvFold.FocusedNode.StateImageIndex, Int16))
                            Me.Cursor = Cursors.Arrow
                        Else
                            btnNew.Enabled = False
                            btnUp.Enabled = True
                            micronet(gridList, True)
                            trvFold.DeleteNode(tempnode)
                            setimage("Microsoft Windows Network", CType(trvFold.FocusedNode.StateImageIndex, Int16))
                        End If
                    Case Else
                        ' Two display-text checks come before the node's Tag is treated as a
                        ' filesystem path: column 0 "Entire Network" and column 2 "Shell". Each
                        ' returns early, skipping the drive loop.
                        If trvFold.FocusedNode.GetDisplayText(0) = "Entire Network" Then
                            entirenetwork()
                            trvFold.DeleteNode(tempnode)
                            setimage("Entire Network", 8)
                            btnNew.Enabled = False
                            btnUp.Enabled = True
                            btnHome.Enabled = False
                            Return
                        End If
                        If trvFold.FocusedNode.GetDisplayText(2) = "Shell" Then
                            mynetwork(CStr(trvFold.FocusedNode.Tag))
                            trvFold.DeleteNode(tempnode)
                            setimage(trvFold.FocusedNode.GetDisplayText(0), CType(trvFold.FocusedNode.StateImageIndex, Int16))
                            btnNew.Enabled = True
                            btnUp.Enabled = True
                            btnHome.Enabled = False
                            Return
                        End If
                        btnNew.Enabled = True
                        ' Drive roots are matched first, as in the bar handler, because
                        ' Path.GetFileName("E:\") returns an empty string.
                        drivearray = IO.Directory.GetLogicalDrives
                        For Each serdrivename In drivearray
                            If serdrivename = trvFold.FocusedNode.Tag.ToString Then
                                setimage(trvFold.FocusedNode.Tag.ToString, CType(trvFold.FocusedNode.StateImageIndex, Int16))
                                Childfolder(trvFold.FocusedNode.Tag.ToString)
                                trvFold.DeleteNode(tempnode)
                                Exit Sub
                            End If
                        Next
                        strflname = trvFold.FocusedNode.Tag.ToString
                        ' GetFileName keeps the last segment, so "E:\Data\Logs" gives "Logs".
                        strflname = Path.GetFileName(strflname)
                        setimage(strflname, CType(trvFold.FocusedNode.StateImageIndex, Int16))
                        Childfolder(trvFold.FocusedNode.Tag.ToString)
                        trvFold.DeleteNode(tempnode)
                End Select
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
#End Region

#Region "New Button Click"
    ''' <summary>
    ''' The button version of New. It names the placeholder from the number of items whose text
    ''' starts with "New Folder", adds it with the same columns as a folder row, and starts the
    ''' label edit that lvdrfl_AfterLabelEdit completes.
    ''' </summary>
    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Try
            lvdrfl.Select()
            lvdrfl.LabelEdit = True
            trvFold.Visible = False
            Dim cnt, cnt1 As Integer
            Dim itmlistwiew As ListViewItem
            Dim itmlistwiew1 As ListViewItem

            ' Matching items are counted, not checked for the next free number. With "New Folder"
            ' and "New Folder(1)" present, cnt1 is 2 and the name is "New Folder(2)". Any text
            ' that begins with the prefix is also counted.
            For cnt = 0 To lvdrfl.Items.Count - 1
                If lvdrfl.Items.Item(cnt).Text.StartsWith("New Folder") Then
                    cnt1 += 1
                End If
            Next
            If cnt1 > 0 Then
                ' strnew is stored because AfterLabelEdit uses it as the folder name when the
                ' label comes back unchanged.
                strnew = "New Folder(" & cnt1 & ")"
                itmlistwiew = New ListViewItem(strnew)
                itmlistwiew.ImageIndex = 0
                ' The placeholder's Tag equals its name. The catch in AfterLabelEdit removes a
                ' placeholder only when its Tag is exactly "New Folder".
                itmlistwiew.Tag = strnew
                ' The columns are filled as an empty field, the "File Folder" type and the current
                ' time.
                itmlistwiew.SubItems.Add("")
                itmlistwiew.SubItems.Add("File Folder")
                itmlistwiew.SubItems.Add(Now.ToString)
                lvdrfl.Items.Add(itmlistwiew)
            Else
                strnew = "New Folder"
                itmlistwiew1 = New ListViewItem("New Folder")
                itmlistwiew1.Tag = "New Folder"
                itmlistwiew1.SubItems.Add("")
                itmlistwiew1.SubItems.Add("File Folder")
                itmlistwiew1.SubItems.Add(Now.ToString)
                itmlistwiew1.ImageIndex = 0
                lvdrfl.Items.Add(itmlistwiew1)
            End If

            ' The new item alone is selected and focused, as Windows' label edit leaves it (Mono's
            ' does not): AfterLabelEdit tags SelectedItems(0).
            lvdrfl.SelectedItems.Clear()
            lvdrfl.Items(lvdrfl.Items.Count - 1).Selected = True
            lvdrfl.Items(lvdrfl.Items.Count - 1).Focused = True
            ' strdrname is the previous item's Tag, which AfterLabelEdit trims to its folder, or
            ' node1.Tag when the list was empty, which AfterLabelEdit joins to the name with "\".
            If lvdrfl.Items.Count > 1 Then
                strdrname = lvdrfl.Items(lvdrfl.Items.Count - 2).Tag
                lvdrfl.Items(lvdrfl.Items.Count - 1).BeginEdit()
            Else
                strdrname = node1.Tag
                lvdrfl.Items(lvdrfl.Items.Count - 1).BeginEdit()
            End If
            ' The flag is set after strdrname, so the edit that was just started is handled as a
            ' new folder.
            blnflgnew = True
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub
#End Region

#Region "HomeButton Click"
    ''' <summary>
    ''' The button version of Home. It rebuilds the tree and list the same way as the bar command,
    ''' sets the caption through setimage, and disables Home and Up.
    ''' </summary>
    Private Sub btnHome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHome.Click
        Try
            lvdrfl.Clear()
            trvFold.ClearNodes()
            initsystem()
            lvdrfl.Refresh()
            deskfolder()
            setimage("Desktop", 3)
            btnHome.Enabled = False
            btnUp.Enabled = False
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
#End Region

End Class
