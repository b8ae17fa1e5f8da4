' Handles mouse-up on the explorer grid. A hit test finds what was clicked, then the handler
' updates row focus and selection, clears the preview panel on blank-area clicks, and on
' right-click picks and shows a context menu. Rows under an "LC" tree root go to a shell
' context-menu object, and the handler then acts on the flag it reports (new tab, cut, copy,
' paste/delete, burn). Other roots get a numeric menu code from row tags and check-out state,
' which goes to SetGridMenuOnFileFolder. For any button it then sets main-form menu states from
' the tree node and focused row, and stores the click point in the shared fields HitPoint4DblClk
' and HitPoint.
#Region "Imports"
Imports System
Imports System.IO
Imports System.Data
Imports System.Drawing
Imports FO = FileOperations
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraNavBar
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports DevExpress.XtraEditors.ViewInfo
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.Drawing
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.Utils.Drawing
Imports DevExpress.Utils
Imports DevExpress.Skins
Imports DevExpress.LookAndFeel
Imports DevExpress.Utils.Menu
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Compatibility.VB6
#End Region

Partial Public Class clsExplorer

#Region "GV Events"

    ''' <summary>
    ''' Runs for every mouse button. Errors outside the shell-menu block are caught at the bottom of
    ''' the method. The early exits for a header click, a blank-area popup, a ".." right-click or a
    ''' shell failure skip the menu-state update and the HitPoint assignment.
    ''' </summary>
    Private Sub gdMainView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gvExplorer.MouseUp
        Try
            Dim nodFocusedTrueNode As TreeListNode
            Dim info As GridHitInfo
            Dim iData As DataObject
            ' Holds the column-6 paths passed to the shell menu. intExplorerChkCnt is the next
            ' free slot in it.
            Dim stExplorerChk() As String
            Dim intExplorerChkCnt As Integer
            ' blnBit is passed to the shell menu as a flag and also gates the new-tab action.
            ' blnSVRoot is passed on to SetGridMenuOnFileFolder.
            Dim blnSVRoot, blnBit As Boolean
            Dim blnAutomate As Boolean
            Dim x As Integer
            Dim blMainPath As Boolean
            Dim objShell As DVShellContext.ShellContextClass
            Dim strTrimFileName As String
            Dim dtInput As DataTable
            Dim frmBurn As frmBurnToCD
            Dim strColValue() As Object
            Dim SelectedRows() As Integer
            Dim i As Integer
            Dim P As Integer
            'Flag for restricting gv events.
            blnClickOnGrid = True
            'Get information about where user clicked in the GridView
            info = New GridHitInfo
            With gvExplorer
                ' CalcHitInfo converts the grid-client mouse coordinates into a hit description
                ' (row handle and area kind). Every branch below compares that kind through its
                ' enum name string.
                info = .CalcHitInfo(New Point(e.X, e.Y))
            End With

            ' A click on a cell or the row indicator moves focus to the clicked row and selects
            ' it, so later reads through FocusedRowHandle refer to that row. A click on a column
            ' header ends the handler at once, with no menu and no stored hit point.
            If (info.HitTest.ToString = "RowCell" Or info.HitTest.ToString = "RowIndicator") Then
                gvExplorer.FocusedRowHandle = info.RowHandle
                gvExplorer.SelectRow(info.RowHandle)
            ElseIf info.HitTest.ToString = "Column" Then
                Exit Sub
            End If
            ' Stored for every hit except a column header, before any branch can exit.
            HitPoint4DblClk.X = e.X
            HitPoint4DblClk.Y = e.Y
            'Case: EmptyRow
            If info.HitTest.ToString = "EmptyRow" Then
                ' A click on the blank area below the rows resets the preview side for any mouse
                ' button: no-preview image, unbound profile grid, hidden open and page controls,
                ' and the default "Profile" caption and tooltip.
                objMain.picPrev.Image = SetNoPreviewImage()
                objMain.gdProf.DataSource = Nothing
                objMain.cmdOPenFile.Visible = False
                objMain.pnlPrevNext.Visible = False
                objMain.PanelControl4.Visible = False
                objMain.GrpProfile.Text = "Profile"
                objMain.ToolTipController1.SetToolTip(objMain.GrpProfile, "Profile")
            End If
            ' tpExplorer.Tag holds the ID of the tree node whose contents the grid shows. The root
            ' of that node decides between the LC path and the other paths below.
            nodFocusedTrueNode = trvExplorer.FindNodeByID(tpExplorer.Tag)

            If e.Button = MouseButtons.Right Then
                'Case: EmptyRow
                If info.HitTest.ToString = "EmptyRow" Then

                    ' Right-click on the blank area: under an LC root nothing is shown. Otherwise
                    ' the focused row's column-6 value chooses the menu. A value exactly 10
                    ' characters long gives "New Cabinet" with Add Docs and Scan disabled. Any
                    ' other length gives "New Folder" with both enabled.
                    If nodFocusedTrueNode.RootNode.Tag = "LC" Then
                        Return
                    ElseIf gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns(6)) Is Nothing Then
                        Return
                    ElseIf gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns(6)).ToString.Length = 10 Then
                        objMain.imPopupGVB_NewCabinet.Caption = "New &Cabinet"
                        objMain.imPopupGVB_AddDocs.Enabled = False
                        objMain.miPopupGVB_Scan.Enabled = False
                    Else
                        objMain.imPopupGVB_NewCabinet.Caption = "New &Folder"
                        objMain.imPopupGVB_AddDocs.Enabled = True
                        objMain.miPopupGVB_Scan.Enabled = True
                    End If

                    ' Paste is enabled when the internal cut/copy "Container" table has rows or
                    ' strEmpFld is set. Failing both, the system clipboard is checked for a
                    ' file-drop list.
                    If dsCutCopy.Tables("Container").Rows.Count > 0 Or strEmpFld IsNot Nothing Then
                        objMain.imPopupGVB_Paste.Enabled = True
                    Else
                        iData = New DataObject()
                        iData = ClipboardData()
                        'Add FileDrop
                        If iData.GetDataPresent(DataFormats.FileDrop) Then
                            objMain.imPopupGVB_Paste.Enabled = True
                        Else
                            objMain.imPopupGVB_Paste.Enabled = False
                        End If
                    End If

                    ' A focused "DV" tree node always disables Paste, whatever was decided above.
                    ' Both paths then reach the label and show the blank-area popup at the screen
                    ' cursor position.
                    If trvExplorer.FocusedNode.Tag = "DV" Then
                        objMain.imPopupGVB_Paste.Enabled = False
                        GoTo EmptyAreaShow
                    End If
EmptyAreaShow:
                    objMain.PopupGridBlankArea.ShowPopup(Control.MousePosition)
                    Exit Sub
                    'Case: RowCell
                ElseIf gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns(0)) = ".." Then
                    Exit Sub
                ElseIf nodFocusedTrueNode.RootNode.Tag = "LC" Then
                    ' LC root: the array is sized to the selection count. With several rows
                    ' selected, it is filled with the column-6 paths of the selected visible rows,
                    ' skipping rows whose path is DBNull. Any skipped row leaves a trailing slot
                    ' unfilled. blnBit becomes True if any collected row has a null column 2.
                    ReDim stExplorerChk(gvExplorer.SelectedRowsCount - 1)
                    intExplorerChkCnt = 0
                    blnBit = False
                    If gvExplorer.SelectedRowsCount > 1 Then
                        For x = 0 To gvExplorer.RowCount - 1
                            If gvExplorer.IsRowSelected(x) Then
                                'Cabinet Level: Multi MC or Multi cabs
                                'Folder Level: Multi Cabs/Folders
                                'Edit:Multi IMs
                                If gvExplorer.GetRowCellValue(x, gvExplorer.Columns(6)) IsNot DBNull.Value Then

                                    stExplorerChk(intExplorerChkCnt) = gvExplorer.GetRowCellValue(x, gvExplorer.Columns(6))
                                    If IsDBNull(gvExplorer.GetRowCellValue(x, gvExplorer.Columns(2))) Then
                                        blnBit = True
                                    End If
                                    intExplorerChkCnt += 1
                                End If
                            End If
                        Next
                    Else
                        ' With zero selected rows, ReDim stExplorerChk(-1) yields an empty array,
                        ' so the handler exits here. With one row, only the focused row's path is
                        ' sent.
                        If stExplorerChk.Length > 0 Then
                            'Path for selected Row
                            stExplorerChk(0) = gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns(6))
                            '0-File,1-Folder
                            'MAin path or not
                            'If False then, if it is a File then only we can apply Checkout check
                            If IsDBNull(gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns(2))) Then
                                blnBit = True
                            End If
                        Else
                            Exit Sub
                        End If
                    End If

                    Try
                        ' When the focused tree node's column 1 equals this shell identifier
                        ' string, or the node is a root (level 0), blMainPath is False and blnBit
                        ' is forced True. Deeper nodes get blMainPath True and keep blnBit as
                        ' computed from column 2.
                        If trvExplorer.FocusedNode(1) = "::{20D04FE0-3AEA-1069-A2D8-08002B30309D}" Then
                            blMainPath = False
                            blnBit = True
                        Else
                            If trvExplorer.FocusedNode.Level = 0 Then
                                blMainPath = False
                                blnBit = True
                            Else
                                blMainPath = True
                            End If
                        End If

                        'Case: RowCell 
                        objShell = New DVShellContext.ShellContextClass
                        ' Mouse pixels are converted to twips through the VB6 compatibility
                        ' Support class and passed as Singles, along with the grid's window handle
                        ' as a 64-bit value. After the call, the object's click flags are tested
                        ' in order, and only the first True flag is acted on.
                        objShell.ShellContextMenu(stExplorerChk, CSng(Support.PixelsToTwipsX(e.X)), CSng(Support.PixelsToTwipsY(e.Y)), gdExplorer.Handle.ToInt64, blnBit, blMainPath, "SHELL-CONTEXT-LICENSE-KEY")
                        ' New tab acts only when blnBit is True. The focused path is cut to its
                        ' last backslash segment unless that segment is empty. For example,
                        ' "C:\Docs\a.txt" becomes "a.txt", while "C:\" is kept whole. The last tab
                        ' page is then selected and filled.
                        If objShell.NewTabClick = True Then
                            If blnBit = True Then
                                strTrimFileName = gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns(6))
                                If strTrimFileName.Substring(strTrimFileName.LastIndexOf("\") + 1) <> "" Then
                                    strTrimFileName = strTrimFileName.Substring(strTrimFileName.LastIndexOf("\") + 1)
                                End If
                                objFillExplorer.SetTreeFocusbyTabPage(trvExplorer.FocusedNode, strTrimFileName)
                                objMain.tabcMain.SelectedTabPage = objMain.tabcMain.TabPages(objMain.tabcMain.TabPages.Count - 1)
                                objMain.FillTabPage()
                            End If
                        ElseIf objShell.CutClick = True Then
                            ' Cut records the flag and the tree node to refresh later. Copy
                            ' records only the flag. Paste and Delete just refill the current tab
                            ' page.
                            objMain.cutCopyFlag = "Cut"
                            objMain.refreshNode = objMain.trvExplorer.FocusedNode
                        ElseIf objShell.CopyClick = True Then
                            objMain.cutCopyFlag = "Copy"
                        ElseIf objShell.PasteClick = True OrElse objShell.DeleteClick = True Then
                            objMain.FillTabPage()
                        ElseIf (objShell.BurnCDClick = True) Then
                            '//The below code for Burning files to CD in Melranex
                            ReDim strColValue(3)
                            ' Burn: builds a four-column table from the Name, Path, Size and Tag
                            ' cells of every selected row and shows the burn dialog modally before
                            ' disposing it. The one value array is reused for each row because
                            ' Rows.Add(Object()) builds a new row from its contents.
                            dtInput = New DataTable
                            dtInput.Columns.Add("Name")
                            dtInput.Columns.Add("Path")
                            dtInput.Columns.Add("Size")
                            dtInput.Columns.Add("Tag")
                            SelectedRows = gvExplorer.GetSelectedRows() ' Here we get the selected rows
                            For i = 0 To SelectedRows.Length - 1
                                strColValue(0) = gvExplorer.GetRowCellValue(SelectedRows(i), "Name")
                                strColValue(1) = gvExplorer.GetRowCellValue(SelectedRows(i), "Path")
                                strColValue(2) = gvExplorer.GetRowCellValue(SelectedRows(i), "Size")
                                strColValue(3) = gvExplorer.GetRowCellValue(SelectedRows(i), "Tag")
                                dtInput.Rows.Add(strColValue)
                            Next
                            'To pass the number of files to be burned to CD
                            frmBurn = New frmBurnToCD(dtInput, True)
                            frmBurn.ShowDialog()
                            frmBurn.Dispose()
                        End If
                        objShell = Nothing

                        'If user checks out a file already checked out by the same user then the DVPro crashes, Access violation exception. This Exception handles DVPro does not crash for this issue.
                    Catch Exp As Exception
                        ' Any exception inside the shell-menu block shows message "A78" with the
                        ' focused row's name and exits. This skips the menu-state update and
                        ' HitPoint below, and keeps the outer handler from seeing the error.
                        XtraMessageBox.Show(MainModule.Message("A78") & "'" & gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Name")) & "'.", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End Try

                Else
                    ' blnSVRoot marks an SV root and is passed on to the menu layout.
                    If trvExplorer.FocusedNode.RootNode.Tag = "SV" Then
                        ' Non-LC roots: an SV-rooted tree node sets blnSVRoot, which changes the
                        ' menu layout chosen below.
                        blnSVRoot = True
                    End If
                    'Case: RowCell

                    If info.HitTest.ToString = "RowCell" Or info.HitTest.ToString = "RowIndicator" Then
                        Dim fpath As String
                        fpath = gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns(6))
                        ' Menu code built from the selection: 0 means undecided. 5 means decide
                        ' from the focused row alone. 6, 7 and 8 mean tag "c" only, "b" only, and
                        ' both. 9 to 14 are the check-out variants set below.
                        Dim selection As Int16 = 0
                        Dim selRows() As Integer
                        selRows = gvExplorer.GetSelectedRows() ' Here we get the selected rows
                        Dim ckOutCount As Integer = 0

                        ' A ".." row first with exactly two rows selected counts as one real item
                        ' (code 5). Other multi-selections scan each non-".." row. A path starting
                        ' "DR" sets 13. Otherwise tags combine, and 8 is sticky once set. For
                        ' example, tags c then b give 6, then 8. Tags b, b give 7.
                        If gvExplorer.GetRowCellValue(selRows(0), gvExplorer.Columns(0)) = ".." And selRows.Length = 2 Then
                            selection = 5
                        Else
                            If selRows.Length > 1 Then

                                For P = 0 To selRows.Length - 1
                                    If gvExplorer.GetRowCellValue(selRows(P), gvExplorer.Columns(0)) <> ".." Then
                                        If gvExplorer.GetRowCellValue(selRows(P), gvExplorer.Columns(6)).ToString.Substring(0, 2) = "DR" Then
                                            selection = 13
                                        Else
                                            ' IsCheckOut1 gets the last path segment and the row's
                                            ' "Check Out" cell. Each True result is counted in
                                            ' ckOutCount.
                                            If IsCheckOut1(gvExplorer.GetRowCellValue(selRows(P), gvExplorer.Columns(6)).Substring(gvExplorer.GetRowCellValue(selRows(P), gvExplorer.Columns(6)).LastIndexOf("\") + 1), gvExplorer.GetRowCellValue(selRows(P), gvExplorer.Columns("Check Out"))) = True Then
                                                ckOutCount = ckOutCount + 1
                                            End If
                                            Select Case gvExplorer.GetRowCellValue(selRows(P), gvExplorer.Columns("Tag")).ToString()
                                                Case "b"
                                                    If selection <> 8 Then
                                                        If selection = 6 Then
                                                            selection = 8
                                                        Else
                                                            selection = 7
                                                        End If
                                                    End If
                                                Case "c"
                                                    If selection <> 8 Then
                                                        If selection = 7 Then
                                                            selection = 8
                                                        Else
                                                            selection = 6
                                                        End If
                                                    End If
                                            End Select
                                        End If
                                    End If
                                Next
                            End If
                        End If
                        'If all selected Rows are Checked out and have type of Thumbnail.
                        If ckOutCount = selRows.Length Then
                            Select Case selection
                                Case 6
                                    selection = 9
                                Case 7
                                    selection = 10
                                Case 8
                                    selection = 11
                            End Select
                        Else
                            'If Atleast one of the Selected Rows is CheckedOut and None of the Selected rows have Thumb image type.
                            If ckOutCount <> 0 Then
                                If selection = 6 Then
                                    selection = 14
                                Else
                                    selection = 12
                                End If
                            ElseIf selection = 0 Then
                                'If none of the selected rows have Thumb or Checked out
                                selection = 5
                            End If
                        End If

                        ' Code 5 looks at the focused row's path. A last segment starting "FL"
                        ' gives menu 0, or 1 if it is checked out. A full path of exactly 10
                        ' characters gives 3. Anything else gives 2, with automate forced to
                        ' False.
                        If selection = 5 Then
                            If fpath.Substring(fpath.LastIndexOf("\") + 1).Substring(0, 2) = "FL" Then

                                If IsCheckOut1(fpath.Substring(fpath.LastIndexOf("\") + 1), gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Check Out"))) = False Then
                                    SetGridMenuOnFileFolder(0, blnAutomate, blnSVRoot)
                                Else
                                    SetGridMenuOnFileFolder(1, blnAutomate, blnSVRoot)
                                End If
                            ElseIf fpath.Length = 10 Then
                                SetGridMenuOnFileFolder(3, blnAutomate, blnSVRoot)
                            Else
                                SetGridMenuOnFileFolder(2, False, blnSVRoot)
                            End If
                        Else
                            SetGridMenuOnFileFolder(selection, blnAutomate, blnSVRoot)
                        End If
                        ' The file/folder popup opens at the cursor. Unlike the blank-area and
                        ' shell paths, execution continues into the menu-state update below.
                        PopupGridFileFolder.ShowPopup(Control.MousePosition)
                    End If
                End If
            End If

            ' Runs for every button once the code above has not exited. Under an LC root with a
            ' selection in the active view, LCMenuEnableDisable is driven by the tree node tag and
            ' the focused row's Tag. "a" gives 2, "b" and "z" give (5, "F"), and "c" gives ("5",
            ' "L"). LC/MWN nodes and level-1 MC/MN nodes always get 2.
            If nodFocusedTrueNode.RootNode.Tag = "LC" Then
                If objMain.gvActiveView.SelectedRowsCount > 0 Then
                    Dim tag As String
                    Dim fildName As String
                    tag = gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Tag"))
                    fildName = gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Name"))
                    Select Case trvExplorer.FocusedNode.Tag.ToString
                        Case "LC", "MWN"
                            objMain.LCMenuEnableDisable(2)
                        Case "MC"
                            If trvExplorer.FocusedNode.Level = 1 Then
                                objMain.LCMenuEnableDisable(2)
                            Else
                                Select Case tag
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
                                ' Under an MN node at level 2, the "Computers Near Me" entry
                                ' always gets mode 2. Other level-2 nodes and deeper ones fall
                                ' back to the row-tag mapping.
                                If trvExplorer.FocusedNode(0) = "Computers Near Me" Then
                                    objMain.LCMenuEnableDisable(2)
                                Else
                                    Select Case tag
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
                                Select Case tag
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
                            Select Case tag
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

                ' Non-LC with nothing selected: unless the node is SV, MI, DR00000001 or DV, focus
                ' moves to the tree, blnClickOnGrid is cleared and menus follow the node tag with
                ' "0". Under an SV root, a node whose column 1 is "FD00000001" maps to "SV". A DV
                ' node maps to "DV".
                If objMain.gvActiveView.SelectedRowsCount <= 0 Then
                    If trvExplorer.FocusedNode.Tag <> "SV" And trvExplorer.FocusedNode.Tag <> "MI" And trvExplorer.FocusedNode.Tag <> "DR00000001" And trvExplorer.FocusedNode.Tag <> "DV" Then
                        Me.trvExplorer.Select()
                        blnClickOnGrid = False
                        If trvExplorer.FocusedNode.RootNode.Tag = "DV" Then
                            objMain.MenuEnableDisable(trvExplorer.FocusedNode.Tag.ToString, "0")
                        ElseIf trvExplorer.FocusedNode.RootNode.Tag = "SV" Then
                            If trvExplorer.FocusedNode.Tag = "SV" OrElse trvExplorer.FocusedNode.Tag = "MI" OrElse trvExplorer.FocusedNode(1) = "FD00000001" Then
                                objMain.MenuEnableDisable("SV", "0")
                            Else
                                objMain.MenuEnableDisable(trvExplorer.FocusedNode.Tag.ToString, "0")
                            End If
                        End If
                    ElseIf trvExplorer.FocusedNode.Tag = "DV" Then
                        objMain.MenuEnableDisable("DV", "0")
                    End If
                Else

                    ' With a selection and a row hit, the prefix of the focused path's last
                    ' segment decides the menus. "FL" passes the first 10 characters of the
                    ' segment and the "Check Out" value. A full path of exactly 10 characters is
                    ' passed as is. "FD" passes the first 10 characters with "0".
                    If info.HitTest.ToString = "RowCell" Or info.HitTest.ToString = "RowIndicator" Then
                        If Not gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns(0)) = ".." Then
                            Dim FocusedFilePath As String
                            FocusedFilePath = gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns(6))
                            'If selected filepath is a File then we run the checkout check.
                            If FocusedFilePath.Substring(FocusedFilePath.LastIndexOf("\") + 1).Substring(0, 2) = "FL" Then
                                objMain.MenuEnableDisable(FocusedFilePath.Substring(FocusedFilePath.LastIndexOf("\") + 1).Substring(0, 10), gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, "Check Out"))
                                'Check if the File has a thumbimage
                                If gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Thumbnail")) IsNot DBNull.Value Then
                                    'Fetch the File Name 
                                    Dim strFileName As String
                                    strFileName = gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns("Name"))
                                    'Show Next and Prev Buttons in Preview Panel
                                    objMain.PanelControl4.Visible = True
                                    objMain.cmdOPenFile.Visible = True
                                    If strFileName.ToLower.EndsWith("pdf") Or strFileName.ToLower.EndsWith("tiff") Or strFileName.ToLower.EndsWith("tif") Then
                                        objMain.pnlPrevNext.Visible = True
                                        objMain.cmdNextPg.Visible = True
                                        objMain.cmdPrevPg.Visible = True
                                    End If
                                End If
                            ElseIf FocusedFilePath.Length = 10 Then
                                objMain.MenuEnableDisable(FocusedFilePath, "0")
                            ElseIf FocusedFilePath.Substring(FocusedFilePath.LastIndexOf("\") + 1).Substring(0, 2) = "FD" Then
                                objMain.MenuEnableDisable(FocusedFilePath.Substring(FocusedFilePath.LastIndexOf("\") + 1).Substring(0, 10), "0")
                            End If
                        ElseIf gvExplorer.SelectedRowsCount > 1 Then
                            'If selected filepath is a File then we run the checkout check.
                            Dim FocusedFilePath As String
                            ' When the focused row is ".." and several rows are selected, the row
                            ' just after the focused one is read instead. "DD" is then applied
                            ' last, after the per-item call.
                            FocusedFilePath = gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle + 1, gvExplorer.Columns(6))
                            If FocusedFilePath.Substring(FocusedFilePath.LastIndexOf("\") + 1).Substring(0, 2) = "FL" Then
                                objMain.MenuEnableDisable(FocusedFilePath.Substring(FocusedFilePath.LastIndexOf("\") + 1).Substring(0, 10), gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle + 1, "Check Out"))
                            ElseIf FocusedFilePath.Length = 10 Then
                                objMain.MenuEnableDisable(FocusedFilePath, "0")
                            ElseIf FocusedFilePath.Substring(FocusedFilePath.LastIndexOf("\") + 1).Substring(0, 2) = "FD" Then
                                objMain.MenuEnableDisable(FocusedFilePath.Substring(FocusedFilePath.LastIndexOf("\") + 1).Substring(0, 10), "0")
                            End If
                            objMain.MenuEnableDisable("DD", "0")
                        Else
                            ' A lone ".." row takes its menu state from the focused tree node's
                            ' tag.
                            If gvExplorer.GetRowCellValue(gvExplorer.FocusedRowHandle, gvExplorer.Columns(0)) = ".." Then
                                objMain.MenuEnableDisable(trvExplorer.FocusedNode.Tag, "0")
                            Else
                                objMain.LCMenuEnableDisable(2)
                                objMain.miCustomField.Enabled = True
                            End If
                        End If
                    End If

                End If
            End If
            ' HitPoint is updated only when the handler reaches this point, so any early exit
            ' leaves the previous click position in place.
            HitPoint.X = e.X
            HitPoint.Y = e.Y

        Catch ex As Exception
            ' Errors from anywhere else in the handler show their full text only when Show_Error
            ' is True. Otherwise they are swallowed.
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

#End Region

End Class
