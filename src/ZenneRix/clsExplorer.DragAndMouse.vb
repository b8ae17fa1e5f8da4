' Handles mouse selection and drag-and-drop on the explorer grid, plus two helpers that point the
' grid-fill object at a grid and focus a tree child by its text. MouseDown records the pressed row
' in hitInfo and sets blnDragDrop and blnMouseDown, so it must run before MouseMove can act.
' MouseMove then either starts a drag once the pointer leaves the drag threshold, or toggles row
' selection as the pointer sweeps over cells. The DragEnter/DragOver handler picks the drop effect
' from the kind of payload, the target row's "Tag" cell and the tree node of the current tab. The
' handlers share hitInfo, HitPoint, intRow and flags on objMain.
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraNavBar
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Columns

Partial Public Class clsExplorer

#Region "Variable Decalration"

    ''' <summary>
    ''' Row handle last toggled by the sweep selection in MouseMove, so that repeated move events
    ''' over the same row do not flip its selection back and forth.
    ''' </summary>
    Private intRow As Int16

#End Region

#Region "Object Set Intialization"

    ' Settings the values for the class clsExplorerGridFill if new tab is opened
    Public Sub setObject()


        ' When selectTabPage accepts the focused node's Id, the selected tab's grid is wrapped;
        ' every GridControl found replaces objFillExplorer, so the last one on the page wins.
        ' Otherwise the explorer's own tab and grid are used.
        If objMain.selectTabPage(trvExplorer.FocusedNode.Id) Then
            Dim ctrl As Control
            For Each ctrl In objMain.tabcMain.SelectedTabPage.Controls
                If TypeOf ctrl Is DevExpress.XtraGrid.GridControl Then
                    objFillExplorer = New clsExplorerGridFill(objMain.tabcMain.SelectedTabPage, trvExplorer, ctrl)
                End If
            Next
        Else
            objFillExplorer = New clsExplorerGridFill(tpExplorer, trvExplorer, gdExplorer)
        End If
    End Sub

#End Region

#Region "Traverse for treenode at first lavel if same name is found"

    'Funtion is recursive to traverse for treenode at first level where same name is found
    Public Sub FolderGV(ByVal node As TreeListNode, ByVal strPath As String)
        Try
            Dim objNodeF As TreeListNode
            ' The node is expanded so that a matched child is visible once it gets focus.
            node.Expanded = True
            For Each objNodeF In node.Nodes
                ' Only the first column's display text is compared, case-sensitively under
                ' StrComp's default binary mode; the first match wins, and with no match the focus
                ' stays as it was.
                If StrComp(objNodeF.GetDisplayText(0).ToString, strPath) = 0 Then
                    trvExplorer.SetFocusedNode(objNodeF)
                    Exit For
                End If
            Next
        Catch ex As Exception
            ' Errors are swallowed silently unless Show_Error is set; the other handlers use the
            ' same pattern.
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

#End Region

