' Decides drag-and-drop feedback on the explorer tree and runs the form's show, hide and exit
' cycle from the tray. trvExplorer_DragEnter runs on every DragEnter and DragOver. It judges one
' of three sources (a tree node, a file list from outside, or the active grid's selection) against
' the node under the pointer, using the upper-cased first two letters of node tags and of their
' root nodes, and sets None, Copy or Move. Closing the form normally hides it and cancels the
' close; only when blnExit is True does it release the Firebird connection and the cdi object and
' end the application. The tray handlers and Activated share blnExit, blnActive and
' blnRegistration to decide when to reopen the connection and show the form.
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors
Imports DevExpress.XtraNavBar
Imports System.IO
Imports DevExpress.XtraBars
Imports DevExpress.XtraTab
Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList

Imports DevExpress.XtraTreeList.Nodes

Imports DevExpress.XtraTab.ViewInfo
Imports Microsoft.Win32


Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Both DragEnter and DragOver land here, so the effect is recomputed each time the pointer
    ''' moves. Ctrl held with the left button gives KeyState 9 (1 for the left button plus 8 for
    ''' Ctrl), which forces Copy wherever a target is allowed at all.
    ''' </summary>
    Private Sub trvExplorer_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles trvExplorer.DragEnter, trvExplorer.DragOver

        ' Focus goes back to preNode on each event, so the focused node does not follow the
        ' pointer during the drag.
        trvExplorer.SetFocusedNode(preNode)
        Try
            Dim currentNode As TreeListNode
            ' Retrieve the node under the mouse pointer.
            currentNode = trvExplorer.CalcHitInfo(trvExplorer.PointToClient(New Point(e.X, e.Y))).Node

            ' This is Nothing when the data is a file list or grid rows rather than a tree node.
            Dim transferedNode As TreeListNode = DirectCast(e.Data.GetData(GetType(TreeListNode)), TreeListNode)

            If Not transferedNode Is Nothing Then

                ' The source's parent is stored in the shared field parentNode only when the drag
                ' did not start from the grid.
                If blnFlagGridDrag = False Then
                    parentNode = transferedNode.ParentNode
                End If

            End If

            ' Branch one: a node dragged inside the tree.
            If e.Data.GetDataPresent(GetType(TreeListNode)) Then
                If Not currentNode Is Nothing Then
                    ' A node dropped on itself is refused.
                    If transferedNode.Id = currentNode.Id Then
                        e.Effect = DragDropEffects.None
                        Exit Sub
                    End If
                    ' This test compares the whole tag, not a prefix, so only targets tagged
                    ' exactly MI or SV are refused here.
                    If currentNode.Tag = "MI" Or currentNode.Tag = "SV" Then

                        e.Effect = DragDropEffects.None
                        Exit Sub
                    End If

                    ' Rules key off the first two characters of the tag, upper-cased, so "mc12"
                    ' counts as "MC". Sources starting DV, LC, DR, MW, MN, MI or SV can never be
                    ' dragged.
                    Select Case UCase(Mid(transferedNode.Tag, 1, 2))
                        Case "DV", "LC", "DR", "MW", "MN", "MI", "SV"


                            e.Effect = DragDropEffects.None
                            Exit Sub


                        ' MC, DT and MD sources at level 1 are fixed entries and cannot be moved.
                        Case "MC", "DT", "MD"

                            If transferedNode.Level = 1 Then
                                e.Effect = DragDropEffects.None
                                Exit Sub


                            Else

                                ' This test is case-sensitive, unlike the outer Select. A source
                                ' tagged "mc7" passes the outer case but takes the Else branch at
                                ' 117.
                                If transferedNode.Tag.ToString.Substring(0, 2) = "MC" Then
                                    ' MC nodes at level 2 are refused; only MC nodes at level 3 or
                                    ' deeper can be dragged.
                                    If transferedNode.Level = 2 Then
                                        e.Effect = DragDropEffects.None

                                    Else
                                        Select Case UCase(Mid(currentNode.Tag, 1, 2))
                                            Case "DV", "MN", "MW", "LC"
                                                e.Effect = DragDropEffects.None

                                            Case "MC"
                                                If currentNode.Level = 1 Then
                                                    e.Effect = DragDropEffects.None

                                                ElseIf e.KeyState = 9 Then
                                                    e.Effect = DragDropEffects.Copy

                                                Else

                                                    ' Compares the value in column 1 of both nodes. For
                                                    ' example, a source "AB12" over a target "ABX"
                                                    ' shares the prefix "AB" and gives Move, while a
                                                    ' source "CD5" gives Copy.
                                                    If Not transferedNode(1).ToString.StartsWith(Mid(currentNode(1).ToString, 1, 2)) Then
                                                        e.Effect = DragDropEffects.Copy
                                                    Else
                                                        e.Effect = DragDropEffects.Move
                                                    End If



                                                End If

                                            Case Else

                                                If e.KeyState = 9 Then
                                                    e.Effect = DragDropEffects.Copy
                                                ElseIf currentNode.RootNode.Tag = "DV" OrElse currentNode.RootNode.Tag = "SV" Then
                                                    e.Effect = DragDropEffects.Copy

                                                Else
                                                    e.Effect = DragDropEffects.Move
                                                End If

                                        End Select

                                    End If

                                Else

                                    ' Branch for DT and MD sources, plus MC sources whose tag is
                                    ' not upper case.
                                    Select Case UCase(Mid(currentNode.Tag, 1, 2))
                                        Case "DV", "MN", "MW", "LC"
                                            e.Effect = DragDropEffects.None
                                        Case "MC"
                                            If currentNode.Level = 1 Then
                                                e.Effect = DragDropEffects.None

                                            ElseIf e.KeyState = 9 Then
                                                e.Effect = DragDropEffects.Copy

                                            ElseIf transferedNode.RootNode.Tag = "DV" OrElse transferedNode.RootNode.Tag = "SV" Then
                                                e.Effect = DragDropEffects.Copy

                                            ElseIf transferedNode.RootNode.Tag = "LC" Then

                                                If Not transferedNode(1).ToString.StartsWith(Mid(currentNode(1).ToString, 1, 2)) Then
                                                    e.Effect = DragDropEffects.Copy
                                                Else
                                                    e.Effect = DragDropEffects.Move
                                                End If

                                            Else
                                                e.Effect = DragDropEffects.Move
                                            End If
                                        Case Else

                                            If e.KeyState = 9 Then
                                                e.Effect = DragDropEffects.Copy

                                            ElseIf ((transferedNode.RootNode.Tag = "SV" OrElse transferedNode.RootNode.Tag = "DV") AndAlso currentNode.RootNode.Tag = "LC") OrElse _
                                                (transferedNode.RootNode.Tag = "LC" AndAlso (currentNode.RootNode.Tag = "DV" OrElse currentNode.RootNode.Tag = "SV")) Then
                                                e.Effect = DragDropEffects.Copy

                                            Else
                                                e.Effect = DragDropEffects.Move
                                            End If

                                    End Select

                                End If

                            End If

                        ' Sources with any other tag prefix follow the same target rules, without
                        ' the column-1 prefix test.
                        Case Else

                            Select Case UCase(Mid(currentNode.Tag, 1, 2))
                                Case "DV", "MN", "MW", "LC"

                                    e.Effect = DragDropEffects.None


                                Case "MC"

                                    If currentNode.Level = 1 Then
                                        e.Effect = DragDropEffects.None

                                    ElseIf e.KeyState = 9 Then
                                        e.Effect = DragDropEffects.Copy

                                    ElseIf transferedNode.RootNode.Tag = "SV" OrElse transferedNode.RootNode.Tag = "DV" Then
                                        e.Effect = DragDropEffects.Copy

                                    Else
                                        e.Effect = DragDropEffects.Move
                                    End If
                                Case Else

                                    If e.KeyState = 9 Then
                                        e.Effect = DragDropEffects.Copy

                                    ElseIf ((transferedNode.RootNode.Tag = "SV" OrElse transferedNode.RootNode.Tag = "DV") AndAlso currentNode.RootNode.Tag = "LC") OrElse _
                                        (transferedNode.RootNode.Tag = "LC" AndAlso (currentNode.RootNode.Tag = "DV" OrElse currentNode.RootNode.Tag = "SV")) Then
                                        e.Effect = DragDropEffects.Copy


                                    Else
                                        e.Effect = DragDropEffects.Move
                                    End If

                            End Select

                    End Select

                Else
                    ' No node under the pointer means there is no drop target.
                    e.Effect = DragDropEffects.None
                End If

            ElseIf e.Data.GetDataPresent(DataFormats.FileDrop) Then
                If Not currentNode Is Nothing Then
                    Select Case UCase(Mid(currentNode.Tag, 1, 2))
                        Case "DV", "MN", "MW", "LC", "MI", "SV"
                            e.Effect = DragDropEffects.None
                            Exit Sub

                        Case "MC"
                            If currentNode.Level = 1 Then

                                e.Effect = DragDropEffects.None
                            ElseIf e.KeyState = 9 Then
                                e.Effect = DragDropEffects.Copy
                            Else
                                e.Effect = DragDropEffects.Move
                            End If

                        Case Else
                            If e.KeyState = 9 Then
                                e.Effect = DragDropEffects.Copy
                            Else

                                ' The root tag is cut to two letters here, so a root tag such as
                                ' "DV2" still counts as DV.
                                If Mid(currentNode.RootNode.Tag, 1, 2) = "DV" OrElse Mid(currentNode.RootNode.Tag, 1, 2) = "SV" Then

                                    e.Effect = DragDropEffects.Copy

                                Else
                                    e.Effect = DragDropEffects.Move
                                End If

                            End If


                    End Select
                Else

                    e.Effect = DragDropEffects.None
                End If


            Else
                ' Branch three: any other data is treated as grid rows. The focused tree node
                ' stands in as the source for the root-tag rules below.
                transferedNode = trvExplorer.FocusedNode

                Select Case UCase(Mid(trvExplorer.FocusedNode.Tag, 1, 2))
                    Case "DV", "MN", "MW", "LC"
                        e.Effect = DragDropEffects.None

                    Case Else
                        ' Refuses when the focused node's first column shows "My Computer".
                        If trvExplorer.FocusedNode.GetDisplayText(0) = "My Computer" Then
                            e.Effect = DragDropEffects.None
                            Exit Sub
                        End If
                        If Not currentNode Is Nothing Then

                            ' Refuses when exactly one grid row is selected and its Path cell is
                            ' DBNull; in every other case the target rules apply.
                            If Not (Me.gvActiveView.SelectedRowsCount = 1 And gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns("Path")) Is DBNull.Value) Then
                                Select Case UCase(Mid(currentNode.Tag, 1, 2))
                                    Case "DV", "MN", "MW", "LC", "MI", "SV"
                                        e.Effect = DragDropEffects.None

                                        Exit Sub

                                    Case "MC"
                                        If currentNode.Level = 1 Then

                                            e.Effect = DragDropEffects.None
                                        ElseIf e.KeyState = 9 Then
                                            e.Effect = DragDropEffects.Copy
                                        ElseIf transferedNode.RootNode.Tag = "SV" OrElse transferedNode.RootNode.Tag = "DV" Then
                                            e.Effect = DragDropEffects.Copy
                                        Else


                                            e.Effect = DragDropEffects.Move
                                        End If

                                    Case Else


                                        If e.KeyState = 9 Then
                                            e.Effect = DragDropEffects.Copy
                                        ElseIf ((transferedNode.RootNode.Tag = "SV" OrElse transferedNode.RootNode.Tag = "DV") AndAlso currentNode.RootNode.Tag = "LC") OrElse _
                                            (transferedNode.RootNode.Tag = "LC" AndAlso (currentNode.RootNode.Tag = "DV" OrElse currentNode.RootNode.Tag = "SV")) Then
                                            e.Effect = DragDropEffects.Copy
                                        Else
                                            e.Effect = DragDropEffects.Move
                                        End If
                                End Select
                            Else
                                e.Effect = DragDropEffects.None
                            End If
                        Else
                            e.Effect = DragDropEffects.None
                        End If
                End Select

            End If
        Catch ex As Exception
            ' Any exception is swallowed, and the effect keeps whatever was set before the
            ' failure. The text is shown only when Show_Error is True.
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try

    End Sub


    ''' <summary>
    ''' Restores the form from a tray double-click. miOpenSystemTray_Click also handles this event,
    ''' so both run on each double-click.
    ''' </summary>
    Private Sub dvpNotifyIcon_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dvpNotifyIcon.DoubleClick
        Try
            ' A pending registration hides and disposes the registration form before
            ' ProductRegistration runs again.
            If blnRegistration = True Then


                If Not frmReg Is Nothing Then

                    frmReg.Visible = False

                    ' OpenSubKey returns Nothing when the key is missing. The resulting exception
                    ' is caught below and skips the rest of this handler.
                    Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser", True).SetValue("RegHandle", "Nothing")
                    frmReg.Dispose()


                End If

                ProductRegistration()
                blnRegistration = False

            End If
            ' The connection is opened before the visibility test, and then closed and reopened
            ' inside it when the form was hidden.
            Call OpenConnection()

            ' The form is restored when it is hidden, minimized, or marked inactive.
            If Me.Visible = False Or Me.WindowState = FormWindowState.Minimized Or blnActive = False Then
                Call CloseConnection()
                Call OpenConnection()
                blnExit = False
                blnActive = True
                Me.Visible = True

            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try

    End Sub


    ''' <summary>
    ''' Without blnExit, closing acts as hide-to-tray. With blnExit, it is a real shutdown. Either
    ''' path is cancelled if RemoveSafeDocFile(1) returns False.
    ''' </summary>
    Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            Dim p As DevExpress.XtraTreeList.Nodes.TreeListNode
            Dim chp As DevExpress.XtraTreeList.Nodes.TreeListNode

            If blnExit = False Then
                If RemoveSafeDocFile(1) = True Then
                    ' When the passphrase is not to be remembered, the login state is cleared and
                    ' the vault is closed.
                    If blnRemPass = False Then
                        passPhrase = ""
                        blnLoginFlag = False
                        blnSafeFirst = False
                        CloseSafevault()
                        ' The children of the node with ID 5 are collapsed and marked childless,
                        ' so no vault contents stay expanded. If no such node exists, the
                        ' exception is caught below.
                        p = trvExplorer.FindNodeByID(5)
                        For Each chp In p.Nodes
                            chp.Expanded = False
                            chp.HasChildren = False
                        Next

                    End If

                    Me.Visible = False
                    Call CloseConnection()
                    ' Cancelling keeps the form alive while it is hidden. Setting blnExit makes
                    ' the next close a real exit unless a restore clears it first.
                    e.Cancel = True
                    blnExit = True
                    blnActive = True
                Else
                    e.Cancel = True
                End If

            Else

                If RemoveSafeDocFile(1) = True Then
                    ' Clearing the icon takes it out of the notification area before the process
                    ' ends.
                    dvpNotifyIcon.Icon = Nothing

                    ' Cleanup errors are ignored so that Application.Exit is still reached. Steps
                    ' after a failing one are skipped.
                    Try

                        fbcon.Close()
                        ' Pools are cleared between Close and Dispose, so no pooled Firebird
                        ' connections stay open.
                        FbConnection.ClearAllPools()
                        fbcon.Dispose()
                        cdi.RestoreDefaultPrinter()
                        cdi.DriverEnd()

                        cdi = Nothing

                    Catch ex As Exception
                    End Try

                    Application.Exit()
                Else

                    e.Cancel = True

                End If
            End If

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Tray menu Exit sets blnExit first, so Closing takes the shutdown path instead of hiding.
    ''' </summary>
    Private Sub miCloseSystemTray_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miCloseSystemTray.ItemClick
        Try
            blnExit = True
            Me.Close()

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Same restore logic as the double-click handler, but this one also sets frmReg to Nothing and
    ''' does not open the connection before the visibility test.
    ''' </summary>
    Private Sub miOpenSystemTray_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miOpenSystemTray.ItemClick
        Try
            If blnRegistration = True Then
                If Not frmReg Is Nothing Then
                    frmReg.Visible = False
                    Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser", True).SetValue("RegHandle", "Nothing")
                    frmReg.Dispose()
                    frmReg = Nothing
                End If
                ProductRegistration()
                blnRegistration = False

            End If
            If Me.Visible = False Or Me.WindowState = FormWindowState.Minimized Or blnActive = False Then
                Call CloseConnection()
                Call OpenConnection()
                blnExit = False
                blnActive = True
                Me.Visible = True

            End If

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Wired to the tray icon's DoubleClick, not to a menu item. It reruns ProductRegistration
    ''' without touching the registration form.
    ''' </summary>
    Private Sub miOpenSystemTray_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dvpNotifyIcon.DoubleClick
        Try
            If blnRegistration = True Then
                ProductRegistration()
                blnRegistration = False

            End If
            If Me.Visible = False Or Me.WindowState = FormWindowState.Minimized Or blnActive = False Then
                Call CloseConnection()
                Call OpenConnection()
                blnExit = False
                blnActive = True
                Me.Visible = True

            End If

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' During startup, the first activation hides the form so the application starts in the tray,
    ''' and clears blnActive.
    ''' </summary>
    Private Sub frmMain_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try
            If blnFirstActive = True And blnStartup = True Then
                blnActive = False
                blnFirstActive = False
                Me.Visible = False
            Else
                ' Later activations open the connection only when a restore or hide set blnActive.
                ' The flag is then cleared so repeated activations do not reopen the connection.
                If blnActive = True Then
                    Call OpenConnection()
                    If blnRegistration = True Then blnRegistration = False
                    Me.Visible = True
                    blnActive = False
                End If
            End If
            ' Each activation that reaches this line resets blnExit, so a later close hides the
            ' form again instead of exiting.
            blnExit = False
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try

    End Sub

End Class
