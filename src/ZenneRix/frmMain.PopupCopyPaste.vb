' Handles the explorer's context-menu commands for cut, copy, paste, rename, properties, sort and
' refresh across the folder tree (trvExplorer) and the active grid (gvActiveView). Cut and copy
' record the source in form-level state that paste later reads. For local-computer roots (tag
' "LC") that state is cutCopyFlag and copyStr placed on the clipboard as FileDrop. For "DV"/"SV"
' roots it is copyTable and dsCutCopy filled by GetFolderFile, and refreshNode is set too. The
' paste handlers then call Paste4all(0), refresh the tree and tab page, and, after a local cut,
' delete the source files once blnPastDone is set, so a cut or copy must run before a paste. The
' recursive helpers copyDirLC and DeleteSafeDocFile walk a directory tree to collect file paths or
' to delete it bottom-up.
Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing.Imaging
Imports System.Data.OleDb
Imports System.IO
Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraReports
Imports DevExpress.XtraReports.UI
Imports Microsoft.Win32
Imports System.IO.Path
Imports DevExpress.Utils.Drawing
Imports DevExpress.Utils
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.Utils.Frames
Imports DevExpress.Data.Mask
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.Utils.Paint
Imports DevExpress.XtraBars
Imports Microsoft.VisualBasic
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTab.Buttons
Imports DevExpress.XtraTab
Imports DevelopDotNet.Compression
Imports System.ServiceProcess
Imports DevExpress.XtraTreeList.Columns
Imports System.Data


Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Popup Menu Files Start Here"

    ''' <summary>
    ''' Paste from the grid-background menu; it runs the same sequence as imPopup_Paste_ItemClick
    ''' but leaves the menu item enabled afterwards.
    ''' </summary>
    Private Sub imPopupGVB_Paste_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles imPopupGVB_Paste.ItemClick

        Try
            ' Cleared before Paste4all(0) so a value left by an earlier drag-and-drop does not
            ' carry into this menu paste.
            blnFlagDragDrop = False
            Paste4all(0)
            ' After a DV/SV cut, refreshNode is the parent of the cut node, so refreshing it
            ' removes the moved item from the source branch; the focused node is refreshed next as
            ' the destination. After a copy, refreshNode is the copied node itself and is skipped
            ' here.
            If (Not refreshNode Is Nothing) Then
                If (refreshNode.RootNode.Tag = "DV" OrElse refreshNode.RootNode.Tag = "SV") And cutCopyFlag = "Cut" Then
                    RefreshTree(refreshNode)
                End If
            End If
            RefreshTree(trvExplorer.FocusedNode)
            FillTabPage()
            Dim data As New System.Windows.Forms.DataObject
           
            ' Only the LC branch of cut/copy puts FileDrop data on the clipboard; both handlers
            ' first store an empty DataObject, so a DV/SV source never reaches the delete step
            ' below.
            data = ClipboardData()
            If data.GetDataPresent(System.Windows.Forms.DataFormats.FileDrop) Then
                If cutCopyFlag = "Cut" Then
                    ' The local source is deleted only when blnPastDone is True, and the flag is
                    ' cleared first, so pasting the same clipboard again does not delete again
                    ' unless the flag is set anew.
                    If blnPastDone = True Then
                        blnPastDone = False
                        DeleteLC(data)
                        RefreshLocalComputer(refreshNode)
                    End If

                End If
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Shared by the grid-background Customise item and the custom-field item; both open the column
    ''' chooser as a modal dialog.
    ''' </summary>
    Private Sub miPopupGVB_Customise_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miPopupGVB_Customise.ItemClick, miCustomField.ItemClick
        Try

            Dim frmColumnOrderNew As New frmColumnChooser   'calls frmColumnChooser.vb
            frmColumnOrderNew.ShowDialog()
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Paste from the tree menu: clear the drag flag, paste, refresh the cut source and the target,
    ''' redraw the tab page, then remove the local source after a completed cut.
    ''' </summary>
    Private Sub imPopup_Paste_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles imPopup_Paste.ItemClick
        Try
            blnFlagDragDrop = False
            Paste4all(0)
            If (Not refreshNode Is Nothing) Then
                If (refreshNode.RootNode.Tag = "DV" OrElse refreshNode.RootNode.Tag = "SV") And cutCopyFlag = "Cut" Then
                    RefreshTree(refreshNode)
                End If
            End If
            RefreshTree(trvExplorer.FocusedNode)

            FillTabPage()
            Dim data As New System.Windows.Forms.DataObject

            data = ClipboardData()
            If data.GetDataPresent(System.Windows.Forms.DataFormats.FileDrop) Then
                If cutCopyFlag = "Cut" Then
                    If blnPastDone = True Then
                        blnPastDone = False
                        DeleteLC(data)
                        RefreshLocalComputer(refreshNode)
                    End If

                End If
            End If

            ' A cut can be pasted only once from this item, so the clicked item is disabled; after
            ' a copy it stays enabled for repeated pastes.
            If cutCopyFlag = "Cut" Then
                e.Item.Enabled = False
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the focused tree node; any error here is swallowed without a message.
    ''' </summary>
    Private Sub imPopupGVB_Refresh_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles imPopupGVB_Refresh.ItemClick
        Try
            RefreshTree(trvExplorer.FocusedNode)
        Catch ex As Exception
        End Try
    End Sub


    Private Sub imPopupGV_Property_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles imPopupGV_Property.ItemClick
        Try
            Dim nodeScan As TreeListNode

            ' When the focused tree node has children, FindNodeTreeview(True) supplies the node
            ' passed to ExpGrid_Profile; a leaf node passes Nothing instead.
            If Not trvExplorer.FocusedNode.FirstNode Is Nothing Then
                nodeScan = FindNodeTreeview(True)
                ExpGrid_Profile(gvActiveView, 1, nodeScan)
            Else
                ExpGrid_Profile(gvActiveView, 1, Nothing)
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub miPopup_Property_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miPopup_Property.ItemClick
        Try
            Dim fp As clsfolproperties
            Dim strNodePath As String
            Dim DisplayPath As String

            ' Nodes whose Tag starts with "DR" carry their path in the Tag itself; all other nodes
            ' carry it in column 1.
            If trvExplorer.FocusedNode.Tag.ToString.StartsWith("DR") Then 'to chk whether drive folder selected or not 
                strNodePath = trvExplorer.FocusedNode.Tag.ToString
            Else
                strNodePath = trvExplorer.FocusedNode.Item(1)
            End If

            ' The parent display path is the text before the last backslash, e.g.
            ' "Root\Folder\Sub" gives "Root\Folder". A display path with no backslash makes
            ' Substring throw, which the handler below reports when Show_Error is set.
            DisplayPath = GetDisplayTextPath(trvExplorer.FocusedNode)

            If strNodePath.LastIndexOf("\") = -1 Then
                fp = New clsfolproperties(strNodePath, DisplayPath.Substring(0, DisplayPath.LastIndexOf("\")), trvExplorer.FocusedNode)
                fp.folderexists(1)
                fp = Nothing
            Else
                fp = New clsfolproperties(strNodePath, DisplayPath.Substring(0, DisplayPath.LastIndexOf("\")), trvExplorer.FocusedNode)
                If blnclprof = True Then
                    fp.folderexists(1)
                Else
                    fp.folderexists(1)
                End If

                fp = Nothing
            End If

            trvExplorer.SetFocusedNode(preNode) 'resetting the current focus to the previously selected node after properties

        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Refreshes the icons of the drawer nodes under the tree node with ID 6 from the drawer table.
    ''' The query returns "iconid&gt;drawername", and the part before "&gt;" becomes the image
    ''' index, e.g. "3&gt;Invoices" sets both indexes to 3.
    ''' </summary>
    Public Sub Tree_IconChange()

        'Change the icon in tree after user changes colour of folder in Drawer management
        Dim s As Array
        Dim strName As String
        Dim cmd As New FbCommand
        Dim iconNode As TreeListNode
        Dim node As TreeListNode
        ' This lookup sits outside Try; if no node has ID 6, the access to Nodes inside the loop
        ' throws, and the outer handler reports it.
        iconNode = trvExplorer.FindNodeByID(6)
        Try
            For Each node In iconNode.Nodes
                ' One FbCommand is reused for every drawer, with its parameters cleared each pass
                ' so only the current @drawerid is bound. A failed query skips that node instead
                ' of stopping the loop.
                Try
                    cmd.CommandText = "select iconid || '>' || drawername from drawer where drawerid = @drawerid"
                    cmd.Parameters.Clear()
                    cmd.Parameters.Add("@drawerid", node.Tag)
                    cmd.Connection = fbcon
                    strName = cmd.ExecuteScalar
                Catch ex As Exception
                    Continue For
                End Try
                ' An empty result leaves the node's icons unchanged.
                If String.IsNullOrEmpty(strName) Then Continue For
                s = Split(strName, ">")
                node.StateImageIndex = s(0)   'open folder
                node.SelectImageIndex = s(0)  'open folder
            Next
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Starts an in-place rename of the focused grid row. Rows whose Tag is not "c" are always
    ''' renamable. Rows tagged "c" are renamable only when their "Check Out" cell is not "1";
    ''' otherwise nothing happens. Both branches save the row handle and old name for the code that
    ''' completes the edit, set blnRenaming, and send Enter so the grid opens its editor on the
    ''' focused Name cell.
    ''' </summary>
    Private Sub imPopupGV_Rename_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles imPopupGV_Rename.ItemClick
        Try
            If gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, "Tag") <> "c" Then
                gvActiveView.FocusedColumn = gvActiveView.Columns("Name")
                ' strnodename receives the Name column's own text, not the focused row's value.
                strnodename = gvActiveView.Columns("Name").ToString
                gvActiveView.OptionsBehavior.Editable = True
                ' Columns 1 to 12 are locked by index, and Name is unlocked last. That order keeps
                ' Name editable even if its index falls within that range.
                gvActiveView.Columns(2).OptionsColumn.AllowEdit = False
                gvActiveView.Columns(3).OptionsColumn.AllowEdit = False
                gvActiveView.Columns(4).OptionsColumn.AllowEdit = False
                gvActiveView.Columns(5).OptionsColumn.AllowEdit = False
                gvActiveView.Columns(6).OptionsColumn.AllowEdit = False
                gvActiveView.Columns(7).OptionsColumn.AllowEdit = False
                gvActiveView.Columns(8).OptionsColumn.AllowEdit = False
                gvActiveView.Columns(9).OptionsColumn.AllowEdit = False
                gvActiveView.Columns(10).OptionsColumn.AllowEdit = False
                gvActiveView.Columns(11).OptionsColumn.AllowEdit = False
                gvActiveView.Columns(12).OptionsColumn.AllowEdit = False
                gvActiveView.Columns(1).OptionsColumn.AllowEdit = False
                gvActiveView.Columns("Name").OptionsColumn.AllowEdit = True
                intRenameRowHandle = gvActiveView.FocusedRowHandle
                strOldName = gvActiveView.GetRowCellValue(intRenameRowHandle, "Name")
                gvActiveView.OptionsSelection.InvertSelection = True
                blnRenaming = True

                SendKeys.Send("{ENTER}")
                Exit Sub
            ElseIf gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, "Check Out") <> "1" Then
                gvActiveView.FocusedColumn = gvActiveView.Columns("Name")
                strnodename = gvActiveView.Columns("Name").ToString
                gvActiveView.OptionsBehavior.Editable = True
                gvActiveView.Columns(2).OptionsColumn.AllowEdit = False
                gvActiveView.Columns(3).OptionsColumn.AllowEdit = False
                gvActiveView.Columns(4).OptionsColumn.AllowEdit = False
                gvActiveView.Columns(5).OptionsColumn.AllowEdit = False
                gvActiveView.Columns(6).OptionsColumn.AllowEdit = False
                gvActiveView.Columns(7).OptionsColumn.AllowEdit = False
                gvActiveView.Columns(8).OptionsColumn.AllowEdit = False
                gvActiveView.Columns(9).OptionsColumn.AllowEdit = False
                gvActiveView.Columns(10).OptionsColumn.AllowEdit = False
                gvActiveView.Columns(11).OptionsColumn.AllowEdit = False
                gvActiveView.Columns(12).OptionsColumn.AllowEdit = False
                gvActiveView.Columns(1).OptionsColumn.AllowEdit = False
                gvActiveView.Columns("Name").OptionsColumn.AllowEdit = True
                intRenameRowHandle = gvActiveView.FocusedRowHandle
                strOldName = gvActiveView.GetRowCellValue(intRenameRowHandle, "Name")
                gvActiveView.OptionsSelection.InvertSelection = True
                blnRenaming = True

                SendKeys.Send("{ENTER}")
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Recursively appends the files under Src to copyStr, growing the array by one per file.
    ''' Directories are descended into but never added, so an empty folder adds nothing. For "C:\A"
    ''' holding a.txt and B\b.txt, copyStr gains "C:\A\a.txt" and "C:\A\B\b.txt". A path that is not
    ''' an existing directory is appended as a single entry without its trailing separator. copyStr
    ''' must already be allocated, because its Length is read.
    ''' </summary>
    Public Sub copyDirLC(ByVal Src As String)
        Dim filesList As String()
        Dim file As String
        Try
            ' A trailing separator is added so the Directory.Exists check and the path trim below
            ' behave the same for "C:\A" and "C:\A\".
            If Not Src.EndsWith(DirectorySeparatorChar) Then
                Src = Src & DirectorySeparatorChar
            End If
            If IO.Directory.Exists(Src) = True Then
                filesList = IO.Directory.GetFileSystemEntries(Src)
            Else
                ReDim Preserve copyStr(copyStr.Length)
                copyStr(copyStr.Length - 1) = Src.TrimEnd(DirectorySeparatorChar)
                Exit Sub
            End If

            For Each file In filesList
                'Direct to another directory 
                If IO.Directory.Exists(file) Then
                    copyDirLC(file)
                Else
                    ReDim Preserve copyStr(copyStr.Length)
                    copyStr(copyStr.Length - 1) = file
                End If
            Next file

        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Copy: the empty DataObject clears any FileDrop left by an earlier cut, so a later paste
    ''' cannot delete an old source. The first two characters of the root tag choose how the source
    ''' is recorded.
    ''' </summary>
    Private Sub imPopup_Copy_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles imPopup_Copy.ItemClick
        Try

            Dim data As New System.Windows.Forms.DataObject
            System.Windows.Forms.Clipboard.SetDataObject(data)
            cutCopyFlag = "Copy"


            Dim strRootTag As String = Mid(trvExplorer.FocusedNode.RootNode.Tag, 1, 2)
            If strRootTag = "LC" Then

                ReDim copyStr(0)
                copyStr(0) = trvExplorer.FocusedNode.Item(1)
                ' With copy set to True, the file list stays on the clipboard after the
                ' application exits.
                System.Windows.Forms.Clipboard.SetDataObject(New System.Windows.Forms.DataObject(System.Windows.Forms.DataFormats.FileDrop, copyStr), True)
            ElseIf strRootTag = "DV" Or strRootTag = "SV" Then
                ' A DV/SV copy resets the shared cut/copy tables and counters, then records the
                ' node's path and display name in copyTable. It lets GetFolderFile collect the
                ' folder contents and enables the toolbar Paste button.
                dsCutCopy.Clear()
                mi_btnPaste.Enabled = True
                copyTable.Clear()
                blnFlagDragDrop = False
                Dim cRow As DataRow
                cRow = copyTable.NewRow
                cRow(0) = trvExplorer.FocusedNode.Item(1)
                ''--- To copy file. Make the blnFlagDragDrop variable to false.
                cRow(1) = trvExplorer.FocusedNode.GetDisplayText(0)
                copyTable.Rows.Add(cRow)
                dsCutCopy.Tables(0).Rows.Clear()
                dsCutCopy.Tables(1).Rows.Clear()
                intCountFld = 0
                ReDim strEmpFld(0)
                strEmpFld(0) = ""
                GetFolderFile(trvExplorer.FocusedNode.Tag, trvExplorer.FocusedNode.GetDisplayText(0), trvExplorer.FocusedNode.Item(1))
                refreshNode = trvExplorer.FocusedNode

            End If


            trvExplorer.SetFocusedNode(preNode) 'resetting the current focus to the previously selected node after properties
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub im_Byname_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles im_Byname.ItemClick, miByname.ItemClick
        Try
            ' Sorts the first grid on the selected tab through its DataTable's DefaultView.
            ' Sorting on Tag first keeps rows with the same Tag together, and Name orders them
            ' within each group.
            For Each ctrlScan As Control In tabcMain.SelectedTabPage.Controls
                If TypeOf ctrlScan Is GridControl Then
                    CType(CType(ctrlScan, GridControl).DataSource, DataTable).DefaultView.Sort = "Tag,Name asc"
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub im_BySize_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles im_BySize.ItemClick, miBySize.ItemClick
        Try
            ' Same lookup as the name sort, but rows with the same Tag are ordered by Size.
            For Each ctrlScan As Control In tabcMain.SelectedTabPage.Controls
                If TypeOf ctrlScan Is GridControl Then
                    CType(CType(ctrlScan, GridControl).DataSource, DataTable).DefaultView.Sort = "Tag,Size asc"
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub im_ByDate_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles im_ByDate.ItemClick, miByDate.ItemClick
        Try
            ' Same lookup, ordering rows with the same Tag by the "Created Date" column.
            For Each ctrlScan As Control In tabcMain.SelectedTabPage.Controls
                If TypeOf ctrlScan Is GridControl Then
                    CType(CType(ctrlScan, GridControl).DataSource, DataTable).DefaultView.Sort = "Tag,Created Date asc"
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub


    Private Sub BarButtonItem16_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miOpen.ItemClick
        Try
            For Each ctrlScan As Control In tabcMain.SelectedTabPage.Controls
                If TypeOf ctrlScan Is ListBoxControl Then
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Cut records the source the same way as copy, but with cutCopyFlag set to "Cut". That flag
    ''' makes the paste handlers refresh the source and delete local files after a successful paste.
    ''' </summary>
    Private Sub imPopup_Cut_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles imPopup_Cut.ItemClick
        Try
            Dim data As New System.Windows.Forms.DataObject
            System.Windows.Forms.Clipboard.SetDataObject(data)
            cutCopyFlag = "Cut"
            Dim strRootTag As String = Mid(trvExplorer.FocusedNode.RootNode.Tag, 1, 2)
            If strRootTag = "LC" Then
                ReDim copyStr(0)
                copyStr(0) = trvExplorer.FocusedNode.Item(1)
                System.Windows.Forms.Clipboard.SetDataObject(New System.Windows.Forms.DataObject(System.Windows.Forms.DataFormats.FileDrop, copyStr), True)
            ElseIf strRootTag = "DV" Or strRootTag = "SV" Then
                copyTable.Clear()
                Dim cRow As DataRow
                cRow = copyTable.NewRow
                cRow(0) = trvExplorer.FocusedNode.Item(1)
                cRow(1) = trvExplorer.FocusedNode.GetDisplayText(0)
                copyTable.Rows.Add(cRow)
                '--- To copy file. Make the blnFlagDragDrop variable to false
                blnFlagDragDrop = False
                dsCutCopy.Tables(0).Rows.Clear()
                dsCutCopy.Tables(1).Rows.Clear()
                intCountFld = 0
                ReDim strEmpFld(0)
                strEmpFld(0) = ""
                GetFolderFile(trvExplorer.FocusedNode.Tag, trvExplorer.FocusedNode.GetDisplayText(0), trvExplorer.FocusedNode.Item(1))
            End If

            ' The parent is stored for every root kind, because the cut item leaves that branch.
            ' For a root node it is Nothing, which the paste handlers test for.
            refreshNode = trvExplorer.FocusedNode.ParentNode

            trvExplorer.SetFocusedNode(preNode) 'resetting the current focus to the previously selected node after properties
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub


    'This procedure will delete all the files and foders from the specified path
    'TRUE and FALSE value is returned based on whether the procedure has been executed successfully or not
    Private Function DeleteSafeDocFile(ByVal dirName As String) As Boolean
        ' blnException is sticky and is not reset here: once any level fails, every later call
        ' returns False at once without touching the disk. When an exception is caught, no value
        ' is assigned, so the function returns False.
        Try
            If blnException = True Then
                DeleteSafeDocFile = False
                Exit Function
            End If

            Dim objDirInfo As New DirectoryInfo(dirName)
            ' A Short counter allows at most 32767 entries per level; a larger directory
            ' overflows, lands in the handler, and ends in False.
            Dim intCount As Short
            Dim arrDir() As DirectoryInfo = objDirInfo.GetDirectories
            For intCount = 0 To arrDir.Length - 1
                ' Subdirectories are removed first, and their results are ignored. A failure below
                ' leaves this folder non-empty, so its own Directory.Delete then fails and sets
                ' blnException.
                DeleteSafeDocFile(arrDir(intCount).FullName)
            Next
            Dim arrFile() As FileInfo = objDirInfo.GetFiles
            For intCount = 0 To arrFile.Length - 1
                'Setting Attribute of the specified path as File Attributes standard method as Comman IO does not have
                ' any method to delete Hidden or System file i.e. files with attributes other than FileAttributes.Normal
                arrFile(intCount).Attributes = FileAttributes.Normal
                File.Delete(arrFile(intCount).FullName)
            Next
            'Setting Attribute of the specified path as File Attributes standard method as Comman IO does not have
            ' any method to delete Hidden or System folder i.e. Folder with attributes other than FileAttributes.Normal
            objDirInfo.Attributes = FileAttributes.Normal
            ' The non-recursive Directory.Delete succeeds only on an empty folder, which is why
            ' files and subfolders are removed first.
            Directory.Delete(dirName)
            DeleteSafeDocFile = True
        Catch ex As Exception
            blnException = True
        End Try
    End Function

#End Region

End Class