#Region "Grid MouseMove, MouseDown And DragEnter Functions"

    'Event Proc For Item Drag Over
    Private Sub gdExplorer_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles gdExplorer.DragEnter, gdExplorer.DragOver
        Try
            ' Runs for both DragEnter and DragOver, so the effect is recomputed at every pointer
            ' move. e.X and e.Y are screen coordinates and must be converted to client coordinates
            ' before hit-testing; a negative RowHandle means the pointer is not over a data row.
            Dim objHitTest As GridHitInfo = gvExplorer.CalcHitInfo(gdExplorer.PointToClient(New Point(e.X, e.Y)))
            Dim objMainNode As TreeListNode
            Dim objExplorerNode As TreeListNode
            ' objExplorerNode is the dragged tree node, if the payload is one; objMainNode is the
            ' node whose Id is stored in the selected tab page's Tag.
            objExplorerNode = CType(e.Data.GetData(GetType(TreeListNode)), TreeListNode)
            objMainNode = objMain.trvExplorer.FindNodeByID(CType(objMain.tabcMain.SelectedTabPage.Tag, Integer))
            ' A tree-node payload is classified by the first two characters of its Tag,
            ' uppercased, so a tag such as "mc12" falls into the "MC" case.
            If e.Data.GetDataPresent(GetType(TreeListNode)) Then
                ' Dragging from Explorer to Grid Control and other elements
                Select Case UCase(Mid(objExplorerNode.Tag, 1, 2))
                    ' DV = Department Version, LC = Lifecycle DR = Drawer ,MWN = MetaDataWindowNode
                    ' MN = Metadata Node,SV = Shared Version ,SD = Shared Drawer ,MI = Drawer Index
                    Case "DV", "LC", "DR", "MW", "MN", "SV", "SD", "MI"
                        ' These node kinds can never be dropped on the grid.
                        e.Effect = DragDropEffects.None

                    Case "MC" '' Metadata Choice
                        ' Choices at level 1 or 2 are refused; deeper ones need a "b" or "c" row,
                        ' or empty grid space, unless a "z" row applies.
                        If objExplorerNode.Level = 1 OrElse objExplorerNode.Level = 2 Then
                            e.Effect = DragDropEffects.None
                        Else
                            If gvExplorer.GetRowCellValue(objHitTest.RowHandle, "Tag") = "b" OrElse gvExplorer.GetRowCellValue(objHitTest.RowHandle, "Tag") = "c" OrElse objHitTest.RowHandle < 0 Then
                                ' A tab whose node is an "MC" node at level 1 blocks the drop.
                                If Not (objMainNode.Tag = "MC" And objMainNode.Level = 1) Then
                                    ' When the tab node's tree root starts with "DV" or "SV", the
                                    ' effect is always Copy.
                                    If Mid(objMainNode.RootNode.Tag, 1, 2) = "DV" OrElse Mid(objMainNode.RootNode.Tag, 1, 2) = "SV" Then
                                        e.Effect = DragDropEffects.Copy
                                    Else
                                        ' KeyState 9 is the left button (1) plus Ctrl (8), so a
                                        ' Ctrl-drag forces Copy.
                                        If e.KeyState = 9 Then
                                            e.Effect = DragDropEffects.Copy
                                        Else
                                            ' Otherwise the effect is Move when the tab node's
                                            ' second column starts with the first two characters
                                            ' of the dragged node's second column, else Copy. For
                                            ' example, source "AB7" onto target "AB12" moves,
                                            ' while source "CD7" copies.
                                            If objMainNode(1).ToString.StartsWith(Mid(objExplorerNode(1), 1, 2)) Then
                                                e.Effect = DragDropEffects.Move
                                            Else
                                                e.Effect = DragDropEffects.Copy
                                            End If
                                        End If
                                    End If

                                Else
                                    e.Effect = DragDropEffects.None
                                End If
                            Else
                                ' A "z" row accepts a choice only when the tab node's Tag is
                                ' exactly "MC".
                                If gvExplorer.GetRowCellValue(objHitTest.RowHandle, "Tag") = "z" Then
                                    If objMainNode.Tag = "MC" Then
                                        e.Effect = DragDropEffects.Copy
                                    Else
                                        e.Effect = DragDropEffects.None
                                    End If
                                Else
                                    e.Effect = DragDropEffects.None
                                End If

                            End If
                        End If

                    ' Same rules as the "MC" case, except that only level 1 is refused, and on a
                    ' "z" row the prefix test chooses between Move and Copy.
                    Case "DT", "MD" ' Document ,Metadata choice Name 'Windows Drag n drop from explorer
                        If objExplorerNode.Level = 1 Then
                            e.Effect = DragDropEffects.None
                        Else
                            If gvExplorer.GetRowCellValue(objHitTest.RowHandle, "Tag") = "b" OrElse gvExplorer.GetRowCellValue(objHitTest.RowHandle, "Tag") = "c" OrElse objHitTest.RowHandle < 0 Then
                                If Not (objMainNode.Tag = "MC" And objMainNode.Level = 1) Then
                                    If Mid(objMainNode.RootNode.Tag, 1, 2) = "DV" OrElse Mid(objMainNode.RootNode.Tag, 1, 2) = "SV" Then
                                        e.Effect = DragDropEffects.Copy
                                    Else
                                        If e.KeyState = 9 Then
                                            e.Effect = DragDropEffects.Copy
                                        Else
                                            If objMainNode(1).ToString.StartsWith(Mid(objExplorerNode(1), 1, 2)) Then
                                                e.Effect = DragDropEffects.Move
                                            Else
                                                e.Effect = DragDropEffects.Copy
                                            End If
                                        End If
                                    End If

                                Else
                                    e.Effect = DragDropEffects.None
                                End If
                            Else
                                If gvExplorer.GetRowCellValue(objHitTest.RowHandle, "Tag") = "z" Then
                                    If objMainNode.Tag = "MC" Then
                                        If objMainNode(1).ToString.StartsWith(Mid(objExplorerNode(1), 1, 2)) Then
                                            e.Effect = DragDropEffects.Move
                                        Else
                                            e.Effect = DragDropEffects.Copy
                                        End If
                                    Else
                                        e.Effect = DragDropEffects.None
                                    End If
                                Else
                                    e.Effect = DragDropEffects.None
                                End If

                            End If
                        End If
                    Case Else
                        ' Other node kinds are accepted on "b" or "c" rows, on empty space unless
                        ' the focused explorer node is "DV" or "LC", or on a "z" row when the tab
                        ' node is "MC".
                        If (gvExplorer.GetRowCellValue(objHitTest.RowHandle, "Tag") = "b" OrElse gvExplorer.GetRowCellValue(objHitTest.RowHandle, "Tag") = "c") OrElse (objHitTest.RowHandle < 0 AndAlso Not (objMain.trvExplorer.FocusedNode.Tag = "DV" OrElse objMain.trvExplorer.FocusedNode.Tag = "LC")) OrElse (gvExplorer.GetRowCellValue(objHitTest.RowHandle, "Tag") = "z" AndAlso objMainNode.Tag = "MC") Then

                            ' Dragging between an "SV"/"DV" rooted tree and an "LC" rooted tree,
                            ' in either direction, copies. The exception is a level-1 "MC" tab
                            ' node, which accepts only on a "z" row.
                            If ((objExplorerNode.RootNode.Tag = "SV" OrElse objExplorerNode.RootNode.Tag = "DV") AndAlso objMainNode.RootNode.Tag = "LC") OrElse (objExplorerNode.RootNode.Tag = "LC" AndAlso (objMainNode.RootNode.Tag = "DV" OrElse objMainNode.RootNode.Tag = "SV")) Then

                                If objMainNode.Tag = "MC" AndAlso objMainNode.Level = 1 AndAlso gvExplorer.GetRowCellValue(objHitTest.RowHandle, "Tag") = "z" Then
                                    e.Effect = DragDropEffects.Copy

                                ElseIf Not (objMainNode.Level = 1 And objMainNode.Tag = "MC") Then
                                    e.Effect = DragDropEffects.Copy
                                Else
                                    e.Effect = DragDropEffects.None
                                End If

                            Else
                                ' Within trees of the same kind, Ctrl plus left button copies and
                                ' a plain drag moves.
                                If e.KeyState = 9 Then
                                    e.Effect = DragDropEffects.Copy
                                Else
                                    e.Effect = DragDropEffects.Move
                                End If
                            End If
                        Else
                            e.Effect = DragDropEffects.None

                        End If
                End Select
            Else
                ' Files from the shell use the target rule of the default case minus the "z"
                ' clause. Ctrl-drag or a "DV"/"SV" root copies; otherwise they move, with a
                ' level-1 "MC" tab node accepting only on a "z" row.
                If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                    If (gvExplorer.GetRowCellValue(objHitTest.RowHandle, "Tag") = "b" OrElse gvExplorer.GetRowCellValue(objHitTest.RowHandle, "Tag") = "c") OrElse (objHitTest.RowHandle < 0 AndAlso Not (objMain.trvExplorer.FocusedNode.Tag = "DV" OrElse objMain.trvExplorer.FocusedNode.Tag = "LC")) Then
                        If e.KeyState = 9 Then
                            e.Effect = DragDropEffects.Copy
                        Else
                            If Mid(objMainNode.RootNode.Tag, 1, 2) = "DV" OrElse Mid(objMainNode.RootNode.Tag, 1, 2) = "SV" Then
                                e.Effect = DragDropEffects.Copy
                            Else
                                If objMainNode.Tag = "MC" AndAlso objMainNode.Level = 1 AndAlso gvExplorer.GetRowCellValue(objHitTest.RowHandle, "Tag") = "z" Then
                                    e.Effect = DragDropEffects.Move
                                ElseIf Not (objMainNode.Level = 1 AndAlso objMainNode.Tag = "MC") Then
                                    e.Effect = DragDropEffects.Move
                                Else
                                    e.Effect = DragDropEffects.None
                                End If
                            End If
                        End If
                    Else
                        e.Effect = DragDropEffects.None
                    End If
                Else
                    'Windows Drag and Drop
                    If Not trvExplorer.FocusedNode.Tag = "DV" AndAlso Not trvExplorer.FocusedNode.Tag = "MN" AndAlso Not trvExplorer.FocusedNode.Tag = "MWN" Then
                        ' Any other payload, such as the row array started in MouseMove, is a drag
                        ' of grid rows. The focused row is selected first so that it counts in
                        ' SelectedRowsCount.
                        gvExplorer.SelectRow(gvExplorer.FocusedRowHandle)

                        ' Rows can only be dropped onto an unselected row tagged "b". A lone
                        ' selected row whose Path is DBNull cannot be dropped, and the plain left
                        ' button (KeyState 1) moves while any modifier copies.
                        If gvExplorer.IsRowSelected(objHitTest.RowHandle) = False Then
                            If gvExplorer.SelectedRowsCount = 1 And gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Path")) Is DBNull.Value Then
                                e.Effect = DragDropEffects.None
                            Else
                                If gvExplorer.GetRowCellValue(objHitTest.RowHandle, "Tag") = "b" Then
                                    If e.KeyState = 1 Then
                                        e.Effect = DragDropEffects.Move
                                    Else
                                        e.Effect = DragDropEffects.Copy
                                    End If
                                Else
                                    e.Effect = DragDropEffects.None
                                End If
                            End If
                        Else
                            e.Effect = DragDropEffects.None
                        End If
                    Else
                        e.Effect = DragDropEffects.None
                    End If
                End If
            End If
            ' blnFlagGridDrag is raised by MouseMove when a drag starts from this grid; mirroring
            ' it into blnFlagDragDrop marks that the drag has reached these drag events.
            If objMain.blnFlagGridDrag = True Then
                objMain.blnFlagDragDrop = True
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub

    'Event Proc to trasperant the seleted row
    Private Sub gdExplorer_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gdExplorer.MouseMove
        Try

            ' Only left-button movement selects or drags.
            If e.Button <> MouseButtons.Left Then Exit Sub

            ' blnDragDrop is set by MouseDown only when the press landed on a data row.
            If blnDragDrop Then
                If hitInfo Is Nothing Then Exit Sub
                objMain.blnFlagGridDrag = True
                ' The threshold is SystemInformation.DragSize centred on the press point. With a
                ' 4x4 size and a press at (100,50), the rectangle spans (98,48) to (102,52), so
                ' small jitter during a click never starts a drag.
                Dim dragRect As Rectangle = New Rectangle(New Point(hitInfo.HitPoint.X - SystemInformation.DragSize.Width / 2, hitInfo.HitPoint.Y - SystemInformation.DragSize.Height / 2), SystemInformation.DragSize)
                If Not dragRect.Contains(New Point(e.X, e.Y)) Then
                    If hitInfo.InRow Then
                        ' The payload is an object array holding the row handle and the grid. It
                        ' is neither a TreeListNode nor FileDrop, so the drag handler takes its
                        ' last branch.
                        gdExplorer.DoDragDrop(New Object() {hitInfo.RowHandle, Me.gdExplorer}, DragDropEffects.All)
                    End If
                End If
            ElseIf blnMouseDown Then
                Dim hi As New DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo()
                hi = Me.gvExplorer.CalcHitInfo(New Point(e.X, e.Y))
                ' HitTest is compared by its enum name, so only row cells toggle, not headers or
                ' indicators.
                If hi.HitTest.ToString = "RowCell" Then
                    ' While the pointer stays in the same row, its selection is left alone; each
                    ' newly entered row flips once.
                    If intRow = hi.RowHandle Then
                        Exit Sub
                    End If
                    If Me.gvExplorer.IsRowSelected(hi.RowHandle) = False Then
                        Me.gvExplorer.SelectRow(hi.RowHandle)
                        intRow = hi.RowHandle
                    Else
                        Me.gvExplorer.UnselectRow(hi.RowHandle)
                        intRow = hi.RowHandle
                    End If
                End If
                ' HitPoint tracks the latest pointer position during the sweep.
                HitPoint.X = e.X
                HitPoint.Y = e.Y
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    'Event Proc to sleect row by MouseDown event
    Private Sub gdExplorer_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gdExplorer.MouseDown
        Try
            If e.Button = MouseButtons.Left Then
                ' hitInfo is kept so that MouseMove has the press point for the drag threshold and
                ' the row handle for the payload.
                hitInfo = Me.gvExplorer.CalcHitInfo(New Point(e.X, e.Y))

                ' A press outside any data row clears hitInfo and disables dragging, so MouseMove
                ' falls through to sweep selection.
                If hitInfo.RowHandle < 0 Then
                    hitInfo = Nothing
                    blnDragDrop = False
                Else
                    blnDragDrop = True

                    ' With exactly Ctrl held, the row is focused and added to the current
                    ' selection.
                    If Control.ModifierKeys = Keys.Control Then
                        gvExplorer.FocusedRowHandle = hitInfo.RowHandle
                        gvExplorer.SelectRow(gvExplorer.FocusedRowHandle)
                    Else
                        Dim selRow() As Integer = gvExplorer.GetSelectedRows
                        ' A plain press on an unselected row clears the old selection first. A
                        ' press on an already selected row keeps the multi-selection so the whole
                        ' group can be dragged.
                        If Not (selRow Is Nothing Or gvExplorer.IsRowSelected(hitInfo.RowHandle)) Then
                            Dim j As Int16
                            For j = 0 To selRow.Length - 1
                                gvExplorer.UnselectRow(selRow(j))
                            Next
                        End If
                        gvExplorer.SelectRow(hitInfo.RowHandle)
                    End If

                End If
            End If
            ' blnMouseDown is raised for a press with any button, even outside rows, and HitPoint
            ' stores where the press happened.
            blnMouseDown = True
            HitPoint.X = e.X
            HitPoint.Y = e.Y
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

#End Region

End Class
