' Handles a selection in the explorer tree: it clears the grid, resets the icon of the node
' selected before, marks the new node, and refills gdExplorer with a fill routine chosen first by
' the tag of the node's root and then by the node's own tag and level. State is shared through
' objMain.prevNode. Each branch first uses it to reset the old node's StateImageIndex and
' SelectImageIndex, then points it at the focused node, and passes the class-level focNode to the
' fill methods. After the fill, the method sets column captions, widths, alignment, visibility and
' date formats on gvExplorer and gvActiveView, updates the tab page and the status bar count, and
' switches the thumbnail button. Several branches leave early through Exit Try, which skips the
' shared column setup and the connection reset. Exceptions are caught and shown only when
' Show_Error is set, and objMain.preNode is updated last.
Option Strict Off
Option Explicit On
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraBars
Partial Public Class clsExplorerGridFill


    ''' <summary>
    ''' Takes no arguments and reads the current focus from trvExplorer, so it must run after the
    ''' tree's focused node has changed. It returns nothing. Its result is the grid content plus the
    ''' tab, status bar and button state, and failures surface only through the Show_Error message
    ''' box.
    ''' </summary>
    Public Sub treeClickEvent()
        ' Exit Try in the "SV" branch jumps straight to the objMain.preNode assignment after End
        ' Try. Exit Sub after a failed SafeLogin leaves without even that assignment.
        Try
            ' The source is cleared first so that a branch that does no fill, or a fill that
            ' throws, leaves the grid empty instead of showing the previous node's rows.
            gdExplorer.DataSource = Nothing
            ' With no focused node all the per-node work is skipped, but the thumbnail button
            ' update and the memory and connection calls further down still run.
            If Not trvExplorer.FocusedNode Is Nothing Then
                ' focNode is a class-level field. The branches below pass it to the fill methods
                ' and set its icons directly.
                focNode = trvExplorer.FocusedNode
                ' The outer choice depends on the tag of the tree root above the node.
                ' Tag.ToString throws when the root has no tag, and that ends in the Catch block.
                ' Root tags other than "LC", "DV" and "SV" match no case and go straight to the
                ' shared tab and column setup with an empty grid.
                Select Case focNode.RootNode.Tag.ToString()
                    Case "LC"
                        ' Within the "LC" root the node's own tag picks the fill routine. A tag
                        ' not listed here gets no fill and leaves the grid empty, although the
                        ' later column setup still runs.
                        Select Case focNode.Tag.ToString
                            Case "DT"
                                ' Each fill branch saves the current cursor, shows the wait cursor
                                ' while the tree and grid are updated, and puts the saved cursor
                                ' back at the end.
                                Dim cr As System.Windows.Forms.Cursor
                                cr = Cursor.Current
                                Cursor.Current = (Cursors.WaitCursor)
                                ' On the first click there is no earlier node to reset, so the
                                ' focused node simply becomes prevNode. Otherwise the old node's
                                ' icons are reset by its tag and root before prevNode moves on.
                                If objMain.prevNode Is Nothing Then
                                    objMain.prevNode = trvExplorer.FocusedNode
                                Else
                                    ' The tag test runs before the root tests, so a node tagged
                                    ' "DT", "MD", "MC" or "MN" is handled here whatever its root.
                                    ' A prevNode whose tag is none of these and whose root is
                                    ' neither "SV" nor "DV", for example one tagged "MWN", keeps
                                    ' its icons and is only replaced.
                                    If objMain.prevNode.Tag = "DT" Or objMain.prevNode.Tag = "MD" _
                                        Or objMain.prevNode.Tag = "MC" Or objMain.prevNode.Tag = "MN" Then
                                        ' Only state index 1, which the branches below give a
                                        ' selected folder, is reverted to 0. For example, a
                                        ' level-2 "DT" node marked 1 goes back to 0, while a
                                        ' level-1 "DT" node that was given 3 keeps 3.
                                        If objMain.prevNode.StateImageIndex = 1 Then
                                            objMain.prevNode.StateImageIndex = 0
                                            objMain.prevNode.SelectImageIndex = 0
                                        Else
                                            objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                            objMain.prevNode.SelectImageIndex = objMain.prevNode.SelectImageIndex
                                        End If


                                    ElseIf objMain.prevNode.RootNode.Tag = "SV" Then
                                        ' Under the "SV" root a node tagged "MI" only gets its
                                        ' select index copied from its state index, so both show
                                        ' the same image.
                                        If objMain.prevNode.Tag = "MI" Then
                                            objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                            objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                        ElseIf objMain.prevNode.Tag <> "SV" And objMain.prevNode.Level > 1 Then
                                            objMain.prevNode.StateImageIndex = 14
                                            objMain.prevNode.SelectImageIndex = 14
                                        Else
                                            objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                            objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                        End If

                                    ElseIf objMain.prevNode.RootNode.Tag = "DV" Then
                                        ' Under the "DV" root, descendants at level 2 or deeper
                                        ' fall back to index 0. The "DV" root and its level-1
                                        ' children keep their state index and get it copied to the
                                        ' select index.
                                        If objMain.prevNode.Tag <> "DV" And objMain.prevNode.Level > 1 Then
                                            objMain.prevNode.StateImageIndex = 0
                                            objMain.prevNode.SelectImageIndex = 0
                                        Else
                                            objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                            objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                        End If
                                    End If
                                    ' prevNode moves to the focused node only after the old node
                                    ' has been reset, so the next click resets this node in turn.
                                    objMain.prevNode = trvExplorer.FocusedNode
                                End If
                                ' Marks the new "DT" node: level 1 gets index 3 and deeper nodes
                                ' get 1, which is the value the reset step turns back into 0 on
                                ' the next click.
                                If focNode.Level = 1 Then
                                    focNode.SelectImageIndex = 3
                                    focNode.StateImageIndex = 3
                                Else
                                    focNode.SelectImageIndex = 1
                                    focNode.StateImageIndex = 1
                                End If
                                ' gdfillFolder receives focNode and fills the grid. The column
                                ' changes below depend on that fill having produced a column named
                                ' "Size1".
                                gdfillFolder(focNode)
                                ' Far alignment puts the size text at the right edge of the cell,
                                ' and the caption replaces the field name "Size1" in the header.
                                gvExplorer.Columns("Size1").AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
                                gvExplorer.Columns("Size1").Caption = "Size"
                                Cursor.Current = (cr)
                            ' "MD" nodes go through the same steps as "DT" and differ only in the
                            ' icon index given at level 1.
                            Case "MD"
                                Dim cr As System.Windows.Forms.Cursor
                                cr = Cursor.Current
                                Cursor.Current = (Cursors.WaitCursor)
                                ' Same reset of prevNode as in the "DT" branch.
                                If objMain.prevNode Is Nothing Then
                                    objMain.prevNode = trvExplorer.FocusedNode
                                Else
                                    If objMain.prevNode.Tag = "DT" Or objMain.prevNode.Tag = "MD" _
                                        Or objMain.prevNode.Tag = "MC" Or objMain.prevNode.Tag = "MN" Then
                                        If objMain.prevNode.StateImageIndex = 1 Then
                                            objMain.prevNode.StateImageIndex = 0
                                            objMain.prevNode.SelectImageIndex = 0
                                        Else
                                            objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                            objMain.prevNode.SelectImageIndex = objMain.prevNode.SelectImageIndex
                                        End If


                                    ElseIf objMain.prevNode.RootNode.Tag = "SV" Then
                                        If objMain.prevNode.Tag = "MI" Then
                                            objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                            objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                        ElseIf objMain.prevNode.Tag <> "SV" And objMain.prevNode.Level > 1 Then
                                            objMain.prevNode.StateImageIndex = 14
                                            objMain.prevNode.SelectImageIndex = 14
                                        Else
                                            objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                            objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                        End If

                                    ElseIf objMain.prevNode.RootNode.Tag = "DV" Then
                                        If objMain.prevNode.Tag <> "DV" And objMain.prevNode.Level > 1 Then
                                            objMain.prevNode.StateImageIndex = 0
                                            objMain.prevNode.SelectImageIndex = 0
                                        Else
                                            objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                            objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                        End If
                                    End If
                                    objMain.prevNode = trvExplorer.FocusedNode
                                End If
                                ' Level-1 "MD" nodes get index 12 instead of the 3 used for "DT".
                                ' Deeper nodes get 1 as before, so the reset rule can revert them
                                ' to 0.
                                If focNode.Level = 1 Then
                                    focNode.SelectImageIndex = 12
                                    focNode.StateImageIndex = 12
                                Else
                                    focNode.SelectImageIndex = 1
                                    focNode.StateImageIndex = 1
                                End If

                                gdfillFolder(focNode)
                                gvExplorer.Columns("Size1").AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
                                gvExplorer.Columns("Size1").Caption = "Size"
                                Cursor.Current = (cr)
                            Case "MC"
                                ' "MC" nodes split three ways by level. Level 1 fills the
                                ' top-level listing, level 2 fills a folder without touching the
                                ' node's icon, and deeper levels fill a folder with the icon set
                                ' to 1.
                                If focNode.Level = 1 Then
                                    Dim cr As System.Windows.Forms.Cursor
                                    cr = Cursor.Current
                                    Cursor.Current = (Cursors.WaitCursor)
                                    ' Same reset of prevNode as in the "DT" branch.
                                    If objMain.prevNode Is Nothing Then
                                        objMain.prevNode = trvExplorer.FocusedNode
                                    Else
                                        If objMain.prevNode.Tag = "DT" Or objMain.prevNode.Tag = "MD" _
                                            Or objMain.prevNode.Tag = "MC" Or objMain.prevNode.Tag = "MN" Then
                                            If objMain.prevNode.StateImageIndex = 1 Then
                                                objMain.prevNode.StateImageIndex = 0
                                                objMain.prevNode.SelectImageIndex = 0
                                            Else
                                                objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                                objMain.prevNode.SelectImageIndex = objMain.prevNode.SelectImageIndex
                                            End If


                                        ElseIf objMain.prevNode.RootNode.Tag = "SV" Then
                                            If objMain.prevNode.Tag = "MI" Then
                                                objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                                objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                            ElseIf objMain.prevNode.Tag <> "SV" And objMain.prevNode.Level > 1 Then
                                                objMain.prevNode.StateImageIndex = 14
                                                objMain.prevNode.SelectImageIndex = 14
                                            Else
                                                objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                                objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                            End If

                                        ElseIf objMain.prevNode.RootNode.Tag = "DV" Then
                                            If objMain.prevNode.Tag <> "DV" And objMain.prevNode.Level > 1 Then
                                                objMain.prevNode.StateImageIndex = 0
                                                objMain.prevNode.SelectImageIndex = 0
                                            Else
                                                objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                                objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                            End If
                                        End If
                                        objMain.prevNode = trvExplorer.FocusedNode
                                    End If
                                    ' gdfillMycomputer takes no node. Its "Version" and "Size1"
                                    ' columns are then captioned "Free Space" and "Total Size" and
                                    ' right-aligned.
                                    gdfillMycomputer()
                                    gvExplorer.Columns("Version").Caption = "Free Space"
                                    gvExplorer.Columns("Version").AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
                                    gvExplorer.Columns("Size1").AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
                                    gvExplorer.Columns("Size1").Caption = "Total Size"
                                    Cursor.Current = (cr)
                                ElseIf focNode.Level = 2 Then
                                    Dim cr As System.Windows.Forms.Cursor
                                    cr = Cursor.Current
                                    Cursor.Current = (Cursors.WaitCursor)
                                    ' Same reset of prevNode as in the "DT" branch.
                                    If objMain.prevNode Is Nothing Then
                                        objMain.prevNode = trvExplorer.FocusedNode
                                    Else
                                        If objMain.prevNode.Tag = "DT" Or objMain.prevNode.Tag = "MD" _
                                            Or objMain.prevNode.Tag = "MC" Or objMain.prevNode.Tag = "MN" Then
                                            If objMain.prevNode.StateImageIndex = 1 Then
                                                objMain.prevNode.StateImageIndex = 0
                                                objMain.prevNode.SelectImageIndex = 0
                                            Else
                                                objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                                objMain.prevNode.SelectImageIndex = objMain.prevNode.SelectImageIndex
                                            End If

                                        ElseIf objMain.prevNode.RootNode.Tag = "SV" Then
                                            If objMain.prevNode.Tag = "MI" Then
                                                objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                                objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                            ElseIf objMain.prevNode.Tag <> "SV" And objMain.prevNode.Level > 1 Then
                                                objMain.prevNode.StateImageIndex = 14
                                                objMain.prevNode.SelectImageIndex = 14
                                            Else
                                                objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                                objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                            End If

                                        ElseIf objMain.prevNode.RootNode.Tag = "DV" Then
                                            If objMain.prevNode.Tag <> "DV" And objMain.prevNode.Level > 1 Then
                                                objMain.prevNode.StateImageIndex = 0
                                                objMain.prevNode.SelectImageIndex = 0
                                            Else
                                                objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                                objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                            End If
                                        End If
                                        objMain.prevNode = trvExplorer.FocusedNode
                                    End If
                                    gdfillMycomputerFolder(focNode)
                                    gvExplorer.Columns("Size1").AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
                                    gvExplorer.Columns("Size1").Caption = "Size"
                                    Cursor.Current = (cr)
                                Else
                                    Dim cr As System.Windows.Forms.Cursor
                                    cr = Cursor.Current
                                    Cursor.Current = (Cursors.WaitCursor)
                                    ' Same reset of prevNode as in the "DT" branch.
                                    If objMain.prevNode Is Nothing Then
                                        objMain.prevNode = trvExplorer.FocusedNode
                                    Else
                                        If objMain.prevNode.Tag = "DT" Or objMain.prevNode.Tag = "MD" _
                                        Or objMain.prevNode.Tag = "MC" Or objMain.prevNode.Tag = "MN" Then
                                            If objMain.prevNode.StateImageIndex = 1 Then
                                                objMain.prevNode.StateImageIndex = 0
                                                objMain.prevNode.SelectImageIndex = 0
                                            Else
                                                objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                                objMain.prevNode.SelectImageIndex = objMain.prevNode.SelectImageIndex
                                            End If

                                        ElseIf objMain.prevNode.RootNode.Tag = "SV" Then
                                            If objMain.prevNode.Tag = "MI" Then
                                                objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                                objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                            ElseIf objMain.prevNode.Tag <> "SV" And objMain.prevNode.Level > 1 Then
                                                objMain.prevNode.StateImageIndex = 14
                                                objMain.prevNode.SelectImageIndex = 14
                                            Else
                                                objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                                objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                            End If

                                        ElseIf objMain.prevNode.RootNode.Tag = "DV" Then
                                            If objMain.prevNode.Tag <> "DV" And objMain.prevNode.Level > 1 Then
                                                objMain.prevNode.StateImageIndex = 0
                                                objMain.prevNode.SelectImageIndex = 0
                                            Else
                                                objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                                objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                            End If
                                        End If
                                        objMain.prevNode = trvExplorer.FocusedNode
                                    End If
                                    focNode.SelectImageIndex = 1
                                    focNode.StateImageIndex = 1
                                    gdfillMycomputerFolder(focNode)
                                    gvExplorer.Columns("Size1").AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
                                    gvExplorer.Columns("Size1").Caption = "Size"
                                    Cursor.Current = (cr)

                                End If
                            ' "MN" nodes pick between two MyNetworkPlace calls based on the text
                            ' stored in column 1 of the focused node.
                            Case "MN"
                                Dim cr As System.Windows.Forms.Cursor
                                cr = Cursor.Current
                                Cursor.Current = (Cursors.WaitCursor)
                                ' Same reset of prevNode as in the "DT" branch.
                                If objMain.prevNode Is Nothing Then
                                    objMain.prevNode = trvExplorer.FocusedNode
                                Else
                                    If objMain.prevNode.Tag = "DT" Or objMain.prevNode.Tag = "MD" _
                                        Or objMain.prevNode.Tag = "MC" Or objMain.prevNode.Tag = "MN" Then
                                        If objMain.prevNode.StateImageIndex = 1 Then
                                            objMain.prevNode.StateImageIndex = 0
                                            objMain.prevNode.SelectImageIndex = 0
                                        Else
                                            objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                            objMain.prevNode.SelectImageIndex = objMain.prevNode.SelectImageIndex
                                        End If

                                    ElseIf objMain.prevNode.RootNode.Tag = "SV" Then
                                        If objMain.prevNode.Tag = "MI" Then
                                            objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                            objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                        ElseIf objMain.prevNode.Tag <> "SV" And objMain.prevNode.Level > 1 Then
                                            objMain.prevNode.StateImageIndex = 14
                                            objMain.prevNode.SelectImageIndex = 14
                                        Else
                                            objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                            objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                        End If

                                    ElseIf objMain.prevNode.RootNode.Tag = "DV" Then
                                        If objMain.prevNode.Tag <> "DV" And objMain.prevNode.Level > 1 Then
                                            objMain.prevNode.StateImageIndex = 0
                                            objMain.prevNode.SelectImageIndex = 0
                                        Else
                                            objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                            objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                        End If
                                    End If
                                    objMain.prevNode = trvExplorer.FocusedNode
                                End If
                                ' trvExplorer.FocusedNode(1) reads the node's value in column 1.
                                ' Both spellings, "Entire Network" and "EntireNetwork", lead to
                                ' the list-based call, and with Option Strict Off the comparison
                                ' is late-bound on that value.
                                If trvExplorer.FocusedNode(1) = "Entire Network" OrElse trvExplorer.FocusedNode(1) = "EntireNetwork" Then

                                    ' clsEntireNetwork is built with True and returns an ArrayList
                                    ' for the focused node, which MyNetworkPlace receives with
                                    ' False as its second argument.
                                    Dim entirenetworkClass As New clsEntireNetwork(True)
                                    Dim arrList As New ArrayList
                                    arrList = entirenetworkClass.EntireNetwork(trvExplorer.FocusedNode)
                                    MyNetworkPlace(arrList, False)
                                Else
                                    ' Any other "MN" node passes its column-1 value as a string
                                    ' instead of a list.
                                    MyNetworkPlace(trvExplorer.FocusedNode(1).ToString)
                                End If

                                ' Only nodes deeper than level 2 get an icon change here. A state
                                ' index of 0 becomes 1, and any other state index is kept and
                                ' copied to the select index. Nodes at levels 1 and 2 keep their
                                ' icons.
                                If trvExplorer.FocusedNode.Level > 2 Then
                                    If trvExplorer.FocusedNode.StateImageIndex = 0 Then
                                        trvExplorer.FocusedNode.StateImageIndex = 1
                                        trvExplorer.FocusedNode.SelectImageIndex = 1
                                    Else
                                        trvExplorer.FocusedNode.StateImageIndex = trvExplorer.FocusedNode.StateImageIndex
                                        trvExplorer.FocusedNode.SelectImageIndex = trvExplorer.FocusedNode.StateImageIndex
                                    End If
                                End If
                                Cursor.Current = (cr)
                                ' The Name column takes 30% of the grid width minus 20. A grid
                                ' 1020 wide gives (1020 - 20) * 0.3 = 300. The Double converts
                                ' implicitly to the integer width under Option Strict Off, and a
                                ' VisibleIndex of -1 then hides the Type column.
                                gvExplorer.Columns("Name").Width = (gdExplorer.Width - 20) * 0.3
                                gvExplorer.Columns("Type").VisibleIndex = -1
                                gvExplorer.Columns("Size1").AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
                                gvExplorer.Columns("Size1").Caption = "Size"
                            ' "MWN" nodes change neither prevNode nor any icon. They only build a
                            ' list of names and pass it to MyNetworkPlace.
                            Case "MWN"
                                Dim cr As System.Windows.Forms.Cursor
                                cr = Cursor.Current
                                Cursor.Current = (Cursors.WaitCursor)
                                ' At level 4 the list holds the column-0 display text of each
                                ' child node, so a node with no children passes an empty list.
                                If trvExplorer.FocusedNode.Level = 4 Then
                                    Dim arrList As New ArrayList
                                    For Each nd As TreeListNode In trvExplorer.FocusedNode.Nodes
                                        arrList.Add(nd.GetDisplayText(0))
                                    Next
                                    MyNetworkPlace(arrList, False)
                                Else
                                    ' At any level other than 4 the list comes from
                                    ' clsEntireNetwork, and MyNetworkPlace gets True instead of
                                    ' the False used in the other list-based calls.
                                    Dim entirenetworkClass As New clsEntireNetwork(True)
                                    Dim arrList As New ArrayList
                                    arrList = entirenetworkClass.EntireNetwork(trvExplorer.FocusedNode)
                                    MyNetworkPlace(arrList, True)
                                End If
                                ' Same Name width and Type hiding as the "MN" branch. Here the
                                ' cursor is restored only after these column changes.
                                gvExplorer.Columns("Name").Width = (gdExplorer.Width - 20) * 0.3
                                gvExplorer.Columns("Type").VisibleIndex = -1
                                gvExplorer.Columns("Size1").AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
                                gvExplorer.Columns("Size1").Caption = "Size"
                                Cursor.Current = (cr)
                            ' A node whose own tag is "LC", rather than a descendant under the
                            ' "LC" root, is filled by gdfillLocalComputer.
                            Case "LC"
                                Dim cr As System.Windows.Forms.Cursor
                                cr = Cursor.Current
                                Cursor.Current = (Cursors.WaitCursor)
                                ' Same reset of prevNode as in the "DT" branch.
                                If objMain.prevNode Is Nothing Then
                                    objMain.prevNode = trvExplorer.FocusedNode
                                Else
                                    If objMain.prevNode.Tag = "DT" Or objMain.prevNode.Tag = "MD" _
                                       Or objMain.prevNode.Tag = "MC" Or objMain.prevNode.Tag = "MN" Then
                                        If objMain.prevNode.StateImageIndex = 1 Then
                                            objMain.prevNode.StateImageIndex = 0
                                            objMain.prevNode.SelectImageIndex = 0
                                        Else
                                            objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                            objMain.prevNode.SelectImageIndex = objMain.prevNode.SelectImageIndex
                                        End If

                                    ElseIf objMain.prevNode.RootNode.Tag = "SV" Then
                                        If objMain.prevNode.Tag = "MI" Then
                                            objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                            objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                        ElseIf objMain.prevNode.Tag <> "SV" And objMain.prevNode.Level > 1 Then
                                            objMain.prevNode.StateImageIndex = 14
                                            objMain.prevNode.SelectImageIndex = 14
                                        Else
                                            objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                            objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                        End If

                                    ElseIf objMain.prevNode.RootNode.Tag = "DV" Then
                                        If objMain.prevNode.Tag <> "DV" And objMain.prevNode.Level > 1 Then
                                            objMain.prevNode.StateImageIndex = 0
                                            objMain.prevNode.SelectImageIndex = 0
                                        Else
                                            objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                            objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                        End If
                                    End If
                                    objMain.prevNode = trvExplorer.FocusedNode
                                End If
                                gdfillLocalComputer(focNode)
                                Cursor.Current = (cr)
                                ' Index 5 is set after the fill and only on the state image. The
                                ' select image keeps whatever it held.
                                focNode.StateImageIndex = 5
                        End Select
                    ' Under the "DV" root, InitDocsDrFFGV fills the grid in three ways: with no
                    ' arguments for the root at level 0, with the node and True at level 1, and
                    ' with the node and False below that.
                    Case "DV"
                        If focNode.Level = 0 Then

                            Dim cr As System.Windows.Forms.Cursor
                            cr = Cursor.Current
                            Cursor.Current = (Cursors.WaitCursor)
                            ' Same reset of prevNode as in the "DT" branch.
                            If objMain.prevNode Is Nothing Then
                                objMain.prevNode = trvExplorer.FocusedNode
                            Else
                                If objMain.prevNode.Tag = "DT" Or objMain.prevNode.Tag = "MD" _
                                Or objMain.prevNode.Tag = "MC" Or objMain.prevNode.Tag = "MN" Then
                                    If objMain.prevNode.StateImageIndex = 1 Then
                                        objMain.prevNode.StateImageIndex = 0
                                        objMain.prevNode.SelectImageIndex = 0
                                    Else
                                        objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                        objMain.prevNode.SelectImageIndex = objMain.prevNode.SelectImageIndex
                                    End If

                                ElseIf objMain.prevNode.RootNode.Tag = "SV" Then
                                    If objMain.prevNode.Tag = "MI" Then
                                        objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                        objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                    ElseIf objMain.prevNode.Tag <> "SV" And objMain.prevNode.Level > 1 Then
                                        objMain.prevNode.StateImageIndex = 14
                                        objMain.prevNode.SelectImageIndex = 14
                                    Else
                                        objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                        objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                    End If

                                ElseIf objMain.prevNode.RootNode.Tag = "DV" Then
                                    If objMain.prevNode.Tag <> "DV" And objMain.prevNode.Level > 1 Then
                                        objMain.prevNode.StateImageIndex = 0
                                        objMain.prevNode.SelectImageIndex = 0
                                    Else
                                        objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                        objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                    End If
                                End If
                                objMain.prevNode = trvExplorer.FocusedNode
                            End If
                            ' The root node is not passed at all; the parameterless call is used.
                            Call InitDocsDrFFGV()
                            Cursor.Current = (cr)
                        ElseIf focNode.Level = 1 Then
                            Dim cr As System.Windows.Forms.Cursor
                            cr = Cursor.Current
                            Cursor.Current = (Cursors.WaitCursor)
                            ' Same reset of prevNode as in the "DT" branch.
                            If objMain.prevNode Is Nothing Then
                                objMain.prevNode = trvExplorer.FocusedNode
                            Else
                                If objMain.prevNode.Tag = "DT" Or objMain.prevNode.Tag = "MD" _
                                 Or objMain.prevNode.Tag = "MC" Or objMain.prevNode.Tag = "MN" Then
                                    If objMain.prevNode.StateImageIndex = 1 Then
                                        objMain.prevNode.StateImageIndex = 0
                                        objMain.prevNode.SelectImageIndex = 0
                                    Else
                                        objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                        objMain.prevNode.SelectImageIndex = objMain.prevNode.SelectImageIndex
                                    End If

                                ElseIf objMain.prevNode.RootNode.Tag = "SV" Then
                                    If objMain.prevNode.Tag = "MI" Then
                                        objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                        objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                    ElseIf objMain.prevNode.Tag <> "SV" And objMain.prevNode.Level > 1 Then
                                        objMain.prevNode.StateImageIndex = 14
                                        objMain.prevNode.SelectImageIndex = 14
                                    Else
                                        objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                        objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                    End If

                                ElseIf objMain.prevNode.RootNode.Tag = "DV" Then
                                    If objMain.prevNode.Tag <> "DV" And objMain.prevNode.Level > 1 Then
                                        objMain.prevNode.StateImageIndex = 0
                                        objMain.prevNode.SelectImageIndex = 0
                                    Else
                                        objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                        objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                    End If
                                End If
                                objMain.prevNode = trvExplorer.FocusedNode
                            End If
                            ' Level-1 nodes keep their icons and are passed with True.
                            Call InitDocsDrFFGV(focNode, True)
                            Cursor.Current = (cr)
                        Else
                            Dim cr As System.Windows.Forms.Cursor
                            cr = Cursor.Current
                            Cursor.Current = (Cursors.WaitCursor)
                            ' Same reset of prevNode as in the "DT" branch.
                            If objMain.prevNode Is Nothing Then
                                objMain.prevNode = trvExplorer.FocusedNode
                            Else
                                If objMain.prevNode.Tag = "DT" Or objMain.prevNode.Tag = "MD" _
                                    Or objMain.prevNode.Tag = "MC" Or objMain.prevNode.Tag = "MN" Then
                                    If objMain.prevNode.StateImageIndex = 1 Then
                                        objMain.prevNode.StateImageIndex = 0
                                        objMain.prevNode.SelectImageIndex = 0
                                    Else
                                        objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                        objMain.prevNode.SelectImageIndex = objMain.prevNode.SelectImageIndex
                                    End If

                                ElseIf objMain.prevNode.RootNode.Tag = "SV" Then
                                    If objMain.prevNode.Tag = "MI" Then
                                        objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                        objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                    ElseIf objMain.prevNode.Tag <> "SV" And objMain.prevNode.Level > 1 Then
                                        objMain.prevNode.StateImageIndex = 14
                                        objMain.prevNode.SelectImageIndex = 14
                                    Else
                                        objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                        objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                    End If

                                ElseIf objMain.prevNode.RootNode.Tag = "DV" Then
                                    If objMain.prevNode.Tag <> "DV" And objMain.prevNode.Level > 1 Then
                                        objMain.prevNode.StateImageIndex = 0
                                        objMain.prevNode.SelectImageIndex = 0
                                    Else
                                        objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                        objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                    End If
                                End If
                                objMain.prevNode = trvExplorer.FocusedNode
                            End If
                            ' Nodes at level 2 or deeper are marked with index 1 before the fill.
                            ' The "DV" reset rule sets them back to 0 once another node is
                            ' clicked.
                            focNode.SelectImageIndex = 1
                            focNode.StateImageIndex = 1
                            Call InitDocsDrFFGV(focNode, False)
                            Cursor.Current = (cr)
                        End If
                        ' This column setup is shared by all three "DV" levels. "Version" becomes
                        ' a centred "Ver" column, and "Size1" is right-aligned with the caption
                        ' "Size".
                        gvExplorer.Columns("Version").Caption = "Ver"
                        gvExplorer.Columns("Version").AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
                        gvExplorer.Columns("Version").AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
                        gvExplorer.Columns("Size1").AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
                        gvExplorer.Columns("Size1").Caption = "Size"
                        ' Widths are fractions of the grid width minus 22. For a grid 1000 wide
                        ' the base is 978. Name and Description get 978 * 0.315 = 308.07, stored
                        ' as 308; Size1 gets 146.7, stored as 147; each date column gets 215.16,
                        ' stored as 215; Version gets 48.9, stored as 49.
                        gvExplorer.Columns("Name").Width = (gdExplorer.Width - 22) * 0.315
                        gvExplorer.Columns("Size1").Width = (gdExplorer.Width - 22) * 0.15
                        gvExplorer.Columns("Created Date").Width = (gdExplorer.Width - 22) * 0.22
                        gvExplorer.Columns("Modified Date").Width = (gdExplorer.Width - 22) * 0.22
                        gvExplorer.Columns("Accessed Date").Width = (gdExplorer.Width - 22) * 0.22
                        gvExplorer.Columns("Version").Width = (gdExplorer.Width - 22) * 0.05
                        gvExplorer.Columns("Description").Width = (gdExplorer.Width - 22) * 0.315
                        ' Moves keyboard focus to the grid. Of the three roots, only the "DV"
                        ' branch does this.
                        gdExplorer.Select()

                    ' The "SV" root requires SafeLogin. When it returns False the method exits at
                    ' once, which skips the column setup, the connection reset and the
                    ' objMain.preNode update.
                    Case "SV"
                        If Not SafeLogin() Then Exit Sub
                        ' Unlike the other roots, the "SV" branch resets prevNode once before
                        ' checking the level. By the time the inner branches run, prevNode already
                        ' refers to the focused node.
                        If objMain.prevNode Is Nothing Then
                            objMain.prevNode = trvExplorer.FocusedNode
                        Else
                            If objMain.prevNode.Tag = "DT" Or objMain.prevNode.Tag = "MD" _
                                Or objMain.prevNode.Tag = "MC" Or objMain.prevNode.Tag = "MN" Then
                                If objMain.prevNode.StateImageIndex = 1 Then
                                    objMain.prevNode.StateImageIndex = 0
                                    objMain.prevNode.SelectImageIndex = 0
                                Else
                                    objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                    objMain.prevNode.SelectImageIndex = objMain.prevNode.SelectImageIndex
                                End If

                            ElseIf objMain.prevNode.RootNode.Tag = "SV" Then
                                If objMain.prevNode.Tag = "MI" Then
                                    objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                    objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                ElseIf objMain.prevNode.Tag <> "SV" And objMain.prevNode.Level > 1 Then
                                    objMain.prevNode.StateImageIndex = 14
                                    objMain.prevNode.SelectImageIndex = 14
                                Else
                                    objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                    objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                End If

                            ElseIf objMain.prevNode.RootNode.Tag = "DV" Then
                                If objMain.prevNode.Tag <> "DV" And objMain.prevNode.Level > 1 Then
                                    objMain.prevNode.StateImageIndex = 0
                                    objMain.prevNode.SelectImageIndex = 0
                                Else
                                    objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                    objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                End If
                            End If
                            objMain.prevNode = trvExplorer.FocusedNode
                        End If
                        ' Level 0 shows the grid built by clsMyInfo.FillGrid with 'S' and leaves
                        ' through Exit Try, so none of the shared column and tab setup below
                        ' applies to it.
                        If (focNode.Level = 0) Then
                            ' clsMyInfo receives the tab page, the tree, the value 1 and the two
                            ' popup menus from objMain. The other clsMyInfo calls below pass the
                            ' same arguments, except the level-3 detail call, which passes 0.
                            Dim MyInfo As New clsMyInfo(tpExplorer, trvExplorer, 1, objMain.svPopupGrid, objMain.popupPrint)
                            MyInfo.FillGrid("S"c)
                            ' Each ampersand is doubled so the tab header shows it as a literal
                            ' character instead of a mnemonic marker. Because Exit Try follows,
                            ' this is the final tab text and the later assignment is skipped.
                            tpExplorer.Text = Replace(focNode.GetDisplayText(0), "&", "&&")
                            Exit Try
                        ElseIf (focNode.Level = 1) Then
                            ' A level-1 node tagged "DR00000001" is filled by InitDocsDrFFGV with
                            ' True and continues to the shared column setup. It keeps its icons
                            ' here because prevNode was already handled above.
                            If focNode.Tag = "DR00000001" Then
                                Dim cr As System.Windows.Forms.Cursor
                                cr = Cursor.Current
                                Cursor.Current = (Cursors.WaitCursor)
                                Call InitDocsDrFFGV(focNode, True)
                                Cursor.Current = (cr)
                            Else
                                ' Every other level-1 node gets the 'M' grid from clsMyInfo with
                                ' the add button relabelled "&New Category", then leaves early
                                ' through Exit Try.
                                Dim MyInfo As New clsMyInfo(tpExplorer, trvExplorer, 1, objMain.svPopupGrid, objMain.popupPrint)
                                MyInfo.FillGrid("M"c)
                                MyInfo.btnAdd.Text = "&New Category"
                                MyInfo.btnAdd.ToolTip = "New Category"
                                tpExplorer.Text = Replace(focNode.GetDisplayText(0), "&", "&&")
                                Exit Try
                            End If
                        ElseIf (focNode.Level = 2) Then
                            ' At level 2 the parent's tag decides. Under "MI" the node goes to
                            ' FillMyInformation and the method leaves early. A level-2 node whose
                            ' parent is neither "MI" nor "DR00000001" gets no fill, so the grid
                            ' stays empty while the column setup below still runs.
                            If focNode.ParentNode.Tag = "MI" Then
                                Dim MyInfo As New clsMyInfo(tpExplorer, trvExplorer, 1, objMain.svPopupGrid, objMain.popupPrint)
                                MyInfo.FillMyInformation(focNode)
                                MyInfo.btnAdd.Text = "&New Item"
                                MyInfo.btnAdd.ToolTip = "New Item"
                                tpExplorer.Text = Replace(focNode.GetDisplayText(0), "&", "&&")
                                Exit Try
                            ElseIf focNode.ParentNode.Tag = "DR00000001" Then
                                Dim cr As System.Windows.Forms.Cursor
                                cr = Cursor.Current
                                Cursor.Current = (Cursors.WaitCursor)
                                ' prevNode already equals the focused node here, so this block
                                ' works on the focused node itself. Under the "SV" root, a level-2
                                ' node whose tag is none of "DT", "MD", "MC", "MN", "MI" or "SV"
                                ' gets index 14, which the lines after the block replace with 15.
                                If objMain.prevNode Is Nothing Then
                                    objMain.prevNode = trvExplorer.FocusedNode
                                Else
                                    If objMain.prevNode.Tag = "DT" Or objMain.prevNode.Tag = "MD" _
                                        Or objMain.prevNode.Tag = "MC" Or objMain.prevNode.Tag = "MN" Then
                                        If objMain.prevNode.StateImageIndex = 1 Then
                                            objMain.prevNode.StateImageIndex = 0
                                            objMain.prevNode.SelectImageIndex = 0
                                        Else
                                            objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                            objMain.prevNode.SelectImageIndex = objMain.prevNode.SelectImageIndex
                                        End If

                                    ElseIf objMain.prevNode.RootNode.Tag = "SV" Then
                                        If objMain.prevNode.Tag = "MI" Then
                                            objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                            objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                        ElseIf objMain.prevNode.Tag <> "SV" And objMain.prevNode.Level > 1 Then
                                            objMain.prevNode.StateImageIndex = 14
                                            objMain.prevNode.SelectImageIndex = 14
                                        Else
                                            objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                            objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                        End If

                                    ElseIf objMain.prevNode.RootNode.Tag = "DV" Then
                                        If objMain.prevNode.Tag <> "DV" And objMain.prevNode.Level > 1 Then
                                            objMain.prevNode.StateImageIndex = 0
                                            objMain.prevNode.SelectImageIndex = 0
                                        Else
                                            objMain.prevNode.StateImageIndex = objMain.prevNode.StateImageIndex
                                            objMain.prevNode.SelectImageIndex = objMain.prevNode.StateImageIndex
                                        End If
                                    End If
                                    objMain.prevNode = trvExplorer.FocusedNode
                                End If
                                ' Index 15 marks the selected node. The "SV" reset rule turns it
                                ' into 14 after the next click elsewhere.
                                focNode.SelectImageIndex = 15
                                focNode.StateImageIndex = 15
                                Call InitDocsDrFFGV(focNode, False)
                                System.Windows.Forms.Cursor.Current = cr
                            End If
                        Else
                            ' At level 3 and deeper the grandparent's tag decides. Under "MI" the
                            ' detail grid is built from the focused node's column-1 value as a
                            ' string, with an empty second argument, and the method leaves early.
                            If focNode.ParentNode.ParentNode.Tag = "MI" Then
                                Dim cr As System.Windows.Forms.Cursor
                                cr = Cursor.Current
                                Cursor.Current = (Cursors.WaitCursor)
                                ' This clsMyInfo instance is built with 0 where the other
                                ' instances use 1.
                                Dim MyInfo As New clsMyInfo(tpExplorer, trvExplorer, 0, objMain.svPopupGrid, objMain.popupPrint)
                                MyInfo.FillMyInformationDetails(CStr(trvExplorer.FocusedNode(1)), "")
                                MyInfo.btnAdd.Text = "&New Item"
                                MyInfo.btnAdd.ToolTip = "New Item"

                                tpExplorer.Text = Replace(focNode.GetDisplayText(0), "&", "&&")
                                Exit Try
                            Else
                                ' Other deep nodes are marked with 15 and filled by InitDocsDrFFGV
                                ' with False.
                                Dim cr As System.Windows.Forms.Cursor
                                cr = Cursor.Current
                                Cursor.Current = (Cursors.WaitCursor)
                                If objMain.prevNode Is Nothing Then
                                    objMain.prevNode = trvExplorer.FocusedNode
                                ElseIf objMain.prevNode.Tag <> "SV" And objMain.prevNode.RootNode.Tag <> "SV" Then
                                    If objMain.prevNode.Tag <> "MD" Or objMain.prevNode.Tag <> "DT" _
                                    Or objMain.prevNode.Tag <> "MWN" Or objMain.prevNode.Tag <> "MN" Then

                                        If objMain.prevNode.Tag = "MN" Then
                                            If objMain.prevNode.GetDisplayText(0) = "Computers Near Me" Then
                                            ElseIf objMain.prevNode.GetDisplayText(0) = "Entire Network" Then
                                                objMain.prevNode.StateImageIndex = 8
                                                objMain.prevNode.SelectImageIndex = 8
                                            Else
                                                objMain.prevNode.StateImageIndex = 16
                                                objMain.prevNode.SelectImageIndex = 16
                                            End If
                                        ElseIf ((objMain.prevNode.Tag = "MD" Or objMain.prevNode.Tag = "DT" _
                                           Or objMain.prevNode.Tag = "MN") And objMain.prevNode.Level = 1) Then

                                        Else
                                            objMain.prevNode.StateImageIndex = 0
                                            objMain.prevNode.SelectImageIndex = 0
                                        End If
                                        objMain.prevNode = trvExplorer.FocusedNode
                                    End If
                                Else
                                    ' On this path prevNode is the focused node itself, so the 14
                                    ' set here is replaced by 15 just after.
                                    objMain.prevNode.StateImageIndex = 14
                                    objMain.prevNode.SelectImageIndex = 14
                                    objMain.prevNode = trvExplorer.FocusedNode
                                End If
                                focNode.SelectImageIndex = 15
                                focNode.StateImageIndex = 15
                                Call InitDocsDrFFGV(focNode, False)
                                Cursor.Current = (cr)
                            End If
                        End If
                        ' Same captions, alignment and width fractions as the "DV" branch, applied
                        ' to "SV" nodes that did not leave early. The grid is not given keyboard
                        ' focus here.
                        gvExplorer.Columns("Version").Caption = "Ver"
                        gvExplorer.Columns("Version").AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
                        gvExplorer.Columns("Version").AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
                        gvExplorer.Columns("Size1").AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
                        gvExplorer.Columns("Size1").Caption = "Size"
                        gvExplorer.Columns("Name").Width = (gdExplorer.Width - 22) * 0.315
                        gvExplorer.Columns("Size1").Width = (gdExplorer.Width - 22) * 0.15
                        gvExplorer.Columns("Created Date").Width = (gdExplorer.Width - 22) * 0.22
                        gvExplorer.Columns("Modified Date").Width = (gdExplorer.Width - 22) * 0.22
                        gvExplorer.Columns("Accessed Date").Width = (gdExplorer.Width - 22) * 0.22
                        gvExplorer.Columns("Version").Width = (gdExplorer.Width - 22) * 0.05
                        gvExplorer.Columns("Description").Width = (gdExplorer.Width - 22) * 0.315
                End Select
                ' Reached by the "LC" and "DV" roots and by the "SV" paths that did not use Exit
                ' Try. The tab page takes the node's text with ampersands doubled, and its tag is
                ' set to the node's Id.
                tpExplorer.Text = Replace(focNode.GetDisplayText(0), "&", "&&")
                tpExplorer.Tag = focNode.Id
                ' SetTabPageHeaderWidth runs after the new text and tag are in place.
                Call SetTabPageHeaderWidth()
                ' For a focused node tagged "MI", gvActiveView keeps whatever view it referred to
                ' before. Otherwise it points at the grid's main view, which the settings below
                ' then change.
                If trvExplorer.FocusedNode.Tag <> "MI" Then
                    gvActiveView = gdExplorer.MainView
                End If
                ' Turns off the row indicator and the grid lines, and allows several rows to be
                ' selected at once.
                gvActiveView.OptionsView.ShowIndicator = False
                gvActiveView.OptionsView.ShowVertLines = False
                gvActiveView.OptionsView.ShowHorzLines = False


                gvActiveView.OptionsSelection.MultiSelect = True
                ' The column at position 9 of the view's collection gets a width of 3 and no
                ' caption, and the user can neither resize nor edit it.
                gvActiveView.Columns(9).Width = 3
                gvActiveView.Columns(9).Caption = ""
                gvActiveView.Columns(9).OptionsColumn.AllowSize = False
                gvActiveView.Columns(9).OptionsColumn.AllowEdit = False
                ' Only the captions are shortened. Columns(...) lookups still use the full field
                ' names such as "Created Date".
                gvActiveView.Columns("Created Date").Caption = "Created"
                gvActiveView.Columns("Modified Date").Caption = "Modified"
                gvActiveView.Columns("Accessed Date").Caption = "Accessed"
                gvActiveView.Columns("Check Out").Caption = "Out By"
                ' The three date columns use the standard "g" pattern, which is a short date plus
                ' short time in the current culture.
                gvActiveView.Columns("Created Date").DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
                gvActiveView.Columns("Modified Date").DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
                gvActiveView.Columns("Accessed Date").DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
                gvActiveView.Columns("Created Date").DisplayFormat.FormatString = "g"
                gvActiveView.Columns("Modified Date").DisplayFormat.FormatString = "g"
                gvActiveView.Columns("Accessed Date").DisplayFormat.FormatString = "g"
                ' When blnthumbnail is set, the Picture column is placed first; otherwise it is
                ' hidden. The button update after End If reads this visibility.
                If blnthumbnail = True Then
                    gvActiveView.Columns("Picture").VisibleIndex = 0
                Else
                    gvActiveView.Columns("Picture").VisibleIndex = -1
                End If
                ' These columns stay in the grid's data but are hidden again on every refresh.
                gvExplorer.Columns("Tag").VisibleIndex = -1
                gvExplorer.Columns("Path").VisibleIndex = -1
                gvExplorer.Columns("Auditflag").VisibleIndex = -1
                gvExplorer.Columns("Size").VisibleIndex = -1
                gvExplorer.Columns("Check Out").VisibleIndex = -1
                ' When the profile view holds rows, the profile grid is emptied and its group
                ' caption and tooltip are reset to "Profile".
                If Not objMain.gvProf.IsEmpty Then
                    objMain.gdProf.DataSource = Nothing
                    objMain.GrpProfile.Text = "Profile"
                    objMain.ToolTipController1.SetToolTip(objMain.GrpProfile, "Profile")
                End If
                ' selcol runs after the fixed column setup. setcolor runs on the configured view
                ' only when blncolor is set.
                selcol()
                If blncolor = True Then
                    setcolor(gvActiveView)
                End If

                ' A selection takes priority for the status text. Otherwise an empty view shows 0,
                ' a root node shows the full row count, and any other node shows one fewer; for
                ' example, 11 rows under a level-2 node read "10 Object(s)".
                If gvActiveView.SelectedRowsCount > 0 Then
                    objMain.Barbtnstatic.Caption = gvActiveView.SelectedRowsCount.ToString & " object(s) selected"
                ElseIf gvActiveView.RowCount = 0 Then
                    objMain.Barbtnstatic.Caption = "0 Object(s)"
                ElseIf trvExplorer.FocusedNode.Level = 0 Then
                    objMain.Barbtnstatic.Caption = gvActiveView.RowCount & " Object(s)"
                Else
                    objMain.Barbtnstatic.Caption = (gvActiveView.RowCount - 1) & " Object(s)"
                End If

            End If
            ' Runs even when no node is focused. With Picture visible and the thumbnail button
            ' shown, the button offers the detail view using image 1.
            If gvActiveView.Columns("Picture").Visible And objMain.btnThumbnail.Visibility = BarItemVisibility.Always Then
                objMain.btnThumbnail.Glyph = objMain.imglstThumbnail.Images(1)
                objMain.btnThumbnail.Caption = "Details"
                objMain.btnThumbnail.Hint = "Detail View"
            Else
                ' Otherwise rows go back to height 20 with a separator height of -1, and the
                ' button offers thumbnails using image 0.
                gvExplorer.RowHeight = 20
                gvExplorer.RowSeparatorHeight = -1
                objMain.btnThumbnail.Glyph = objMain.imglstThumbnail.Images(0)
                objMain.btnThumbnail.Caption = "Thumbnails"
                objMain.btnThumbnail.Hint = "Thumbnail View"
            End If

            ' Each refresh ends with optimizeMemory, then closes and reopens the connection in
            ' that order. An exception earlier in the Try skips all three calls, as does any Exit
            ' Try.
            optimizeMemory()
            CloseConnection()
            OpenConnection()
        Catch ex As Exception
            ' With Show_Error off the exception is dropped silently. The grid stays as far as the
            ' method got, which can be empty because the data source was cleared at the start.
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
        ' Runs after End Try whether an exception occurred or a branch used Exit Try.
        ' objMain.preNode, a field separate from prevNode, ends up holding the focused node on
        ' every path except the SafeLogin exit.
        objMain.preNode = trvExplorer.FocusedNode

    End Sub
End Class
