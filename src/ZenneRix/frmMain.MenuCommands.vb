' Menu, toolbar and popup commands for the main form: the recycle bin, document import,
' preferences, skins, exit, printing, tab closing, the audit trail, properties, scanning and
' export to a disk folder. Most handlers open a modal form and then call FillTabPage so the active
' grid tab reloads whatever the form changed. Many read the focused explorer tree node, whose
' column 0 holds a name and column 1 a backslash path whose last segment is an ID with a
' two-letter prefix such as DR or FD. The shared flag blnClickOnGrid sends a command to either the
' grid popup handler or the tree popup handler. setSkin saves the chosen skin id under "Skin", and
' LogingProcess reads it back at login. Errors are caught in each handler and shown only when
' Show_Error is set.
#Region "Imports Directives"
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Card
Imports DevExpress.XtraEditors
Imports DevExpress.Data.Filtering
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTab
Imports ZenneRix.clsGeneral
Imports dvShellContext.clsShellContext
Imports ZenneRix.clsDBIO
Imports DevExpress.XtraTreeList.Nodes
Imports FirebirdSql.Data.Firebird
#End Region
Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Declarations"
#End Region

#Region "Methods"
    ''' <summary>
    ''' opens folder recyclebin
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub miRecycle_Bin_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miRecycle_Bin.ItemClick, btnRecyclebin.ItemClick
        ' The form is created outside the Try so that the Finally block can dispose it on every
        ' path, including the early Exit Sub branches.
        Dim objfrmRecylebin As New frmRecyclebin
        Try
            ' Only miRecycle_Bin is disabled while the modal dialog is open, even though
            ' btnRecyclebin also routes here.
            miRecycle_Bin.Enabled = False
            objfrmRecylebin.ShowDialog()
            miRecycle_Bin.Enabled = True
            ' The connection is cycled after the dialog closes, so FillTabPage reloads the grid on
            ' a newly opened connection.
            CloseConnection()
            OpenConnection()
            FillTabPage()
            ' The root tag decides how much of the tree is refreshed. LC roots get no refresh. SV
            ' roots refresh the focused node itself, and only when its tag starts with DR or FD.
            ' Any other root refreshes the focused node's parent, if it has one.
            If trvExplorer.FocusedNode.RootNode.Tag = "LC" Then
                Exit Sub
            ElseIf trvExplorer.FocusedNode.RootNode.Tag = "SV" Then
                ' Substring(0, 2) needs a tag of at least two characters. A shorter tag throws,
                ' and the Catch below handles it.
                If (trvExplorer.FocusedNode.Tag.ToString.Substring(0, 2) = "DR") Or (trvExplorer.FocusedNode.Tag.ToString.Substring(0, 2) = "FD") Then
                    RefreshTree(trvExplorer.FocusedNode)
                Else
                    Exit Sub
                End If
            ElseIf Not trvExplorer.FocusedNode.ParentNode Is Nothing Then
                RefreshTree(trvExplorer.FocusedNode.ParentNode)
            End If
            ' The second reconnect runs only on the paths that did not Exit Sub above, so it
            ' follows a tree refresh or a no-op.
            CloseConnection()
            OpenConnection()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
            ' The recycle bin form is disposed here whatever happened above.
            objfrmRecylebin.Dispose()

        End Try
    End Sub
    ''' <summary>
    ''' imports a document
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub miImportDoc_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miImportDoc.ItemClick, btnAddDocs.ItemClick
        Try
            ' After ExpTreeList_Add_Docs adds the documents, the current tab is reloaded so the
            ' grid lists them.
            ExpTreeList_Add_Docs()
            FillTabPage()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' displays the melranex preferences form
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub miPreferences_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miPreferences.ItemClick
        Try
            ' fobjPref doubles as a guard: while it is not Nothing, further clicks do nothing. It
            ' is reset to Nothing after disposal so the next click builds a fresh form.
            If fobjPref Is Nothing Then
                fobjPref = New frmPref
                fobjPref.ShowDialog()
                fobjPref.Dispose()
                fobjPref = Nothing
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' invoked when login succeeds
    ''' </summary>
    ''' <remarks></remarks>
    Sub LogingProcess()
        Dim cursr As Cursor
        Try
            ' The current cursor is saved so it can be put back once the main form has loaded.
            cursr = Me.Cursor
            Me.Cursor = Cursors.WaitCursor
            ' Steps run in this order: personal tasks and reminders refresh, the saved skin is
            ' applied, the colour flag is read, and then LoadMainForm runs before the status
            ' caption is built.
            refreshPersonalTasks()
            PendingReminder()
            objMain.setSkin(getXml("Skin"))
            ' The stored "showcolor" value must convert to Boolean, or CBool throws and the
            ' remaining setup is skipped. This line only ever sets blncolor to True and never
            ' clears it.
            If CBool(getXml("showcolor")) Then blncolor = True
            LoadMainForm()
            Me.Cursor = cursr
            ' The status bar shows the active view's row count, so 12 rows gives "12 Object(s)".
            Barbtnstatic.Caption = gvActiveView.RowCount.ToString & " Object(s)"
            trvTask.Nodes(0).Selected = True
            ' The three new-task counters are zeroed before trvTask.Refresh repaints the task
            ' tree.
            NewTasksIn = 0
            NewTaskInNotes = 0
            NewTaskOutNotes = 0
            trvTask.Refresh()
            ' Label1 and Lblx1 both get the same "Close" tooltip.
            ToolTipController1.SetToolTip(Label1, "Close")
            ToolTipController1.SetToolTip(Lblx1, "Close")
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' invokes function to change the skin of the application
    ''' </summary>
    ''' <param name="skinid"></param>
    ''' <remarks></remarks>
    Public Sub setSkin(ByVal skinid As Int16)
        Try
            ' Every skin check item is cleared first, so after the Select Case below at most one
            ' of them is left checked.
            Me.chkMoneyTwins.Checked = False
            Me.chkLiquidSky.Checked = False
            Me.chkiMaginary.Checked = False
            Me.chkLilian.Checked = False
            Me.chkLondonLiqSky.Checked = False
            Me.chkCaramel.Checked = False
            Me.chkAsphalt.Checked = False
            Me.chkLiquidSky.Checked = False
            Me.chkCoffee.Checked = False
            Me.chkStardust.Checked = False
            Me.chkGlassOceans.Checked = False

            ' Ids 0 to 9 map to skin names, so skinid 3 selects "The Asphalt World" and checks
            ' chkAsphalt. Each case sets Style to Skin and turns off the default look and the XP
            ' theme so that SkinName takes effect. An id outside 0 to 9 changes no look and checks
            ' no item.
            Select Case skinid
                Case 0
                    look_feel.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Skin
                    look_feel.LookAndFeel.SkinName = "Caramel"
                    look_feel.LookAndFeel.UseDefaultLookAndFeel = False
                    look_feel.LookAndFeel.UseWindowsXPTheme = False
                    objMain.chkCaramel.Checked = True
                Case 1
                    look_feel.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Skin
                    look_feel.LookAndFeel.SkinName = "Money Twins"
                    look_feel.LookAndFeel.UseDefaultLookAndFeel = False
                    look_feel.LookAndFeel.UseWindowsXPTheme = False
                    objMain.chkMoneyTwins.Checked = True
                Case 2
                    look_feel.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Skin
                    look_feel.LookAndFeel.SkinName = "Lilian"
                    look_feel.LookAndFeel.UseDefaultLookAndFeel = False
                    look_feel.LookAndFeel.UseWindowsXPTheme = False
                    objMain.chkLilian.Checked = True
                Case 3
                    look_feel.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Skin
                    look_feel.LookAndFeel.SkinName = "The Asphalt World"
                    look_feel.LookAndFeel.UseDefaultLookAndFeel = False
                    look_feel.LookAndFeel.UseWindowsXPTheme = False
                    objMain.chkAsphalt.Checked = True
                Case 4
                    look_feel.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Skin
                    look_feel.LookAndFeel.SkinName = "iMaginary"
                    look_feel.LookAndFeel.UseDefaultLookAndFeel = False
                    look_feel.LookAndFeel.UseWindowsXPTheme = False
                    objMain.chkiMaginary.Checked = True
                Case 5
                    look_feel.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Skin
                    look_feel.LookAndFeel.SkinName = "Coffee"
                    look_feel.LookAndFeel.UseDefaultLookAndFeel = False
                    look_feel.LookAndFeel.UseWindowsXPTheme = False
                    objMain.chkCoffee.Checked = True
                Case 6
                    look_feel.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Skin
                    look_feel.LookAndFeel.SkinName = "Liquid Sky"
                    look_feel.LookAndFeel.UseDefaultLookAndFeel = False
                    look_feel.LookAndFeel.UseWindowsXPTheme = False
                    objMain.chkLiquidSky.Checked = True
                Case 7
                    look_feel.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Skin
                    look_feel.LookAndFeel.SkinName = "London Liquid Sky"
                    look_feel.LookAndFeel.UseDefaultLookAndFeel = False
                    look_feel.LookAndFeel.UseWindowsXPTheme = False
                    objMain.chkLondonLiqSky.Checked = True
                Case 8
                    look_feel.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Skin
                    look_feel.LookAndFeel.SkinName = "Glass Oceans"
                    look_feel.LookAndFeel.UseDefaultLookAndFeel = False
                    look_feel.LookAndFeel.UseWindowsXPTheme = False
                    objMain.chkGlassOceans.Checked = True
                Case 9
                    look_feel.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Skin
                    look_feel.LookAndFeel.SkinName = "Stardust"
                    look_feel.LookAndFeel.UseDefaultLookAndFeel = False
                    look_feel.LookAndFeel.UseWindowsXPTheme = False
                    objMain.chkStardust.Checked = True
            End Select
            ' The id is saved under "Skin" even when no case matched. LogingProcess passes this
            ' stored value back to setSkin at the next login.
            editXml("Skin", skinid)

            optimizeMemory()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' closes Zennerix application
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub miExitApp_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miExitApp.ItemClick
        Try
            ' RemoveSafeDocFile(1) gates the whole exit. When it returns False, nothing below runs
            ' and the application stays open.
            If RemoveSafeDocFile(1) Then
                ' Clearing the tray icon before ending keeps the notification area from showing a
                ' stale icon.
                dvpNotifyIcon.Icon = Nothing

                ' The inner Try swallows cleanup errors, so a failure while closing the database
                ' or the printer driver still lets the application end.
                Try
                    fbcon.Close()
                    ' ClearAllPools releases the pooled Firebird connections as well as closing
                    ' fbcon itself.
                    FbConnection.ClearAllPools()
                    fbcon.Dispose()
                    ' The default printer is restored and the cdi driver is ended before its
                    ' reference is dropped.
                    cdi.RestoreDefaultPrinter()
                    cdi.DriverEnd()
                    cdi = Nothing
                Catch ex As Exception

                End Try

                ' The form is disposed, and the End statement then stops the process at once.
                Me.Dispose()
                End

            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Utility to print the grid data
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnReports_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnReports.ItemClick

        ' A "<New Tab>" placeholder has no data, so there is nothing to print.
        If tabcMain.SelectedTabPage.Tag.ToString = "<New Tab>" Then
            Exit Sub
        ElseIf tabcMain.SelectedTabPage.Tag.ToString = "<Task>" Then
            ' On the task tab, the FILEID column is hidden by setting VisibleIndex to -1 only
            ' while printing, then put back at position 3.
            gvActiveView.Columns("FILEID").VisibleIndex = -1
            Grid_Print(gvActiveView, gvActiveView.GridControl, False)
            gvActiveView.Columns("FILEID").VisibleIndex = 3
        Else
            ' Any other tab is printed with its columns as they stand.
            Grid_Print(gvActiveView, gvActiveView.GridControl, False)
        End If

    End Sub
    ''' <summary>
    ''' closes tab
    ''' </summary>
    ''' <param name="Folderid"></param>
    ''' <remarks></remarks>
    Public Sub CloseTab(ByVal Folderid As String)
        Try
            ' bytFolderTabs counts the tabs left open that are neither the task tab, the search
            ' tab nor the "<New Tab>" placeholder.
            Dim bytFolderTabs As Byte
            Dim z As Int16
            Dim preStr As String
            Dim objXtraTabPage As XtraTabPage
            For z = 0 To tabcMain.TabPages.Count - 1
                Try
                    ' This lookup is a probe: if Folderid has no entry in TabPageCol, it throws
                    ' and the method returns with nothing removed. preStr is not used afterwards.
                    preStr = TabPageCol("" & Folderid & "")
                Catch ex As Exception
                    Exit Sub
                End Try

                ' The tab's Tag is compared byte-for-byte with the stored value. The first match
                ' is removed from both the tab control and TabPageCol. Exit For matters because
                ' removal shifts the indexes while the loop's upper bound stays fixed.
                If StrComp(tabcMain.TabPages(z).Tag, TabPageCol("" & Folderid & ""), CompareMethod.Binary) = 0 Then
                    tabcMain.TabPages.Remove(tabcMain.TabPages(z))
                    TabPageCol.Remove(Folderid)
                    Exit For
                End If
            Next
            For Each objXtraTabPage In tabcMain.TabPages
                If Not objXtraTabPage.Tag.ToString = "<Task>" And Not objXtraTabPage.Tag.ToString = "Search" And Not objXtraTabPage.Tag.ToString = "<New Tab>" Then
                    bytFolderTabs += 1
                End If
            Next
            ' When no folder tab is left, the last tab is selected and explorer focus is reset. DV
            ' or SV tags move focus to the third root node, LC moves it to the first, and any
            ' other tag keeps the current focus. The tab is then refilled.
            If bytFolderTabs = 0 Then
                objMain.tabcMain.SelectedTabPage = objMain.tabcMain.TabPages(objMain.tabcMain.TabPages.Count - 1)
                setModuleContext("Explorer")
                Select Case trvExplorer.FocusedNode.Tag.ToString
                    Case "DV", "SV"
                        trvExplorer.SetFocusedNode(trvExplorer.Nodes(2))
                    Case "LC"
                        trvExplorer.SetFocusedNode(trvExplorer.Nodes(0))
                End Select
                ' setModuleContext runs again after the focus change, just before FillTabPage
                ' reloads the grid.
                setModuleContext("Explorer")
                FillTabPage()
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' provision to change the theme of the application
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub miAsphalt_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles chkMoneyTwins.ItemClick, chkLilian.ItemClick, chkiMaginary.ItemClick, chkLondonLiqSky.ItemClick, chkCaramel.ItemClick, chkAsphalt.ItemClick, chkLiquidSky.ItemClick, chkCoffee.ItemClick, chkStardust.ItemClick, chkGlassOceans.ItemClick
        Try
            ' Each skin item's Tag carries its numeric skin id and is converted to Int16 for
            ' setSkin. A non-numeric tag throws and is reported only when Show_Error is set.
            setSkin(e.Item.Tag)
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' displays eventviewer
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub miAuditTrail_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miAuditTrail.ItemClick
        Try
            Dim objfrmEventViewer As New frmEventViewer
            ' pnAdminView is made visible before the viewer opens, so this entry shows the admin
            ' panel.
            objfrmEventViewer.pnAdminView.Visible = True
            objfrmEventViewer.ShowDialog()
            objfrmEventViewer.Dispose()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' opens in new tab
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub miOpenInNewTab_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miOpenInNewTab.ItemClick
        Try
            ' blnClickOnGrid picks the handler: True goes to the grid popup's new-tab command,
            ' False to the tree popup's. Both get the same sender and event args.
            If blnClickOnGrid = True Then
                imPopupGV_NewTab_ItemClick(sender, e)
                Exit Sub
            End If
            If blnClickOnGrid = False Then
                miPopupNewTab_ItemClick(sender, e)
            End If

        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' displays profile form
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnProfile_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnProfile.ItemClick
        Try
            ' The search tab is detected by its trimmed caption, not its Tag. Other tabs route by
            ' blnClickOnGrid. blnclprof is True only for the duration of the tree property call.
            If objMain.tabcMain.SelectedTabPage.Text.Trim <> "Search" Then
                If blnClickOnGrid = True Then
                    imPopupGV_Property_ItemClick(sender, e)
                    Exit Sub
                End If
                If blnClickOnGrid = False Then
                    blnclprof = True
                    miPopup_Property_ItemClick(sender, e)
                    blnclprof = False
                    Exit Sub
                End If
            ElseIf objMain.tabcMain.SelectedTabPage.Text.Trim = "Search" Then
                Dim objClsSearch As clsSearch = New clsSearch
                objClsSearch.gvSearch = gvActiveView
                ' A negative FocusedRowHandle means no data row is focused, so nothing is shown.
                If Not objClsSearch.gvSearch.FocusedRowHandle < 0 Then
                    If Not objClsSearch.gvSearch.GetDataRow(objClsSearch.gvSearch.FocusedRowHandle)("Path") Is Nothing Then
                        Dim sourcepath As String
                        Dim strName As String
                        Dim strFolderID As String
                        sourcepath = objClsSearch.gvSearch.GetDataRow(objClsSearch.gvSearch.FocusedRowHandle)("Path")
                        strFolderID = objClsSearch.gvSearch.GetDataRow(objClsSearch.gvSearch.FocusedRowHandle)("PathID")
                        strName = objClsSearch.gvSearch.GetDataRow(objClsSearch.gvSearch.FocusedRowHandle)("Name")
                        ' FileExists gets only the last backslash segment of Path, so "A\B\X7"
                        ' checks "X7". When that check fails, message A202 is shown instead of the
                        ' properties.
                        If objClsSearch.FileExists(sourcepath.ToString.Substring(sourcepath.ToString.LastIndexOf("\") + 1)) Then
                            Dim objclProperty As New clsfolproperties(sourcepath, strFolderID, strName, Nothing, Nothing)
                            objclProperty.folderexists(3)
                            objclProperty = Nothing
                        Else
                            XtraMessageBox.Show(Message("A202"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' invokes scanner
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub imPopupGV_Scan_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles imPopupGV_Scan.ItemClick
        Try
            Dim spath As String
            Dim strPath As String
            Dim strName As String
            spath = gvActiveView.GetFocusedRowCellValue(gvActiveView.Columns("Path"))
            ' For a DR path, the folder id comes from getFolderId. Otherwise the last backslash
            ' segment is the id. GetPath then returns a ">"-separated string, and only the text
            ' after the last ">" becomes the scanner destination, so "Root>Docs" gives "Docs".
            If spath.Substring(0, 2) = "DR" Then
                strPath = getFolderId(spath)
            Else
                strPath = spath.Substring(spath.LastIndexOf("\") + 1)
            End If


            strName = gvActiveView.GetFocusedRowCellValue(gvActiveView.Columns("Name"))
            strPath = GetPath(strPath, strName, 1, Nothing)
            strPath = strPath.Substring(strPath.LastIndexOf(">") + 1)
            ' The scanner receives the grid's original Path value as its source, not the id
            ' derived above.
            Dim objfrmscan As New frmScanner(spath, strPath, False)
            objfrmscan.ShowDialog()
            objfrmscan.Dispose()
            Call FillTabPage()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' invokes popup scanner
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub miPopup_Scan_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miPopup_Scan.ItemClick, miPopupGVB_Scan.ItemClick
        Try
            Try
                Dim strSourcePath As String
                Dim strDestination As String
                ' Column 1 of the focused tree node holds the path and column 0 holds the name.
                ' Both feed the same destination derivation as the grid scan.
                strSourcePath = trvExplorer.FocusedNode(1)
                strDestination = strSourcePath.Substring(strSourcePath.LastIndexOf("\") + 1)
                strDestination = GetPath(strDestination, trvExplorer.FocusedNode(0), 1, Nothing)
                strDestination = strDestination.Substring(strDestination.LastIndexOf(">") + 1)
                Dim objfrmscan As New frmScanner(strSourcePath, strDestination, False)
                objfrmscan.ShowDialog()
                objfrmscan.Dispose()
                Call FillTabPage()
            Catch ex As Exception
                If Show_Error Then
                    MessageBox.Show(ex.ToString)
                End If
            End Try
            ' Focus is returned to preNode after the popup command, whether or not the scan
            ' succeeded.
            trvExplorer.SetFocusedNode(preNode)
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' forms invociation of scanner
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub miScanDocs_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miScanDocs.ItemClick, btnScanner.ItemClick
        Try
            Dim strSourcePath As String
            Dim strDestination As String
            strSourcePath = trvExplorer.FocusedNode(1)
            strDestination = strSourcePath.Substring(strSourcePath.LastIndexOf("\") + 1)
            ' Unlike the popup version, the name passed here is the node's display text for column
            ' 0 rather than its raw value.
            strDestination = GetPath(strDestination, trvExplorer.FocusedNode.GetDisplayText(0), 1, Nothing)
            strDestination = strDestination.Substring(strDestination.LastIndexOf(">") + 1)
            Dim objfrmscan As New frmScanner(strSourcePath, strDestination, False)
            objfrmscan.ShowDialog()
            objfrmscan.Dispose()
            Call FillTabPage()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Export to popup
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub miPopup_SentToFolder_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miPopup_SentToFolder.ItemClick
        Dim objfbd As New FolderBrowserDialog
        Dim dt As New DataTable
        Dim objfrmProgress As frmProgress = Nothing
        Try
            ' A one-row table shape carries the focused node's Path and Name to PasteFolderFile,
            ' which takes a DataRow.
            dt.Columns.Add("Path")
            dt.Columns.Add("Name")
            Dim dr As DataRow = dt.NewRow
            dr("Path") = trvExplorer.FocusedNode(1)
            dr("Name") = trvExplorer.FocusedNode(0)
            Dim hwndOwner As Int32 = Me.Handle.ToInt32
            ' BrowseForFolder returns Nothing when the user cancels. The export then stops and
            ' tree focus goes back to preNode.
            Dim path As String = BrowseForFolder(hwndOwner, strDPETitle, True, False)
            If path Is Nothing Then
                trvExplorer.SetFocusedNode(preNode)
                Exit Sub
            End If
            objfrmProgress = New frmProgress(False)
            objfrmProgress.lblMsg.Text = "Exporting..."
            ' fileCount is zeroed before GetFileCount walks the item's id, and the total it leaves
            ' becomes the progress bar maximum.
            fileCount = 0
            GetFileCount(dr("PATH").ToString.Substring(dr("Path").ToString.LastIndexOf("\") + 1))
            objfrmProgress.pbcFile.Properties.Maximum = fileCount
            objfrmProgress.Show()
            Dim objclsCheckin As New clsCheckinCheckout
            blnChrLimit = False
            ' Only folders (ids starting with FD) are checked for a folder of the same name at the
            ' destination. If one exists, the user is asked with message A177: Yes pastes with the
            ' last argument True, and No skips the export. Files and new folders paste with False.
            If dr("PATH").ToString.Substring(dr("Path").ToString.LastIndexOf("\") + 1).StartsWith("FD") Then
                If IO.Directory.Exists(path & "\" & dr("Name").ToString) Then
                    If XtraMessageBox.Show("Destination path already contains folder """ & dr("Name") & """" & ". " & Message("A177"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        objclsCheckin.PasteFolderFile(dr, path.ToString, False, objfrmProgress, False, True)
                    End If
                Else
                    objclsCheckin.PasteFolderFile(dr, path.ToString, False, objfrmProgress, False, False)
                End If
            Else
                objclsCheckin.PasteFolderFile(dr, path.ToString, False, objfrmProgress, False, False)
            End If
            objclsCheckin = Nothing
            objfrmProgress.Dispose()
            trvExplorer.SetFocusedNode(preNode)
        Catch ex As Exception
            ' The progress form is disposed on the error path too. The null check covers failures
            ' that happen before it was created.
            If Not objfrmProgress Is Nothing Then
                objfrmProgress.Dispose()
            End If
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
            trvExplorer.SetFocusedNode(preNode)
        End Try
    End Sub

#End Region


End Class
