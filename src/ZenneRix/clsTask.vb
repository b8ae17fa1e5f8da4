' Shows the user's tasks in a grid inside a tab page, and drives the main toolbar, a context menu
' and a floating list of attached documents from that grid. The constructor binds the grid to the
' shared dtPersonalTask table and filters it to current or filed tasks, depending on which tree
' node is selected. Draw handlers grey out rows whose status is not "C" and add priority and
' attachment icons. Focus and mouse handlers keep toolbar and menu captions in step with the
' focused row, and sort the table on header clicks. Clicking the file cell fills lbDocuments from
' the container table, and double-clicking an entry opens the file on disk. HitPoint, written by
' the mouse handlers, is read by the click and double-click handlers.
Imports System.Drawing.Drawing2D
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid

Public Class clsTask

#Region "Variables"
    ''' <summary>
    ''' Made the same DataTable object as dtPersonalTask in the constructor, so sorting
    ''' dtTask.DefaultView in gdTask_MouseUp reorders the grid's bound view, the same view that
    ''' carries the row filter.
    ''' </summary>
    Dim dtTask As New DataTable
    ''' <summary>
    ''' Shared command used in turn by the constructor, fillDataSource, gdTask_Click and open. Each
    ''' use sets its own CommandText and parameters before running.
    ''' </summary>
    Dim fbcomTask As New FirebirdSql.Data.Firebird.FbCommand
    Dim fbdrTask As FirebirdSql.Data.Firebird.FbDataReader
    Dim dsTask As DataSet
    ''' <summary>
    ''' Its SelectCommand is fbcomTask, so Fill runs whatever command text fbcomTask holds at that
    ''' moment.
    ''' </summary>
    Dim fbdapTask As New FirebirdSql.Data.Firebird.FbDataAdapter
    ''' <summary>
    ''' br is a SolidBrush whose colour gvTask_CustomDrawCell switches for each title cell. It is
    ''' reused across cells rather than created for each one.
    ''' </summary>
    Dim br As New SolidBrush(Color.Black)
    ''' <summary>
    ''' Row handle that FocusedRowChanged and GotFocus record. CustomDrawCell draws the title of
    ''' this row in white when its status is "C".
    ''' </summary>
    Dim intGridFocusedRow As Integer
    Friend WithEvents gvTask As New DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents gdTask As New DevExpress.XtraGrid.GridControl
    ''' <summary>
    ''' Floating list shown under the clicked file cell. Its items stay parallel by index with the
    ''' documents and docSize lists.
    ''' </summary>
    Friend WithEvents lbDocuments As New DevExpress.XtraEditors.ImageListBoxControl
    Friend WithEvents popupMenu As DevExpress.XtraBars.PopupMenu
    ''' <summary>
    ''' Holds one folder string for each lbDocuments item, in the same order. open() reads it by
    ''' selected index, and every place that clears lbDocuments also clears this list and docSize.
    ''' </summary>
    Dim documents As New ArrayList
    Dim docSize As New ArrayList
    ''' <summary>
    ''' Bottom-left corner of the focused row's file cell, captured while that cell is drawn.
    ''' gdTask_Click uses it as the position of lbDocuments.
    ''' </summary>
    Dim cellLocation As Point = New Point
    Dim imlTaskAttributes As ImageList
    Dim imlTaskActions As ImageList
    Dim tlbMain As Bar
    Dim popupLocation As Point = New Point
    ''' <summary>
    ''' Last mouse position in grid coordinates, set on MouseDown and MouseUp. Click and DoubleClick
    ''' run CalcHitInfo on it because their event args carry no position.
    ''' </summary>
    Dim HitPoint As Point = New Point
    ''' <summary>
    ''' Replaced in the constructor by objMain.imgFolder, so the icons AddDocs adds go into that
    ''' shared list and lbDocuments draws from it.
    ''' </summary>
    Dim folImagelist As New ImageList
    ''' <summary>
    ''' AddDocs looks an icon up only while idx is -1, and resets nidx to idx after each item it
    ''' adds.
    ''' </summary>
    Dim idx As Int16 = -1
    Dim nidx As Int32 = -1
    Dim objmyimg As New clsGetIcon
#End Region

#Region "Public Function"
    ''' <summary>
    ''' initializes a new instance of clsTask
    ''' </summary>
    Public Sub New(ByRef tpTask As DevExpress.XtraTab.XtraTabPage, _
                   ByRef TaskAttributes As System.Windows.Forms.ImageList, _
                   ByRef mainToolBar As Bar, _
                   ByRef TaskActions As System.Windows.Forms.ImageList, _
                   ByRef popupTask As DevExpress.XtraBars.PopupMenu)

        ' Lets pending window messages run before the tab is built.
        Application.DoEvents()
        Dim dsHistFbDA As New DataSet

        Try
            Me.folImagelist = objMain.imgFolder
            ' When the shared image list has fewer than 22 images, IconArray gets one empty entry
            ' per image: one before the loop plus Count-1 from the loop. If IconArray starts
            ' empty, an extension appended later then has the same index as its icon. For example,
            ' with 5 images there are 5 blanks, so the next extension lands at index 5, like its
            ' image. With 0 images one blank is still added.
            If Me.folImagelist.Images.Count < 22 Then
                IconArray.Add("")
                For iCount As Integer = 0 To Me.folImagelist.Images.Count - 2
                    IconArray.Add("")
                Next
            End If
            tpTask.Tag = "<Task>"
            tpTask.Text = "Tasks"
            Me.lbDocuments.ImageList = Me.folImagelist
            ' The grid is read-only and has no filter, group or column menus. Sorting comes only
            ' from the header-click handling in gdTask_MouseUp.
            gvTask.OptionsSelection.EnableAppearanceFocusedCell = False
            gvTask.OptionsBehavior.Editable = False
            gvTask.OptionsCustomization.AllowFilter = False
            gvTask.OptionsCustomization.AllowGroup = False
            gvTask.OptionsView.ShowFilterPanel = False
            gvTask.Appearance.GroupPanel.Font = New Font("Tahoma", 9.75, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
            gvTask.Appearance.GroupPanel.Options.UseFont = True
            gvTask.OptionsSelection.EnableAppearanceHideSelection = True
            gvTask.OptionsView.ColumnAutoWidth = False
            gvTask.OptionsView.ShowIndicator = False
            gvTask.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
            gvTask.OptionsMenu.EnableColumnMenu = False
            gvTask.OptionsMenu.EnableFooterMenu = False
            gvTask.OptionsMenu.EnableGroupPanelMenu = False
            gvTask.OptionsCustomization.AllowColumnMoving = False
            gdTask.MainView = gvTask
            gdTask.Size = New System.Drawing.Size(212, 176)
            gdTask.Dock = DockStyle.Fill
            gdTask.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {gvTask})

            Me.imlTaskActions = TaskActions
            Me.imlTaskAttributes = TaskAttributes
            Me.tlbMain = mainToolBar

            ' The grid and the list share the tab page. BringToFront below keeps the list drawn
            ' over the docked grid.
            tpTask.Controls.Add(gdTask)
            tpTask.Controls.Add(lbDocuments)
            Me.popupMenu = popupTask
            Me.lbDocuments.SelectionMode = SelectionMode.MultiExtended
            Me.lbDocuments.BackColor = Color.FromName("Info")
            Me.lbDocuments.Visible = False
            Me.lbDocuments.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
            Me.lbDocuments.ItemHeight = 16
            Me.lbDocuments.Location = New System.Drawing.Point(10, 26)
            Me.lbDocuments.Name = "lbDocuments"
            Me.lbDocuments.Size = New System.Drawing.Size(200, 75)
            Me.lbDocuments.BringToFront()

            ' The command runs stored procedures on the global fbcon connection. The adapter takes
            ' it as its select command.
            fbcomTask.Connection = fbcon
            fbcomTask.CommandType = CommandType.StoredProcedure
            fbdapTask.SelectCommand = fbcomTask

            ' Binding comes before customizeGridView, because that method and the TASKTITLE lookup
            ' below work on the columns the view has once it is bound to the table.
            Me.gdTask.DataSource = dtPersonalTask

            Me.gvTask.OptionsHint.ShowCellHints = False
            customizeGridView()
            gvTask.Columns("TASKTITLE").OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.False


            ' The first tree node selects current tasks (status not "F"); any other selection
            ' shows filed tasks ("F"). Both filters keep only TASKIDs that start with "TK".
            If objMain.trvTask.Nodes(0).Selected = True Then
                gvTask.GroupPanelText = "Current Tasks"
                dtPersonalTask.DefaultView.RowFilter = "TASKID LIKE 'TK%' AND STATUS<>'F'"
            Else
                gvTask.GroupPanelText = "Filed Tasks"
                dtPersonalTask.DefaultView.RowFilter = "TASKID LIKE 'TK%' AND STATUS='F'"
            End If

            dtTask = dtPersonalTask

        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
            ' Runs whether or not setup failed, leaving the shared command with no parameters.
            fbcomTask.Parameters.Clear()
            dsHistFbDA.Dispose()
        End Try

    End Sub

