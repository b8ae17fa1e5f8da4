' Loads a folder's subfolders and files from a Firebird database into a DevExpress explorer grid,
' and moves focus in the matching tree. The constructors take the tree, tab page and grid from the
' caller, set up the grid's main view, and seed the shared icon combo from iconList.
' InitDocsDrFFGV runs the FILLFOLDERFILES stored procedure twice, once for folders and once for
' files. It builds one row per item in the table from GridTable, picks or creates an icon for each
' file, then binds the grid. SetTreeFocusbyTabPage only moves focus, while FolderGV also calls
' treeClickEvent; every method shows caught exceptions only when Show_Error is set.
Imports FirebirdSql.Data.Firebird
Imports ZenneRix.SvDialogs
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes

Partial Public Class clsExplorerGridFill
    ''' <summary>
    ''' The constructor replaces this new view with the caller's grid MainView, so all view settings
    ''' land on the shared grid.
    ''' </summary>
    Dim WithEvents gvExplorer As GridView = New GridView ' в гриде
    Dim WithEvents look As RepositoryItemLookUpEdit
    Dim fbadp As FbDataAdapter
    Dim dst As DataSet
    Dim WithEvents gdExplorer As GridControl = New GridControl
    Dim focNode As TreeListNode
    Dim trvExplorer As TreeList = New TreeList
    Dim tpExplorer As DevExpress.XtraTab.XtraTabPage
    Dim blnMouseDown As Boolean = False
    Public blnname As Boolean
    Public blndate As Boolean
    Public blnsize As Boolean

    ''' <summary>
    ''' nidx carries the icon index for the current file row and is reset to idx after each row, so
    ''' every file does its own lookup.
    ''' </summary>
    Dim idx As Short = -1, nidx As Integer = -1

    Dim objmyimg As New clsGetIcon
    Dim IconIdx As Integer
    Dim gvActiveView As GridView
    Dim HitPoint As New Point
    Public bolflg As Boolean

    Public protable As DataTable

    ''' <summary>
    ''' The caller's tree, tab page and grid are kept by reference; focNode records whichever tree
    ''' node is focused at construction time.
    ''' </summary>
    Public Sub New(ByRef tpMain As DevExpress.XtraTab.XtraTabPage, ByRef trvMain As DevExpress.XtraTreeList.TreeList, ByRef gdMain As DevExpress.XtraGrid.GridControl)
        Try
            trvExplorer = trvMain
            tpExplorer = tpMain

            focNode = trvExplorer.FocusedNode
            gdExplorer.ViewCollection.Add(gvExplorer)
            gdExplorer = gdMain
            ' From here on, settings change the main view of the grid passed in, not a private
            ' copy.
            gvExplorer = gdExplorer.MainView
            gvExplorer.FocusRectStyle = DrawFocusRectStyle.None
            gvExplorer.OptionsCustomization.AllowFilter = False
            gvExplorer.OptionsView.ShowIndicator = False
            gvExplorer.OptionsView.ColumnAutoWidth = False
            gvExplorer.RowHeight = 20
            gvExplorer.RowSeparatorHeight = -1
            gvExplorer.OptionsSelection.EnableAppearanceFocusedRow = True
            gvExplorer.OptionsSelection.EnableAppearanceFocusedCell = False
            objMain.imgFolder.TransparentColor = Color.Transparent
            iconList = objMain.imgFolder
            iconList.TransparentColor = Color.Transparent
            objMain.iconCombo.SmallImages = iconList
            iconList.ColorDepth = ColorDepth.Depth32Bit
            ' The 25-item check keeps repeated construction from seeding the combo again once it
            ' already holds the icons.
            If objMain.iconCombo.Items.Count < 25 Then
                ' A blank combo item at index 0 is paired with an empty key in IconArray, so combo
                ' positions and IconArray positions start aligned.
                objMain.iconCombo.Items.AddRange(New Object() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", 0, 0)})
                IconArray.Add("")
                Dim imgIdx As Short

                For imgIdx = 0 To iconList.Images.Count - 2
                    fillIconCollection(imgIdx)
                Next
            End If

        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Public Sub New()

    End Sub

    Public Sub New(ByVal trvMain As DevExpress.XtraTreeList.TreeList)
        Try
            trvExplorer = trvMain
            focNode = trvExplorer.FocusedNode
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    'Routine to set Focus to particular Node
    Public Sub SetTreeFocusbyTabPage(ByVal node As TreeListNode, ByVal strPath As String)
        Try
            node.Expanded = True
            For Each nodeIter As TreeListNode In node.Nodes
                If StrComp(nodeIter.GetDisplayText(0).ToString, strPath) = 0 Then
                    trvExplorer.SetFocusedNode(nodeIter)
                    focNode = trvExplorer.FocusedNode

                    Exit Sub
                End If
                If StrComp(nodeIter.GetDisplayText(1).ToString, strPath) = 0 Then
                    trvExplorer.SetFocusedNode(nodeIter)
                    focNode = trvExplorer.FocusedNode

                    Exit Sub
                End If

            Next
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub

    'Refresh Gridview for Setcion
    Public Sub FolderGV(ByVal node As TreeListNode, ByVal strPath As String)
        Try
            node.Expanded = True
            For Each nodeIter As TreeListNode In node.Nodes
                If StrComp(nodeIter.GetDisplayText(0).ToString, strPath) = 0 Then
                    trvExplorer.SetFocusedNode(nodeIter)
                    focNode = trvExplorer.FocusedNode
                    treeClickEvent()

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
    ''' blnParentNode picks the INTID codes 2 and 4 instead of 1 and 3 for the folder and file
    ''' queries; node.Tag supplies the folder id, so a node without a Tag throws and the grid is
    ''' left unbound.
    ''' </summary>
    Sub InitDocsDrFFGV(ByVal node As TreeListNode, Optional ByVal blnParentNode As Boolean = False)
        Dim dtb As DataRow
        Dim fbcmd As FbCommand = Nothing, fbcmdFiles As FbCommand = Nothing
        Dim fbRdr As FbDataReader = Nothing, fbRdrFiles As FbDataReader = Nothing
        Dim dst As DataSet = New DataSet
        Dim dt As DataTable = Nothing
        Dim strFile As String, strPrimFile As String
        Dim blnCheckOut As Boolean
        Dim strFileExt As String, blnUseSafeIcon As Boolean
        Dim strSize As String
        Dim FileVersion As Short

        Try
            fbcmd = New FbCommand
            With fbcmd
                .CommandText = "FILLFOLDERFILES"
                .CommandType = CommandType.StoredProcedure
                .Connection = fbcon
                If blnParentNode = True Then
                    .Parameters.Add("@INTID", 2)
                Else
                    .Parameters.Add("@INTID", 1)
                End If
                .Parameters.Add("@FFID", node.Tag.ToString)

            End With
            ' This reader stays open while the file reader below runs on the same fbcon, so the
            ' connection has to allow two open readers.
            fbRdr = fbcmd.ExecuteReader

            'Now add Selected Folder Comments to dt table

            protable = proftable()
            fbcmdFiles = New FbCommand
            With fbcmdFiles
                .CommandText = "FILLFOLDERFILES"
                .CommandType = CommandType.StoredProcedure
                .Connection = fbcon
                If blnParentNode = True Then
                    .Parameters.Add("@INTID", 4)
                Else
                    .Parameters.Add("@INTID", 3)
                End If
                .Parameters.Add("@FFID", node.Tag.ToString)

            End With
            fbRdrFiles = fbcmdFiles.ExecuteReader

            dt = GridTable()
            'Added for Upper Level ..
            dtb = dt.NewRow
            dtb(0) = ".."
            dtb(11) = "a"
            dtb(9) = 7
            dtb(14) = DBNull.Value
            dtb(15) = dtb(9)
            dt.Rows.Add(dtb)


            'Candin-Files
            Do While fbRdr.Read()
                dtb = dt.NewRow
                dtb(0) = fbRdr(1)
                dtb(1) = fbRdr(2)
                dtb(3) = fbRdr(4)
                dtb(4) = fbRdr(5)
                dtb(5) = fbRdr(6)
                ' Column 6 is the node's column 1 text, a backslash, and the item id from field 0.
                dtb(6) = node.Item(1) & "\" & fbRdr(0)
                dtb(7) = fbRdr(7)
                ' Folder rows use icon 14 when the tree root's Tag is "SV", and icon 0 otherwise.
                If node.RootNode.Tag = "SV" Then
                    dtb(9) = 14
                Else
                    dtb(9) = 0
                End If
                dtb(11) = "b"
                dtb(10) = 0
                dt.Rows.Add(dtb)
            Loop

            '=============================================
            Do While fbRdrFiles.Read()

                dtb = dt.NewRow
                dtb(0) = fbRdrFiles(1)
                dtb(1) = fbRdrFiles(2)
                strSize = (fbRdrFiles(3)).ToString
                ' Column 12 keeps the raw numeric size. The display text is the size divided by
                ' 1024 and rounded by CInt: for example, 1500 becomes 1 KB and 2560 becomes 2 KB,
                ' since 2.5 rounds to even.
                dtb(12) = Val(fbRdrFiles(3))
                strSize = CStr(CInt(Val(strSize) / 1024)) & " KB"
                ' Sizes that round to zero, such as 0 or 400, are shown as 1 KB.
                If strSize = "0 KB" Then
                    dtb(2) = "1 KB"
                Else
                    dtb(2) = strSize
                End If

                ' A null in fields 4 to 6 leaves that column at its empty default.
                If fbRdrFiles(4) IsNot DBNull.Value Then
                    dtb(3) = fbRdrFiles(4)
                End If
                If fbRdrFiles(5) IsNot DBNull.Value Then
                    dtb(4) = fbRdrFiles(5)
                End If
                If fbRdrFiles(6) IsNot DBNull.Value Then
                    dtb(5) = fbRdrFiles(6)
                End If
                dtb(6) = node.Item(1) & "\" & fbRdrFiles(0)
                dtb(7) = fbRdrFiles(7)
                dtb(11) = "c"
                ' Appending "" turns a DBNull check flag into an empty string.
                dtb(10) = fbRdrFiles("checkflag") & ""

                strFile = fbRdrFiles(0)
                ' LIKE with a trailing % matches every fileid that starts with this id. If there
                ' are no versions, column 8 stays empty; otherwise it gets the highest version
                ' plus one, so a max of 3 gives 4. A max above 32766 overflows the Short and ends
                ' the whole fill in the Catch.
                Dim FileFcmd As New FbCommand("Select max(version) from fileversion where fileid like @FILEID", fbcon)
                FileFcmd.Parameters.Add("@FILEID", strFile & "%")
                If FileFcmd.ExecuteScalar Is DBNull.Value Then
                Else
                    FileVersion = (FileFcmd.ExecuteScalar) + 1
                    dtb(8) = FileVersion
                End If
                blnCheckOut = objmyimg.IsCheckOut(fbRdrFiles(0))
                If idx = -1 Then

                    ' The extension key runs from the last dot to the end, so "report.v2.pdf"
                    ' gives ".pdf"; names without a dot use the key "Dirgh".
                    If (InStr(fbRdrFiles(1), ".")) > 0 Then

                        strPrimFile = fbRdrFiles(1).Substring(fbRdrFiles(1).LastIndexOf("."))
                        strFileExt = fbRdrFiles(1).Substring(fbRdrFiles(1).LastIndexOf("."))
                    Else
                        strPrimFile = "Dirgh"
                        strFileExt = "Dirgh"
                    End If

                    ' Suffixes give each state its own icon key. A checked-out ".pdf" becomes
                    ' ".pdfme", and an unchecked one under an "SV" root becomes ".pdfSafe".
                    blnUseSafeIcon = False
                    If blnCheckOut = True Then
                        strFileExt = strFileExt & "me"
                    Else
                        If node.RootNode.Tag = "SV" Then
                            strFileExt = strFileExt & "Safe"
                        End If
                    End If
                    IconIdx = IconArray.IndexOf(strFileExt)
                    If IconIdx <> -1 Then
                        nidx = IconIdx
                    End If

                    ' When the key is new, the default icon for the extension is fetched with the
                    ' mode for its state. It is appended to iconList, a combo item pointing at the
                    ' new image is added, and the same key is recorded in IconArray. nidx is then
                    ' set to the last IconArray position, which assumes that list and the image
                    ' list grow in step.
                    If nidx = -1 Then


                        If blnCheckOut = True Then
                            iconList.ColorDepth = ColorDepth.Depth32Bit
                            iconList.Images.Add(objmyimg.GetDefaultIcon(strPrimFile, 2, True))
                            IconArray.Add(strPrimFile & "me")
                        Else
                            iconList.ColorDepth = ColorDepth.Depth32Bit
                            If node.RootNode.Tag = "SV" Then
                                iconList.Images.Add(objmyimg.GetDefaultIcon(strPrimFile, 1, True))
                                IconArray.Add(strPrimFile & "Safe")
                            Else
                                iconList.Images.Add(objmyimg.GetDefaultIcon(strPrimFile, IconType.select_file, True))
                                IconArray.Add(strPrimFile)
                            End If
                        End If
                        objMain.iconCombo.SmallImages = iconList
                        objMain.iconCombo.Items.AddRange(New Object() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", iconList.Images.Count - 1, iconList.Images.Count - 1)})
                        nidx = IconArray.Count - 1
                    End If
                End If
                dtb(9) = nidx
                ' Field 10 is copied into both columns 14 and 15.
                dtb(14) = fbRdrFiles(10)
                dtb(15) = fbRdrFiles(10)
                nidx = idx

                dt.Rows.Add(dtb)
            Loop
            '===============================================
            dst.Tables.Add(dt)
            ' Column 9 holds icon indexes and is shown first through the image combo, narrow and
            ' read-only.
            gdExplorer.DataSource = dst.Tables(0)
            gdExplorer.RepositoryItems.Add(objMain.iconCombo)

            gvExplorer = gdExplorer.MainView
            gvExplorer.Columns.Item(9).ColumnEdit = objMain.iconCombo
            gvExplorer.Columns(9).VisibleIndex = 0
            gvExplorer.Columns(9).Width = 3
            gvExplorer.Columns.Item(9).OptionsColumn.AllowEdit = False

            ' Type, Picture and Thumbnail are hidden, and Version is moved to visible position 3;
            ' these names come from GridTable's columns.
            gvExplorer.Columns.Item("Type").VisibleIndex = -1
            gvExplorer.Columns.Item("Version").VisibleIndex = 3
            gvExplorer.Columns.Item("Picture").VisibleIndex = -1
            gvExplorer.Columns.Item("Thumbnail").VisibleIndex = -1

        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
            ' The Finally block runs on success and on failure: it closes both readers, disposes
            ' both commands, and disposes dt and dst once binding has been attempted.
            If fbRdr IsNot Nothing Then fbRdr.Close()
            If fbcmd IsNot Nothing Then fbcmd.Dispose()
            If fbRdrFiles IsNot Nothing Then fbRdrFiles.Close()
            If fbcmdFiles IsNot Nothing Then fbcmdFiles.Dispose()
            If dt IsNot Nothing Then dt.Dispose()
            dst.Dispose()

        End Try

    End Sub

End Class
