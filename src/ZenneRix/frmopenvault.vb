Imports FirebirdSql.Data.Firebird

''' <summary>
''' The dialog picks a target location or a file. Before showing it, the caller sets blnopsafe,
''' blnfile and blnscan. After DialogResult OK, the caller reads strfolid (the id path) and
''' strnamepath (the matching name path). Load reads blnopsafe, so it must be set before the form is
''' shown.
''' </summary>
Public Class frmOpenVault
    Inherits DevExpress.XtraEditors.XtraForm
    ''' <summary>
    ''' When False, setdrawfold appends a tree node for the entered folder under the focused node
    ''' and focuses it. When True the tree is left as it is. drawfolenter sets it to False only
    ''' around its own setdrawfold call and then back to True.
    ''' </summary>
    Public blndra As Boolean = True
    ''' <summary>
    ''' Root node of the tree. filldrawer, setsafedocs, jointnodes and the rebuild in
    ''' barNew_ItemClick reassign it, and filldrawer hangs cabinet nodes under whatever it holds at
    ''' the time.
    ''' </summary>
    Public Node As DevExpress.XtraTreeList.Nodes.TreeListNode
    ''' <summary>
    ''' Focused tree node captured when the folder dropdown opens. drawfolenter and the Up handlers
    ''' put focus back on it when hovering has left another node focused.
    ''' </summary>
    Public node1 As DevExpress.XtraTreeList.Nodes.TreeListNode
    ''' <summary>
    ''' Id path of the current location. Each id carries a leading backslash, so folder B inside
    ''' cabinet A is "\A\B", and an empty or Nothing value means the top level. The Up handlers take
    ''' the parent id as the 10 characters just before the last backslash, so every id placed in
    ''' this path must be exactly 10 characters long.
    ''' </summary>
    Public strfolid As String
    '* This save the path in cabinet and folders
    Public strnamepath As String
    Private strMaxTag As String
    ''' <summary>
    ''' When True, every listing also runs FILLFOLDERFILES, so files appear next to folders. Items
    ''' whose tag starts with "FL" are then treated as files.
    ''' </summary>
    Public blnfile As Boolean
    ''' <summary>
    ''' Replaced in Load by objMain.imgFolder. filliconitem appends new icons to this list, so its
    ''' indexes must stay in step with IconArray.
    ''' </summary>
    Public folImagelist As New ImageList
    ''' <summary>
    ''' idx stays -1. As a result, filliconitem looks up every extension and resets nidx to -1 after
    ''' each file.
    ''' </summary>
    Private idx As Short = -1
    Private nidx As Integer = -1
    Private objmyimg As New clsGetIcon
    ''' <summary>
    ''' False opens at the Document Repository root, which shows the Safe Docs and Melranex
    ''' entries. True opens directly on the user's Melranex cabinets.
    ''' </summary>
    Public blnopsafe As Boolean
    ''' <summary>
    ''' When True, OK is disabled on top-level listings and comes back only through the selection
    ''' rule in lvdrfl_MouseUp and lvdrfl_KeyUp.
    ''' </summary>
    Public blnscan As Boolean
    ''' <summary>
    ''' When True, OK accepts only a selected item whose tag starts with "FL". Pressing OK with
    ''' nothing selected shows message A173 instead of closing.
    ''' </summary>
    Private blntask As Boolean
    ''' <summary>
    ''' The header that currently carries the "&gt; " or "&lt; " sort marker. It is Nothing until
    ''' the first column click.
    ''' </summary>
    Private m_SortingColumn As ColumnHeader

    ''' <summary>
    ''' blntask1 is stored in blntask. See that field for how it restricts OK.
    ''' </summary>
    Public Sub New(Optional ByVal blntask1 As Boolean = False)
        blntask = blntask1
        InitializeComponent()
    End Sub

    Private Sub frmOpenVault_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The connection is opened first because filldrawer and setsafedocs, called below, and
            ' every later listing run commands on fbcon.
            OpenConnection()
            LoadApplicationIcon(Me)
            '@ calling the subs
            Me.Text = strDPETitle.Trim
            '@setting the title
            txtPath.Properties.ReadOnly = True
            '@making the text box readonly
            folImagelist = objMain.imgFolder
            Dim idcnt As Integer
            '<< Setting the image list
            If folImagelist.Images.Count < 25 Then
                ' IconArray keeps one extension per image in folImagelist, so
                ' IconArray.IndexOf(ext) is also the image index. With 20 images, one "" is added
                ' here and 19 more come from the loop (0 to 18), for 20 entries in all. Entries
                ' are added only when the list holds fewer than 25 images.
                IconArray.Add("")
                For idcnt = 0 To folImagelist.Images.Count - 2
                    Call fillIconCollection(idcnt)
                Next
            End If
            '@loading the treelist
            trvFold.Visible = False
            '@making the treelist invisible
            imgCmbdrfl.Properties.SmallImages = folImagelist
            ' Combo, list and tree all share folImagelist. Icon ids from the database and indexes
            ' added by filliconitem therefore point to the same image everywhere.
            imgCmbdrfl.Properties.LargeImages = folImagelist
            '@setting the image list for the combo icon
            imgCmbdrfl.Properties.ReadOnly = True
            '@making the combo icons read only
            lvdrfl.SmallImageList = folImagelist
            '@setting the icons
            lvdrfl.LargeImageList = folImagelist
            '@setting the icons
            lvdrfl.View = View.List
            '@showing the list
            trvFold.StateImageList = folImagelist
            '@setting the icons in the tree
            '@%check condition for openvault or Open----------------------->
            If blnopsafe = False Then
                '@setting the values in the combobox 
                imgCmbdrfl.Properties.Items.AddRange(New Object() { _
                New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Document Repository", "Document Repository", 18)})
                ' The combo always holds two items: the designer item at index 0 and the current
                ' location at index 1. Every navigation step calls RemoveAt(1) and then adds the
                ' new location. That only works because this item is added here first and
                ' SelectedIndex stays at 1.
                imgCmbdrfl.SelectedIndex = 1
                '@making the default index as one
                setsafedocs()
                '@call the sub for loading the fixed folders
                btnHome.Enabled = False
                ' The repository root has no place to create a folder. New is enabled once Safe
                ' Docs or Melranex has been entered.
                btnNew.Enabled = False
                '@if using openvault make the new button disabled
                strnamepath = "Document Repository"
                '@declaring the name path in global variable
                txtPath.Text = "Document Repository"
                '@setting the text to the text box
            Else
                '@setting the values in the combobox 
                imgCmbdrfl.Properties.Items.AddRange(New Object() { _
                        New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Melranex", "Melranex", 2)})
                ' Same two-item rule as the other branch. Here index 1 shows Melranex, and
                ' filldrawer also builds the tree root.
                imgCmbdrfl.SelectedIndex = 1
                '@making the default index as one
                filldrawer()
                '@<< fill the drawer list
                btnHome.Enabled = False
                '@disabling the home button
                strnamepath = "Melranex"
                '@setting the path name
                txtPath.Text = "Melranex"
                '@putting the text in the text box
            End If
            '-> Opening the openvault or Open
            btnUp.Enabled = False
            ' Selects "All files (*.*)", the only filter item.
            cmbFilter.SelectedIndex = 0
        Catch ex As Exception
            '***********************************************Error handler***************************************************************
            If Show_Error = True Then
                ' When Show_Error is False the exception is dropped, and the form keeps whatever
                ' partial state the failing step left. Every handler below follows this pattern.
                MessageBox.Show(ex.ToString)
            End If
            '***********************************************Error handler***************************************************************
        End Try
    End Sub
    '********************************************************************
    '*Function: This Sub called at on load of frmopenVault form
    '*Input: on load event of the form
    '*Output: disable the tree and set the combo box
    '********************************************************************
    Private Sub frmOpenVault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Click
        Try
            ' A click anywhere outside the tree hides it, so trvFold behaves as the dropdown of
            ' the Look In combo. The same applies to the list, bar and text-box handlers.
            trvFold.Visible = False
            '@Initially folder tree will not be visible
        Catch ex As Exception
            '***********************************************Error handler***************************************************************
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
            '***********************************************Error handler***************************************************************
        End Try
    End Sub
    '********************************************************************
    '*Function: This Sub called at click event of the form
    '*Input: It is called at click event
    '*Output: disbale tree if it is visible
    '********************************************************************
    Private Sub popList_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles popList.ItemClick
        Try
            lvdrfl.BeginUpdate()
            lvdrfl.View = View.List
            '@showing the lists 
            lvdrfl.EndUpdate()
        Catch ex As Exception
            '***********************************************Error handler***************************************************************
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
            '***********************************************Error handler***************************************************************
        End Try
    End Sub
    '********************************************************************
    '*Function: This Sub called at click event of the listcontext menu
    '*Input: It is called at click event of the list small icon button
    '*Output: The small icons will be displayed in listview
    '********************************************************************
    Private Sub popsicons_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles popSicons.ItemClick
        Try
            lvdrfl.BeginUpdate()
            lvdrfl.View = View.SmallIcon
            '@showing the lists with small icons
            lvdrfl.EndUpdate()
        Catch ex As Exception
            '***********************************************Error handler***************************************************************
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
            '***********************************************Error handler***************************************************************
        End Try
    End Sub
    '********************************************************************
    '*Function: This Sub called at click event of the listcontext menu
    '*Input: It is called at click event of the list large icon button
    '*Output: The large icons will be displayed in listview
    '********************************************************************
    Private Sub poplicons_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles popLicons.ItemClick
        Try
            lvdrfl.BeginUpdate()
            lvdrfl.View = View.LargeIcon
            '@showing the lists with large icons
            lvdrfl.EndUpdate()
        Catch ex As Exception
            '***********************************************Error handler***************************************************************
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
            '***********************************************Error handler***************************************************************
        End Try
    End Sub
    '********************************************************************
    '*Function: This Sub called at click event of the listcontext menu
    '*Input: It is called at click event of the list detail icon button
    '*Output: The detail icons will be displayed in listview with detail
    '********************************************************************
    Private Sub popdetails_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles popDetails.ItemClick
        Try
            lvdrfl.BeginUpdate()
            lvdrfl.View = View.Details
            '@displaying details in the listview
            lvdrfl.EndUpdate()
        Catch ex As Exception
            '***********************************************Error handler***************************************************************
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
            '***********************************************Error handler***************************************************************
        End Try
    End Sub
    '********************************************************************
    '*Function: This Sub called at click event of the listview
    '*Input: It is called at click event
    '*Output: disable folder tree and call the click event 
    '********************************************************************
    Private Sub lvdrfl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvdrfl.Click
        trvFold.Visible = False
        '@Staring with the invisible tree
        Try
            ' Only the preview in txtPath changes here. strnamepath and strfolid get the selection
            ' appended only when OK is pressed.
            If lvdrfl.SelectedItems.Count > 0 Then
                '@checking if any item is selected
                Dim strdrflid As String = lvdrfl.SelectedItems(0).Tag
                '@stroing the flid that need to be opened
                Dim strdrflname As String = lvdrfl.SelectedItems(0).Text
                '@storing name of the folder
                txtPath.Text = strnamepath & "\" & lvdrfl.SelectedItems(0).Text
                '@Declaring the path
            End If
        Catch ex As Exception
            '***********************************************Error handler***************************************************************
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
            '***********************************************Error handler***************************************************************
        End Try
    End Sub
    '********************************************************************
    '*Function: This Sub called at double click event of the listview
    '*Input: It is called at double click event
    '*Output: call the function for double click
    '********************************************************************
    Private Sub lvdrfl_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvdrfl.DoubleClick
        '@When user double clickes on the any lisview item
        Try
            drawfolenter()
            '-> call sub for folder entering
        Catch ex As Exception
            '***********************************************Error handler***************************************************************
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
            '***********************************************Error handler***************************************************************
        End Try
    End Sub
    '********************************************************************
    '*Function: This Sub called at enter event of the listview
    '*Input: It is called at enter event
    '*Output: disable tree
    '********************************************************************
    Private Sub lvdrfl_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvdrfl.Enter
        trvFold.Visible = False
        '@Staring with the invisible tree
    End Sub
    '********************************************************************
    '*Function: This Sub called at keydown event of the listview
    '*Input: It is called at keydown event of the treelist
    '*Output: set the treeview and listview 
    '********************************************************************
    Private Sub lvdrfl_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvdrfl.KeyDown
        Dim j As Short
        Try
            '@If key down is set then check for the items list
            If e.KeyCode = Keys.Enter Then
                '@Checking the tag value to proceed
                If lvdrfl.SelectedItems(0).Tag.ToString.StartsWith("FL") = True Then
                    ' Enter on a file (tag starting "FL") confirms like OK, and Enter on anything
                    ' else enters the item. With nothing selected, SelectedItems(0) throws and the
                    ' Catch absorbs it.
                    btnOk_Click(sender, e)
                    '@call Sub for the click
                Else
                    '@Entering the folder if tag is not folder
                    drawfolenter()
                    '@call Sub for the Folder entering
                End If
            End If
            If e.Control = True And e.KeyCode = Keys.A Then
                '@Checking if user has press control A then call the function to select all the items in ist view
                For j = 0 To lvdrfl.Items.Count - 1
                    '@Looping in the lisview
                    lvdrfl.Items(j).Selected = True
                    '@Selecting the item 
                Next
            End If
            If e.KeyCode = Keys.Back Then
                '@if Backspace key is pressed the call the click event for backbutton
                If btnUp.Enabled = True Then
                    ' Backspace goes up one level only while Up is enabled, which is never the
                    ' case on a top-level listing.
                    btnUp.PerformClick()
                    '@Pressing the back button
                End If
            End If
        Catch ex As Exception
            '***********************************************Error handler***************************************************************
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
            '***********************************************Error handler***************************************************************
        End Try
    End Sub
    '********************************************************************
    '*Function: This Sub called at click event of the listview 
    '*Input: It is called at click event of the listview 
    '*Output: call any click event of the subitems in the listview
    '********************************************************************
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Try
            ' These name checks run only in Document Repository mode. txtpath1 is read-only from
            ' the designer, so the blank check can fire only if it is made editable. The text is
            ' also passed to Checkstring with the characters / \ : | < > ? * and the double quote,
            ' and the dialog stops when Checkstring returns True.
            If blnopsafe = False Then
                '@If user has open the document repository
                If txtpath1.Properties.ReadOnly = False And txtpath1.Text = "" Then
                    DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A130"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    '@checking the name for the blank 
                    txtpath1.Focus()
                    Exit Sub
                End If
                If Checkstring(txtpath1.Text, "/\:|<>?*""") = True Then
                    DevExpress.XtraEditors.XtraMessageBox.Show(Me, "\/:*?<>|"" " & (Message("A191")), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    txtpath1.Focus()
                    Exit Sub
                End If
            End If
            If lvdrfl.SelectedItems.Count > 0 Then
                '@Proceeding only if any item is selected
                If blntask Then
                    '@Checking whether the select item is file as the user is tasking file
                    If lvdrfl.SelectedItems(0).Tag.ToString.StartsWith("FL") = False Then
                        '@checking for file is selected or not
                        DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A173"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                End If
                ' Appending here produces the result the caller reads. Example: strfolid "\A" with
                ' a selected tag "B" gives "\A\B", and strnamepath "Melranex\Cab" with "Folder"
                ' gives "Melranex\Cab\Folder".
                strfolid = strfolid & "\" & lvdrfl.SelectedItems(0).Tag
                '@Getting the folder id 
                strnamepath = strnamepath & "\" & lvdrfl.SelectedItems(0).Text
                '@Getting the name path of the folder
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                '@setting the diaglog to OK and close the form
                Me.Close()
            Else
                If blntask Then
                    DevExpress.XtraEditors.XtraMessageBox.Show(Me, Message("A173"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    ' With no selection, the current location is the result. An empty or "0" id
                    ' means nothing below the top was entered, so the top is returned: id "0" with
                    ' "Melranex", or id "1" with "Document Repository".
                    If strfolid = "0" Or strfolid = "" Then
                        If blnopsafe = True Then
                            strfolid = "0"
                            strnamepath = "Melranex"
                        Else
                            strfolid = "1"
                            strnamepath = "Document Repository"
                        End If
                    Else
                        strnamepath = strnamepath
                    End If
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    '@setting the diaglog to OK and close the form
                    Me.Close()
                End If
            End If
        Catch ex As Exception
            '***********************************************Error handler***************************************************************
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
            '***********************************************Error handler***************************************************************
        End Try
    End Sub
    '********************************************************************
    '*Function: This Sub called at click event of the barcontrol
    '*Input: It is called at click event ofthe bar control
    '*Output: Disable the tree
    '********************************************************************
    Private Sub barDockControlTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles barDockControlTop.Click
        trvFold.Visible = False
    End Sub
    '********************************************************************
    '*Function: This Sub called at click event of the bar view
    '*Input: It is called at click event of the bar view
    '*Output: Disable tree
    '********************************************************************
    Private Sub barView_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles barView.ItemClick
        trvFold.Visible = False
    End Sub
    '********************************************************************
    '*Function: This Sub called at mouse move  event of the treelist control
    '*Input: This called at mouse move  event
    '*Output: chage activated on move mouse
    '********************************************************************
    Private Sub trvFold_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trvFold.MouseMove
        Try
            ' Hovering focuses the node under the pointer without a click. This is why node1 is
            ' saved when the dropdown opens and restored by the navigation code.
            If trvFold.CalcHitInfo(New Point(e.X, e.Y)).Node IsNot Nothing Then
                '@Declaring function to change activatefoldercolor on mouse move
                trvFold.FocusedNode = trvFold.CalcHitInfo(New Point(e.X, e.Y)).Node
            End If
        Catch ex As Exception
            '***********************************************Error handler***************************************************************
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
            '***********************************************Error handler***************************************************************
        End Try
    End Sub
    '*TreeNode_Click
    '*Purpose	: Fill listview with js under selected treenode
    '-> called at on listview clik
    '_________________________________________________________________________
    Private Sub trvFold_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles trvFold.Click
        '| +--------------------------------------------------------+
        '*	Purpose	: Treenode clik
        '| +--------------------------------------------------------+
        Try
            ' Tree columns: 0 is the display name, 1 the id path, 2 the name path, and 3 the
            ' drawer id, which is set only on nodes directly under a root. strdrid, strIdPath and
            ' strpath read columns 3, 1 and 2. The root tags are "0" for Melranex, "1" for Safe
            ' Docs and "3" for Document Repository.
            Dim strdrid As String = trvFold.FocusedNode.GetValue(3)
            '@Storing the draw id
            Dim strIdPath As String = trvFold.FocusedNode.GetValue(1)
            '@Storing the id path of the folder
            Dim strpath As String = trvFold.FocusedNode.GetValue(2)
            '@Storing the path
            Dim imgindex As Integer = trvFold.FocusedNode.StateImageIndex
            '@Storing the image index
            '>Checking if safedocs or user drawer
            If trvFold.FocusedNode.Tag = "0" Then
                '@When the selected Node is melranex
                If blnopsafe = True Then
                    '@setting the bool when open document repository is running
                    trvFold.ClearNodes()
                    '@when open document repository is not running
                    filldrawer()
                    '@fill the user`s cabinets
                    strnamepath = "Melranex"
                    '@resetting the path
                    strfolid = ""
                    'Resetting the path id
                    imgCmbdrfl.Properties.Items.RemoveAt(1) '@Removing secod index
                    imgCmbdrfl.Properties.Items.AddRange(New Object() { _
                        New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Melranex", "Melranex", 2)})
                    '@Setting the document repository
                    imgCmbdrfl.SelectedIndex = 1
                    '@Setting the index
                    btnHome.Enabled = False
                    '@when the melranex is selected the disabling the home button
                    btnUp.Enabled = False
                Else
                    '@When open the document repository and user is trying to delete the node
                    Dim drawFocusednode As DevExpress.XtraTreeList.Nodes.TreeListNode
                    ' In repository mode Melranex sits under the Document Repository root. The
                    ' focused node is saved and the tree is walked from its first node. The first
                    ' child of the first Safe Docs or Melranex node that has children is deleted,
                    ' and focus is then restored.
                    drawFocusednode = trvFold.FocusedNode
                    '@storing the focused node
                    trvFold.MoveFirst()
                    '@goint to the top
                    Dim i As Integer
                    For i = 0 To trvFold.FocusedNode.Nodes.Count - 1
                        '@Looping throughout the subnodes
                        If trvFold.FocusedNode.Nodes(i).Tag = "1" Then
                            '@If tag is safedocs then
                            If trvFold.FocusedNode.Nodes(i).HasChildren = True Then
                                '@checking if child is 
                                trvFold.DeleteNode(trvFold.FocusedNode.Nodes(i).Nodes(0))
                                '@deleting the child
                                Exit For
                                '@exiting from the loop
                            End If
                        ElseIf trvFold.FocusedNode.Nodes(i).Tag = "0" Then
                            '@If the node is melranex
                            If trvFold.FocusedNode.Nodes(i).HasChildren = True Then
                                '@checking if child is present
                                trvFold.DeleteNode(trvFold.FocusedNode.Nodes(i).Nodes(0))
                                '@deleting the child
                                Exit For
                                '@exiting from the loop
                            End If
                        End If
                    Next
                    trvFold.SetFocusedNode(drawFocusednode)
                    imgCmbdrfl.Properties.Items.RemoveAt(1) '@Removing secod index
                    imgCmbdrfl.Properties.Items.AddRange(New Object() { _
                        New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Melranex", "Melranex", 2)})
                    '@Setting the document repository
                    imgCmbdrfl.SelectedIndex = 1
                    '@Setting the index
                    filldrawer()
                    '@fill the user`s cabinets
                    strnamepath = "Melranex"
                    '@Setting the path name
                    strfolid = ""
                    '@Setting the empty path id
                    btnUp.Enabled = True
                    '@enabling the up button
                    btnNew.Enabled = True
                    '@enabling the new button
                    btnHome.Enabled = True
                    '@enabling the home button
                End If
            ElseIf trvFold.FocusedNode.Tag = "1" Then
                'setting the safedocs is selected
                If SafeLogin() = True Then
                    '@IF code to open the safe vault
                    Dim safeFocusedNode As DevExpress.XtraTreeList.Nodes.TreeListNode
                    ' This branch runs only when SafeLogin returns True. After the Melranex
                    ' subtree is pruned, Safe Docs is listed through the fixed ids FD00000001 and
                    ' DR00000001, the same pair btnNew_Click uses for Safe Docs.
                    safeFocusedNode = trvFold.FocusedNode
                    '@storing the focused node
                    trvFold.MoveFirst()
                    '@going to the top
                    Dim i As Integer
                    For i = 0 To trvFold.FocusedNode.Nodes.Count - 1
                        If trvFold.FocusedNode.Nodes(i).Tag = "0" Then
                            '@If the node is melranex
                            If trvFold.FocusedNode.Nodes(i).HasChildren = True Then
                                '@checking if child is present
                                trvFold.DeleteNode(trvFold.FocusedNode.Nodes(i).Nodes(0))
                                '@deleting the child
                                '-> deleting melranex as it will add again
                                Exit For
                                '@exiting from the loop
                            End If
                        End If
                    Next
                    trvFold.SetFocusedNode(safeFocusedNode)
                    btnUp.Enabled = True
                    '@enabling the up button
                    imgCmbdrfl.Properties.Items.RemoveAt(1) '@Removing secod index
                    imgCmbdrfl.Properties.Items.AddRange(New Object() { _
                        New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Safe Docs", "Safe Docs", 20)})
                    '@Setting the safedocs
                    imgCmbdrfl.SelectedIndex = 1
                    '@Making the index as one
                    lvdrfl.Clear()
                    '@clearing the listview items
                    setdrawfold("FD00000001", trvFold.FocusedNode.GetDisplayText(0), "DR00000001")
                    '@fill the safedocs
                    strnamepath = "Safe Docs"
                    '@setting the name path
                    btnNew.Enabled = True
                    '@enabling the new button
                    btnHome.Enabled = True
                    '@enabling the home button
                Else
                    ' When SafeLogin returns False, the dialog falls back to the repository root
                    ' and does not keep the previous listing.
                    trvFold.ClearNodes()
                    '@when open document repository is not running
                    lvdrfl.Clear()
                    '@clearing the list view items
                    imgCmbdrfl.Properties.Items.RemoveAt(1) '@Removing secod index
                    imgCmbdrfl.Properties.Items.AddRange(New Object() { _
                        New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Document Repository", "Document Repository", 18)})
                    '@Setting the document repository
                    imgCmbdrfl.SelectedIndex = 1
                    '@Setting the index
                    setsafedocs()
                    '@fill the user`s cabinets
                    btnUp.Enabled = False
                    '@disabling the up button
                    strfolid = ""
                    '@clearing the path id 
                    strnamepath = "Document Repository"
                    '@storing the name path of the document repository
                    txtPath.Text = "Document Repository"
                    '@fill the text box with the name path
                End If
            Else
                If trvFold.FocusedNode.HasChildren = True Then
                    '@checking if child is present
                    trvFold.DeleteNode(trvFold.FocusedNode.Nodes(0))
                End If
            End If
            ' strIdPath holds the id path from column 1. "0", "1" and "3" are the root values of
            ' that column and were handled above. When "\" plus strIdPath, or strIdPath itself,
            ' equals strfolid, the clicked node is the folder already open, so only OK is enabled
            ' and nothing is re-listed.
            If strIdPath = "0" Then
                '@doing nothing
            ElseIf strIdPath = "1" Then
                '@IF title is safedocs then doing nothing 
            ElseIf strIdPath = "3" Then
                '@When the selected Node is document repository
                trvFold.ClearNodes()
                '@when open document repository is not running
                lvdrfl.Clear()
                imgCmbdrfl.Properties.Items.RemoveAt(1) '@Removing secod index
                imgCmbdrfl.Properties.Items.AddRange(New Object() { _
                    New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Document Repository", "Document Repository", 18)})
                '@Setting the document repository
                imgCmbdrfl.SelectedIndex = 1
                '@Setting the index
                setsafedocs()
                '@fill the user`s cabinets
                btnNew.Enabled = False
                btnHome.Enabled = False
                '@disabling the home button as it not browsable
                btnUp.Enabled = False
                '@disabling the backbutton
                strfolid = ""
                '@clearing the path id 
                strnamepath = "Document Repository"
                '@storing the name path of the document repository
                txtPath.Text = "Document Repository"
                '@fill the text box with the name path
            ElseIf "\" & strIdPath = strfolid Then
                '@Enableing teh ok button
                btnOk.Enabled = True
                '@enabling the ok button as this is the same folder which is open
            ElseIf strIdPath = strfolid Then
                '@Enableing teh ok button
                btnOk.Enabled = True
                '@enabling the ok button as this is the same folder which is open
            Else
                '@When we are clicking on the other folders rather than open folders
                strfolid = strIdPath.Substring(0, Math.Max(strIdPath.LastIndexOf("\"), 0))
                '@keeping the parent ids of the clicked folder
                Dim strFolderId As String = strIdPath.Substring(strIdPath.LastIndexOf("\") + 1)
                '@Setting the id of the cicked `folder
                Dim strFolderName As String = strpath.Substring(strpath.LastIndexOf("\") + 1)
                '@Setting the title of the path name of the folder
                If strdrid = Nothing Then
                    '@IF user`s folder is clicked
                    blndra = False
                    ' With no drawer id the node is a folder below cabinet level, and setdrawfold
                    ' lists it with @INTID 2. With blndra False it also appends and focuses a new
                    ' node. strfolid keeps the parent ids (set above), so afterwards it holds the
                    ' clicked node's whole id path, while strnamepath is set to the full name path
                    ' from column 2.
                    setdrawfold(strFolderId, strFolderName)
                    blndra = True
                    '@Enntering the folder which is clicked
                    imgCmbdrfl.Properties.Items.RemoveAt(1) '@Removing secod index
                    imgCmbdrfl.Properties.Items.AddRange(New Object() { _
                        New DevExpress.XtraEditors.Controls.ImageComboBoxItem(strFolderName, strFolderName, imgindex)})
                    '@Setting the document repository
                    imgCmbdrfl.SelectedIndex = 1
                    '@Setting the index
                    Dim addedNode As DevExpress.XtraTreeList.Nodes.TreeListNode
                    addedNode = trvFold.FocusedNode
                    trvFold.DeleteNode(trvFold.FocusedNode)
                    '@deleting the focused node
                    trvFold.SetFocusedNode(addedNode)
                    strnamepath = strpath
                    'Setting the name path variable
                Else
                    '->Calling the set drawfolder
                    blndra = True
                    ' A drawer id marks a cabinet-level node. setdrawfold lists it with @INTID 3
                    ' and the drawer id, and because blndra is True it adds no tree node.
                    strnamepath = "Melranex"
                    setdrawfold(strFolderId, strFolderName, strdrid)
                    imgCmbdrfl.Properties.Items.RemoveAt(1) '@Removing secod index
                    imgCmbdrfl.Properties.Items.AddRange(New Object() { _
                        New DevExpress.XtraEditors.Controls.ImageComboBoxItem(strFolderName, strFolderName, imgindex)})
                    '@Setting the document repository
                    imgCmbdrfl.SelectedIndex = 1
                    '@Setting the index
                    Dim i As Integer
                    If trvFold.FocusedNode.HasChildren = True Then
                        '@checking if child is present
                        For i = trvFold.FocusedNode.Nodes.Count - 1 To 0 Step -1
                            trvFold.DeleteNode(trvFold.FocusedNode.Nodes(i))
                        Next
                    End If
                End If
            End If
            ' Every branch ends by showing strnamepath and hiding the dropdown.
            txtPath.Text = strnamepath
            trvFold.Visible = False
        Catch ex As Exception
            '***********************************************Error handler***************************************************************
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
            '***********************************************Error handler***************************************************************
        End Try
    End Sub
    '*DrawFolder_Double
    '*Purpose	:  calles sub filldrawer to fill the combo box and 
    '-> treeview
    '***************************************************************************
    Private Sub drawfolenter()
        Try
            '| +--------------------------------------------------------+
            '*	Purpose	:  Enter the selected drawer or folder
            '| +--------------------------------------------------------+
            Dim drflid As String
            Dim drflname As String
            Dim imgindx As Short
            trvFold.Visible = False
            If lvdrfl.SelectedItems.Count > 0 Then
                '@Checking whether user hace clicked any item in the list
                btnOk.Enabled = True
                '@Enabling the ok button
                drflid = lvdrfl.SelectedItems(0).Tag
                '@Getting the id of the selected item
                drflname = lvdrfl.SelectedItems(0).Text
                '@Getting the name of the selected item
                imgindx = lvdrfl.SelectedItems(0).ImageIndex
                '@Getting the index of the item
                If strnamepath = Nothing Then
                    '@Entering blank when the name path of the folder is blank
                    If Not node1 Is Nothing Then
                        trvFold.FocusedNode = node1
                    End If
                Else
                    '@checking with the last index of the folder after \
                    If trvFold.FocusedNode.GetDisplayText(0).ToString = strnamepath.Substring((strnamepath.LastIndexOf("\") + 1)) Then
                        '@First Checking the folder is file
                    Else
                        ' Hovering over the dropdown tree moves FocusedNode (see
                        ' trvFold_MouseMove). When the focused node's text no longer matches the
                        ' last segment of strnamepath, focus goes back to node1 so new children
                        ' attach under the folder on display. Example: strnamepath
                        ' "Melranex\Cab\Folder" is compared against "Folder".
                        trvFold.FocusedNode = node1
                        '@setting the node as the expanded node
                    End If
                End If
                ' Files are never entered. OK was already enabled above, so double-clicking a file
                ' only makes it ready to confirm.
                If drflid.StartsWith("FL") = True Then
                    Exit Sub
                    '@checking wheher any item is selected other than folders
                End If
                If blnopsafe = True Then
                    '@IF user has opne the open document repository
                    If lvdrfl.SelectedItems(0).SubItems.Count = 5 Then
                        ' Cabinet rows from filldrawer carry four subitems, which makes
                        ' SubItems.Count 5 once the name is counted, and the last one is the
                        ' drawer id. Folder rows from setdrawfold and file rows from filliconitem
                        ' carry three. A count of 5 therefore marks a cabinet, which is entered by
                        ' its drawer id.
                        setdrawfold(drflid, drflname, lvdrfl.SelectedItems(0).SubItems(4).Text)
                        ' The entered item is matched by display text among the children of the
                        ' focused node. The first child with the same name wins, so duplicate
                        ' names resolve to the first one.
                        For i As Integer = 0 To trvFold.FocusedNode.Nodes.Count - 1
                            If drflname = trvFold.FocusedNode.Nodes(i).GetDisplayText(0) Then
                                trvFold.SetFocusedNode(trvFold.FocusedNode.Nodes(i))
                                '@Setting the focused node as i
                                Exit For
                            End If
                        Next
                        btnHome.Enabled = True
                        imgCmbdrfl.Properties.Items.RemoveAt(1) '@Removing secod index
                        imgCmbdrfl.Properties.Items.AddRange(New Object() { _
                            New DevExpress.XtraEditors.Controls.ImageComboBoxItem(drflname, drflname, imgindx)})
                        '@Setting the folder name to`s document repository
                        imgCmbdrfl.SelectedIndex = 1
                        '@Setting the index
                    Else
                        blndra = False
                        '@Making false for draw false
                        setdrawfold(drflid, drflname)
                        btnHome.Enabled = True
                        imgCmbdrfl.Properties.Items.RemoveAt(1) '@Removing secod index
                        imgCmbdrfl.Properties.Items.AddRange(New Object() { _
                            New DevExpress.XtraEditors.Controls.ImageComboBoxItem(drflname, drflname, imgindx)})
                        '@Setting the folder name to`s document repository
                        imgCmbdrfl.SelectedIndex = 1
                        '@Setting the index
                        blndra = True
                    End If
                Else
                    ' In repository mode, tags "0" and "1" come from setsafedocs and mark the
                    ' Melranex and Safe Docs entries. Any other tag is a cabinet or folder id.
                    btnUp.Enabled = True
                    '@There is no document repository when open vault is running
                    If drflid.StartsWith("0") = True Then
                        '@setting the combo boc item
                        imgCmbdrfl.Properties.Items.RemoveAt(1) '@Removing secod index
                        imgCmbdrfl.Properties.Items.AddRange(New Object() { _
                            New DevExpress.XtraEditors.Controls.ImageComboBoxItem(drflname, drflname, imgindx)})
                        '@Setting the document repository
                        imgCmbdrfl.SelectedIndex = 1
                        '@Setting the index
                        '-> IF SelectedNode is Melranex
                        For i As Integer = 0 To trvFold.FocusedNode.Nodes.Count - 1
                            If drflname = trvFold.FocusedNode.Nodes(i).GetDisplayText(0) Then
                                trvFold.SetFocusedNode(trvFold.FocusedNode.Nodes(i))
                                '@Setting the focused node as i
                                Exit For
                            End If
                        Next
                        ' filldrawer clears the list and fills it with cabinets. In repository
                        ' mode it adds no tree nodes.
                        filldrawer()
                        btnNew.Enabled = True
                        btnHome.Enabled = True
                        strnamepath = "Melranex"
                    ElseIf drflid.StartsWith("1") = True Then
                        '@IF selected node is Safe docs
                        If SafeLogin() = True Then
                            '@Opening safe doc if the login is true
                            For i As Integer = 0 To trvFold.FocusedNode.Nodes.Count - 1
                                If drflname = trvFold.FocusedNode.Nodes(i).GetDisplayText(0) Then
                                    trvFold.SetFocusedNode(trvFold.FocusedNode.Nodes(i))
                                    '@Setting the focused node as i
                                    Exit For
                                End If
                            Next
                            '@Moving the selected node to that node which is open
                            imgCmbdrfl.Properties.Items.RemoveAt(1) '@Removing secod index
                            imgCmbdrfl.Properties.Items.AddRange(New Object() { _
                                New DevExpress.XtraEditors.Controls.ImageComboBoxItem(drflname, drflname, imgindx)})
                            '@Setting the document repository
                            imgCmbdrfl.SelectedIndex = 1
                            '@Setting the index
                            setdrawfold("FD00000001", drflname, "DR00000001")
                            strnamepath = "Safe Docs"
                            btnNew.Enabled = True
                            btnHome.Enabled = True
                        Else
                            '@If safe doc is not opending and scanning is running 
                            If blnscan = True Then
                                ' When SafeLogin returns False, the listing stays as it was.
                                ' During a scan, OK is disabled as well.
                                btnOk.Enabled = False
                                '@Disabling the OK button
                                Exit Sub
                            Else
                                Exit Sub
                            End If
                        End If
                    Else
                        '@Setting other draw
                        For i As Integer = 0 To trvFold.FocusedNode.Nodes.Count - 1
                            If drflname = trvFold.FocusedNode.Nodes(i).GetDisplayText(0) Then
                                trvFold.SetFocusedNode(trvFold.FocusedNode.Nodes(i))
                                '@Setting the focused node as i
                                Exit For
                            End If
                        Next
                        imgCmbdrfl.Properties.Items.RemoveAt(1) '@Removing secod index
                        imgCmbdrfl.Properties.Items.AddRange(New Object() { _
                            New DevExpress.XtraEditors.Controls.ImageComboBoxItem(drflname, drflname, imgindx)})
                        '@Setting the document repository
                        imgCmbdrfl.SelectedIndex = 1
                        '@Setting the index
                        If strnamepath = "Melranex" Then
                            blndra = False
                            '@setting the drawer false
                            setdrawfold(drflid, drflname)
                            '@fill the draws and cabinets
                            blndra = True
                            '@resetting the bool value
                            btnNew.Enabled = True
                            '@enabling the new button
                            btnHome.Enabled = True
                            '@enabling the home button
                        Else
                            blndra = False
                            '@setting the drawer false
                            setdrawfold(drflid, drflname)
                            '@fill the draws and cabinets
                            blndra = True
                            '@resetting the bool value
                            btnNew.Enabled = True
                            '@enabling the new button
                            btnHome.Enabled = True
                            '@enabling the home button
                        End If
                    End If
                End If
                txtPath.Text = strnamepath
            End If
        Catch ex As Exception
            '***********************************************Error handler***************************************************************
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
            '***********************************************Error handler***************************************************************
        End Try
    End Sub
    '*FillDrawer
    '*Purpose	: Fill user`s Cabinets and Folder in Docs Vault
    '-> called at on load
    '***********************************************************************
    Private Sub filldrawer()
        '| +--------------------------------------------------------+
        '* Purpose  : Fill user`s Cabinets and Folder in Docs Vault
        '| +--------------------------------------------------------+
        Try
            ' ListView.Clear removes the columns as well as the items, which is why every listing
            ' adds its columns again at the end.
            lvdrfl.Clear()
            '@First we clear the listview to fill the data of cabinets and draws
            If blnopsafe = True Then
                '@If user has given tthe hold of open document repository
                trvFold.BeginUnboundLoad()
                '@call Function to disabe the tree
                Node = trvFold.AppendNode(New Object() {"Melranex"}, -1, -1, -1, 2)
                '@Creating the parent node as melranex
                Node.Tag = "0"
                '@Going for the parent of becoming melranex
                Node.Item(1) = "0"
                '@0 as header
                Node.Item(2) = "Melranex"
                '@Settting the header text and path
                trvFold.SetFocusedNode(Node)
                '@Setting the focused node
                trvFold.EndUnboundLoad()
                '@Enable the tree
            ElseIf blnscan = True Then
                ' At the cabinet list of a scan, OK stays off until lvdrfl_MouseUp or lvdrfl_KeyUp
                ' sees a selection.
                btnOk.Enabled = False
                '@Disabling the OK button
            End If
            Dim cmdfilldrawer As New FbCommand()
            '@Declaring the database command
            With cmdfilldrawer
                .CommandText = "SELECTDRFL"
                '@Calling the stored procedure
                .CommandType = CommandType.StoredProcedure
                .Connection = fbcon
                ' @INTID 4 with @FLID 0 asks for the top-level cabinet list. The same procedure
                ' serves deeper levels with @INTID 2 and 3 in setdrawfold.
                .Parameters.Add("@INTID", 4)
                .Parameters.Add("@FLID", 0)
            End With
            ' Row layout here: column 0 is the drawer id, 1 the name, 3 the item id, 4 the
            ' description, 5 the creation date, plus "iconid". The row for drawer DR00000001 is
            ' skipped. This form reaches that drawer only through the Safe Docs entry, together
            ' with FD00000001.
            Dim readdrawerlist As FbDataReader
            '@Declaring the data Reader
            readdrawerlist = cmdfilldrawer.ExecuteReader()
            '@Executing the reader
            While readdrawerlist.Read()
                '@Looping throughout the records
                If readdrawerlist(0).ToString <> "DR00000001" Then
                    '@Checking if the record is not for docrepository
                    Dim listitem As New ListViewItem(readdrawerlist(1).ToString())
                    '@Adding records in listview
                    listitem.ImageIndex = CInt(readdrawerlist("iconid"))
                    listitem.Tag = readdrawerlist(3).ToString()
                    listitem.SubItems.Add(readdrawerlist(4).ToString())
                    '@Adding path of the folder
                    listitem.SubItems.Add("")
                    '@leaving blank space for size
                    listitem.SubItems.Add(readdrawerlist(5).ToString())
                    ' The drawer id goes into SubItems(4). drawfolenter reads it there and relies
                    ' on the total count of 5 to tell cabinets from folders.
                    listitem.SubItems.Add(readdrawerlist(0).ToString())
                    lvdrfl.Items.Add(listitem)
                    '@Adding the lisview
                    If blnopsafe = True Then
                        'adding the item in treeview
                        Dim fldrNode As DevExpress.XtraTreeList.Nodes.TreeListNode
                        ' Tree nodes are added only in Melranex mode, under the root created
                        ' above. Item(1) starts a fresh "\id" path at cabinet level, and Item(3)
                        ' holds the drawer id that marks the node as a cabinet.
                        fldrNode = trvFold.AppendNode(New Object() {readdrawerlist(1).ToString()}, Node)
                        '@Addning the cabinet which are attached to the user
                        fldrNode.StateImageIndex = CInt(readdrawerlist("iconid"))
                        fldrNode.Tag = readdrawerlist(3).ToString()
                        '@Setting the id as a tag
                        fldrNode.Item(1) = "\" & readdrawerlist(3).ToString()
                        '@setting the cabinet id
                        fldrNode.Item(2) = readdrawerlist(1).ToString()
                        '@Setting the cabinet name as Sub node
                        fldrNode.Item(3) = readdrawerlist(0).ToString()
                    End If
                End If
            End While
            readdrawerlist.Close()
            '@Closing reader
            cmdfilldrawer.Dispose()
            '@Disposing the resources
            lvdrfl.Columns.Clear()
            lvdrfl.Columns.Add("Name", 150, HorizontalAlignment.Left)
            lvdrfl.Columns.Add("Description", 150, HorizontalAlignment.Left)
            lvdrfl.Columns.Add("Size", 75, HorizontalAlignment.Right)
            lvdrfl.Columns.Add("Created", 150, HorizontalAlignment.Left)
        Catch ex As Exception
            '***********************************************Error handler***************************************************************
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
            '***********************************************Error handler***************************************************************
        End Try
    End Sub
    '*Setdrawefolder
    '*Purpose	: Setting the drawer and folder when user click on cabinets and
    '-> draws
    Private Function setdrawfold(ByVal flid As String, ByVal flname As String, Optional ByVal drid As String = Nothing)
        '| +--------------------------------------------------------+
        '* Purpose   : Cahnge the Drawer and Folder
        '| +--------------------------------------------------------+
        Try
            ' The icon of the item being entered is taken before the list is cleared, so the new
            ' tree node shows the same image. It stays 0 when nothing is selected.
            Dim drawFldImgIdx As Integer
            '@Declaring the variable for storing image index
            If lvdrfl.SelectedItems.Count > 0 Then
                drawFldImgIdx = lvdrfl.SelectedItems(0).ImageIndex
                '@Storing the image index
            End If
            lvdrfl.Clear()
            '@Clearing the list view
            Dim cmdSetdrawfold As New FbCommand("SELECTDRFL", fbcon)
            '@Declaring the database command
            With cmdSetdrawfold
                .CommandType = CommandType.StoredProcedure
                ' When drid is Nothing, a folder is listed with @INTID 2 and the folder id.
                ' Otherwise a cabinet is listed with @INTID 3 and the drawer id. Up is disabled
                ' meanwhile and enabled again once the rows are read.
                If drid = Nothing Then
                    '@Deciding whether user is requesting for draw
                    .Parameters.Add("@INTID", 2)
                    '@If drawer requested the passing INtId as 2
                    .Parameters.Add("@FLID", flid)
                    '@Passing the folder value
                Else
                    .Parameters.Add("@INTID", 3)
                    '@Requesting for folders
                    .Parameters.Add("@FLID", drid)
                    '@Passing the drawer id
                    btnUp.Enabled = False
                    '-> Requesting for cabinet
                End If
            End With
            ' The command runs before the paths are extended. strfolid and strnamepath then always
            ' get "\" plus flid and flname, whatever the query returns. A caller that re-lists the
            ' folder it is already in must remove one segment, or the last entry appears twice.
            Dim readerSetDrawfold As FbDataReader
            '@Declaring the data Reader
            readerSetDrawfold = cmdSetdrawfold.ExecuteReader()
            '@Executing the reader
            strfolid = strfolid & "\" & flid
            'Concatinating the string for folder id
            strnamepath = strnamepath & "\" & flname
            'Concatinating the string for folder name
            If blndra = False Then
                Dim fldNode As DevExpress.XtraTreeList.Nodes.TreeListNode
                ' The new node is a child of the focused node. StrComp turns 0 into "0", so under
                ' the Melranex root (tag "0") the paths restart, with Item(1) "\C" and the drawer
                ' id in Item(3). Deeper down they extend the parent's paths: "\C" plus folder F
                ' gives "\C\F".
                fldNode = trvFold.AppendNode(New Object() {flname}, trvFold.FocusedNode)
                '@Setting the treenode
                fldNode.Tag = flid
                '@Setting the id as a tagname
                If StrComp(trvFold.FocusedNode.Tag, 0, CompareMethod.Text) <> 0 Then
                    '@Checking if folder is not cabinet then
                    fldNode.Item(1) = trvFold.FocusedNode.Item(1) & "\" & fldNode.Tag
                    '@Setting the path
                    fldNode.Item(2) = trvFold.FocusedNode.Item(2) & "\" & flname
                    'Setting the path as secod item
                    fldNode.StateImageIndex = drawFldImgIdx
                    '@setting the state Image
                    fldNode.SelectImageIndex = drawFldImgIdx
                    '@setting the select Image
                Else
                    fldNode.Item(1) = "\" & fldNode.Tag
                    '@Setting the path
                    fldNode.Item(2) = "\" & flname
                    'Setting the path as secod item
                    fldNode.Item(3) = drid
                    'Setting the drawer id as third item
                    fldNode.StateImageIndex = drawFldImgIdx
                    '@setting the state Image
                    fldNode.SelectImageIndex = drawFldImgIdx
                    '@setting the select Image
                End If
                trvFold.SetFocusedNode(fldNode)
            End If
            lvdrfl.Clear()
            'Clear the items
            Dim listitem As ListViewItem
            '@Declaring the listview variable
            While readerSetDrawfold.Read()
                '@Looping throughout the data reader to fill the list
                listitem = New ListViewItem(readerSetDrawfold(1).ToString())
                '@Adding the listview item
                If InStr(strfolid, "FD00000001", CompareMethod.Text) <> 0 Then
                    ' Folder rows inside Safe Docs, meaning any id path containing FD00000001, use
                    ' image 14. All other folder rows use image 0.
                    listitem.ImageIndex = 14
                Else
                    listitem.ImageIndex = 0
                End If
                ' Rows from this call use column 0 as the item id, while filldrawer takes the id
                ' from column 3 and the drawer id from column 0.
                listitem.Tag = readerSetDrawfold(0).ToString()
                '@Adding Id as a tag
                listitem.SubItems.Add(readerSetDrawfold(4).ToString())
                listitem.SubItems.Add("")
                listitem.SubItems.Add(readerSetDrawfold(5).ToString())
                lvdrfl.Items.Add(listitem)
                '@Adding subitems
            End While
            btnUp.Enabled = True
            readerSetDrawfold.Close()
            '@Closing reader
            cmdSetdrawfold.Dispose()
            '@Disposing resources
            If blnfile = True Then
                '@Checking if files need to be filled
                Dim cmdfillfile As FbCommand
                Dim readerfilljs As FbDataReader
                '@Declaring the data Reader
                cmdfillfile = New FbCommand()
                With cmdfillfile
                    .CommandText = "FILLFOLDERFILES"
                    '@Calling the stored procedure
                    .CommandType = CommandType.StoredProcedure
                    .Connection = fbcon
                    If drid = Nothing Then
                        ' FILLFOLDERFILES follows the same switch as SELECTDRFL: @INTID 3 with the
                        ' folder id, or 4 with the drawer id.
                        .Parameters.Add("@INTID", 3)
                        '@Declaring the parameter
                        .Parameters.Add("@FFID", flid)
                        '@Passing the folder id
                    Else
                        .Parameters.Add("@INTID", 4)
                        '@Declaring the parameters
                        .Parameters.Add("@FFID", drid)
                        '@Passing the drawer id
                    End If
                End With
                readerfilljs = cmdfillfile.ExecuteReader()
                '@Executing the datareader
                Dim strsize As String
                While readerfilljs.Read()
                    ' Column 3 is divided by 1024 and shown in KB, using VB rounding. 1536 gives
                    ' 1.5, which becomes "2 KB". 2560 gives 2.5, which becomes "2 KB" because CInt
                    ' rounds halves to even. Val returns 0 for non-numeric text, which gives "0
                    ' KB".
                    strsize = CStr(CInt(Val(readerfilljs.Item(3)) / 1024)) & " KB"
                    '@Converting size into KB
                    Call filliconitem(readerfilljs.Item(1).ToString, readerfilljs.Item(0).ToString, readerfilljs.Item(2).ToString, strsize, (readerfilljs(6).ToString))
                End While
                '@Calling function to add item in the listview
                readerfilljs.Close()
                cmdfillfile.Dispose()
            End If
            lvdrfl.Columns.Clear()
            '@Clear the columns
            lvdrfl.Columns.Add("Name", 150, HorizontalAlignment.Left)
            lvdrfl.Columns.Add("Description", 150, HorizontalAlignment.Left)
            lvdrfl.Columns.Add("Size", 75, HorizontalAlignment.Right)
            lvdrfl.Columns.Add("Created", 150, HorizontalAlignment.Left)
            btnOk.Enabled = True
            '@enabling the ok button
        Catch ex As Exception
            '***********************************************Error handler***************************************************************
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
            '***********************************************Error handler***************************************************************
        End Try
    End Function
    '*Scanning Listview File Item by list
    '***************************************
    Private Sub filliconitem(ByVal filename As String, ByVal fileid As String, ByVal filedesc As String, ByVal filesize As String, ByVal filedate As String)
        '| +--------------------------------------------------------+
        '* Purpose  : Show the File item with icon when treeview is clicked
        '| +--------------------------------------------------------+
        Dim ext As String
        '@Declaring the variable for extensiion
        Dim fileitem As New ListViewItem(filename)
        '@Setting the file name in listview item
        Try
            ' The extension keeps its dot: "report.pdf" gives ".pdf", and "a.b.txt" gives ".txt".
            ' All names without a dot share one fixed key, and with it one icon.
            If InStr(filename, ".") > 0 Then
                ext = filename.Substring((filename.LastIndexOf(".")))
            Else
                ext = "Corwin"
            End If
            '@Code for setting the image index dynamically from the imagelist
            If idx = -1 Then
                '@declaring the imageindex dynamically
                nidx = IconArray.IndexOf(ext)
                '@Searching the extension in the icon array collection
                If nidx = -1 Then
                    '@If the icon is not present in the icon array collection
                    folImagelist.Images.Add(objmyimg.GetDefaultIcon(ext, IconType.select_file, True))
                    '@Adding the icon in the imagelist
                    MainModule.objMain.iconCombo.Items.AddRange(New Object() { _
                    New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", folImagelist.Images.Count - 1, folImagelist.Images.Count - 1)})
                    ' The icon is appended to folImagelist and the extension to IconArray in the
                    ' same step. While the two lists are the same length, IndexOf(ext) equals the
                    ' index of the new image. The iconCombo on objMain gets an item with that same
                    ' index as its value and image.
                    IconArray.Add(ext)
                    '@Storing the new extension in icon array collection
                    nidx = IconArray.IndexOf(ext)
                End If
            End If
            '@code end
            fileitem.ImageIndex = nidx
            '@setting the image index in listview
            nidx = idx
            '@when clicking on other then the selecteditem doesnot have the imageindex
            fileitem.Tag = fileid
            '@Setting the listview item tag
            fileitem.SubItems.Add(filedesc)
            '@Adding file details
            fileitem.SubItems.Add(filesize)
            '@Adding file Size
            fileitem.SubItems.Add(filedate)
            '@Adding file date
            lvdrfl.Items.Add(fileitem)
            '@Adding file item in listview
        Catch ex As Exception
            '***********************************************Error handler***************************************************************
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
            '***********************************************Error handler***************************************************************
        End Try
    End Sub
    '*Function: This Function used to fill the icon array
    '*Purpose	: To Fill the Icon array on its length
    '*Input		: Filling array
    '*Ouput		: Sending call to sub for filling the length 
    '***************************************************************************
    Private Sub fillIconCollection(ByVal i As Short)
        ' Each call adds one empty placeholder, which keeps IconArray the same length as the image
        ' list it mirrors.
        IconArray.Add("")
        '@Adding the default value the icon array as 16n64
    End Sub
    '*OpenDoc_ButtonPressed
    '*Purpose	:Show the treeview for selecting the target
    '-> cabinet and folder. Called at button click
    '_________________________________________________________________________
    Private Sub cmbSelectOpen_ButtonPressed(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles cmbSelectOpen.ButtonPressed
        '| +--------------------------------------------------------+
        '* Purpose   : Disable and Enable of folder tree in combobox
        '| +--------------------------------------------------------+
        Try

            ' Each press toggles the tree as a dropdown. On opening, the focused node is saved in
            ' node1 so hovering cannot change the location that was showing.
            If trvFold.Visible = False Then
                trvFold.Visible = True
                '@If the folder is visible 
                trvFold.ExpandAll()
                '@expanding the tree
                node1 = trvFold.FocusedNode
                trvFold.Select()
                '@Selecting the tree
            Else
                trvFold.Visible = False
            End If
        Catch ex As Exception
            '***********************************************Error handler***************************************************************
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
            '***********************************************Error handler***************************************************************
        End Try
    End Sub
    '*Goup_ItemClick
    '*Purpose	: Move the User in Cabinet and folder level. called at click event
    '_________________________________________________________________________
    Private Sub barUp_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles barUp.ItemClick
        '| +--------------------------------------------------------+
        '*	Purpose	: Go to Up in the cabinet levels
        '|+--------------------------------------------------------+
        trvFold.Visible = False
        Try
            barUp.Enabled = True
            '@Enabling the barup if earlier disabled
            Dim listData As FbDataReader
            '@Declaring the data reader
            Dim cmdGoupListview As FbCommand
            '@Declaring the sqlcommand
            cmdGoupListview = New FbCommand("SELECTDRFL1", fbcon)
            '@setting the stored procedure and passing the database connection
            '@ Checking whether the command is to be executed at last level 
            'find out whether to run at cabinet level or
            Dim Occurat As Integer = strfolid.LastIndexOf("\")
            If strnamepath <> Nothing Then
                ' Same resync as in drawfolenter: a focused node whose text differs from the last
                ' name segment is replaced by node1 before nodes are deleted below.
                If trvFold.FocusedNode.GetDisplayText(0).ToString = strnamepath.Substring((strnamepath.LastIndexOf("\") + 1)) Then
                Else
                    trvFold.FocusedNode = node1
                End If
            ElseIf Not node1 Is Nothing Then
                trvFold.FocusedNode = node1
            End If

            ' Occurat is the position of the last backslash in strfolid before any trim. 0 means
            ' one level deep ("\C"), and anything larger means deeper.
            With cmdGoupListview
                .CommandType = CommandType.StoredProcedure
                '@Declaring the Command text
                If Occurat = 0 Then '-> cabinet level
                    .Parameters.Add("@INTID", 1)
                    '@If cursor is at cabinet level
                    .Parameters.Add("@UID", strUserId)
                    .Parameters.Add("@FLID", "0")
                    strfolid = strfolid.Substring(0, strfolid.LastIndexOf("\"))
                    '@Substracting the path
                    strnamepath = strnamepath.Substring(0, strnamepath.LastIndexOf("\"))
                    'Substracting the name path
                    Dim strfocus As String
                    strfocus = trvFold.FocusedNode(3)
                    trvFold.DeleteNode(trvFold.FocusedNode)
                    '@deleting the focused node
                Else
                    .Parameters.Add("@INTID", 2)
                    '@Declaring the parameters
                    .Parameters.Add("@UID", strUserId)
                    ' The parent id is the 10 characters before the last backslash of the
                    ' untrimmed path. For "\FD00000003\FD00000007" the last backslash sits at
                    ' index 11, and Substring(1, 10) gives "FD00000003". An id of any other length
                    ' shifts this window. An Occurat below 10 throws, and the Catch below takes
                    ' the exception.
                    .Parameters.Add("@FLID", strfolid.Substring((Occurat - 10), 10))
                    strfolid = strfolid.Substring(0, strfolid.LastIndexOf("\"))
                    strnamepath = strnamepath.Substring(0, strnamepath.LastIndexOf("\"))

                    Dim trvfocusednode As DevExpress.XtraTreeList.Nodes.TreeListNode
                    trvfocusednode = trvFold.FocusedNode
                    trvFold.SetFocusedNode(trvFold.FocusedNode.ParentNode)
                    trvFold.DeleteNode(trvfocusednode)
                    '@setting the focused node as the parent node
                End If
            End With
            listData = cmdGoupListview.ExecuteReader()
            '@Executing the data reader
            lvdrfl.Clear()
            '@Clearing the items in the listview
            Dim listitem As ListViewItem
            '@Declaring the listview item
            If Occurat = 0 Then
                ' At one level deep, going up means the cabinet list: filldrawer rebuilds both
                ' tree and list, and Up is disabled.
                listData.Close()
                cmdGoupListview.Dispose()
                trvFold.ClearNodes()
                filldrawer()
                barUp.Enabled = False
            Else
                While listData.Read()
                    '@Looping throughout the records
                    listitem = New ListViewItem(listData(1).ToString)
                    'Adding the name of the folder on the basis of the instance
                    If Occurat = 0 Then
                        listitem.ImageIndex = 0
                    Else
                        listitem.ImageIndex = 1
                        listitem.Tag = listData(0).ToString
                        listitem.SubItems.Add(listData(4).ToString)
                        'Adding the desctiption
                        listitem.SubItems.Add("")
                        listitem.SubItems.Add(listData(5).ToString)
                        'Adding the date
                        lvdrfl.Items.Add(listitem)
                        '@Adding the item in the list view
                    End If
                End While
                listData.Close()
                '@Closing the reader 
                cmdGoupListview.Dispose()
                '@Disposing the resources
                If blnfile = True Then
                    '@If files are to be shown 
                    Dim cmdfillfile As FbCommand
                    '@Declaring the database command
                    Dim readerfilljs As FbDataReader
                    '@Declaring the data Reader
                    cmdfillfile = New FbCommand()
                    '@Initializing the object
                    With cmdfillfile
                        .CommandText = "FILLFOLDERFILES"
                        '@Calling the stored procedure
                        .CommandType = CommandType.StoredProcedure
                        .Connection = fbcon
                        If Occurat = 0 Then
                            .Parameters.Add("@INTID", 4)
                            '@Declaring the parameter
                            .Parameters.Add("@FFID", strfolid)
                            '@Passing the folder id
                        Else
                            .Parameters.Add("@INTID", 3)
                            '@Declaring the parameters
                            .Parameters.Add("@FFID", strfolid.Substring((Occurat - 10), 10))
                            '@Passing the folder id
                        End If
                    End With
                    readerfilljs = cmdfillfile.ExecuteReader()
                    '@Executing the datareader
                    While readerfilljs.Read()
                        Call filliconitem(readerfilljs.Item(1).ToString, readerfilljs.Item(0).ToString, readerfilljs.Item(2).ToString, readerfilljs.Item(3).ToString, (readerfilljs.Item(6).ToString))
                    End While
                    '@Calling function to add item in the listview
                    readerfilljs.Close()
                    '@closing the reader
                    cmdfillfile.Dispose()
                    '@diposing the resources
                End If
            End If
            lvdrfl.Columns.Clear()
            lvdrfl.Columns.Add("Name", 125, HorizontalAlignment.Left)
            lvdrfl.Columns.Add("Description", 125, HorizontalAlignment.Left)
            lvdrfl.Columns.Add("Size", 75, HorizontalAlignment.Right)
            lvdrfl.Columns.Add("Created", 150, HorizontalAlignment.Left)
            '-> Changing the combobox when goup button presesd
            If trvFold.FocusedNode.Tag.ToString.StartsWith("0") Then
                ' lbxctrl holds a single item that mirrors the focused node. RemoveAt(0) needs
                ' that item to exist.
                lbxctrl.Items.RemoveAt(0)
                lbxctrl.Items.Add(trvFold.FocusedNode.GetValue(0), trvFold.FocusedNode.StateImageIndex)
            Else
                If trvFold.FocusedNode.Item(1).ToString.LastIndexOf("\") = 0 Then
                    lbxctrl.Items.RemoveAt(0)
                    lbxctrl.Items.Add(trvFold.FocusedNode.GetValue(0), trvFold.FocusedNode.StateImageIndex)
                Else
                    lbxctrl.Items.RemoveAt(0)
                    lbxctrl.Items.Add(trvFold.FocusedNode.GetValue(0), trvFold.FocusedNode.StateImageIndex)
                End If
            End If
            txtPath.Text = strnamepath
            '@Setting the tex path when up click
        Catch ex As Exception
            '***********************************************Error handler***************************************************************
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
            '***********************************************Error handler***************************************************************
        End Try
    End Sub
    '*barNew_ItemClick
    '*Purpose	: forward at 2nd level from 1st
    '_________________________________________________________________________
    Private Sub barNew_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles barNew.ItemClick
        '| +--------------------------------------------------------+
        '* Purpose  : New Cabinet and Folder Adding
        '| +--------------------------------------------------------+
        trvFold.Visible = False
        ' At the root the dialog is created with True, and elsewhere with False. Both calls pass
        ' the focused node.
        If lbxctrl.Items(0).Value = "Melranex Proffessional" Then
            Dim subjectfrm As New frmCanbinet_Folder(True, trvFold.FocusedNode)
            '@Declaring the form
            Try
                subjectfrm.Tag = "Add New"
                '@Setting the values in the form text
                subjectfrm.blnOpenvault = True
                subjectfrm.ShowDialog()
                '@Showing form as dialog
                strMaxTag = subjectfrm.strmaxTag
                subjectfrm.Dispose()
                '@Disposing resources
                filldrawer()
                '@fill the dralers and cabinet
            Catch ex As Exception
                '***********************************************Error handler***************************************************************
                If Show_Error = True Then
                    MessageBox.Show(ex.ToString)
                End If
                '***********************************************Error handler***************************************************************
            End Try
        Else
            Dim subjectfrm As New frmCanbinet_Folder(False, trvFold.FocusedNode)
            '@Declaring the form
            Try
                subjectfrm.Tag = "Add New"
                '@Setting the values in the form text
                subjectfrm.blnOpenvault = True
                subjectfrm.ShowDialog()
                '@Showing form as dialog
                strMaxTag = subjectfrm.strmaxTag
                subjectfrm.Dispose()
                '@Disposing resources
                '-> Refresh values and Setting the path
                Dim strdrid As String = trvFold.FocusedNode(3)
                '@Storing the draw id
                Dim strIdPath As String = trvFold.FocusedNode(1)
                '@Storing the id path of the folder
                Dim strpathname As String = trvFold.FocusedNode(2)
                '@Storing the path
                lvdrfl.Clear()
                '@Clearing the list view
                Dim strFolderId As String = strIdPath.Substring((strIdPath.LastIndexOf("\") + 1))
                '@Getting the folder id
                Dim strFolderName As String = strpathname.Substring((strpathname.LastIndexOf("\") + 1))
                '@Getting the title name

                If strdrid = Nothing Then
                    setdrawfold(strFolderId, strFolderName)
                    lbxctrl.Items.RemoveAt(0)
                    lbxctrl.Items.Add(strFolderName, 1)
                Else
                    setdrawfold(strFolderId, strFolderName, strdrid)
                    lbxctrl.Items.RemoveAt(0)
                    lbxctrl.Items.Add(strFolderName, 0)
                End If
                '@Adding sub item according to the selected item
                trvFold.ClearNodes()
                '@Clearing the treeview
                'Refresing the treeview 
                Dim folIds() As String
                '@Declaring the variable to store ids
                Dim folNames() As String
                '@Declaring the variable to store name
                folIds = strIdPath.Split("\")
                ' Splitting a path that starts with a backslash yields an empty first element, so
                ' the loop starts at 1. Example: "\A\B" becomes {"", "A", "B"}. The first level
                ' gets Item(3) = strdrid and image 0, and deeper levels get image 1.
                folNames = strpathname.Split("\")
                trvFold.BeginUnboundLoad()
                Node = trvFold.AppendNode(New Object() {("Melranex Proffessional")}, -1)
                'adding the node
                Node.Tag = "0"
                Node.Item(1) = "0"
                Node.Item(2) = "Melranex Proffessional"
                Node.StateImageIndex = 3

                trvFold.SetFocusedNode(Node)
                trvFold.EndUnboundLoad()
                Dim i As Integer
                '*To show the items in the listview
                For i = 1 To folIds.Length - 1
                    '@Executing loop for the length of the folder
                    Node = trvFold.AppendNode(New Object() {folNames(i)}, trvFold.FocusedNode)
                    Node.Tag = folIds(i)
                    'Setting the id as a tag
                    If StrComp(trvFold.FocusedNode.Tag, 0, CompareMethod.Text) <> 0 Then
                        'If the tag is cabinet then
                        Node.Item(1) = trvFold.FocusedNode.Item(1) & "\" & folIds(i)
                        Node.Item(2) = trvFold.FocusedNode.Item(2) & "\" & folNames(i)
                        Node.StateImageIndex = 1 '@Setting the treetlist icon
                    Else
                        Node.Item(1) = "\" & folIds(i)
                        Node.Item(2) = "\" & folNames(i)
                        Node.Item(3) = strdrid
                        Node.StateImageIndex = 0
                    End If
                    trvFold.SetFocusedNode(Node)
                Next
                trvFold.SetFocusedNode(Node)
                strnamepath = strpathname
                strfolid = strIdPath
                txtPath.Text = strnamepath
                '@Setting the values in variables
            Catch ex As Exception
                '***********************************************Error handler***************************************************************
                If Show_Error = True Then
                    MessageBox.Show(ex.ToString)
                End If
                '***********************************************Error handler***************************************************************
            End Try
        End If
    End Sub
    '*lbCtrl_Click
    '*Purpose	: calling subs to show the images in the imagelist
    '_________________________________________________________________________
    Private Sub lbxctrl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbxctrl.Click
        '| +--------------------------------------------------------+
        '*	Purpose	: Chage trv control visibility and calling fillimage
        '| +--------------------------------------------------------+
        Try
            If trvFold.Visible = False Then
                trvFold.Visible = True
            Else
                trvFold.Visible = False
            End If
            trvFold.ExpandAll()
        Catch ex As Exception
            '***********************************************Error handler***************************************************************
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
            '***********************************************Error handler***************************************************************
        End Try
    End Sub
    '********************************************************************
    '*Function: This Sub called at click event
    '*Input: It is called at click event
    '*Output: Disable the tree
    '********************************************************************
    Private Sub txtPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPath.Click
        '| +--------------------------------------------------------+
        '*	Purpose	: Disabling the tree
        '| +--------------------------------------------------------+
        trvFold.Visible = False
    End Sub
    '********************************************************************
    '*Function: This Sub called at click event
    '*Input: It is called at click event
    '*Output: Disable the tree
    '********************************************************************
    Private Sub barcmbItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles barcmbItem.ItemClick
        '| +--------------------------------------------------------+
        '*	Purpose	: Disabling the tree
        '| +--------------------------------------------------------+
        trvFold.Visible = False
    End Sub
    '********************************************************************
    '*Function: This Sub called at click event
    '*Input: It is called at click event
    '*Output: Disable the tree
    '********************************************************************
    Private Sub barListitem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles barListitem.ItemClick
        '| +--------------------------------------------------------+
        '*	Purpose	: Disabling the tree
        '| +--------------------------------------------------------+
        trvFold.Visible = False
    End Sub
    '********************************************************************
    '*Function: This Sub called at click event of the cancel
    '*Input: It is called at click event of the cancel button
    '*Output: empty the drfl and fate the path to blank
    '********************************************************************
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        '| +--------------------------------------------------------+
        '*	Purpose	: Setting blank value to drfl and ptah
        '| +--------------------------------------------------------+
        strfolid = ""
        '@Setting blank value of the folder
        strnamepath = ""
        '@Clarifying the path
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        '@setting the dislog result to cancel
    End Sub
    '*Up_Click
    '*Purpose	: Call item click
    '-> called at click event
    '_________________________________________________________________________
    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        '| +--------------------------------------------------------+
        '*	Purpose	: Call the sub of up menu control
        '| +--------------------------------------------------------+
        trvFold.Visible = False
        Try
            btnUp.Enabled = True
            '@Enabling the barup if earlier disabled
            Dim listData As FbDataReader
            '@Declaring the data reader
            Dim cmdGoupListview As FbCommand
            '@Declaring the sqlcommand
            cmdGoupListview = New FbCommand("SELECTDRFL", fbcon)
            '@setting the stored procedure and passing the database connection
            '@ Checking whether the command is to be executed at last level 
            'find out whether to run at cabinet level or
            Dim Occurat As Integer
            ' A Nothing path gives -1 here, and an empty string also gives -1 from LastIndexOf.
            ' Both mean the top level.
            If strfolid Is Nothing = True Then
                Occurat = -1
            Else
                Occurat = strfolid.LastIndexOf("\")
            End If
            If strnamepath <> Nothing Then
                ' Hover may have moved the focused node, so node1 is restored before that node's
                ' parent is used below. The comparison is against the last segment of strnamepath.
                If trvFold.FocusedNode.GetDisplayText(0).ToString = strnamepath.Substring((strnamepath.LastIndexOf("\") + 1)) Then
                Else
                    trvFold.FocusedNode = node1
                End If
            ElseIf Not node1 Is Nothing Then
                trvFold.FocusedNode = node1
            End If
            If blnopsafe = False Then
                ' In repository mode, an empty path and the top of Safe Docs (strfolid
                ' "\FD00000001") both return to the repository root without running a query.
                If Occurat = -1 Then
                    trvFold.ClearNodes()
                    lvdrfl.Clear()
                    setsafedocs()
                    btnUp.Enabled = False
                    btnNew.Enabled = False
                    btnHome.Enabled = False
                    strnamepath = "Document Repository"
                    strfolid = ""
                    txtPath.Text = strnamepath
                    imgCmbdrfl.Properties.Items.RemoveAt(1) '@Removing secod index
                    imgCmbdrfl.Properties.Items.AddRange(New Object() { _
                        New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Document Repository", "Document Repository", 18)})
                    '@Setting the document repository
                    imgCmbdrfl.SelectedIndex = 1
                    Exit Sub
                ElseIf strfolid = "\FD00000001" Then
                    trvFold.ClearNodes()
                    lvdrfl.Clear()
                    setsafedocs()
                    btnUp.Enabled = False
                    btnHome.Enabled = False
                    btnNew.Enabled = False
                    strnamepath = "Document Repository"
                    strfolid = ""
                    txtPath.Text = strnamepath
                    imgCmbdrfl.Properties.Items.RemoveAt(1) '@Removing secod index
                    imgCmbdrfl.Properties.Items.AddRange(New Object() { _
                        New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Document Repository", "Document Repository", 18)})
                    '@Setting the document repository
                    imgCmbdrfl.SelectedIndex = 1
                    Exit Sub
                End If
            End If
            With cmdGoupListview
                .CommandType = CommandType.StoredProcedure
                '@Declaring the Command text
                If Occurat = 0 Then '-> cabinet level
                    ' Occurat 0 means one level deep, so going up lists cabinets again with @FLID
                    ' "0".
                    .Parameters.Add("@INTID", 1)
                    '@If cursor is at cabinet level
                    .Parameters.Add("@FLID", "0")
                    strfolid = strfolid.Substring(0, strfolid.LastIndexOf("\"))
                    '@Substracting the path
                    strnamepath = strnamepath.Substring(0, strnamepath.LastIndexOf("\"))
                    'Substracting the name path
                    If blnopsafe = False Then
                        Dim drawFocusednode As DevExpress.XtraTreeList.Nodes.TreeListNode
                        drawFocusednode = trvFold.FocusedNode
                        '@storing the focused node
                        trvFold.SetFocusedNode(trvFold.FocusedNode.ParentNode)
                        trvFold.DeleteNode(drawFocusednode)
                        '@deleting the last focused node
                    Else
                        'Deleting the treeview node
                        Dim strfocus As String
                        strfocus = trvFold.FocusedNode(3)
                        trvFold.DeleteNode(trvFold.FocusedNode)
                        '@deleting the focused node
                    End If
                Else
                    .Parameters.Add("@INTID", 2)
                    '@Declaring the parameters
                    .Parameters.Add("@FLID", strfolid.Substring((Occurat - 10), 10))
                    If blnopsafe = False Then
                        ' In repository mode, leaving the top of Safe Docs or Melranex returns to
                        ' the repository root.
                        If strnamepath = "Safe Docs" Or strnamepath = "Melranex" Then
                            trvFold.ClearNodes()
                            lvdrfl.Clear()
                            setsafedocs()
                            btnUp.Enabled = False
                            btnNew.Enabled = False
                            strnamepath = "Document Repository"
                            strfolid = ""
                            txtPath.Text = strnamepath
                            imgCmbdrfl.Properties.Items.RemoveAt(1) '@Removing secod index
                            imgCmbdrfl.Properties.Items.AddRange(New Object() { _
                                New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Document Repository", "Document Repository", 18)})
                            '@Setting the document repository
                            imgCmbdrfl.SelectedIndex = 1
                            Exit Sub
                            '-> Exiting the sub as it is the last level
                        Else
                            strfolid = strfolid.Substring(0, strfolid.LastIndexOf("\"))
                            strnamepath = strnamepath.Substring(0, strnamepath.LastIndexOf("\"))
                            If Occurat = 10 Then
                                trvFold.SetFocusedNode(trvFold.FocusedNode.ParentNode)
                                btnUp.Enabled = False
                            Else
                                'Deleting the treeview node
                                Dim drawFocusednode As DevExpress.XtraTreeList.Nodes.TreeListNode
                                drawFocusednode = trvFold.FocusedNode
                                '@storing the focused node
                                trvFold.SetFocusedNode(trvFold.FocusedNode.ParentNode)
                                trvFold.DeleteNode(drawFocusednode)
                                '@deleting the last focused node
                            End If


                        End If
                    Else
                        strfolid = strfolid.Substring(0, strfolid.LastIndexOf("\"))
                        strnamepath = strnamepath.Substring(0, strnamepath.LastIndexOf("\"))
                        'Deleting the treeview node
                        Dim trvfocusednode As DevExpress.XtraTreeList.Nodes.TreeListNode
                        trvfocusednode = trvFold.FocusedNode
                        trvFold.SetFocusedNode(trvFold.FocusedNode.ParentNode)
                        trvFold.DeleteNode(trvfocusednode)

                    End If
                End If
            End With
            If blnopsafe = False Then
                ' After the trim, a name path of "Melranex" or "" means cabinet level. filldrawer
                ' re-lists it, and the SELECTDRFL command is disposed without being run.
                If strnamepath = "Melranex" Or strnamepath = "" Then
                    filldrawer()
                    '-> fill the drawer when the up reaches at melranex folder
                    If blnscan = True Then
                        btnOk.Enabled = False
                    End If
                    cmdGoupListview.Dispose()
                    '-> Setting the imag chage combo
                    imgCmbdrfl.Properties.Items.RemoveAt(1) '@Removing secod index
                    imgCmbdrfl.Properties.Items.AddRange(New Object() { _
                        New DevExpress.XtraEditors.Controls.ImageComboBoxItem(trvFold.FocusedNode.GetValue(0), trvFold.FocusedNode.GetValue(0), trvFold.FocusedNode.StateImageIndex)})
                    '@Setting the document repository
                    imgCmbdrfl.SelectedIndex = 1
                    Exit Sub
                End If
            End If
            listData = cmdGoupListview.ExecuteReader()
            '@Executing the data reader
            lvdrfl.Clear()
            '@Clearing the items in the listview
            Dim listitem As ListViewItem
            '@Declaring the listview item
            If Occurat = 0 Then
                listData.Close()
                cmdGoupListview.Dispose()
                trvFold.ClearNodes()
                filldrawer()
                btnHome.Enabled = False
                btnUp.Enabled = False
            Else
                While listData.Read()
                    '@Looping throughout the records

                    listitem = New ListViewItem(listData(1).ToString)
                    'Adding the name of the folder on the basis of the instance
                    If Occurat = 0 Then
                        listitem.ImageIndex = 0
                    Else
                        listitem.Tag = listData(0).ToString
                        ' Rows with a "DR" id are cabinets and take their icon from column 2.
                        ' Folder rows use image 14 inside Safe Docs and 0 elsewhere.
                        If listitem.Tag.ToString.StartsWith("DR") Then
                            listitem.ImageIndex = CInt(listData(2))
                        Else
                            If InStr(strfolid, "FD00000001", CompareMethod.Text) <> 0 Then
                                listitem.ImageIndex = 14
                            Else
                                listitem.ImageIndex = 0
                            End If
                        End If
                        listitem.SubItems.Add(listData(4).ToString)
                        'Adding the desctiption
                        listitem.SubItems.Add("")
                        listitem.SubItems.Add(listData(5).ToString)
                        lvdrfl.Items.Add(listitem)
                        '@Adding the item in the list view

                    End If
                    btnOk.Enabled = True
                End While
                listData.Close()
                '@Closing the reader 
                cmdGoupListview.Dispose()

                '@Disposing the resources
                If blnfile = True Then
                    '@If files are to be shown 
                    Dim cmdfillfile As FbCommand
                    '@Declaring the database command
                    Dim readerfilljs As FbDataReader
                    '@Declaring the data Reader
                    cmdfillfile = New FbCommand()
                    '@Initializing the object
                    With cmdfillfile
                        .CommandText = "FILLFOLDERFILES"
                        '@Calling the stored procedure
                        .CommandType = CommandType.StoredProcedure
                        .Connection = fbcon
                        If Occurat = 0 Then
                            .Parameters.Add("@INTID", 4)
                            '@Declaring the parameter
                            .Parameters.Add("@FFID", strfolid)
                            '@Passing the folder id
                        Else
                            .Parameters.Add("@INTID", 3)
                            '@Declaring the parameters
                            .Parameters.Add("@FFID", strfolid.Substring((Occurat - 10), 10))
                            '@Passing the folder id
                        End If
                    End With
                    readerfilljs = cmdfillfile.ExecuteReader()
                    '@Executing the datareader
                    While readerfilljs.Read()
                        ' The size is passed here exactly as read, without the " KB" suffix. The
                        ' comparer then sorts on Val of the raw text.
                        Call filliconitem(readerfilljs.Item(1).ToString, readerfilljs.Item(0).ToString, readerfilljs.Item(2).ToString, readerfilljs.Item(3).ToString, (readerfilljs.Item(6).ToString))
                    End While
                    '@Calling function to add item in the listview
                    readerfilljs.Close()
                    '@closing the reader
                    cmdfillfile.Dispose()
                    '@diposing the resources
                End If
                lvdrfl.Columns.Add("Name", 150, HorizontalAlignment.Left)
                lvdrfl.Columns.Add("Description", 150, HorizontalAlignment.Left)
                lvdrfl.Columns.Add("Size", 75, HorizontalAlignment.Right)
                lvdrfl.Columns.Add("Created", 150, HorizontalAlignment.Left)
            End If
            '-> Changing the combobox when goup button presesd
            imgCmbdrfl.Properties.Items.RemoveAt(1) '@Removing secod index
            imgCmbdrfl.Properties.Items.AddRange(New Object() { _
                New DevExpress.XtraEditors.Controls.ImageComboBoxItem(trvFold.FocusedNode.GetValue(0), trvFold.FocusedNode.GetValue(0), trvFold.FocusedNode.StateImageIndex)})
            '@Setting the document repository
            imgCmbdrfl.SelectedIndex = 1
            txtPath.Text = strnamepath
            '@Setting the tex path when up click
        Catch ex As Exception
            '***********************************************Error handler***************************************************************
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
            '***********************************************Error handler***************************************************************
        End Try
    End Sub
    '*barNew_ItemClick
    '*Purpose	: forward at 2nd level from 1st
    '_________________________________________________________________________
    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        '| +--------------------------------------------------------+
        '* Purpose  : New Cabinet and Folder Adding
        '| +--------------------------------------------------------+
        trvFold.Visible = False
        Try
            If blnopsafe = True Then
                Dim subjectfrm As frmCanbinet_Folder
                If imgCmbdrfl.Text = "Melranex" Then
                    subjectfrm = New frmCanbinet_Folder(True, trvFold.FocusedNode)
                    '@Declaring the form
                    Try
                        subjectfrm.Tag = "Add New"
                        '@Setting the values in the form text
                        subjectfrm.blnOpenvault = True
                        subjectfrm.ShowDialog()
                        '@Showing form as dialog
                        strMaxTag = subjectfrm.strmaxTag
                        subjectfrm.Dispose()
                        '@Disposing resources
                        trvFold.ClearNodes()
                        strfolid = ""
                        lvdrfl.Clear()
                        filldrawer()
                        '@fill the dralers and cabinet
                    Catch ex As Exception
                        '***********************************************Error handler***************************************************************
                        If Show_Error = True Then
                            MessageBox.Show(ex.ToString)
                        End If
                        '***********************************************Error handler***************************************************************
                    End Try
                    Exit Sub
                End If
                subjectfrm = New frmCanbinet_Folder(False, trvFold.FocusedNode)
                '@Declaring the form
                subjectfrm.Tag = "Add New"
                '@Setting the values in the form text
                subjectfrm.blnOpenvault = True
                subjectfrm.ShowDialog()
                '@Showing form as dialog
                strMaxTag = subjectfrm.strmaxTag
                subjectfrm.Dispose()
                '@Disposing resources
                '-> Refresh values and Setting the path
                Dim strdrid As String = trvFold.FocusedNode(3)
                '@Storing the draw id
                Dim strIdPath As String = trvFold.FocusedNode(1)
                '@Storing the id path of the folder
                Dim strpathname As String = trvFold.FocusedNode(2)
                '@Storing the path
                lvdrfl.Clear()
                '@Clearing the list view
                Dim strFolderId As String = strIdPath.Substring((strIdPath.LastIndexOf("\") + 1))
                '@Getting the folder id
                Dim strFolderName As String = strpathname.Substring((strpathname.LastIndexOf("\") + 1))
                '@Getting the title name
                strfolid = strfolid.Substring(0, strfolid.LastIndexOf("\"))
                ' The last segment is trimmed before setdrawfold appends it again, so re-listing
                ' "\A\B" ends as "\A\B" rather than "\A\B\B". A path with no backslash makes
                ' Substring(0, -1) throw, and the outer Catch takes it.
                strnamepath = strnamepath.Substring(0, strnamepath.LastIndexOf("\"))
                If strdrid = Nothing Then
                    setdrawfold(strFolderId, strFolderName)
                    imgCmbdrfl.Properties.Items.RemoveAt(1) '@Removing secod index
                    imgCmbdrfl.Properties.Items.AddRange(New Object() { _
                        New DevExpress.XtraEditors.Controls.ImageComboBoxItem(strFolderName, strFolderName, 1)})
                    imgCmbdrfl.SelectedIndex = 1
                Else
                    setdrawfold(strFolderId, strFolderName, strdrid)
                End If
                Exit Sub
                '-> Adding the sub item in the list according to the path 
            End If
            '-> Drawer selected combobox atath is Melranex
            If imgCmbdrfl.Text = "Melranex" Then
                Dim subjectfrm As New frmCanbinet_Folder(True, trvFold.FocusedNode)
                '@Declaring the form
                subjectfrm.blnOpenvault = True
                subjectfrm.Tag = "Add New"
                subjectfrm.ShowDialog()
                '@Showing form as dialog
                strMaxTag = subjectfrm.strmaxTag
                subjectfrm.Dispose()
                lvdrfl.Clear()
                filldrawer()
                strnamepath = "Melranex"
            ElseIf imgCmbdrfl.Text = "Safe Docs" Then
                Dim drawFocusednode As DevExpress.XtraTreeList.Nodes.TreeListNode
                drawFocusednode = trvFold.FocusedNode
                '@taking the focused node
                Dim safeTag As Object = drawFocusednode.Tag
                Dim safePath As Object = drawFocusednode.Item(1)
                drawFocusednode.Tag = "FD00000001"
                drawFocusednode.Item(1) = "FD00000001"
                Dim subjectfrm As New frmCanbinet_Folder(False, drawFocusednode)
                '@Declaring the form
                subjectfrm.Tag = "Add New"
                subjectfrm.blnOpenvault = True
                'showing the dialog
                subjectfrm.ShowDialog()
                '@Showing form as dialog
                strMaxTag = subjectfrm.strmaxTag
                subjectfrm.Dispose()
                drawFocusednode.Tag = safeTag
                drawFocusednode.Item(1) = safePath
                imgCmbdrfl.Properties.Items.RemoveAt(1) '@Removing secod index
                imgCmbdrfl.Properties.Items.AddRange(New Object() { _
                    New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Safe Docs", "Safe Docs", 20)})
                imgCmbdrfl.SelectedIndex = 1
                lvdrfl.Clear()
                ' strfolid is cleared so that setdrawfold leaves exactly "\FD00000001".
                ' btnUp_Click recognises that value as the top of Safe Docs and returns to the
                ' repository root from there.
                strfolid = ""
                setdrawfold("FD00000001", trvFold.FocusedNode.GetDisplayText(0), "DR00000001")
                strnamepath = "Safe Docs"
                btnNew.Enabled = True
                btnHome.Enabled = True
            Else
                Dim strdrid As String = trvFold.FocusedNode(3)
                '@Storing the draw id
                Dim strIdPath As String = trvFold.FocusedNode(1)
                '@Storing the id path of the folder
                Dim strpathname As String = trvFold.FocusedNode(2)
                '@Storing the path
                Dim subjectfrm As New frmCanbinet_Folder(False, trvFold.FocusedNode)
                '@Declaring the form
                subjectfrm.Tag = "Add New"
                subjectfrm.blnOpenvault = True
                subjectfrm.ShowDialog()
                '@Showing form as dialog
                strMaxTag = subjectfrm.strmaxTag
                subjectfrm.Dispose()
                lvdrfl.Clear()
                Dim strFolderId As String = strIdPath.Substring((strIdPath.LastIndexOf("\") + 1))
                '@Getting the folder id
                Dim strFolderName As String = strpathname.Substring((strpathname.LastIndexOf("\") + 1))
                '@Getting the title name
                If strdrid = Nothing Then
                    setdrawfold(strFolderId, strFolderName)
                    ' setdrawfold has just appended the current folder a second time, and this
                    ' trim removes the duplicate. Example: "\A\B" becomes "\A\B\B" inside
                    ' setdrawfold and goes back to "\A\B" here.
                    strnamepath = strnamepath.Substring(0, strnamepath.LastIndexOf("\"))
                    strfolid = strfolid.Substring(0, strfolid.LastIndexOf("\"))
                    imgCmbdrfl.SelectedIndex = 1
                    '@Setting the index
                Else
                    setdrawfold(strFolderId, strFolderName, strdrid)
                    strfolid = strfolid.Substring(0, strfolid.LastIndexOf("\"))
                    strnamepath = strnamepath.Substring(0, strnamepath.LastIndexOf("\"))
                    imgCmbdrfl.Properties.Items.RemoveAt(1) '@Removing secod index
                    imgCmbdrfl.Properties.Items.AddRange(New Object() { _
                        New DevExpress.XtraEditors.Controls.ImageComboBoxItem(strFolderName, strFolderName, 0)})
                    '@Setting the document repository
                    imgCmbdrfl.SelectedIndex = 1
                    '@Setting the index
                End If
            End If
        Catch ex As Exception
            '***********************************************Error handler***************************************************************
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
            '***********************************************Error handler***************************************************************
        End Try
    End Sub
    '*barHome_Click
    '*Purpose	: Check whether Document Repository is opened
    '***********************************************************************
    '_________________________________________________________________________
    Private Sub btnHome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHome.Click

        '| +--------------------------------------------------------+
        'What if it is open over Openvault
        Try
            If blnopsafe = False Then
                trvFold.ClearNodes()
                '@when open document repository is not running
                lvdrfl.Clear()
                imgCmbdrfl.Properties.Items.RemoveAt(1) '@Removing secod index
                imgCmbdrfl.Properties.Items.AddRange(New Object() { _
                    New DevExpress.XtraEditors.Controls.ImageComboBoxItem("Document Repository", "Document Repository", 18)})
                '@Setting the document repository
                imgCmbdrfl.SelectedIndex = 1
                '@Setting the index
                setsafedocs()
                '@fill the user`s cabinets
                btnUp.Enabled = False
                btnHome.Enabled = False
                btnNew.Enabled = False
                '@if using openvault make the new button disabled
                strnamepath = "Document Repository"
                '@declaring the name path in global variable
                txtPath.Text = "Document Repository"
                '@setting the text to the text box
            Else
                trvFold.ClearNodes()
                '@Clearing the treeview
                filldrawer()
                '@fill the user`s cabinets
                btnUp.Enabled = False
                btnHome.Enabled = False

                imgCmbdrfl.Properties.Items.RemoveAt(1) '@Removing secod index
                ' The combo shows the root node that filldrawer has just created and focused.
                imgCmbdrfl.Properties.Items.AddRange(New Object() { _
                   New DevExpress.XtraEditors.Controls.ImageComboBoxItem(trvFold.FocusedNode.GetValue(0), trvFold.FocusedNode.GetValue(0), trvFold.FocusedNode.StateImageIndex)})
                '@Setting the document repository
                imgCmbdrfl.SelectedIndex = 1
                strnamepath = "Melranex"
                '@declaring the name path in global variable
                txtPath.Text = "Melranex"
                '-> Home buttun disabled
                strfolid = ""
                '@Clearing the path id 
            End If
        Catch ex As Exception
            '***********************************************Error handler***************************************************************
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
            '***********************************************Error handler***************************************************************
        End Try
    End Sub
    '*barHome_Click
    '*Purpose	: Check whether Document Repository is opened
    '_________________________________________________________________________
    Private Sub btnList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnList.Click
        '| +--------------------------------------------------------+
        '*	Purpose	: change the listview view into listview
        '| +--------------------------------------------------------+
        Try
            lvdrfl.BeginUpdate()
            lvdrfl.View = View.List
            '@showing the lists 
            lvdrfl.EndUpdate()
        Catch ex As Exception
            '***********************************************Error handler***************************************************************
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
            '***********************************************Error handler***************************************************************
        End Try
    End Sub
    '*barHome_Click
    '*Purpose	: Check whether Document Repository is opened
    '_________________________________________________________________________
    Private Sub btnDet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDet.Click
        '| +--------------------------------------------------------+
        '*	Purpose	: Change the view in the detail of the list
        '| +--------------------------------------------------------+
        Try
            lvdrfl.BeginUpdate()
            lvdrfl.View = View.Details
            '@displaying details in the listview
            lvdrfl.EndUpdate()
        Catch ex As Exception
            '***********************************************Error handler***************************************************************
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
            '***********************************************Error handler***************************************************************
        End Try
    End Sub
    '*barHome_Click
    '*Purpose	: Check whether Document Repository is opened
    '_________________________________________________________________________
    Private Sub imgCmbdrfl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imgCmbdrfl.Click
        '| +--------------------------------------------------------+
        '*	Purpose	: bool the tree visibility
        '| +--------------------------------------------------------+
        Try
            If trvFold.Visible = False Then
                trvFold.Visible = True
                '@If the folder is visible 
                trvFold.ExpandAll()
                '@expanding the tree
                node1 = trvFold.FocusedNode
                trvFold.Select()
                '@Selecting the tree
            Else
                trvFold.Visible = False
            End If
        Catch ex As Exception
            '***********************************************Error handler***************************************************************
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
            '***********************************************Error handler***************************************************************
        End Try
    End Sub
    '*barHome_Click
    '*Purpose	: Check whether Document Repository is opened
    '_________________________________________________________________________
    Private Sub setsafedocs()
        '| +--------------------------------------------------------+
        '*	Purpose	: Set the document repository when open vault is not running
        '| +--------------------------------------------------------+
        Try
            ' Builds the repository root (tag "3") with the children Safe Docs (tag "1") and
            ' Melranex (tag "0"). The list shows the same two entries with tags "1" and "0",
            ' which drawfolenter matches by prefix. Images 18, 20 and 2 are the same ones the
            ' combo items use for these places elsewhere.
            trvFold.BeginUnboundLoad()
            '@call Function to disabe the tree
            Node = trvFold.AppendNode(New Object() {"Document Repository"}, -1, -1, -1, 18)
            '@Creating the parent node as document repository
            Node.Tag = "3"
            '@Going for the parent of becoming melranex
            Node.Item(1) = "3"
            '@3 as header
            Node.Item(2) = "Document Repository"
            '@Settting the header text and path
            trvFold.SetFocusedNode(Node)
            '@Setting the focused node
            Dim fldrNode As DevExpress.XtraTreeList.Nodes.TreeListNode
            fldrNode = trvFold.AppendNode(New Object() {"Safe Docs"}, Node.Id, -1, -1, 20)
            '@Creating the sub node as Drawer or folder
            fldrNode.Tag = "1"
            '@Navigating the id
            fldrNode.Item(1) = "1"
            '@Settting the path
            fldrNode.Item(2) = "Safe Docs"
            '@Settting the path
            fldrNode = trvFold.AppendNode(New Object() {"Melranex"}, Node.Id, -1, -1, 2)
            '@Creating the sub node as Drawer or folder
            fldrNode.Tag = "0"
            '@Navigating the id
            fldrNode.Item(1) = "0"
            '@Settting the path
            fldrNode.Item(2) = "Melranex"
            '@Settting the Name and path
            trvFold.EndUnboundLoad()
            '@Enable the tree
            lvdrfl.Clear()
            '@Clearing the list view 
            Dim liSafedocs As New ListViewItem("Safe Docs")
            '@Declaring the listview variable for safedocs
            liSafedocs.ImageIndex = 20
            '@Setting the image index
            liSafedocs.Tag = "1"
            '@Adding the id as tag
            liSafedocs.SubItems.Add("Safevault Data")
            '@Adding subitem
            lvdrfl.Items.Add(liSafedocs)
            '@Adding the items
            'Adding Docvault in the list 
            Dim limelraNex As New ListViewItem("Melranex")
            '@Declaring the listview variable for melranex
            limelraNex.ImageIndex = 2
            '@Setting the image index
            limelraNex.Tag = "0"
            '@Adding the id as tag
            limelraNex.SubItems.Add("Melranex Data")
            '@Adding subitems
            lvdrfl.Items.Add(limelraNex)
            '@Adding the items
            lvdrfl.Columns.Add("Name", 150, HorizontalAlignment.Left)
            ' Only Name and Description are added, because these two entries have no size or date.
            lvdrfl.Columns.Add("Description", 150, HorizontalAlignment.Left)
            If blnscan = True Then
                btnOk.Enabled = False
                '@Disabling the OK button
            End If
        Catch ex As Exception
            '***********************************************Error handler***************************************************************
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
            '***********************************************Error handler***************************************************************
        End Try
    End Sub
    '*barHome_Click
    '*Purpose	: Check whether Document Repository is opened
    '_________________________________________________________________________
    Private Sub jointnodes(ByVal strid As String, ByVal strname As String, ByVal drid As String)
        '| +--------------------------------------------------------+
        '*	Purpose	: Join the nodes with parent and child
        '| +--------------------------------------------------------+
        Try
            ' Rebuilds the node chain from an id path and a name path split on "\". The leading
            ' empty element is skipped, so the loop starts at 1. The first level gets drid in
            ' Item(3) and image 0, and deeper levels get image 1. Finally strnamepath and strfolid
            ' are set to the given paths.
            trvFold.ClearNodes()
            Dim i As Integer
            Dim strIdParts() As String = strid.Split("\")
            '@Storing the id in array
            Dim strNameParts() As String = strname.Split("\")
            '@Storing the name in array
            trvFold.BeginUnboundLoad()
            '@Disabling the tree
            Node = trvFold.AppendNode(New Object() {"Melranex"}, -1)
            '@Creating the parent node as melranex
            Node.Tag = "0"
            '@Going for the parent of becoming melranex
            Node.Item(1) = "0"
            '@0 as header
            Node.Item(2) = "Document Repository"
            '@Settting the header text and path
            Node.StateImageIndex = 20
            trvFold.SetFocusedNode(Node)
            trvFold.EndUnboundLoad()
            For i = 1 To strIdParts.Length - 1
                Node = trvFold.AppendNode(New Object() {strNameParts(i)}, trvFold.FocusedNode)
                Node.Tag = strIdParts(i)
                If StrComp(trvFold.FocusedNode.Tag, 0, CompareMethod.Text) <> 0 Then
                    '@Content is folder so the image is with state
                    Node.Item(1) = trvFold.FocusedNode.Item(1) & "\" & strIdParts(i)
                    Node.Item(2) = trvFold.FocusedNode.Item(2) & "\" & strNameParts(i)
                    Node.StateImageIndex = 1
                Else
                    Node.Item(1) = "\" & strIdParts(i)
                    Node.Item(2) = "\" & strNameParts(i)
                    Node.Item(3) = drid
                    Node.StateImageIndex = 0
                End If
                trvFold.SetFocusedNode(Node)
            Next
            trvFold.SetFocusedNode(Node)
            strnamepath = strname
            strfolid = strid
            txtPath.Text = strnamepath
        Catch ex As Exception
            '***********************************************Error handler***************************************************************
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
            '***********************************************Error handler***************************************************************
        End Try
    End Sub
    '*txtPath_KeyPress
    '*Purpose	: Code not entry in text box
    '_________________________________________________________________________
    Private Sub txtpath1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtpath1.KeyPress
        '| +--------------------------------------------------------+
        '*	Purpose	: Not allow to key
        '| +--------------------------------------------------------+
    End Sub
    '*Listview_MouseUp
    '*Purpose	: Set the Ok button true
    '_________________________________________________________________________
    Private Sub lvdrfl_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvdrfl.MouseUp
        '| +--------------------------------------------------------+
        '*	Purpose	: When clicking on listview
        '| +--------------------------------------------------------+
        Try
            ' During a scan, OK comes back only when an item is selected and the focused tree node
            ' is the Melranex root. And evaluates both sides, so a Nothing FocusedNode throws
            ' into the Catch even when nothing is selected.
            If blnscan = True AndAlso (lvdrfl.SelectedItems.Count > 0 And trvFold.FocusedNode.Tag = "0") Then
                btnOk.Enabled = True
            End If
            '-> enabling the OK button
        Catch ex As Exception
            '***********************************************Error handler***************************************************************
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
            '***********************************************Error handler***************************************************************
        End Try
    End Sub
    '*ColumnSort of Listview
    '***************************************************************************
    Private Sub lvdrfl_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvdrfl.ColumnClick
        ' The sorted column's header carries "> " for ascending or "< " for descending. Clicking
        ' the same column while it shows "> " switches to descending. Any other click sorts
        ' ascending.
        Dim new_sorting_column As ColumnHeader = lvdrfl.Columns(e.Column)
        Dim sort_order As System.Windows.Forms.SortOrder
        If m_SortingColumn Is Nothing Then
            sort_order = System.Windows.Forms.SortOrder.Ascending
        Else
            If new_sorting_column.Equals(m_SortingColumn) Then
                If m_SortingColumn.Text.StartsWith("> ") Then
                    sort_order = System.Windows.Forms.SortOrder.Descending
                Else
                    sort_order = System.Windows.Forms.SortOrder.Ascending
                End If
            Else
                sort_order = System.Windows.Forms.SortOrder.Ascending
            End If
            ' The old marker is removed before it moves: "> Name" becomes "Name". Clicking ">
            ' Size" again gives "< Size", and a third click sees "< " and sorts ascending.
            m_SortingColumn.Text = m_SortingColumn.Text.Substring(2)
        End If
        m_SortingColumn = new_sorting_column
        If sort_order = System.Windows.Forms.SortOrder.Ascending Then
            m_SortingColumn.Text = "> " & m_SortingColumn.Text
        Else
            m_SortingColumn.Text = "< " & m_SortingColumn.Text
        End If
        lvdrfl.ListViewItemSorter = New ListViewComparer(e.Column, sort_order)
        lvdrfl.Sort()
    End Sub
    Private Sub lvdrfl_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvdrfl.SelectedIndexChanged

    End Sub
    '*txtpath1_EditValueChanged
    '*Purpose	: Generated name
    Private Sub txtpath1_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtpath1.EditValueChanged

    End Sub
    ''' <summary>
    ''' Same rule as lvdrfl_MouseUp, so keyboard selection also re-enables OK during a scan.
    ''' </summary>
    Private Sub lvdrfl_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvdrfl.KeyUp
        Try
            If blnscan = True AndAlso (lvdrfl.SelectedItems.Count > 0 And trvFold.FocusedNode.Tag = "0") Then
                btnOk.Enabled = True
            End If
            '-> enabling the OK button
        Catch ex As Exception
            '***********************************************Error handler***************************************************************
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
            '***********************************************Error handler***************************************************************
        End Try
    End Sub
    ''' <summary>
    ''' Compares the text of one subitem column. An item with fewer subitems than that column counts
    ''' as "". Column 2 (Size) is compared as numbers, and every other column as strings.
    ''' </summary>
    Public Class ListViewComparer
        Implements System.Collections.IComparer
        Private m_ColumnNumber As Integer
        Private m_SortOrder As SortOrder

        Public Sub New(ByVal column_number As Integer, ByVal sort_order As SortOrder)
            m_ColumnNumber = column_number
            m_SortOrder = sort_order
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
            Implements System.Collections.IComparer.Compare
            Dim item_x As ListViewItem = DirectCast(x, ListViewItem)
            Dim item_y As ListViewItem = DirectCast(y, ListViewItem)

            Dim string_x As String
            Dim string_y As String
            ' Any exception reaches the empty Catch. The Function then returns 0 and treats the
            ' pair as equal.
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
                ' In the Size column, text ending in " KB" loses those three characters, so
                ' "12 KB" becomes "12". Other text is left as it is.
                If m_ColumnNumber = 2 AndAlso string_x.EndsWith(" KB") Then
                    string_x = item_x.SubItems(m_ColumnNumber).Text.Substring(0, item_x.SubItems(m_ColumnNumber).Text.Length - 3)
                End If
                If m_ColumnNumber = 2 AndAlso string_y.EndsWith(" KB") Then
                    string_y = item_y.SubItems(m_ColumnNumber).Text.Substring(0, item_y.SubItems(m_ColumnNumber).Text.Length - 3)
                End If
                'Compare the two items.
                If m_SortOrder = SortOrder.Ascending Then
                    If m_ColumnNumber = 2 Then
                        ' Val reads the leading number: "12" gives 12 and "" gives 0. Folders
                        ' without a size therefore sort as 0.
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
End Class
