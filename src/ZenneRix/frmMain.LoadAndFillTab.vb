' Builds and drives the main window: on load it sets up the tree list, the registry value, the
' notify icon, the login and the trial or activation bar items, and LoadMainForm then fills the
' Explorer tree and the first tab. Tree nodes are filled lazily in BeforeExpand, which branches on
' the root node's Tag and then on the node's own Tag and Level. FillTabPage rebuilds the selected
' tab's contents for the current strModule and sets the profile and preview controls from the
' stored settings. Flags such as blnExit, blnFilltab and blnSVFlag are shared form state that
' these handlers set and read.
Imports System.IO
Imports System.Data
Imports System.Threading
Imports DevExpress.XtraEditors


Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

    'public declaration of gridview to add the grid view to the panels

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' SessionEnding is handled by shutdown, which only raises blnExit, the same flag WndProc
        ' sets for close and end-session messages.
        AddHandler Microsoft.Win32.SystemEvents.SessionEnding, AddressOf shutdown
        Try
            LoadApplicationIcon(Me)

            'Set treelist column setting 
            trvTask.Columns.Item(0).OptionsColumn.AllowSort = False
            ' Explorer column 0 is given a fixed ascending sort and then locked, so nodes stay
            ' ordered by name but clicking the header cannot change the order.
            trvExplorer.Columns.Item(0).OptionsColumn.AllowSort = True
            trvExplorer.Columns.Item(0).SortOrder = SortOrder.Ascending
            trvExplorer.Columns.Item(0).OptionsColumn.AllowSort = False

            'Delete if any temp file in Documentvault folder
            RemoveSafeDocFile(0)
            ' When started in startup mode the form registers silently, marks itself active and
            ' stays hidden. The rest of the load still runs.
            If blnStartup Then
                'Do silent registration when open from Safe Doc 
                SlientRegistration()
                blnActive = True
                Me.Visible = False
            End If

            'writing Operator handle in registry
            Dim regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser", True)
            regKey.SetValue("DVHandle", Me.Handle)
            Me.Text = strDPETitle.Trim()

            'call function to display notify icon 
            showNotifyIcon()

            'to set loginuser value
            LogingProcess()
            trvExplorer.Focus()

            ' MenuEnableDisable is called with the "DV" context and the "0" argument before any
            ' node is chosen.
            MenuEnableDisable("DV", "0")

            'to set reminder timer
            If getXml("donotpopupreminder") = "False" Then
                tmrReminder.Enabled = True
            Else
                tmrReminder.Enabled = False
            End If
            ''called when registration done from setup
            If blnRegister = False Then
                ' With no stored product key the trial state decides the bar items. While the
                ' trial runs, the days left are truncated for the caption, so 12.7 shows as "12
                ' days". When it has expired the trial bar, Activate button and menu item are all
                ' hidden.
                If Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser").GetValue("DVPKEY") = "" Then
                    'to check trial period is expired or not
                    If Not IsTrialPeriodExpired() Then
                        'to check trial period is expired or not and dispaly trial expired or trial left bar item message
                        Me.barTrialInfo.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                        Me.btnActivateNow.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                        Me.miActivateMelranex.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                        Me.barTrialInfo.Caption = "This trial version will expire in " & CStr(CInt(Math.Truncate(leftDays))) & " days"
                    Else
                        Me.barTrialInfo.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                        Me.btnActivateNow.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                        Me.miActivateMelranex.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    End If
                    Exit Sub
                End If
            Else
                Me.barTrialInfo.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                Me.btnActivateNow.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                Me.miActivateMelranex.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
            End If
        Catch ex As Exception
            ' Any load failure is shown only when Show_Error is set; otherwise the form continues
            ' silently.
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''End session
    Protected Overrides Sub WndProc(ByRef m As Message)
        Try
            ' A close message carrying LParam 5, or a query-end-session message, raises blnExit.
            ' The message is then always passed to the base WndProc so normal handling still
            ' happens.
            If m.Msg = WM_CLOSE And m.LParam.ToInt32 = 5 Then
                'WM_CLOSE; Can add WM_QUERYENDSESSION if you want to 
                'catch LogOff messages.
                blnExit = True
            End If
            If m.Msg = WM_QUERYENDSESSION Then
                blnExit = True
            End If
            MyBase.WndProc(m)
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Handler attached in frmMain_Load to the system SessionEnding event.
    ''' </summary>
    Private Sub shutdown(ByVal sender As System.Object, ByVal e As Microsoft.Win32.SessionEndingEventArgs)
        blnExit = True
    End Sub

    ''' <summary>
    ''' Sets up the Explorer tree, the first tab and the grid options after login. The steps are
    ''' ordered because later ones use what earlier ones create.
    ''' </summary>
    Public Sub LoadMainForm()
        Try
            ' objTrvFill is kept for the form's lifetime; BeforeExpand uses it to fill every
            ' lazily expanded node.
            objTrvFill = New clsTreeviewMain(trvExplorer, imgFolder)
            objTrvFill.InitParetnode()
            ''Check profile need to display or hide based on setting
            GrpProfile.Visible = getXml("ShowProfile")
            btnProfilePanel.Checked = GrpProfile.Visible
            If btnProfilePanel.Checked Then
                btnPrevImg.Enabled = True
            Else
                btnPrevImg.Enabled = False
            End If
            btnPrevImg.Checked = getXml("PreviewImage")
            PanelControl1.Visible = btnPrevImg.Checked
            ''current Module Explorer
            setModuleContext("Explorer")

            AddTabPage()
            FillTabPage()
            SetRecyclebinIcon(Nothing)

            trvExplorer.OptionsView.ShowIndicator = False
            ' Column 1 holds a second code per node (for example "MI" or "FD00000001" set in
            ' BeforeExpand). It is hidden with zero width but still read by FillTabPage.
            trvExplorer.Columns.Item(1).VisibleIndex = -1
            trvExplorer.Columns.Item(1).Width = 0
            trvExplorer.OptionsView.AutoWidth = False

            ' gvActiveView is the grid view that FillTabPage just picked from the new tab, so
            ' these display options apply to that grid.
            gvActiveView.OptionsView.ShowIndicator = False
            gvActiveView.OptionsView.ShowVertLines = False
            gvActiveView.OptionsView.ShowHorzLines = False
            gvActiveView.OptionsSelection.MultiSelect = True
            gvActiveView.OptionsView.ShowFilterPanel = False
            gvActiveView.OptionsCustomization.AllowFilter = False
            gvActiveView.OptionsCustomization.AllowColumnMoving = False

            mi_btnPaste.Enabled = True
            'To Create Cut copy Store Dataset
            dsCutCopy = myDataset()
            dsDragDrop = myDataset()

            tmrReminder.Start()
            tmrCheckNewTasks.Start()
            tmrCursorTrack.Start()

            ' The database connection is closed and reopened once setup finishes. BeforeExpand
            ' does the same before each expansion.
            OptimizeMemory()
            CloseConnection()
            OpenConnection()
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
        ' This sits outside the Try, so the Reports button is shown even if setup failed.
        btnReports.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
    End Sub

    ''function called on treeview expand
    Private Sub trvExplorer_BeforeExpand(ByVal sender As System.Object, ByVal e As DevExpress.XtraTreeList.BeforeExpandEventArgs) Handles trvExplorer.BeforeExpand
        ' Children are loaded only when the node has none yet. Once filled, later expansions skip
        ' loading and only adjust the scrollbar and memory.
        Try
            CloseConnection()
            OpenConnection()
            ''if first child is empty
            If e.Node.FirstNode Is Nothing Then
                ''Case of Local computer
                Select Case e.Node.RootNode.Tag.ToString
                    ' Under the "LC" root, the node Tag picks the loader. Each branch shows a wait
                    ' cursor and restores the previous cursor afterwards.
                    Case "LC"
                        Select Case e.Node.Tag.ToString
                            Case "DT"
                                ''call function to intialize desktop folder
                                Dim n As Cursor = Cursor.Current
                                Cursor.Current = Cursors.WaitCursor
                                objTrvFill.IntiDesktopFolder(e.Node)
                                Cursor.Current = n
                            Case "MD"
                                Dim n As Cursor = Cursor.Current
                                Cursor.Current = Cursors.WaitCursor
                                ''call function to intialize My document folder
                                objTrvFill.IntiMydocumentfolder(e.Node)
                                Cursor.Current = n
                            ' For "MC", a level-1 node is loaded with InitMycomputer and deeper
                            ' nodes with InitMyComputerFolder.
                            Case "MC"
                                ''call function to intialize MyComputer
                                If e.Node.Level = 1 Then
                                    Dim n As Cursor = Cursor.Current
                                    Cursor.Current = Cursors.WaitCursor
                                    objTrvFill.InitMycomputer(e.Node)
                                    Cursor.Current = n
                                Else
                                    Dim n As Cursor = Cursor.Current
                                    Cursor.Current = Cursors.WaitCursor
                                    ''call function to intialize child folder of mycomputer
                                    objTrvFill.InitMyComputerFolder(e.Node)
                                    Cursor.Current = n
                                End If
                            ' For "MN" the mode passed to NetworkSubFolder depends on depth and on
                            ' the "Computers Near Me" entry. A level-2 node with that text gets 1,
                            ' a level-3 node under it gets 2, and every other deeper node gets 3.
                            ' A node showing "Entire Network" is handled by clsEntireNetwork
                            ' first, whatever its level.
                            Case "MN"
                                Dim n As Cursor = Cursor.Current
                                Cursor.Current = Cursors.WaitCursor
                                ''call function to intialize MyNetWorkPlace
                                If e.Node.Level = 1 Then
                                    objTrvFill.MyNetWorkPlace(e.Node)

                                ElseIf e.Node.GetDisplayText(0) = "Entire Network" Then
                                    Dim objEntireNetwork As New clsEntireNetwork(False)
                                    objEntireNetwork.EntireNetwork(e.Node)
                                ElseIf e.Node.Level = 2 Then
                                    ''call function to intialize child folder of myNetworkplace
                                    If e.Node.Item(0) = "Computers Near Me" Then
                                        objTrvFill.NetworkSubFolder(e.Node, 1)
                                    Else
                                        objTrvFill.NetworkSubFolder(e.Node, 3)
                                    End If
                                ElseIf e.Node.Level = 3 Then
                                    ''call function to intialize child folder of myNetworkplace
                                    If e.Node.ParentNode.Item(0) = "Computers Near Me" Then
                                        objTrvFill.NetworkSubFolder(e.Node, 2)
                                    Else
                                        objTrvFill.NetworkSubFolder(e.Node, 3)
                                    End If
                                Else
                                    objTrvFill.NetworkSubFolder(e.Node, 3)
                                End If
                                Cursor.Current = n
                            Case "MWN"
                                Dim n As Cursor = Cursor.Current
                                Cursor.Current = Cursors.WaitCursor
                                ''call function to intialize entire network
                                Dim objEntireNetwork As New clsEntireNetwork(False)
                                objEntireNetwork.EntireNetwork(e.Node)
                                Cursor.Current = n
                        End Select
                        ''case of DVSingle user
                    Case "DV"
                        ' For the "DV" root, the root itself is filled by InitParentDocs and every
                        ' deeper node by InitChildFolder.
                        If e.Node.Level = 0 Then
                            Dim n As Cursor = Cursor.Current
                            Cursor.Current = Cursors.WaitCursor
                            objTrvFill.InitParentDocs(e.Node)
                            Cursor.Current = n
                        Else
                            Dim n As Cursor = Cursor.Current
                            Cursor.Current = Cursors.WaitCursor
                            objTrvFill.InitChildFolder(e.Node)
                            Cursor.Current = n
                        End If
                    Case "SV"
                        ''If parentnode is slected 
                        If e.Node.Level = 0 Then
                            Dim n As Cursor = Cursor.Current
                            Cursor.Current = Cursors.WaitCursor
                            ''Code to add 'Myinfo in it.
                            Dim objSafeInfoNode As DevExpress.XtraTreeList.Nodes.TreeListNode
                            objSafeInfoNode = trvExplorer.AppendNode(New Object() {"Safe Info"}, e.Node.Id, -1, 21, 21)
                            objSafeInfoNode.Tag = "MI"
                            objSafeInfoNode.Item(1) = "MI"
                            SafeInfoNode = objSafeInfoNode
                            ''Code to add 'SafeDocs' in it.
                            objSafeInfoNode = trvExplorer.AppendNode(New Object() {"Safe Docs"}, e.Node.Id, -1, 22, 22)
                            objSafeInfoNode.Tag = "DR00000001"
                            objSafeInfoNode.Item(1) = "FD00000001"
                            Cursor.Current = n
                        ElseIf e.Node.Level = 1 Then
                            ' blnSVFlag blocks a second level-1 expansion from starting while
                            ' SafeLogin is still running. If the login fails, nothing is added, so
                            ' the next expansion asks again. The flag is cleared on both paths,
                            ' but an exception thrown inside skips the reset.
                            If Not blnSVFlag Then
                                blnSVFlag = True
                                If SafeLogin() Then
                                    Dim n As Cursor = Cursor.Current
                                    Cursor.Current = Cursors.WaitCursor
                                    ''Case of Myinfo seleted
                                    If e.Node.Tag = "MI" Then
                                        FillCateroty(e.Node)
                                    Else
                                        n = Cursor.Current
                                        Cursor.Current = Cursors.WaitCursor
                                        objTrvFill.InitChildFolder(e.Node)
                                    End If
                                    Cursor.Current = n
                                End If
                                blnSVFlag = False
                            End If
                        Else

                            Dim n As Cursor = Cursor.Current
                            Cursor.Current = Cursors.WaitCursor
                            ' Below level 1, children of an "MI" node go through FillMyinfoTree
                            ' and all others through InitChildFolder.
                            If e.Node.ParentNode.Tag = "MI" Then
                                FillMyinfoTree(e.Node)
                            Else
                                objTrvFill.InitChildFolder(e.Node)
                            End If
                            Cursor.Current = n
                        End If
                End Select
            End If
            ' Runs on every expansion, including nodes that already had children.
            ExplorerTree_SetScrollbar(0, e)
            ''Call function to optimize the memory
            OptimizeMemory()
        Catch ex As Exception
            ' On failure the message is shown and focus moves to the focused node's parent, then
            ' that parent's tab is refilled.
            If Show_Error Then MessageBox.Show(ex.ToString)
            XtraMessageBox.Show(ex.Message, strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            objMain.trvExplorer.FocusedNode = objMain.trvExplorer.FocusedNode.ParentNode
            objMain.FillTabPage()
        End Try
    End Sub

    Private Sub trvExplorer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trvExplorer.Click
        Try
            ' Remembers the parent of the clicked node in shared state; for a root node it is
            ' Nothing.
            parentNode = trvExplorer.FocusedNode.ParentNode
        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        End Try
    End Sub


    '''  <summary>
    '''  FillTabPage() Function to set menu bars and tab pages
    '''  when user clicks a node in the tree view
    '''  </summary>
    '''  <remarks></remarks>
    Public Sub FillTabPage()
        ' objTSK is set only in the "Task" branch and used again at the end of the same module.
        Dim objTSK As clsTask

        ' Prevents FillTabPage from being called recursively
        ' i.e. from being called a second time before the first call has finished
        If blnFilltab Then Exit Sub
        ' The flag is cleared in Finally, so an exception inside does not block later calls.
        blnFilltab = True
        Try
            ' Following Case lines are to hide profile menu checkbox and panel when clicked on the
            ' expired nodes under the myinfo.
            ' adding tabpage on selected node
            Select Case strModule
                ' The tab that matches the focused node's Id is selected. The Local computer root
                ' and the "MI" and "SV" nodes hide the profile panel and disable both toggles.
                Case "Explorer", "SafeInfo"
                    selectTabPage(trvExplorer.FocusedNode.Id)
                    With trvExplorer.FocusedNode
                        If .RootNode.Tag = "LC" Or .Tag = "MI" Or .Tag = "SV" Then
                            ' RootNode.Tag: Local computer- LC; My computer-MC; Folder-FL)
                            GrpProfile.Visible = False
                            btnProfilePanel.Enabled = False
                            btnPrevImg.Enabled = False
                        Else
                            ' Show profile when clicked on other (not myinfo) nodes
                            If .RootNode.Tag = "DV" Then
                                If getXml("ShowProfile").ToLower = "false" Then
                                    GrpProfile.Visible = False
                                    btnProfilePanel.Checked = False
                                    btnPrevImg.Checked = False
                                    btnPrevImg.Enabled = False
                                Else
                                    GrpProfile.Visible = True
                                    If getXml("PreviewImage").ToLower = "false" Then
                                        PanelControl1.Visible = False
                                        btnPrevImg.Checked = False
                                    Else
                                        PanelControl1.Visible = True
                                        btnPrevImg.Checked = True
                                    End If
                                    btnProfilePanel.Checked = True
                                End If
                                btnProfilePanel.Enabled = True
                                If btnProfilePanel.Checked = True Then
                                    btnPrevImg.Enabled = True
                                Else
                                    btnPrevImg.Enabled = False
                                End If
                            ElseIf (.Item(1).ToString.Substring(0, 10) = "FD00000001") Then
                                If getXml("ShowProfile").ToLower = "false" Then
                                    GrpProfile.Visible = False
                                    btnProfilePanel.Checked = False
                                Else
                                    GrpProfile.Visible = True
                                    btnProfilePanel.Checked = True
                                End If
                                btnProfilePanel.Enabled = True
                                btnPrevImg.Enabled = True
                                PanelControl1.Visible = True
                            End If
                        End If
                    End With
                Case "Task"
                    If selectTabPage("<Task>") = False Then
                        tabcMain.SelectedTabPage = tabcMain.TabPages(MainModule.objMain.tabcMain.TabPages.Count - 1)
                    End If
                    GrpProfile.Visible = False
                    btnProfilePanel.Enabled = False
                    btnPrevImg.Enabled = False
                ' Search shows or hides the profile and preview from settings, but leaves
                ' btnPrevImg's enabled state as it was.
                Case "Search"
                    btnProfilePanel.Enabled = True
                    If getXml("ShowProfile").ToLower = "false" Then
                        GrpProfile.Visible = False
                        btnProfilePanel.Checked = False
                        btnPrevImg.Checked = False
                    Else
                        GrpProfile.Visible = True
                        If getXml("PreviewImage").ToLower = "false" Then
                            PanelControl1.Visible = False
                            btnPrevImg.Checked = False
                        Else
                            PanelControl1.Visible = True
                            btnPrevImg.Checked = True
                        End If
                        btnProfilePanel.Checked = True
                    End If
            End Select
            ' Counting down keeps each index valid, because RemoveAt shifts the later controls
            ' down.
            For intPg As Short = tabcMain.SelectedTabPage.Controls.Count - 1 To 0 Step -1
                'Delete all contained controls in the tab
                ' removing controls from from using "removecontrols.remove" will not 
                ' dispose the components in control.  So they will still consume memory
                tabcMain.SelectedTabPage.Controls.RemoveAt(intPg)
            Next intPg
            Dim intSpCnt As Short = -1

            Select Case strModule
                ' Each module builds its own content in the now-empty selected tab. SafeInfo adds
                ' nothing, and Search only names and tags the page.
                Case "Explorer"
                    'new tab page code
                    objExplorer = New clsExplorer(tabcMain.SelectedTabPage, Me.trvExplorer, Me.PopupGridFileFolder)
                    FillTabPageCollection()
                Case "SafeInfo"
                Case "Task"
                    objTSK = New clsTask(tabcMain.SelectedTabPage, imlTaskAttributes, tlbMain, imlTaskActions, popupTask)
                Case "Search"
                    tabcMain.SelectedTabPage.Text = "Search"
                    MainModule.objMain.tabcMain.SelectedTabPage.Tag = "Search"
            End Select

            ' Every grid control on the page is visited, so with more than one the last grid
            ' decides gvActiveView. For "MI" nodes gvActiveView keeps the view it had before.
            For Each objCont As Control In tabcMain.SelectedTabPage.Controls
                If TypeOf objCont Is DevExpress.XtraGrid.GridControl Then
                    If trvExplorer.FocusedNode.Tag <> "MI" Then
                        gvActiveView = CType(CType(objCont, DevExpress.XtraGrid.GridControl).MainView, DevExpress.XtraGrid.Views.Grid.GridView)
                    End If
                    Continue For
                End If
            Next
            ' When the page just filled is the last one, AddTabPage adds another after it.
            If tabcMain.SelectedTabPage Is tabcMain.TabPages(tabcMain.TabPages.Count - 1) Then
                AddTabPage()
            End If
            SetTabPageHeaderWidth()
            ' In Explorer, focus goes back to the tree and the grid-click flag is cleared.
            If strModule = "Explorer" Then
                trvExplorer.Select()
                ''to set blnClickOnGrid to false 
                blnClickOnGrid = False
            End If
            ''current Module Task
            If strModule = "Task" Then
                setToolBar("Task")
                setModuleContext("Task")
                ' The task grid's focused-row handler is called directly with built event
                ' arguments, so its row-dependent work runs for the new page; this is skipped when
                ' the grid is empty.
                If gvActiveView.RowCount <> 0 Then
                    objTSK.gvTask_FocusedRowChanged(objTSK, New DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs(-999999, 0))
                End If
            ElseIf (trvExplorer.FocusedNode.Tag <> "SV") And (trvExplorer.FocusedNode.Tag <> "MI") Then
                ' The thumbnail button offers the opposite of the current view. When the Picture
                ' column is visible it shows image 1 and "Details"; otherwise it shows image 0 and
                ' "Thumbnails".
                If Not gvActiveView.Columns("Picture") Is Nothing Then
                    If gvActiveView.Columns("Picture").Visible Then
                        btnThumbnail.Glyph = imglstThumbnail.Images(1)
                        btnThumbnail.Caption = "Details"
                        btnThumbnail.Hint = "Detail View"
                    Else
                        btnThumbnail.Glyph = imglstThumbnail.Images(0)
                        btnThumbnail.Caption = "Thumbnails"
                        btnThumbnail.Hint = "Thumbnail View"
                    End If
                End If
            End If


        Catch ex As Exception
            If Show_Error Then MessageBox.Show(ex.ToString)
        Finally
            blnFilltab = False
        End Try

    End Sub
End Class