#End Region


#Region "Private Function"
    ''' <summary>
    ''' Turns off built-in sorting on every column and shows only four of them. Their widths are
    ''' fractions of the grid width: title 74.5%, each date 10%, file 5%. At 212 px the title gets
    ''' CInt(157.94) = 158, each date CInt(21.2) = 21 and the file column CInt(10.6) = 11. All other
    ''' columns are hidden.
    ''' </summary>
    Private Sub customizeGridView()
        Try
            For Each col As DevExpress.XtraGrid.Columns.GridColumn In gvTask.Columns
                col.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.False

                Select Case col.Name
                    Case "colTASKTITLE"
                        col.Caption = "Task Title"
                        col.Visible = True
                        col.Width = CInt(gdTask.Width * 0.745)
                    Case "colCREATIONDATE"
                        col.Caption = "Creation Date"
                        col.Visible = True
                        ' The fixed width is overwritten at once by the fractional width on the
                        ' next line. The same happens for the due date and file columns.
                        col.Width = 100
                        col.Width = CInt(gdTask.Width * 0.1)

                    Case "colDUEDATE"
                        col.Caption = "Due Date"
                        col.Visible = True
                        col.Width = 100
                        col.Width = CInt((gdTask.Width * 0.1))

                    Case "colFILEID"
                        col.Caption = ""
                        col.Visible = True
                        col.Width = 50
                        col.Width = CInt(gdTask.Width * 0.05)

                    Case Else
                        col.Visible = False
                End Select

            Next
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs the stored procedure FILL_PERSONAL_TASKS with no parameters into dtTask. Because dtTask
    ''' is the bound dtPersonalTask, the grid shows the added rows. The panel text is set to
    ''' "Current Tasks" whatever tree node is selected.
    ''' </summary>
    Private Sub fillDataSource()
        Try
            fbcomTask.CommandText = "FILL_PERSONAL_TASKS"
            fbcomTask.Parameters.Clear()
            fbdapTask.Fill(dtTask)
            dtTask.TableName = "Personal"
            gvTask.GroupPanelText = "Current Tasks"
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub
#End Region

#Region "Control Event Handlers"

    Private Sub gvTask_CustomDrawCell(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs) Handles gvTask.CustomDrawCell
        Try
            ' The text rectangle starts 16 px right of the cell, leaving room for a 16 px icon at
            ' the left edge. The default branch below removes the offset again.
            Dim bounds As New RectangleF(e.Bounds.X + 16, e.Bounds.Y, e.Bounds.Width - 16, e.Bounds.Height)
            Dim textFormat As New StringFormat
            textFormat.FormatFlags = StringFormatFlags.NoWrap
            textFormat.Trimming = StringTrimming.EllipsisCharacter
            Dim cellFont As Font

            Select Case e.Column.Name
                Case "colTASKTITLE"

                    cellFont = e.Appearance.Font
                    ' Title text is grey for any status other than "C". A "C" row is drawn white
                    ' when it is the recorded focused row and black otherwise.
                    If gvTask.GetRowCellValue(e.RowHandle, "STATUS") <> "C" Then
                        br.Color = Color.Gray
                    Else
                        If e.RowHandle = Me.intGridFocusedRow Then
                            br.Color = Color.White
                        Else
                            br.Color = Color.Black
                        End If
                    End If
                    ' Custom drawing applies only when the caption is the one customizeGridView
                    ' sets. A high-priority ("H") row gets an icon at the cell's left, and Handled
                    ' stops the grid's default text.
                    If e.Column.Caption = "Task Title" Then
                        If gvTask.GetRowCellValue(e.RowHandle, "PRIORITY") = "H" Then
                            e.Graphics.DrawImage(imlTaskAttributes.Images(0), e.Bounds.X, e.Bounds.Y)
                        End If
                        e.CellValue = ""
                        e.Graphics.DrawString(e.DisplayText, cellFont, br, bounds, textFormat)
                        e.Handled = True
                    End If

                Case "colFILEID"
                    ' A non-null FILEID draws an icon centred horizontally at X + (Width-16)/2.
                    ' For a 48 px cell that is X + 16. A null FILEID leaves the cell to default
                    ' drawing.
                    If gvTask.GetRowCellValue(e.RowHandle, "FILEID") IsNot DBNull.Value Then
                        e.Graphics.DrawImage(imlTaskAttributes.Images(4), e.Bounds.X + CInt((e.Bounds.Width - 16) / 2), e.Bounds.Y)
                        e.Handled = True
                    End If

                    ' Records where the list should open for the focused row. The value is
                    ' refreshed each time that row's file cell is repainted.
                    If e.RowHandle = gvTask.FocusedRowHandle Then
                        Me.cellLocation.X = e.Bounds.X
                        Me.cellLocation.Y = e.Bounds.Bottom
                    End If

                Case Else
                    ' Other columns use the full cell width. Only rows whose status is not "C" are
                    ' custom drawn, in grey; "C" rows keep default drawing.
                    bounds.X = bounds.X - 16
                    bounds.Width = bounds.Width + 16
                    If gvTask.GetRowCellValue(e.RowHandle, "STATUS") <> "C" Then

                        e.Graphics.DrawString(e.DisplayText, e.Appearance.Font, Brushes.Gray, bounds, textFormat)
                        e.Handled = True
                    End If

            End Select
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If

        End Try


    End Sub


    Public Sub gvTask_FocusedRowChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles gvTask.FocusedRowChanged

        Try
            ' Negative handles, such as no row or a group row, leave the toolbar unchanged.
            If gvTask.FocusedRowHandle < 0 Then Exit Sub
            intGridFocusedRow = gvTask.FocusedRowHandle
            ' Toolbar item 3 offers the opposite of the current priority, and item 4 offers the
            ' opposite of the done state. A "D" row disables btnPriority; a "C" row enables both
            ' btnPriority and miPriority. Any other status leaves the toolbar as it was.
            Select Case gvTask.GetRowCellValue(gvTask.FocusedRowHandle, "STATUS").ToString
                Case "D"
                    '---Obtaining the priority in the case status is done---
                    Select Case gvTask.GetRowCellValue(gvTask.FocusedRowHandle, "PRIORITY").ToString
                        Case "H"
                            tlbMain.ItemLinks(3).Item.Glyph = imlTaskActions.Images(6)
                            tlbMain.ItemLinks(3).Item.Caption = "Normal"
                            tlbMain.ItemLinks(3).Item.Hint = "Normal Priority"
                        Case "N"
                            tlbMain.ItemLinks(3).Item.Glyph = imlTaskActions.Images(2)
                            tlbMain.ItemLinks(3).Item.Caption = "High"
                            tlbMain.ItemLinks(3).Item.Hint = "High Priority"
                    End Select
                    tlbMain.ItemLinks(4).Item.Glyph = imlTaskActions.Images(7)
                    tlbMain.ItemLinks(4).Item.Caption = "Pending"
                    tlbMain.ItemLinks(4).Item.Hint = "Mark Pending"
                    objMain.btnPriority.Enabled = False
                Case "C"
                    Select Case gvTask.GetRowCellValue(gvTask.FocusedRowHandle, "PRIORITY").ToString
                        Case "H"
                            tlbMain.ItemLinks(3).Item.Glyph = imlTaskActions.Images(6)
                            tlbMain.ItemLinks(3).Item.Caption = "Normal"
                            tlbMain.ItemLinks(3).Item.Hint = "Normal Priority"
                        Case "N"
                            tlbMain.ItemLinks(3).Item.Glyph = imlTaskActions.Images(2)
                            tlbMain.ItemLinks(3).Item.Caption = "High"
                            tlbMain.ItemLinks(3).Item.Hint = "High Priority"
                    End Select
                    tlbMain.ItemLinks(4).Item.Glyph = imlTaskActions.Images(3)
                    tlbMain.ItemLinks(4).Item.Caption = "Done"
                    tlbMain.ItemLinks(4).Item.Hint = "Mark Done"
                    objMain.btnPriority.Enabled = True
                    objMain.miPriority.Enabled = True
            End Select
            ' Moving to another row closes the document list and empties it and its parallel
            ' lists, so it never shows files from the previous row.
            If lbDocuments.Visible = True Then
                lbDocuments.Visible = False
                lbDocuments.Items.Clear()
                Me.documents.Clear()
                Me.docSize.Clear()
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Handles GotFocus and ColumnFilterChanged. It refreshes glyphs only, and
    ''' captions and hints keep what gvTask_FocusedRowChanged last set.
    ''' </summary>
    Private Sub gvTask_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles gvTask.GotFocus, gvTask.ColumnFilterChanged

        Try
            ' Also refreshes intGridFocusedRow, so CustomDrawCell keeps highlighting the right row
            ' after focus returns.
            If gvTask.FocusedRowHandle < 0 Then Exit Sub
            intGridFocusedRow = gvTask.FocusedRowHandle
            Select Case gvTask.GetRowCellValue(gvTask.FocusedRowHandle, "STATUS").ToString
                Case "D"
                    '---Obtaining the priority in the case status is done---
                    Select Case gvTask.GetRowCellValue(gvTask.FocusedRowHandle, "PRIORITY").ToString
                        Case "H"
                            tlbMain.ItemLinks(3).Item.Glyph = imlTaskActions.Images(6)
                        Case "N"
                            tlbMain.ItemLinks(3).Item.Glyph = imlTaskActions.Images(2)
                    End Select
                    tlbMain.ItemLinks(4).Item.Glyph = imlTaskActions.Images(7)
                Case "C"
                    Select Case gvTask.GetRowCellValue(gvTask.FocusedRowHandle, "PRIORITY").ToString
                        Case "H"
                            tlbMain.ItemLinks(3).Item.Glyph = imlTaskActions.Images(6)
                        Case "N"
                            tlbMain.ItemLinks(3).Item.Glyph = imlTaskActions.Images(2)
                    End Select
                    tlbMain.ItemLinks(4).Item.Glyph = imlTaskActions.Images(3)
            End Select
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub

    Private Sub gdTask_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gdTask.MouseUp

        ' Static flags keep their value between calls. Each column has its own asc/desc toggle,
        ' and clicking one column does not reset the others. Status is always the first sort key.
        Static togPrior As Boolean = True
        Static togDueDate As Boolean = True
        Static togCreationDate As Boolean = True
        If e.Button = MouseButtons.Left Then
            If gvTask.CalcHitInfo(New Point(e.X, e.Y)).InColumn = True Then
                If gvTask.CalcHitInfo(New Point(e.X, e.Y)).Column.Name = "colTASKTITLE" Then
                    ' The first title click sorts by "status,priority,duedate,creationdate". The
                    ' second click sorts priority descending, and the third goes back to
                    ' ascending.
                    If togPrior = True Then
                        dtTask.DefaultView.Sort = "status,priority,duedate,creationdate"
                        togPrior = False
                    Else
                        dtTask.DefaultView.Sort = "status,priority desc,duedate,creationdate"
                        togPrior = True
                    End If
                End If

                If gvTask.CalcHitInfo(New Point(e.X, e.Y)).Column.Name = "colDUEDATE" Then

                    If togDueDate = True Then
                        dtTask.DefaultView.Sort = "status,duedate,priority,creationdate"
                        togDueDate = False
                    Else
                        dtTask.DefaultView.Sort = "status,duedate desc,priority,creationdate"
                        togDueDate = True
                    End If

                End If

                If gvTask.CalcHitInfo(New Point(e.X, e.Y)).Column.Name = "colCREATIONDATE" Then

                    If togCreationDate = True Then
                        dtTask.DefaultView.Sort = "status,creationdate,priority,duedate"
                        togCreationDate = False
                    Else
                        dtTask.DefaultView.Sort = "status,creationdate desc,priority,duedate"
                        togCreationDate = True
                    End If

                End If
            End If
        ElseIf e.Button = MouseButtons.Right And Not (gvTask.CalcHitInfo(New Point(e.X, e.Y)).InColumn = True Or gvTask.CalcHitInfo(New Point(e.X, e.Y)).InGroupPanel = True) Then
            ' Item 3 is captioned with the opposite priority and item 4 with the opposite done
            ' state. Item 3 is disabled for done ("D") tasks.
            If gvTask.CalcHitInfo(New Point(e.X, e.Y)).InRow = True Then
                If gvTask.GetRowCellValue(gvTask.FocusedRowHandle, "PRIORITY") = "H" Then
                    Me.popupMenu.ItemLinks.Item(3).Item.Caption = "Normal Priority"
                Else
                    Me.popupMenu.ItemLinks.Item(3).Item.Caption = "High Priority"
                End If
                If gvTask.GetRowCellValue(gvTask.FocusedRowHandle, "STATUS") = "D" Then
                    Me.popupMenu.ItemLinks.Item(4).Item.Caption = "Mark Pending"
                    Me.popupMenu.ItemLinks.Item(3).Item.Enabled = False
                Else
                    Me.popupMenu.ItemLinks.Item(4).Item.Caption = "Mark Done"
                    Me.popupMenu.ItemLinks.Item(3).Item.Enabled = True
                End If

                ' For current tasks every item is enabled first, so item 3 has to be disabled
                ' again for "D" rows. For filed tasks only miFileTask (captioned "Unfile Task")
                ' and miDeleteTask stay enabled.
                If objMain.trvTask.Nodes(0).Selected = True Then
                    For Each subMenu As BarItemLink In Me.popupMenu.ItemLinks
                        If subMenu.Item.Name = "miFileTask" Then subMenu.Item.Caption = "File Task"
                        subMenu.Item.Enabled = True
                    Next
                    If gvTask.GetRowCellValue(gvTask.FocusedRowHandle, "STATUS") = "D" Then
                        Me.popupMenu.ItemLinks.Item(3).Item.Enabled = False
                    Else
                        Me.popupMenu.ItemLinks.Item(3).Item.Enabled = True
                    End If
                Else
                    For Each subMenu As BarItemLink In popupMenu.ItemLinks
                        subMenu.Item.Enabled = False
                        If subMenu.Item.Name = "miFileTask" Or subMenu.Item.Name = "miDeleteTask" Then
                            subMenu.Item.Enabled = True
                            If subMenu.Item.Name = "miFileTask" Then
                                subMenu.Item.Caption = "Unfile Task"
                            End If
                        End If
                    Next
                End If
                Me.popupMenu.ShowPopup(Control.MousePosition)
            Else
                If objMain.trvTask.Nodes(0).Selected = True Then
                    For Each subMenu As BarItemLink In Me.popupMenu.ItemLinks
                        If subMenu.Item.Name = "miNewTask" Then
                            subMenu.Item.Enabled = True
                        Else
                            If subMenu.Item.Name = "miFileTask" Then subMenu.Item.Caption = "File Task"
                            subMenu.Item.Enabled = False
                        End If
                    Next
                Else
                    For Each subMenu As BarItemLink In Me.popupMenu.ItemLinks
                        If subMenu.Item.Name = "miFileTask" Then subMenu.Item.Caption = "Unfile Task"
                        subMenu.Item.Enabled = False
                    Next
                End If
                Me.popupMenu.ShowPopup(Control.MousePosition)

            End If
        End If

        ' Stores the release point, so later reads of HitPoint match this click.
        Me.HitPoint.X = e.X
        Me.HitPoint.Y = e.Y

    End Sub

    Private Sub gdTask_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles gdTask.DoubleClick
        Try
            ' Closes and reopens the global connection before editing.
            CloseConnection()
            OpenConnection()
            ' Opens the edit dialog only for a hit inside a row outside the file column; the file
            ' column is handled by gdTask_Click. The focused TASKID is stored on objMain, and the
            ' first character of STATUS is passed to EditTask.
            If gvTask.CalcHitInfo(Me.HitPoint).InRow = True AndAlso gvTask.CalcHitInfo(Me.HitPoint).Column.Name <> "colFILEID" Then
                objMain.strTaskId = CType(gvTask.GetRowCellValue(gvTask.FocusedRowHandle, "TASKID"), String)
                Dim objEditTask As New clsTaskManipulation(CStr(gvTask.GetRowCellValue(gvTask.FocusedRowHandle, "TASKID")))
                objEditTask.EditTask(CChar(gvTask.GetRowCellValue(gvTask.FocusedRowHandle, "STATUS")))
                objMain.setFocus()
            End If
            ' Runs whether or not a task was edited.
            optimizeMemory()
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub lbDocuments_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbDocuments.DoubleClick
        Try
            open()
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub gdTask_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles gdTask.Click
        Try
            Dim documentNotFound As Boolean
            ' The list opens only when the file column is focused, the press was inside a row, the
            ' list is not already shown and the row has a FILEID.
            If gvTask.FocusedColumn.Name = "colFILEID" And gvTask.CalcHitInfo(Me.HitPoint).InRow = True And lbDocuments.Visible = False AndAlso gvTask.GetRowCellValue(gvTask.FocusedRowHandle, "FILEID") IsNot DBNull.Value Then

                ' The list is at least 200 px wide. When the column is narrower, the list shifts
                ' left so its right edge lines up with the cell's right edge. For an 11 px column,
                ' X moves by 11-200 = -189.
                If Me.gvTask.FocusedColumn.VisibleWidth <= 200 Then
                    Me.lbDocuments.Width = 200
                    Me.cellLocation.X += (Me.gvTask.FocusedColumn.VisibleWidth - 200)
                Else
                    Me.lbDocuments.Width = Me.gvTask.FocusedColumn.VisibleWidth
                End If

                Me.lbDocuments.Location = Me.cellLocation
                ' FILEID holds comma-separated ids. Each id is looked up in the container table,
                ' with single quotes doubled inside the literal.
                Dim fileids() As String = gvTask.GetRowCellValue(gvTask.FocusedRowHandle, "FILEID").ToString.Split(","c)
                Dim reader As FirebirdSql.Data.Firebird.FbDataReader
                Dim Path As String
                For i As Byte = 0 To fileids.Length - 1

                    Me.fbcomTask.CommandText = "select filename,filesize from container where fileid='" & fileids(i).Replace("'", "''") & "'"
                    Me.fbcomTask.Connection = fbcon
                    reader = fbcomTask.ExecuteReader
                    If reader.Read Then
                        ' The display name is the text after the last backslash of the path
                        ' GetPath returns. The value stored in documents is the text before its
                        ' first ">", so the returned path must contain ">" or Substring throws.
                        Path = GetPath(fileids(i), CStr(reader(0)), 0, Nothing)
                        AddDocs(Path.Substring(Path.LastIndexOf("\") + 1), Path.Substring(0, Path.IndexOf(">")))
                        Me.docSize.Add(reader(1))
                    Else
                        ' Missing ids raise a flag, so one message shows after the loop rather
                        ' than one for each id.
                        documentNotFound = True
                    End If
                    reader.Close()
                Next

                If documentNotFound = True Then
                    XtraMessageBox.Show(Message("A185"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                ' The list stays hidden when none of the ids was found.
                If Me.lbDocuments.ItemCount <> 0 Then
                    Me.lbDocuments.Visible = True
                End If
            End If
            ' A click outside the file column, or outside any row, hides and clears the list.
            ' Clicking the file cell again while the list is open meets neither condition, so the
            ' list stays as it is.
            If gvTask.FocusedColumn.Name <> "colFILEID" Or gvTask.CalcHitInfo(Me.HitPoint).InRow = False Then
                lbDocuments.Visible = False
                lbDocuments.Items.Clear()
                documents.Clear()
                docSize.Clear()
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    Private Sub lbDocuments_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lbDocuments.MouseUp

    End Sub

    Private Sub AddDocs(ByVal Filename As String, ByVal folderId As String)
        Dim Extension As String
        ' The extension includes its dot and comes from the last dot. A name without a dot uses
        ' the literal "Dirgh" as its key.
        If InStr(Filename, ".") > 0 Then
            Extension = Filename.Substring(Filename.LastIndexOf("."))
        Else
            Extension = "Dirgh"
        End If
        If idx = -1 Then
            nidx = IconArray.IndexOf(Extension)
            ' For an extension not seen yet, the default system icon is appended to the shared
            ' image list. A matching item goes into objMain.iconCombo with image index Count-1,
            ' and the extension is appended to IconArray. With the constructor's padding, the
            ' IconArray index then equals the image index.
            If nidx = -1 Then
                Me.folImagelist.Images.Add(objmyimg.GetDefaultIcon(Extension, IconType.select_file, True))
                objMain.iconCombo.Items.AddRange(New DevExpress.XtraEditors.Controls.ImageComboBoxItem() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", CObj(Me.folImagelist.Images.Count - 1), Me.folImagelist.Images.Count - 1)})
                IconArray.Add(Extension)
                nidx = IconArray.IndexOf(Extension)
            End If
        End If
        ' The item's image is the IconArray index found above. documents is appended in the same
        ' step, keeping it parallel to the list items.
        Me.lbDocuments.Items.Add(Filename, nidx)
        nidx = idx
        Me.documents.Add(folderId)
    End Sub

    Private Sub open()
        Dim dt As New DataTable
        Dim row(2) As Object
        Dim ext As String

        Try
            dt.Columns.Add("Name")
            dt.Columns.Add("path")
            dt.Columns.Add("size")

            ' Goes through every selected entry. The file id sent to GET_FILE_INFO is the text
            ' after the last backslash of the documents entry.
            For idx As Int16 = 0 To Me.lbDocuments.SelectedIndices.Count - 1


                Me.fbcomTask.CommandText = "GET_FILE_INFO"
                Me.fbcomTask.CommandType = CommandType.StoredProcedure
                Me.fbcomTask.Connection = fbcon
                Me.fbcomTask.Parameters.Clear()
                Me.fbcomTask.Parameters.Add("@fileid", Me.documents(Me.lbDocuments.SelectedIndices(idx)).ToString.Substring(Me.documents(Me.lbDocuments.SelectedIndices(idx)).ToString.LastIndexOf("\") + 1))
                Dim reader As FirebirdSql.Data.Firebird.FbDataReader = Me.fbcomTask.ExecuteReader
                reader.Read()
                row(0) = reader("filename")
                row(1) = Me.documents(Me.lbDocuments.SelectedIndices(idx))
                row(2) = reader("filesize")
                dt.Rows.Add(row)

                If InStr(CStr(reader("filename")), ".") <> 0 Then
                    ext = reader("filename").ToString.Substring(reader("filename").ToString.LastIndexOf("."))
                Else
                    ext = ""
                End If

                ' The file on disk is strMainPath, a backslash, the documents entry at
                ' SelectedIndex, then the stored extension. If it is missing, a message shows and
                ' the remaining selections are skipped.
                If System.IO.File.Exists(strMainPath & "\" & Me.documents(Me.lbDocuments.SelectedIndex) & ext) = False Then
                    XtraMessageBox.Show(Message("A93"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    reader.Close()
                    Exit Sub
                End If

                If InStr(ext, ".") > 0 Then

                    Dim fileid As String = Me.documents(Me.lbDocuments.SelectedIndex).ToString.Substring(Me.documents(Me.lbDocuments.SelectedIndex).ToString.LastIndexOf("\") + 1)
                    fileid = fileid.Substring(fileid.LastIndexOf("\") + 1)

                    Dim cmd As New FirebirdSql.Data.Firebird.FbCommand("select thumbnail from container where fileid= @fileid", fbcon)
                    cmd.Parameters.Add("@fileid", fileid)

                    Dim obj As Object = cmd.ExecuteScalar
                    ' A file with a thumbnail opens in frmPreviewPdf when useDVPDFView is on.
                    ' Otherwise the file is marked read-only and started with its associated
                    ' program.
                    If obj IsNot DBNull.Value AndAlso useDVPDFView Then
                        Dim objPdf As frmPreviewPdf
                        Try
                            objPdf = New frmPreviewPdf(strMainPath & "\" & Me.documents(Me.lbDocuments.SelectedIndex) & ext.Substring(ext.LastIndexOf(".")), 0, True, False, False)
                            objPdf.ShowDialog()
                        Catch ex As Exception
                            optimizeMemory()
                        End Try
                        objPdf.Dispose()
                    Else
                        System.IO.File.SetAttributes(strMainPath & "\" & Me.documents(Me.lbDocuments.SelectedIndex) & ext, System.IO.FileAttributes.ReadOnly)
                        Try
                            System.Diagnostics.Process.Start(strMainPath & "\" & Me.documents(Me.lbDocuments.SelectedIndex) & ext)
                        Catch exp As Exception
                            ' Only the no-association failure (Mono: "Access denied") falls back to
                            ' the Windows Open With dialog, recognised by its exact message text. Any
                            ' other start failure is dropped without a message.
                            If exp.Message = "No application is associated with the specified file for this operation" OrElse exp.Message = "Access denied" Then
                                Shell("rundll32.exe shell32.dll,OpenAs_RunDLL " + strMainPath & "\" & Me.documents(Me.lbDocuments.SelectedIndex) & ext, AppWinStyle.NormalFocus, True)
                            End If
                        End Try
                    End If
                Else
                    ' Files without an extension go straight to the Windows Open With dialog;
                    ' Shell waits for it to close.
                    System.IO.File.SetAttributes(strMainPath & "\" & Me.documents(Me.lbDocuments.SelectedIndex) & ext, System.IO.FileAttributes.ReadOnly)
                    Shell("rundll32.exe shell32.dll,OpenAs_RunDLL " + strMainPath & "\" & Me.documents(Me.lbDocuments.SelectedIndex) & ext, AppWinStyle.NormalFocus, True)
                End If

                Dim checkOut As New clsExplorer
                ' The 10 characters after the last backslash are used as the file id, so a
                ' documents entry needs at least 10 characters there or Substring throws. When
                ' CheckoutFileCheck returns False, a CheckOut audit event is added and
                ' FILEACCESSEDDATE is set to the server time in MM/dd/yyyy H:mm:ss form.
                If checkOut.CheckoutFileCheck(Me.documents(Me.lbDocuments.SelectedIndex).ToString.Substring(Me.documents(Me.lbDocuments.SelectedIndex).ToString.LastIndexOf("\") + 1, 10)) = False Then

                    AddEvent(Me.documents(Me.lbDocuments.SelectedIndex).ToString.Substring(Me.documents(Me.lbDocuments.SelectedIndex).ToString.LastIndexOf("\") + 1, 10), AuditEvent.CheckOut, Nothing, False)

                    Dim UpdateFA As New FirebirdSql.Data.Firebird.FbCommand
                    UpdateFA.Connection = fbcon
                    UpdateFA.CommandText = "update container set FILEACCESSEDDATE = '" & Format(GetServerDateTime(Nothing), "MM/dd/yyyy H:mm:ss") & "' where FILENAME = @filename AND FILEID = @fileid"
                    UpdateFA.Parameters.Add("@filename", reader("filename"))
                    UpdateFA.Parameters.Add("@fileid", Me.documents(Me.lbDocuments.SelectedIndex).ToString.Substring(Me.documents(Me.lbDocuments.SelectedIndex).ToString.LastIndexOf("\") + 1, 10))
                    UpdateFA.ExecuteNonQuery()
                    UpdateFA.Dispose()
                End If
                checkOut = Nothing
                ' The reader stays open until here, because the update above still reads its
                ' filename column.
                reader.Close()

            Next
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub

    Private Sub gdTask_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gdTask.MouseDown
        Try
            Me.HitPoint.X = e.X
            Me.HitPoint.Y = e.Y
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Fills the group panel with an orange-to-moccasin diagonal gradient. Handled stops the grid's
    ''' default panel background.
    ''' </summary>
    Private Sub gvTask_CustomDrawGroupPanel(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.CustomDrawEventArgs) Handles gvTask.CustomDrawGroupPanel
        Try
            Dim backBrush As Brush = New LinearGradientBrush(e.Bounds, _
                                                        Color.Orange, _
                                                        Color.Moccasin, _
                                                        LinearGradientMode.BackwardDiagonal)
            e.Graphics.FillRectangle(backBrush, e.Bounds)
            e.Handled = True
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub

    Private Sub gvTask_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gvTask.KeyUp

    End Sub

    Private Sub gvTask_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gvTask.KeyDown
        Try
            ' Enter opens the same edit dialog as a double-click, but does not reopen the
            ' connection.
            If e.KeyCode = Keys.Enter Then
                objMain.strTaskId = CType(gvTask.GetRowCellValue(gvTask.FocusedRowHandle, "TASKID"), String)
                Dim objEditTask As New clsTaskManipulation(CStr(gvTask.GetRowCellValue(gvTask.FocusedRowHandle, "TASKID")))
                objEditTask.EditTask(CChar(gvTask.GetRowCellValue(gvTask.FocusedRowHandle, "STATUS")))
                objMain.setFocus()
            ElseIf e.KeyCode = Keys.Delete Then
                ' Delete reads the task from objMain.gvActiveView. A simple yes/no confirmation is
                ' used when the task has no RECURRENCE, the filed-tasks node is selected or the
                ' status is "D". Otherwise frmDeleteRecurrenceTask is shown.
                Dim objDeleteTask As New clsTaskManipulation(CStr(objMain.gvActiveView.GetRowCellValue(objMain.gvActiveView.FocusedRowHandle, "TASKID")))
                If CBool((objMain.gvActiveView.GetRowCellValue(objMain.gvActiveView.FocusedRowHandle, "RECURRENCE") Is DBNull.Value) Or objMain.trvTask.Nodes(1).Selected = True Or objMain.gvActiveView.GetRowCellValue(objMain.gvActiveView.FocusedRowHandle, "STATUS") = "D") Then

                    If XtraMessageBox.Show(Message("A136"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        objDeleteTask.DeleteTask(False)
                    End If

                Else
                    Dim frmDelete As New frmDeleteRecurrenceTask
                    frmDelete.ShowDialog()
                    frmDelete.Dispose()
                End If
                ' When no rows remain, every toolbar item tagged "Task" except btnNewTask is
                ' disabled.
                If objMain.gvActiveView.RowCount = 0 Then
                    For Each BarItemControl As BarItemLink In tlbMain.ItemLinks
                        If (BarItemControl.Item.Tag = "Task" And BarItemControl.Item.Name <> "btnNewTask") Then
                            BarItemControl.Item.Enabled = False
                        End If
                    Next BarItemControl
                End If
                objDeleteTask = Nothing
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If

        Finally
        End Try
    End Sub


#End Region

End Class
