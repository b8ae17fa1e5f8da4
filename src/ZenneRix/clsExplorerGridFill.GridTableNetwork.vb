' Fills the explorer grid gdExplorer from three sources: a Firebird stored procedure, a Windows
' Shell folder, and a plain list of network names. It also adds nodes to the explorer tree and
' hides columns chosen in a settings table. Every fill starts from GridTable, whose columns are
' written by position (0 Name, 6 Path, 9 Icon, 11 Tag, 13 Type), so those positions must stay
' fixed. Rows are tagged "a" for the ".." entry, "b" for folders or containers and "c" for files.
' Column 9 holds an icon number that objMain.iconCombo, registered as the column's editor, turns
' into an image, with file icons added on demand through IconArray and iconList.
Partial Public Class clsExplorerGridFill
    ''' <summary>
    ''' Loads the rows returned by the SELECTDRFL stored procedure into a fresh GridTable, binds it
    ''' to gdExplorer, then sets up the icon column and hides columns this view does not fill.
    ''' Failures are caught and shown only when Show_Error is set. Finally closes the reader and
    ''' disposes the table and dataset whether or not loading succeeded.
    ''' </summary>
    Private Sub InitDocsDrFFGV()
        Dim ds As New DataSet
        Dim dtGrdExplorer As DataTable
        Dim fbrdr As FirebirdSql.Data.Firebird.FbDataReader
        Dim drow As DataRow
        Try
            Dim fbCmd As New FirebirdSql.Data.Firebird.FbCommand
            With fbCmd
                .CommandText = "SELECTDRFL"
                .CommandType = CommandType.StoredProcedure
                .Connection = fbcon
                ' The INTID argument depends only on the focused node's root: a root tagged "SV"
                ' passes 6, and any other root passes 4. FLID is always 0.
                If objMain.trvExplorer.FocusedNode.RootNode.Tag = "SV" Then
                    .Parameters.Add("@INTID", 6)
                Else
                    .Parameters.Add("@INTID", 4)
                End If

                .Parameters.Add("@FLID", 0)
            End With
            fbrdr = fbCmd.ExecuteReader()
            dtGrdExplorer = GridTable()
            ' Reader columns are taken by position: 1 becomes Name, 0 Path, 4 Description, 5
            ' Created Date, 7 Modified Date and 6 Accessed Date, while Iconid is read by name.
            ' Null values are skipped, so those cells stay DBNull.
            While fbrdr.Read()
                drow = dtGrdExplorer.NewRow
                drow(0) = fbrdr.Item(1)
                drow(6) = fbrdr.Item(0)
                drow(9) = fbrdr.Item("Iconid")
                drow(1) = fbrdr.Item(4)
                If fbrdr.Item(5) IsNot DBNull.Value Then
                    drow(3) = fbrdr.Item(5)
                End If
                If fbrdr.Item(7) IsNot DBNull.Value Then
                    drow(4) = fbrdr.Item(7)
                End If
                If fbrdr.Item(6) IsNot DBNull.Value Then
                    drow(5) = fbrdr.Item(6)
                End If
                ' Every stored-procedure row is tagged "b" with an empty Check Out, and Picture
                ' copies the icon id, so both columns hold the same number.
                drow(11) = "b"
                drow(10) = ""
                drow(14) = DBNull.Value
                drow(15) = drow(9)
                dtGrdExplorer.Rows.Add(drow)
            End While
            ds.Tables.Add(dtGrdExplorer)
            Me.gdExplorer.DataSource = ds.Tables(0)
            ' iconCombo is registered as a repository item and as column 9's editor, which lets
            ' the grid draw the stored icon number as an image. The column is then moved to the
            ' first visible slot, made narrow and made read-only.
            Me.gdExplorer.RepositoryItems.Add(objMain.iconCombo)
            gvExplorer = Me.gdExplorer.MainView
            Me.gvExplorer.Columns(9).ColumnEdit = objMain.iconCombo
            Me.gvExplorer.Columns(9).VisibleIndex = 0
            Me.gvExplorer.Columns("Version").VisibleIndex = -1
            Me.gvExplorer.Columns(9).Width = 3
            Me.gvExplorer.Columns(9).OptionsColumn.AllowEdit = False
            Me.gvExplorer.Columns("Picture").VisibleIndex = -1
            Me.gvExplorer.Columns("Thumbnail").VisibleIndex = -1
            Me.gvExplorer.Columns("Type").VisibleIndex = -1
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        Finally
            If fbrdr IsNot Nothing Then
                fbrdr.Close()
            End If
            If dtGrdExplorer IsNot Nothing Then
                dtGrdExplorer.Dispose()
            End If
            ds.Dispose()
        End Try


    End Sub
    ''' <summary>
    ''' Builds the empty sixteen-column table used by every fill in this class; aryColumn(15) has
    ''' slots 0 to 15. Callers write cells by index, so this order is a contract, for example index
    ''' 9 is Icon and 11 is Tag. If building fails, the error is shown under Show_Error and the
    ''' function returns Nothing.
    ''' </summary>
    Private Function GridTable()
        Try
            Dim dtGrdExplorer As New DataTable
            Dim aryColumn(15) As DataColumn

            aryColumn(0) = New DataColumn("Name", System.Type.GetType("System.String"))
            aryColumn(1) = New DataColumn("Description", System.Type.GetType("System.String"))
            aryColumn(2) = New DataColumn("Size1", System.Type.GetType("System.String"))
            aryColumn(3) = New DataColumn("Created Date", System.Type.GetType("System.DateTime"))
            aryColumn(4) = New DataColumn("Modified Date", System.Type.GetType("System.DateTime"))
            aryColumn(5) = New DataColumn("Accessed Date", System.Type.GetType("System.DateTime"))
            aryColumn(6) = New DataColumn("Path", System.Type.GetType("System.String"))
            aryColumn(7) = New DataColumn("Auditflag", System.Type.GetType("System.String"))
            aryColumn(8) = New DataColumn("Version", System.Type.GetType("System.String"))
            aryColumn(9) = New DataColumn("Icon", System.Type.GetType("System.Object"))
            aryColumn(10) = New DataColumn("Check Out", System.Type.GetType("System.String"))
            aryColumn(11) = New DataColumn("Tag", System.Type.GetType("System.String"))
            aryColumn(12) = New DataColumn("Size", System.Type.GetType("System.Double"))
            aryColumn(13) = New DataColumn("Type", System.Type.GetType("System.String"))
            aryColumn(14) = New DataColumn("Thumbnail", System.Type.GetType("System.Object"))
            aryColumn(15) = New DataColumn("Picture", System.Type.GetType("System.Object"))
            dtGrdExplorer.Columns.AddRange(aryColumn)
            Return dtGrdExplorer
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function
    ''' <summary>
    ''' Appends one child under the focused tree node for the record named by strMaxTag and focuses
    ''' it. The prefix of SelectNode's tag picks the query. "DV" looks the record up by folderheader
    ''' and reads the image index from the drawer table; anything else looks it up by folderid and
    ''' uses image 1. A tag shorter than two characters makes Substring throw, which the inner Catch
    ''' handles.
    ''' </summary>
    Public Sub AddRefresh(ByVal SelectNode As DevExpress.XtraTreeList.Nodes.TreeListNode)
        Dim FbCmd As FirebirdSql.Data.Firebird.FbCommand
        Dim FbCmdn As FirebirdSql.Data.Firebird.FbCommand
        Dim idx As Int16
        Dim newnode As DevExpress.XtraTreeList.Nodes.TreeListNode
        Dim fbrdr As FirebirdSql.Data.Firebird.FbDataReader
        Try
            Try
                ' Only a childless SelectNode is expanded here; a node that already has children
                ' keeps its current expanded state.
                If SelectNode.FirstNode Is Nothing Then
                    SelectNode.Expanded = True
                End If
                newnode = trvExplorer.FocusedNode
                If SelectNode.Tag.ToString.Substring(0, 2) = "DV" Then
                    FbCmd = New FirebirdSql.Data.Firebird.FbCommand("Select * from folderstructure where folderheader=@TAG", fbcon)
                    FbCmd.Parameters.Add("@TAG", strMaxTag)
                    FbCmdn = New FirebirdSql.Data.Firebird.FbCommand("Select iconid from drawer where drawerid=@TAG", fbcon)
                    FbCmdn.Parameters.Add("@TAG", strMaxTag)
                    idx = FbCmdn.ExecuteScalar

                Else
                    FbCmd = New FirebirdSql.Data.Firebird.FbCommand("Select * from folderstructure where folderid=@TAG", fbcon)
                    FbCmd.Parameters.Add("@TAG", strMaxTag)
                    idx = 1

                End If
                fbrdr = FbCmd.ExecuteReader
                ' Only the first matching row is used; when nothing matches, no node is added and
                ' focus does not move.
                If fbrdr.Read = True Then
                    newnode = trvExplorer.AppendNode(New Object() {fbrdr.Item("Foldername")}, newnode.Id, -1, idx, idx)
                    newnode.Tag = strMaxTag
                    newnode.HasChildren = False
                    ' Column 1 of the node holds a backslash path of folder ids. A tag beginning
                    ' "DR" starts a new path with just its Folderid; any other tag appends its id
                    ' to the focused node's path, e.g. "12\40" plus Folderid 57 gives "12\40\57".
                    ' The focused node is still the parent here because focus moves only
                    ' afterwards.
                    If strMaxTag.Substring(0, 2) = "DR" Then
                        newnode.Item(1) = fbrdr.Item("Folderid")
                    Else
                        newnode.Item(1) = trvExplorer.FocusedNode.Item(1) & "\" & fbrdr.Item("Folderid")
                    End If
                    trvExplorer.SetFocusedNode(newnode)
                End If

            Catch ex As Exception
                If Show_Error Then
                    MessageBox.Show(ex.ToString)
                End If


            Finally
                ' The nested Try lets this Finally close the reader and dispose both commands, and
                ' anything thrown during that cleanup reaches the outer Catch.
                If fbrdr IsNot Nothing Then
                    fbrdr.Close()
                End If
                If FbCmd IsNot Nothing Then
                    FbCmd.Dispose()
                End If
                If FbCmdn IsNot Nothing Then
                    FbCmdn.Dispose()
                End If
            End Try
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Adds one combo item whose value and image index are both i + 1. It also pushes an empty
    ''' placeholder onto IconArray, so IconArray grows by one entry alongside the combo.
    ''' </summary>
    Private Sub fillIconCollection(ByVal i As Int16)
        Try
            objMain.iconCombo.Items.AddRange(New DevExpress.XtraEditors.Controls.ImageComboBoxItem() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", i + 1, _
                        i + 1)})
            IconArray.Add("")

        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Lists a Windows Shell folder in the grid: at tree level 1 the Network special folder, and
    ''' deeper the given path. It writes a ".." row, then every subfolder, then every file in a
    ''' second pass over the same items, so folders are always added before files. Both passes skip
    ''' items whose Path contains "::".
    ''' </summary>
    Private Sub MyNetworkPlace(ByVal path As String)

        Dim network As Shell32.ShellClass = New Shell32.ShellClass
        Dim dslistview As New DataSet
        Dim dtlistview As DataTable
        Dim item As Shell32.FolderItem
        Dim drnet As DataRow
        Dim strNetSize As String
        Dim blnModifyDate As Boolean = False
        Try
            dtlistview = GridTable()
            Dim folder As Shell32.Folder
            If trvExplorer.FocusedNode.Level = 1 Then
                folder = network.NameSpace(Shell32.ShellSpecialFolderConstants.ssfNETWORK)
            Else
                folder = network.NameSpace(path)
            End If
            ' When the shell cannot open the folder, the user is warned and focus steps back to
            ' the parent node. preNode is set to match, and treeClickEvent reloads the view for
            ' that parent before returning.
            If folder Is Nothing Then
                DevExpress.XtraEditors.XtraMessageBox.Show(Message("A78") & "'" & trvExplorer.FocusedNode.Item(1) & "'.", _
                                           strDPETitle, MessageBoxButtons.OK, _
                                           MessageBoxIcon.Warning)
                dtlistview.Dispose()
                trvExplorer.FocusedNode = trvExplorer.FocusedNode.ParentNode
                objMain.preNode = trvExplorer.FocusedNode
                treeClickEvent()
                Exit Sub
            End If

            ' The ".." row has Tag "a" and icon 7, and its Picture holds that same number rather
            ' than an image.
            drnet = dtlistview.NewRow

            drnet(0) = ".."
            drnet(11) = "a"
            drnet(9) = 7
            drnet("Picture") = drnet(9)
            drnet("Thumbnail") = DBNull.Value
            dtlistview.Rows.Add(drnet)
            For Each item In folder.Items
                If item.IsFolder AndAlso InStr(item.Path, "::", CompareMethod.Text) = 0 Then
                    drnet = dtlistview.NewRow
                    drnet(0) = item.Name
                    drnet(6) = item.Path
                    drnet("Tag") = "b"
                    ' Folder icon and picture are chosen by the item's name first, then by the
                    ' focused node's depth. At level 2 the focused node's own name is checked for
                    ' "Computers Near Me", and below that its parent's name. Only folders outside
                    ' that branch get a modified date and type, which also sets blnModifyDate.
                    If item.Name = "Computers Near Me" Then
                        drnet(9) = 11
                        drnet("Picture") = objMain.imglstThumbnail.Images(7)
                        drnet("Thumbnail") = DBNull.Value
                    ElseIf item.Name = "Entire Network" Then
                        drnet(9) = 8
                        drnet("Picture") = objMain.imglstThumbnail.Images(4)
                        drnet("Thumbnail") = DBNull.Value
                    ElseIf trvExplorer.FocusedNode.Level = 1 Then
                        drnet(9) = 16
                        drnet("Picture") = objMain.imglstThumbnail.Images(5)
                        drnet("Thumbnail") = DBNull.Value
                    ElseIf trvExplorer.FocusedNode.Level = 2 Then
                        If trvExplorer.FocusedNode(0) = "Computers Near Me" Then
                            drnet(9) = 5
                            drnet("Picture") = objMain.imglstThumbnail.Images(8)
                            drnet("Thumbnail") = DBNull.Value
                        Else
                            drnet("Modified Date") = item.ModifyDate
                            drnet(9) = 0
                            drnet("Picture") = objMain.imglstThumbnail.Images(2)
                            drnet("Thumbnail") = DBNull.Value
                            drnet(13) = item.Type
                            blnModifyDate = True
                        End If

                    ElseIf trvExplorer.FocusedNode.Level >= 3 Then
                        If trvExplorer.FocusedNode.ParentNode(0) = "Computers Near Me" Then
                            drnet(9) = 16
                            drnet("Picture") = objMain.imglstThumbnail.Images(5)
                            drnet("Thumbnail") = DBNull.Value
                        Else
                            drnet("Modified Date") = item.ModifyDate
                            drnet(9) = 0
                            drnet("Picture") = objMain.imglstThumbnail.Images(2)
                            drnet("Thumbnail") = DBNull.Value
                            drnet(13) = item.Type
                            blnModifyDate = True
                        End If
                    End If

                    objMain.iconCombo.SmallImages = iconList
                    dtlistview.Rows.Add(drnet)

                End If


            Next
            For Each item In folder.Items
                If Not item.IsFolder AndAlso InStr(item.Path, "::", CompareMethod.Text) = 0 Then
                    Dim exten As String
                    drnet = dtlistview.NewRow
                    drnet(0) = item.Name
                    drnet(6) = item.Path
                    drnet("Tag") = "c"
                    drnet("Picture") = DBNull.Value
                    drnet("Thumbnail") = DBNull.Value
                    ' Only a "." after the last "\" counts. The
                    ' extension is taken from the last "." onward; for example, "report.pdf" gives
                    ' ".pdf". File names with no dot all share the key "Dirgh" and so share one icon.
                    If item.Path.LastIndexOf(".") > item.Path.LastIndexOf("\") Then
                        exten = item.Path.Substring(item.Path.LastIndexOf("."))
                    Else
                        exten = "Dirgh"
                    End If
                    ' When idx is -1, each extension is looked up in IconArray. An unseen one gets
                    ' its default icon appended to iconList, its key appended to IconArray and a
                    ' combo item mapping value Count-1 to image Count-1. For files a.pdf and
                    ' b.pdf, the first adds ".pdf" and the second finds it, so both rows share one
                    ' icon. The stored IconArray position matches the image index only while
                    ' IconArray and iconList.Images have grown in step.
                    If idx = -1 Then
                        nidx = IconArray.IndexOf(exten)
                        If nidx = -1 Then
                            iconList.Images.Add(objmyimg.GetDefaultIcon(exten, IconType.select_file, True))
                            iconList.ColorDepth = ColorDepth.Depth32Bit
                            objMain.iconCombo.SmallImages = iconList

                            IconArray.Add(exten)
                            objMain.iconCombo.Items.AddRange(New DevExpress.XtraEditors.Controls.ImageComboBoxItem() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", iconList.Images.Count - 1, _
                                       iconList.Images.Count - 1)})
                            nidx = IconArray.IndexOf(exten)
                        End If
                    End If
                    drnet(9) = nidx
                    ' nidx is reset to idx after each file. So when idx is not -1, the lookup
                    ' above is skipped and every file after the first gets idx as its icon.
                    nidx = idx


                    objMain.iconCombo.SmallImages = iconList
                    blnModifyDate = True

                    drnet(13) = item.Type
                    drnet("Modified Date") = item.ModifyDate
                    ' Size1 shows whole kilobytes: Val reads the size and divides it by 1024, and
                    ' CInt rounds halves to even, so 1536 bytes gives "2 KB" and 2560 also gives
                    ' "2 KB". Anything of 512 bytes or less, empty files included, rounds to "0
                    ' KB" and is shown as "1 KB". The raw value goes into the numeric Size column.
                    strNetSize = item.Size
                    strNetSize = CInt(Val(strNetSize) / 1024).ToString & " KB"
                    If strNetSize = "0 KB" Then
                        drnet(2) = "1 KB"
                    Else
                        drnet(2) = strNetSize
                    End If

                    drnet("Size") = item.Size
                    dtlistview.Rows.Add(drnet)
                End If
            Next
            dslistview.Tables.Add(dtlistview)
            Me.gdExplorer.RepositoryItems.Add(objMain.iconCombo)
            gdExplorer.DataSource = dslistview.Tables(0)
            Me.gvExplorer.Columns(9).ColumnEdit = objMain.iconCombo
            Me.gvExplorer.Columns(9).VisibleIndex = 0

            Me.gvExplorer.Columns(9).Width = 3
            Me.gvExplorer.Columns(9).OptionsColumn.AllowEdit = False
            ' Size1, Type and Modified Date are shown at positions 2 to 4 only when at least one
            ' folder or file row filled them; otherwise they are hidden.
            If blnModifyDate Then
                blnModifyDate = False
                gvExplorer.Columns("Size1").VisibleIndex = 3
                gvExplorer.Columns("Type").VisibleIndex = 2
                gvExplorer.Columns("Modified Date").VisibleIndex = 4
            Else
                Me.gvExplorer.Columns("Modified Date").VisibleIndex = -1
                Me.gvExplorer.Columns("Size1").VisibleIndex = -1
                Me.gvExplorer.Columns("Type").VisibleIndex = -1
            End If
            Me.gvExplorer.Columns("Description").VisibleIndex = -1
            Me.gvExplorer.Columns("Accessed Date").VisibleIndex = -1
            Me.gvExplorer.Columns("Version").VisibleIndex = -1
            Me.gvExplorer.Columns("Check Out").VisibleIndex = -1
            Me.gvExplorer.Columns("Created Date").VisibleIndex = -1
            Me.gvExplorer.Columns("Picture").VisibleIndex = -1
            Me.gvExplorer.Columns("Thumbnail").VisibleIndex = -1
            ' Widths split the grid width less 20: for a 520-wide grid, the 500 left gives Name
            ' 150, Size1 50, Type 100 and Modified Date 100.
            Me.gvExplorer.Columns("Name").Width = ((Me.gdExplorer.Width - 20) * 0.3)
            Me.gvExplorer.Columns("Size1").Width = ((Me.gdExplorer.Width - 20) * 0.1)
            Me.gvExplorer.Columns("Type").Width = ((Me.gdExplorer.Width - 20) * 0.2)
            Me.gvExplorer.Columns("Modified Date").Width = ((Me.gdExplorer.Width - 20) * 0.2)

        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Lists plain network names from grdList behind a ".." row tagged "a", tagging every added
    ''' entry "b" and turning on multiple selection. With blnChild set, only names without "\\" are
    ''' kept and all get icon 11. Otherwise every name is kept, "Microsoft Windows Network" gets
    ''' icon 9 and the rest get 5.
    ''' </summary>
    Private Sub MyNetworkPlace(ByRef grdList As ArrayList, Optional ByVal blnChild As Boolean = False)
        Dim network As Shell32.ShellClass = New Shell32.ShellClass
        Dim dslistview As New DataSet
        Dim dtlistview As DataTable
        Dim drnet As DataRow
        Dim strNet As String
        Try
            dtlistview = GridTable()
            drnet = dtlistview.NewRow
            drnet(0) = ".."
            drnet(11) = "a"
            drnet(9) = 7
            drnet("Thumbnail") = DBNull.Value
            drnet("Picture") = drnet(9)
            dtlistview.Rows.Add(drnet)
            For Each strNet In grdList
                If blnChild Then
                    If InStr(strNet, "\\", CompareMethod.Text) = 0 Then
                        drnet = dtlistview.NewRow
                        drnet(0) = strNet
                        drnet(6) = strNet
                        objMain.iconCombo.SmallImages = iconList
                        drnet(9) = 11
                        drnet(11) = "b"
                        dtlistview.Rows.Add(drnet)
                    End If
                Else
                    drnet = dtlistview.NewRow
                    drnet(0) = strNet
                    drnet(6) = strNet
                    objMain.iconCombo.SmallImages = iconList
                    If strNet = "Microsoft Windows Network" Then
                        drnet(9) = 9
                    Else
                        drnet(9) = 5
                    End If

                    drnet(11) = "b"
                    dtlistview.Rows.Add(drnet)
                End If
            Next
            dslistview.Tables.Add(dtlistview)
            Me.gdExplorer.RepositoryItems.Add(objMain.iconCombo)
            gdExplorer.DataSource = dslistview.Tables(0)
            Me.gvExplorer.Columns(9).ColumnEdit = objMain.iconCombo
            Me.gvExplorer.Columns(9).VisibleIndex = 0

            Me.gvExplorer.Columns(9).Width = 3
            Me.gvExplorer.Columns(9).OptionsColumn.AllowEdit = False
            Me.gvExplorer.OptionsSelection.MultiSelect = True
            Me.gvExplorer.Columns("Version").VisibleIndex = -1
            Me.gvExplorer.Columns("Check Out").VisibleIndex = -1
            Me.gvExplorer.Columns("Created Date").VisibleIndex = -1
            Me.gvExplorer.Columns("Accessed Date").VisibleIndex = -1
            Me.gvExplorer.Columns("Modified Date").VisibleIndex = -1
            Me.gvExplorer.Columns("Size1").VisibleIndex = -1
            Me.gvExplorer.Columns("Description").VisibleIndex = -1
            Me.gvExplorer.Columns("Picture").VisibleIndex = -1
            Me.gvExplorer.Columns("Thumbnail").VisibleIndex = -1
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Hides grid columns according to the selcolumn table: a flag equal to "0" hides the matching
    ''' column of gvActiveView. Any other value leaves the column as it is, so this only hides and
    ''' never re-shows. With several rows, a "0" in any of them hides the column. Field names differ
    ''' from the captions, e.g. CreatedDate maps to "Created Date" and Versionno to "Version".
    ''' </summary>
    Private Sub selcol()
        Try
            Dim FbcmdSelcol As New FirebirdSql.Data.Firebird.FbCommand("Select * from selcolumn ", fbcon)
            Dim drselcol As FirebirdSql.Data.Firebird.FbDataReader = FbcmdSelcol.ExecuteReader()
            While drselcol.Read
                If drselcol("Description") = "0" Then
                    gvActiveView.Columns("Description").VisibleIndex = -1
                End If
                If drselcol("Size1") = "0" Then
                    gvActiveView.Columns("Size1").VisibleIndex = -1
                End If
                If drselcol("CreatedDate") = "0" Then
                    gvActiveView.Columns("Created Date").VisibleIndex = -1
                End If
                If drselcol("AccessedDate") = "0" Then
                    gvActiveView.Columns("Accessed Date").VisibleIndex = -1
                End If
                If drselcol("ModifiedDate") = "0" Then
                    gvActiveView.Columns("Modified Date").VisibleIndex = -1
                End If
                If drselcol("Versionno") = "0" Then
                    gvActiveView.Columns("Version").VisibleIndex = -1
                End If
            End While
            drselcol.Close()
            FbcmdSelcol.Dispose()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

End Class
