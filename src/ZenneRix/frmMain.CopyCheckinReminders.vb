#Region "Imports Namespace"

Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraGrid.Columns

Imports System.ServiceProcess

Imports System.IO

Imports System.Resources.ResourceManager

Imports System.Threading.Thread
Imports System.Threading

Imports System.Windows.Forms

Imports System.Data.OleDb
Imports DevelopDotNet.Compression

Imports System.Management
Imports System.Configuration.Install
Imports System.Text.RegularExpressions

#End Region

Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Variables"


#End Region

#Region "Procedures"
    ''' <summary>
    ''' Collects the selected grid rows into copyTable, and passes each file row to FillContainer
    ''' and each folder row to GetFolderFile. The empty-folder list strEmpFld, the counter
    ''' intCountFld and one of two datasets are reset first. Which dataset is cleared depends on
    ''' blnFlagDragDrop: dsDragDrop for drag-and-drop, dsCutCopy otherwise.
    ''' </summary>
    Sub copy4mLT()

        Dim nrCopy As DataRow      'Added
        Try
            copyTable.Clear()
            ' Paste is enabled before any row is read, so it stays enabled even if collecting the
            ' rows fails part-way.
            mi_btnPaste.Enabled = True

            'Declare an integer array to store the selected rows
            Dim intSel As Integer()
            intSel = gvActiveView.GetSelectedRows

            Dim strploc As String
            strploc = trvExplorer.FocusedNode.ParentNode?.Id.ToString
            Try
                ' GetFolderFile uses intCountFld as the next free index in strEmpFld, so it must
                ' start at 0 for each copy.
                intCountFld = 0
                'Loop through each row selected on datagrid
                If blnFlagDragDrop = True Then
                    ' In drag-and-drop mode the previous empty-folder list is kept in
                    ' strEmpFldTemp before strEmpFld is reset to a single empty entry.
                    strEmpFldTemp = strEmpFld
                    dsDragDrop.Tables(0).Rows.Clear()
                    dsDragDrop.Tables(1).Rows.Clear()
                    ReDim strEmpFld(0)
                    strEmpFld(0) = ""
                Else

                    ReDim strEmpFld(0)
                    strEmpFld(0) = ""
                    dsCutCopy.Tables(0).Rows.Clear()
                    dsCutCopy.Tables(1).Rows.Clear()
                End If

                Dim intCountEmpFld As Integer
                For intCountEmpFld = 0 To intSel.Length - 1
                    If intSel(intCountEmpFld) <> 0 Then

                        ' Each selected row gets a copyTable row holding Path in column 0 and Name
                        ' in column 1, whether it is a file, a folder or neither.
                        nrCopy = copyTable.NewRow
                        'modified the location of the selected value from 11 to 0
                        nrCopy(0) = gvActiveView.GetRowCellValue(intSel(intCountEmpFld), "Path")
                        nrCopy(1) = gvActiveView.GetRowCellValue(intSel(intCountEmpFld), "Name")
                        copyTable.Rows.Add(nrCopy)

                        Dim filen As String
                        filen = System.IO.Path.GetFileName(gvActiveView.GetRowCellValue(intSel(intCountEmpFld), gvActiveView.Columns("Path")))
                        ' The two characters after the last backslash of Path give the item type,
                        ' e.g. "...\FL0000042" gives "FL". A segment shorter than two characters
                        ' makes Substring throw, which the inner Catch handles, ending the loop.
                        If gvActiveView.GetRowCellValue(intSel(intCountEmpFld), "Path").ToString.Substring(gvActiveView.GetRowCellValue(intSel(intCountEmpFld), "Path").ToString.LastIndexOf("\") + 1, 2) = "FL" Then

                            Dim strIDS As String
                            strIDS = gvActiveView.GetRowCellValue(intSel(intCountEmpFld), "Path")
                            Dim objThumbnailTemp As Byte()
                            ' Only thumbnails whose Path starts with this prefix are passed
                            ' through DecryptFile; all others are stored as read. A DBNull
                            ' thumbnail becomes Nothing in both branches.
                            If strIDS.StartsWith("FD00000001") Then
                                If gvActiveView.GetRowCellValue(intSel(intCountEmpFld), gvActiveView.Columns("Thumbnail")) Is DBNull.Value Then
                                    objThumbnailTemp = Nothing
                                Else
                                    objThumbnailTemp = gvActiveView.GetRowCellValue(intSel(intCountEmpFld), gvActiveView.Columns("Thumbnail"))
                                    objThumbnailTemp = DecryptFile(objThumbnailTemp, passPhrase, "s@1tValue", "MD5", 2, "@1B2c3D4e5F6g7H8", 128) ' 'Call decrypt function here
                                End If
                            Else
                                If gvActiveView.GetRowCellValue(intSel(intCountEmpFld), gvActiveView.Columns("Thumbnail")) Is DBNull.Value Then
                                    objThumbnailTemp = Nothing
                                Else
                                    objThumbnailTemp = gvActiveView.GetRowCellValue(intSel(intCountEmpFld), gvActiveView.Columns("Thumbnail"))
                                End If
                            End If
                            ' For a single file, the folder argument is the focused tree node's
                            ' Tag and the folder name is the literal "File".
                            FillContainer(gvActiveView.GetRowCellValue(intSel(intCountEmpFld), "Name"), strIDS, gvActiveView.GetRowCellValue(intSel(intCountEmpFld), "Description"), gvActiveView.GetRowCellValue(intSel(intCountEmpFld), "Size"), gvActiveView.GetRowCellValue(intSel(intCountEmpFld), "Auditflag"), gvActiveView.GetRowCellValue(intSel(intCountEmpFld), "Versionflag"), trvExplorer.FocusedNode.Tag, "File", objThumbnailTemp)

                        ElseIf gvActiveView.GetRowCellValue(intSel(intCountEmpFld), "Path").ToString.Substring(gvActiveView.GetRowCellValue(intSel(intCountEmpFld), "Path").ToString.LastIndexOf("\") + 1, 2) = "FD" Then


                            ' A folder passes the ten characters after the last backslash as its
                            ' id, e.g. "...\FD12345678" gives "FD12345678", together with its name
                            ' and full Path. GetFolderFile then walks its files and subfolders.
                            GetFolderFile(gvActiveView.GetRowCellValue(intSel(intCountEmpFld), "Path").ToString.Substring(gvActiveView.GetRowCellValue(intSel(intCountEmpFld), "Path").ToString.LastIndexOf("\") + 1, 10), gvActiveView.GetRowCellValue(intSel(intCountEmpFld), "Name"), gvActiveView.GetRowCellValue(intSel(intCountEmpFld), "Path"))
                        End If
                    End If

                Next
            Catch Ex As Exception
                ' A failure here ends the row loop, but the clipboard step below still runs.
                If Show_Error = True Then
                    MessageBox.Show(Ex.ToString)
                End If
            End Try
            Dim odata As New DataObject()
            ' The new DataObject is replaced by the one ClipboardData returns, and that object is
            ' given an empty string whether or not every row was collected.
            odata = ClipboardData()
            odata.SetData("")
        Catch Ex As Exception
            If Show_Error = True Then
                MessageBox.Show(Ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Recursively collects a folder. Every container row with this FOLDERID goes to FillContainer,
    ''' and a folder with no files is recorded in strEmpFld. Each child folder from FOLDERSTRUCTURE
    ''' is then visited with its id appended to strPath and its name appended to strFolName. The
    ''' walk shares strEmpFld, intCountFld and strDestination with copy4mLT.
    ''' </summary>
    Sub GetFolderFile(ByVal strFolID As String, ByVal strFolName As String, ByVal strPath As String)
        Dim cmFle As New FirebirdSql.Data.Firebird.FbCommand
        Dim dstem As New DataSet
        Dim blnRcrdFle As Boolean
        Try


            Dim dr As FirebirdSql.Data.Firebird.FbDataReader
            dstem = myDataset() 'Clean Dataset
            cmFle.Connection = fbcon
            ' @FOLDERID is added once and reused by the child-folder query below, because only
            ' CommandText changes between the two queries.
            cmFle.Parameters.Clear()
            cmFle.CommandText = "select * from container WHERE FOLDERID = @FOLDERID"
            cmFle.Parameters.Add("@FOLDERID", strFolID)
            dr = cmFle.ExecuteReader

            While dr.Read

                blnRcrdFle = True

                ' Each file's path is the folder path plus its FileID, so nested files carry the
                ' full chain of folder ids. A DBNull thumbnail is passed as Nothing.
                FillContainer(dr.Item("FileName"), strPath & "\" & dr.Item("FileID"), dr.Item("FileDesc"), dr.Item("FileSize"), dr.Item("AuditFlag"), dr.Item("VersionFlag"), strFolID, strFolName, CType(IIf(dr.Item("Thumbnail") Is DBNull.Value, Nothing, dr.Item("Thumbnail")), Byte()))
            End While
            ' The file reader is closed before the same command runs the child-folder query.
            dr.Close()

            ' blnRcrdFle stays False only when the folder has no container rows. The folder is
            ' then stored as "name>id" in the next slot, e.g. with intCountFld 0 the first entry
            ' overwrites the empty string that copy4mLT put in slot 0, and intCountFld becomes 1.
            If blnRcrdFle = False Then
                ReDim Preserve strEmpFld(intCountFld)
                strEmpFld(intCountFld) = strFolName & ">" & strFolID
                intCountFld += 1
            End If

            cmFle.CommandText = "SELECT FOLDERID,FOLDERNAME from FOLDERSTRUCTURE where FOLDERHEADER = @FOLDERID"
            Dim drTemp As FirebirdSql.Data.Firebird.FbDataReader
            drTemp = cmFle.ExecuteReader
            While drTemp.Read()
                ' Each child folder name is appended to strDestination in visit order, across
                ' siblings and across recursion levels.
                strDestination = strDestination + "\" + drTemp.Item("FOLDERNAME")
                ' The recursive call runs while drTemp is still open, so each nested level opens
                ' its own readers on fbcon through its own command.
                GetFolderFile(drTemp.Item("FOLDERID"), strFolName & "\" & drTemp.Item("FOLDERNAME"), strPath & "\" & drTemp.Item("FOLDERID"))

            End While

            drTemp.Close()
        Catch Ex As Exception
            If Show_Error = True Then
                MessageBox.Show(Ex.ToString)
            End If
        Finally
            ' The command is disposed on both the success and the failure path.
            cmFle.Dispose()
        End Try
    End Sub

#End Region

#Region "Context Table Events"

    ''' <summary>
    ''' Shows frmCheckin, and only when it returns OK checks in every selected row with the chosen
    ''' version text and version flag. FillTabPage then reloads the view. Errors are swallowed
    ''' without a message.
    ''' </summary>
    Private Sub mi_popCheckin_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles mi_popCheckin.ItemClick, miCheckInFile.ItemClick
        Dim i As Integer
        Dim aryTemp As Array
        Try
            Dim objCheckout As New clsCheckinCheckout
            Dim frm As New frmCheckin
            Dim strCheckinVN As String
            Dim strExt As String
            aryTemp = gvActiveView.GetSelectedRows()
            If aryTemp.Length > 0 Then
                If frm.ShowDialog = DialogResult.OK Then
                    strCheckinVN = frm.strVN
                    Me.Cursor = Cursors.WaitCursor
                    For i = 0 To aryTemp.Length - 1
                        strExt = gvActiveView.GetRowCellValue(aryTemp(i), "Name")
                        ' The extension is the text from the last dot of Name, e.g. "plan.v2.docx"
                        ' gives ".docx". A name with no dot gives "", and the result is appended
                        ' to Path before Save_File is called.
                        If InStr(strExt, ".", CompareMethod.Binary) > 0 Then
                            strExt = strExt.Substring(strExt.LastIndexOf("."))
                        Else
                            strExt = ""
                        End If
                        objCheckout.Save_File(gvActiveView.GetRowCellValue(aryTemp(i), gvActiveView.Columns("Path")).ToString + strExt, gvActiveView.GetRowCellValue(aryTemp(i), gvActiveView.Columns("Name")).ToString, strCheckinVN, frm.blnVersion, gvActiveView.GetDataRow(aryTemp(i)))
                    Next
                    objCheckout = Nothing
                    ' Reloads the active tab so the rows show their new check-in state.
                    FillTabPage()
                    Me.Cursor = Cursors.Default
                End If
            End If
            frm.Dispose()

        Catch Ex As Exception
            Ex.ToString()
        End Try
    End Sub

    ''' <summary>
    ''' On a right-click over a tab header, sets which of the New Tab, Refresh and Close items are
    ''' enabled, then shows the tab popup at the cursor. The choice is based on the currently
    ''' selected page, not on the header that was clicked.
    ''' </summary>
    Private Sub tabcMain_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tabcMain.MouseUp
        Dim hittest As DevExpress.XtraTab.ViewInfo.XtraTabHitInfo
        Try

            If e.Button = MouseButtons.Right Then
                hittest = tabcMain.CalcHitInfo(New Point(e.X, e.Y))
                ' The hit type is compared by its enum name text.
                If hittest.HitTest.ToString = "PageHeader" Then

                    ' When the last page in TabPages is selected, all three items are disabled.
                    If tabcMain.SelectedTabPage Is tabcMain.TabPages(tabcMain.TabPages.Count - 1) Then
                        mi_NewTab.Enabled = False
                        mi_Refresh.Enabled = False
                        mi_CloseTab.Enabled = False
                    Else

                        ' Pages tagged "Search" or "<Task>" can be closed or opened in a new tab,
                        ' but not refreshed. Every other tag enables all three items.
                        Select Case tabcMain.SelectedTabPage.Tag.ToString
                            Case "Search", "<Task>"
                                mi_NewTab.Enabled = True
                                mi_Refresh.Enabled = False
                                mi_CloseTab.Enabled = True
                            Case Else
                                mi_NewTab.Enabled = True
                                mi_Refresh.Enabled = True
                                mi_CloseTab.Enabled = True
                        End Select

                    End If
                    PopupTabPage.ShowPopup(Control.MousePosition)

                End If
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

#End Region

#Region "Explorer Context Menu "
    ''' <summary>
    ''' Undoes the checkout of every selected row through clsCheckinCheckout, then reloads the tab.
    ''' The Int16 index limits this to 32767 selected rows.
    ''' </summary>
    Private Sub imPopupGV_UndoCheckout_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles imPopupGV_UndoCheckout.ItemClick, miUndocheckOut.ItemClick
        Dim i As Int16
        Dim aryTemp As Array
        Dim cmUndo As New FirebirdSql.Data.Firebird.FbCommand
        Dim objCheckout As New clsCheckinCheckout
        Try

            aryTemp = gvActiveView.GetSelectedRows()
            If aryTemp Is Nothing Then
                Exit Sub
            Else
                For i = 0 To aryTemp.Length - 1
                    objCheckout.UndoCheckout(gvActiveView.GetDataRow(aryTemp(i)))
                Next
                FillTabPage()
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
            objCheckout = Nothing
        End Try

    End Sub
#End Region

#Region "Show Notify Icon for DVP"

#End Region
    ''' <summary>
    ''' Shows the tray icon, using the application title as its tooltip text and newimage as its
    ''' image.
    ''' </summary>
    Private Sub showNotifyIcon()
        Try
            dvpNotifyIcon.Text = strDPETitle
            dvpNotifyIcon.Icon = newimage
            dvpNotifyIcon.Visible = True
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Saves the close time as "MM/dd/yyyy HH:mm" for PendingReminder. If the reminder timer
    ''' already ran in the current minute, the next minute is saved instead. For example, a tick at
    ''' 14:30 and a close at 14:30:40 save 14:31, so a 14:30 reminder is not shown again at the next
    ''' start.
    ''' </summary>
    Private Sub frmMain_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Try
            If timeLastTimerReminderTick = FormatDateTime(Now(), DateFormat.ShortTime) Then
                'if the reminder timer method is executing 
                editXml("ApplicationCloseTime", Format(Now().AddMinutes(1), "MM/dd/yyyy HH:mm"))
            Else

                editXml("ApplicationCloseTime", Format(Now(), "MM/dd/yyyy HH:mm"))
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If


        End Try
    End Sub

    ''' <summary>
    ''' Each tick reads Explorer's Hidden setting into ShowHiddenFolder and records the minute of
    ''' the tick for frmMain_Closed. It then opens a frmReminder for every task whose status is "C"
    ''' and whose reminder date and time equal today and the current HH:mm.
    ''' </summary>
    Private Sub tmrReminder_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrReminder.Tick


        ' This runs outside the Try, so an exception here is not handled in this method.
        ShowHiddenFolder = CType(Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\Advanced").GetValue("Hidden"), Int16)


        timeLastTimerReminderTick = FormatDateTime(Now(), DateFormat.ShortTime)

        Dim dvtTaskTableTemp As New DataTable
        Dim intSelTemp As Integer
        Dim frmRemind As frmReminder
        Dim objReminderTemp As frmReminder
        Try

            ' The loop works on a copy, so changes to dtPersonalTask while reminders open don't
            ' alter the rows being iterated.
            dvtTaskTableTemp = dtPersonalTask.Copy

            With dvtTaskTableTemp
                For intSelTemp = 0 To .Rows.Count - 1 'check the reminder tasks

                    If Trim(.Rows(intSelTemp).Item("status")) = "C" Then
                        ' AndAlso keeps a DBNull reminder date from being compared. The match is
                        ' to the minute: a remindertime of "09:05" matches only while Now formats
                        ' as 09:05.
                        If (.Rows(intSelTemp).Item("reminderdate") IsNot DBNull.Value) AndAlso (.Rows(intSelTemp).Item("reminderdate") = Today() And Trim(.Rows(intSelTemp).Item("remindertime")) = Format(Now, "HH:mm")) Then
                            'show a frmReminder with the task name , task id and due date---------------
                            If .Rows(intSelTemp).Item("duedate") Is DBNull.Value Then
                                ' A task with no due date passes Date.MinValue to frmReminder.
                                frmRemind = New frmReminder(.Rows(intSelTemp).Item("taskid"), .Rows(intSelTemp).Item("tasktitle"), Date.MinValue)
                                frmRemind.Show()
                            Else
                                objReminderTemp = New frmReminder(.Rows(intSelTemp).Item("taskid"), .Rows(intSelTemp).Item("tasktitle"), .Rows(intSelTemp).Item("duedate"))
                                objReminderTemp.Show()

                            End If
                        End If
                    End If
                Next
            End With
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Shows the reminders that fell due while the application was closed. A task is shown when its
    ''' status is "C" and its reminder date and time lie between the saved close time and now, both
    ''' ends included. It relies on frmMain_Closed having saved ApplicationCloseTime in "MM/dd/yyyy
    ''' HH:mm" form.
    ''' </summary>
    Sub PendingReminder()
        Try

            'this function checks the conditions if the reminders are to be remindered or the condition of not reminding

            Dim ClosedDateTimeTemp As DateTime
            Dim mnthClosedApp, dyClosedApp, hrClosedApp, minClosedApp As Byte
            Dim yrClosedApp As Short
            Dim dtPendingTasks As New DataTable
            Dim intSelTemp As Integer
            Dim dtReminderTime As DateTime
            Dim strClosedTime As String
            Dim frmRemind As frmReminder
            Dim objReminderTemp As frmReminder

            strClosedTime = getXml("ApplicationCloseTime")
            ' With no saved close time there is no window to check, so nothing is shown.
            If strClosedTime.Length = 0 Then Exit Sub
            ' The parsing uses fixed positions of "MM/dd/yyyy HH:mm": characters 0-1 are the
            ' month, 3-4 the day, 6-9 the year, 11-12 the hour and 14-15 the minute. Any other
            ' layout throws and is caught below.
            mnthClosedApp = CByte(strClosedTime.Substring(0, 2))
            dyClosedApp = CByte(strClosedTime.Substring(3, 2))
            yrClosedApp = CShort(strClosedTime.Substring(6, 4))
            hrClosedApp = CByte(strClosedTime.Substring(11, 2))
            minClosedApp = CByte(strClosedTime.Substring(14, 2))

            ClosedDateTimeTemp = New Date(yrClosedApp, mnthClosedApp, dyClosedApp, hrClosedApp, minClosedApp, 0)

            dtPendingTasks = dtPersonalTask.Copy

            With dtPendingTasks

                For intSelTemp = 0 To .Rows.Count - 1 'check the reminder tasks

                    If Trim(.Rows(intSelTemp).Item("status")) = "C" Then
                        If (.Rows(intSelTemp).Item("reminderdate") IsNot DBNull.Value) Then
                            ' The reminder date and time text are joined with a space and
                            ' converted to a DateTime by Visual Basic's implicit conversion, which
                            ' uses the current culture.
                            dtReminderTime = .Rows(intSelTemp).Item("reminderdate") & " " & .Rows(intSelTemp).Item("remindertime")
                            ' Both ends are inclusive, so a reminder set for the exact saved close
                            ' minute is shown.
                            If (dtReminderTime >= ClosedDateTimeTemp And dtReminderTime <= Now()) Then
                                'show a frmReminder with the task name , task id and due date---------------
                                If .Rows(intSelTemp).Item("duedate") Is DBNull.Value Then
                                    frmRemind = New frmReminder(.Rows(intSelTemp).Item("taskid"), .Rows(intSelTemp).Item("tasktitle"), Date.MinValue)
                                    frmRemind.Show()
                                Else
                                    objReminderTemp = New frmReminder(.Rows(intSelTemp).Item("taskid"), .Rows(intSelTemp).Item("tasktitle"), .Rows(intSelTemp).Item("duedate"))
                                    objReminderTemp.Show()

                                End If
                            End If
                        End If
                    End If
                Next
            End With
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Opens the focused row by the prefix of its last Path segment. "FL" opens the file through
    ''' the explorer's double-click handler, and "FD" or "DR" moves the tree to the matching folder
    ''' and reloads the tab. Other prefixes do nothing.
    ''' </summary>
    Private Sub imPopupGV_Open_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles imPopupGV_Open.ItemClick
        Try

            Dim strTemp As String
            strTemp = gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns("Path")).ToString
            strTemp = strTemp.Substring(strTemp.LastIndexOf("\") + 1)
            ''modified the location of the selected value from 11 to 0
            If strTemp.ToString.Substring(0, 2) = "FL" Then
                ''end of modification
                blnOpenFilwithCheckout = False
                ' blnOpenFilwithCheckout is False only during this call and is set back to True
                ' below.
                objExplorer.gdExplorer_DoubleClick(gvActiveView, e)
            ElseIf strTemp.ToString.Substring(0, 2) = "FD" Or strTemp.ToString.Substring(0, 2) = "DR" Then
                ' The tree focus must move to the matching child before FillTabPage, which loads
                ' the newly focused node.
                FindNodeTreeview()
                FillTabPage()

            End If
            ' Reset after every branch, so other openings keep the default of True.
            blnOpenFilwithCheckout = True
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Focuses the tree child that matches the focused row, switches to the last tab page and fills
    ''' it for that node.
    ''' </summary>
    Private Sub imPopupGV_NewTab_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles imPopupGV_NewTab.ItemClick
        Try
            FindNodeTreeview()  'Added to get Emp Field in the Group.
            tabcMain.SelectedTabPage = tabcMain.TabPages(tabcMain.TabPages.Count - 1)
            FillTabPage()
            btnThumbnail.Enabled = True
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub
#Region "FindNodetreeview"
    'used for FindNode tree view 
    'date dec 2008
    'return type treelistnode
    Private Function FindNodeTreeview(Optional ByVal blnFlg As Boolean = False) As DevExpress.XtraTreeList.Nodes.TreeListNode
        ' Finds the child of the focused tree node whose first-column text equals the focused
        ' row's Name, case-sensitively. With blnFlg True it returns that node without expanding or
        ' focusing anything. With blnFlg False it expands the node, focuses the match and returns
        ' Nothing. When no child matches, or on an error, it returns Nothing.
        Try
            Dim objChildNode As DevExpress.XtraTreeList.Nodes.TreeListNodes
            Dim objNode As DevExpress.XtraTreeList.Nodes.TreeListNode
            Dim strFolderToFind As String
            strFolderToFind = gvActiveView.GetRowCellValue(gvActiveView.FocusedRowHandle, gvActiveView.Columns("Name").FieldName)
            'to expand node
            If blnFlg = False Then
                ' The node is expanded only in focusing mode; lookup mode leaves the tree as it
                ' is.
                trvExplorer.FocusedNode.Expanded = True
            End If

            objChildNode = trvExplorer.FocusedNode.Nodes()

            For Each objNode In objChildNode
                If StrComp(objNode.GetDisplayText(0).ToString, strFolderToFind) = 0 Then
                    If blnFlg = True Then
                        'if blnflg true return Objnode
                        Return objNode
                    End If
                    trvExplorer.SetFocusedNode(objNode)
                    Exit For
                End If

            Next

        Catch ex As Exception
            ex.ToString()
        End Try
    End Function
#End Region

    ''' <summary>
    ''' The clicked item's caption decides between a cabinet and a folder. Any caption other than
    ''' "New &amp;Cabinet" creates a folder. miNewCabFolder's caption is set first because the
    ''' shared handler is then called with this item's sender and arguments.
    ''' </summary>
    Private Sub imPopupGVB_NewCabinet_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles imPopupGVB_NewCabinet.ItemClick
        Try
            If e.Item.Caption = "New &Cabinet" Then
                miNewCabFolder.Caption = "New &Cabinet"
                miNewCabFolder_ItemClick(sender, e)
            Else
                miNewCabFolder.Caption = "New &Folder"
                miNewCabFolder_ItemClick(sender, e)
            End If

        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub imPopupGVB_AddDocs_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles imPopupGVB_AddDocs.ItemClick
        ' Delegates to the explorer tree's add-documents routine.
        ExpTreeList_Add_Docs()
    End Sub
End Class
