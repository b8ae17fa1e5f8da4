' Drives menu state and row selection from keyboard and focus events on the explorer grid. On
' releasing Up or Down, it reads the newly focused row's cells together with the focused tree
' node's tag and level, and picks a menu state through objMain.LCMenuEnableDisable or
' objMain.MenuEnableDisable. Typing a character moves the selection to a row whose Name starts
' with it, stepping to the next row when that matches and otherwise asking FindRowHandleByKey.
' Focus changes reset objMain.intNoOfPages and switch a gray focused-cell highlight for the
' Picture column.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraTreeList.Nodes

Partial Public Class clsExplorer
    Private shtFlag As Short

#Region "Grid Events"
    ''' <summary>
    ''' KeyUp fires after the grid has already moved focus, so the row read here is the one the
    ''' arrow key landed on; every other key is ignored.
    ''' </summary>
    Private Sub gvExplorer_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gvExplorer.KeyUp
        Try
            If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down Then
                Dim strCellValue, strRowName As String
                ' In the "LC" branch the focused row's Tag value picks the menu state: "a" gives
                ' state 2, "b" and "z" give state 5 with "F", and "c" gives state 5 with "L". Any
                ' other value leaves the menus as they are.
                strCellValue = gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Tag"))

                ' The root of the focused tree node decides which menu API is used,
                ' LCMenuEnableDisable for an "LC" root and MenuEnableDisable for any other root.
                If trvExplorer.FocusedNode.RootNode.Tag = "LC" Then
                    ' With no selected row in objMain's active view, the "LC" branch leaves the
                    ' menus unchanged.
                    If objMain.gvActiveView.SelectedRowsCount > 0 Then
                        strRowName = gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Name"))
                        Select Case trvExplorer.FocusedNode.Tag.ToString
                            Case "LC", "MWN"
                                objMain.LCMenuEnableDisable(2)
                            Case "MC"
                                ' Level 1 nodes under "MC" always get state 2, whatever the row
                                ' holds; deeper nodes go by the row's Tag value.
                                If trvExplorer.FocusedNode.Level = 1 Then
                                    objMain.LCMenuEnableDisable(2)
                                Else
                                    Select Case strCellValue
                                        Case "a"
                                            objMain.LCMenuEnableDisable(2)
                                        Case "b"
                                            objMain.LCMenuEnableDisable(5, "F")
                                        Case "z"
                                            objMain.LCMenuEnableDisable(5, "F")
                                        Case "c"
                                            objMain.LCMenuEnableDisable("5", "L")
                                    End Select
                                End If
                            Case "MN"
                                If trvExplorer.FocusedNode.Level = 1 Then
                                    objMain.LCMenuEnableDisable(2)
                                ElseIf trvExplorer.FocusedNode.Level = 2 Then
                                    ' At level 2 the node's first column is compared with the
                                    ' literal text, and only that node is forced to state 2.
                                    If trvExplorer.FocusedNode.Item(0) = "Computers Near Me" Then
                                        objMain.LCMenuEnableDisable(2)
                                    Else
                                        Select Case strCellValue
                                            Case "a"
                                                objMain.LCMenuEnableDisable(2)
                                            Case "b"
                                                objMain.LCMenuEnableDisable(5, "F")
                                            Case "z"
                                                objMain.LCMenuEnableDisable(5, "F")
                                            Case "c"
                                                objMain.LCMenuEnableDisable("5", "L")
                                        End Select
                                    End If
                                Else
                                    Select Case strCellValue
                                        Case "a"
                                            objMain.LCMenuEnableDisable(2)
                                        Case "b"
                                            objMain.LCMenuEnableDisable(5, "F")
                                        Case "z"
                                            objMain.LCMenuEnableDisable(5, "F")
                                        Case "c"
                                            objMain.LCMenuEnableDisable("5", "L")
                                    End Select
                                End If
                            Case "DT", "MD"
                                Select Case strCellValue
                                    Case "a"
                                        objMain.LCMenuEnableDisable(2)
                                    Case "b"
                                        objMain.LCMenuEnableDisable(5, "F")
                                    Case "z"
                                        objMain.LCMenuEnableDisable(5, "F")
                                    Case "c"
                                        objMain.LCMenuEnableDisable("5", "L")
                                End Select
                        End Select
                    End If
                Else
                    ' With nothing selected, the "DF" menu state is applied unless the node tag is
                    ' "SV", "MI", "DR00000001" or "DV".
                    If objMain.gvActiveView.SelectedRowsCount <= 0 Then
                        If trvExplorer.FocusedNode.Tag <> "SV" And trvExplorer.FocusedNode.Tag <> "MI" And _
                        trvExplorer.FocusedNode.Tag <> "DR00000001" And trvExplorer.FocusedNode.Tag <> "DV" Then
                            objMain.MenuEnableDisable("DF", "0")
                        End If
                    Else
                        ' A row whose first column is ".." is handled in the Else part below;
                        ' every other focused row takes this path.
                        If Not gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns(0)) = ".." Then
                            ' With several rows selected, a "DV" node applies "DM" and a node
                            ' whose tag starts with "DR" applies "FM". Other tags leave the menus
                            ' unchanged.
                            If gvExplorer.SelectedRowsCount > 1 Then
                                If trvExplorer.FocusedNode.Tag = "DV" Then
                                    objMain.MenuEnableDisable("DM", "0")
                                ElseIf trvExplorer.FocusedNode.Tag.substring(0, 2) = "DR" Then
                                    objMain.MenuEnableDisable("FM", "0")
                                End If
                            Else
                                ' Column 6 is read as a backslash-separated value, and only the
                                ' segment after the last backslash is tested. With no backslash,
                                ' LastIndexOf gives -1, so the whole string is used.
                                strCellValue = gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns(6))
                                ' Example: "X\FL12345678ab" gives the segment "FL12345678ab", so
                                ' "FL12345678" is passed along with the row's "Check Out" value. A
                                ' segment shorter than ten characters raises an exception, which
                                ' the Catch handles.
                                If strCellValue.Substring(strCellValue.LastIndexOf("\") + 1).Substring(0, 2) = "FL" Then
                                    objMain.MenuEnableDisable(strCellValue.Substring(strCellValue.LastIndexOf("\") + 1).Substring(0, 10), gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, "Check Out"))
                                Else
                                    ' A value of exactly ten characters is passed whole with "0".
                                    ' A longer value is passed only when its last segment starts
                                    ' with "FD", and then just the first ten characters of that
                                    ' segment.
                                    If strCellValue.Length = 10 Then
                                        objMain.MenuEnableDisable(strCellValue, "0")
                                    ElseIf strCellValue.Substring(strCellValue.LastIndexOf("\") + 1).Substring(0, 2) = "FD" Then
                                        objMain.MenuEnableDisable(strCellValue.Substring(strCellValue.LastIndexOf("\") + 1).Substring(0, 10), "0")
                                    End If
                                End If
                            End If
                        Else
                            If gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns(0)) = ".." Then
                                ' For the ".." row the menu key is the tree node's own tag, not a
                                ' value taken from the row.
                                objMain.MenuEnableDisable(trvExplorer.FocusedNode.Tag, "0")
                            Else
                                objMain.LCMenuEnableDisable(2)
                                objMain.miCustomField.Enabled = True
                            End If
                        End If
                    End If
                End If
            End If

        Catch eX As Exception
            ' Exceptions are shown only when Show_Error is set; otherwise the key-up silently
            ' leaves the menus as they were.
            If Show_Error Then
                MessageBox.Show(eX.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Type-ahead for the grid: the match is case-insensitive on the first character of the Name
    ''' column, and the Catch swallows errors such as an empty Name.
    ''' </summary>
    Private Sub gvExplorer_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles gvExplorer.KeyPress
        Try
            Dim intPrevRow, intNextRow As Integer
            intPrevRow = gvExplorer.FocusedRowHandle

            ' Example: rows "Apple" then "Avocado", with "Apple" focused. Pressing "a" matches
            ' both, so selection and focus step down one row to "Avocado".
            If gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Name")).ToString.Substring(0, 1).ToLower = e.KeyChar.ToString.ToLower Then
                If gvExplorer.IsValidRowHandle(gvExplorer.FocusedRowHandle + 1) AndAlso gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle + 1, gvExplorer.Columns("Name")).ToString.Substring(0, 1).ToLower = e.KeyChar.ToString.ToLower Then
                    gvExplorer.UnselectRow(intPrevRow)
                    intNextRow = gvExplorer.FocusedRowHandle + 1
                    gvExplorer.SelectRow(intNextRow)
                    gvExplorer.FocusedRowHandle = intNextRow
                    Exit Sub
                End If
            End If
            ' Otherwise the selection is cleared, and FindRowHandleByKey searches for a match;
            ' -999999 means no row matched, so the previous row is selected and focused again.
            gvExplorer.UnselectRow(intPrevRow)
            intNextRow = FindRowHandleByKey(gvExplorer, e.KeyChar)
            If intNextRow = -999999 Then
                gvExplorer.SelectRow(intPrevRow)
                gvExplorer.FocusedRowHandle = intPrevRow
            Else
                gvExplorer.SelectRow(intNextRow)
                gvExplorer.FocusedRowHandle = intNextRow
            End If

        Catch eX As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Any change of the focused row clears objMain's page count.
    ''' </summary>
    Private Sub gvExplorer_FocusedRowChanged(ByVal sender As Object, ByVal e As FocusedRowChangedEventArgs) Handles gvExplorer.FocusedRowChanged
        objMain.intNoOfPages = 0
    End Sub

    Private Sub gvExplorer_FocusedColumnChanged(ByVal sender As Object, ByVal e As FocusedColumnChangedEventArgs) Handles gvExplorer.FocusedColumnChanged
        ' Nothing changes while the Picture column is hidden, so the focused-cell settings keep
        ' their last values.
        If gvExplorer.Columns("Picture").Visible Then
            If gvExplorer.FocusedColumn Is gvExplorer.Columns("Picture") Then
                ' Focusing the Picture cell turns the focused-cell appearance on with a gray
                ' background. Leaving it restores white and turns the appearance off.
                gvExplorer.OptionsSelection.EnableAppearanceFocusedCell = True
                gvExplorer.Appearance.FocusedCell.BackColor = Color.Gray
            Else
                gvExplorer.Appearance.FocusedCell.BackColor = Color.White
                gvExplorer.OptionsSelection.EnableAppearanceFocusedCell = False
            End If
        End If
    End Sub
#End Region


End Class
