' Builds and drives one search-results tab: a DevExpress grid bound to a results DataTable, with
' mouse, keyboard and popup-menu handlers that open, delete, check out, check in, export, email
' and burn the listed items against the Firebird connection fbcon. Each row names its item by the
' last backslash segment of Path. An "FL" prefix marks a file and "FD" a folder, and a
' 10-character ID is looked up in CONTAINER while a 15-character one is looked up in FILEVERSION.
' Selection and focus changes fill the row's PathID, the path label over the group panel, and
' objMain's profile and preview panels. The popup items are shared with every other search tab, so
' each instance remembers its tab index and its menu handlers act only while that tab is selected.
' After any change of checkout state, Change_Icon recomputes the Icon column and the grid is
' refreshed.
Imports DevelopDotNet.Compression
Imports FirebirdSql.Data.Firebird
Imports System.Reflection
Imports System.IO
Imports System.Drawing.Printing
Imports DevExpress.XtraGrid
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports System.Data
Imports DevExpress.XtraGrid.Views
Imports System.Runtime.InteropServices
Imports System.Drawing

''' <summary>
''' Handlers are attached through WithEvents fields, and some of those fields point at objMain's
''' shared menu items. Those items therefore hold delegates to this instance, and it keeps reacting
''' to them for as long as they are wired.
''' </summary>
Public Class clsSearch
#Region "Public"
    ''' <summary>
    ''' The grid's only view. The constructor also hands it to objMain.gvActiveView, and every
    ''' handler reads rows, selection and focus through it.
    ''' </summary>
    Public WithEvents gvSearch As New DevExpress.XtraGrid.Views.Grid.GridView
    ''' <summary>
    ''' Created here and docked into the tab page by the constructor. Its DataSource is this tab's
    ''' own results table, which Change_Icon and the header-click sort read back directly.
    ''' </summary>
    Private WithEvents gdSearch As New DevExpress.XtraGrid.GridControl
    ''' <summary>
    ''' Label laid over the group panel that shows "Melranex\" followed by the selected item's
    ''' path.
    ''' </summary>
    Public lblSearchCond As New Label
    Private blnOpenFile As Boolean
    Private WithEvents popSr As DevExpress.XtraBars.PopupMenu
    ''' <summary>
    ''' Methods that loop use their own local idx, so this field keeps its initial -1. Change_Icon
    ''' copies it into nidx to clear the cached icon index after each file row.
    ''' </summary>
    Private idx As Short = -1
    ''' <summary>
    ''' Icon index that Change_Icon carries through the work for one file row. -1 means the current
    ''' icon key has no image yet and one must be built.
    ''' </summary>
    Private nidx As Integer = -1
    ''' <summary>
    ''' Supplies Change_Icon with per-file checkout answers (any user, or the current one) and with
    ''' default icons for an extension.
    ''' </summary>
    Private objmyimg As New clsGetIcon
    ''' <summary>
    ''' Progress form for the email export. It is a field so that the code after that handler's Try
    ''' block can close and dispose it once the Finally has run.
    ''' </summary>
    Private frmScroll As frmProgress
    Private Filepath As String
    Private dtTable As DataTable
    ''' <summary>
    ''' Cleared when a left press lands outside any row, and set again by a press on a row and by
    ''' every release on the grid.
    ''' </summary>
    Private blnDragDrop As Boolean = True
    ''' <summary>
    ''' Last mouse position recorded by MouseDown, MouseUp and MouseMove. DoubleClick and Click
    ''' hit-test this point, not the live cursor. Enter, which gvSearch_KeyDown routes to
    ''' DoubleClick, therefore opens a row only when the mouse was last over one.
    ''' </summary>
    Private HitPoint As New System.Drawing.Point
    ' The last row toggled by the drag-select; a new press starts it at the pressed row.
    Private rowindex As Short
    ''' <summary>
    ''' Direction toggles for the header-click sort in gdSearch_MouseUp. True means the next click
    ''' sorts ascending. All three are set together, so they share one alternation across the Name,
    ''' Modified and Size headers.
    ''' </summary>
    Private blnname As Boolean
    Private blndate As Boolean
    Private blnsize As Boolean
    ''' <summary>
    ''' Hit information from the last left press. It is Nothing when that press did not land on a
    ''' data row.
    ''' </summary>
    Private hitInfo As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo = Nothing
    Public PathArray As New ArrayList
    ''' <summary>
    ''' Index of the tab page that was selected when this instance was built. Because the menu items
    ''' below are shared by all search tabs, each handler compares this value with
    ''' objMain.tabcMain.SelectedTabPageIndex and acts only on a match.
    ''' </summary>
    Private intSelTagPage As Short
    ''' <summary>
    ''' These point at objMain's popup items and are set in SetPopupMen. Assigning a WithEvents
    ''' field is what attaches this instance's Handles methods to the item.
    ''' </summary>
    Friend WithEvents miOpen As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miDel As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miProp As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miCheckout As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miCheckin As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miFolder As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miEmail As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miBurn As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents miSend As DevExpress.XtraBars.BarSubItem
    Friend WithEvents miUndoCheckout As DevExpress.XtraBars.BarButtonItem

#End Region

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Places the grid on tpSearch and binds it to a fresh results table. The instance's tab index
    ''' is read from the tab control's SelectedTabPageIndex, not from tpSearch itself, so tpSearch
    ''' should be the selected page when this runs. Otherwise the menu handlers will answer for a
    ''' different tab.
    ''' </summary>
    Public Sub New(ByRef tpSearch As DevExpress.XtraTab.XtraTabPage, Optional ByVal blnSaveSearch As Boolean = False, Optional ByVal blGp As Boolean = False)
        MyBase.New()
        Dim icount As Short = -1
        Try
            ' The view must be the grid's MainView before formatting, because setGridSearchFormat
            ' also links the view back to this control.
            gdSearch.MainView = gvSearch
            gdSearch.Size = New System.Drawing.Size(240, 210)
            gdSearch.Dock = DockStyle.Fill
            Call setGridSearchFormat()
            gdSearch.MainView = gvSearch
            tpSearch.Controls.Add(gdSearch)
            ' Registers the view in the control's view collection so the grid owns it alongside
            ' MainView.
            gdSearch.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {gvSearch})
            ' Makes this tab's view the one objMain treats as active, so the newest search tab
            ' becomes the active grid.
            objMain.gvActiveView = gvSearch
            ' intInxno is a shared counter. Its incremented value becomes the selected tab page's
            ' Name, so each search tab built this way gets a distinct name.
            intInxno += 1
            ' The index is kept as a Short and also stored on the tab control's Tag.
            intSelTagPage = CType(tpSearch.TabControl.SelectedTabPageIndex, Short)
            tpSearch.TabControl.Tag = intSelTagPage
            tpSearch.TabControl.SelectedTabPage.Name = intInxno.ToString
            ' Must run after the view is attached, because it configures the columns the grid
            ' auto-creates from the new table.
            Call FillDataTable()
            Call SetPopupMen()
        Catch ex As Exception
            ' Show_Error decides whether the full exception text is shown. When it is off, the
            ' failure is dropped and construction continues with whatever was set up.
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' This form only wires the shared popup items. No grid is placed, and intSelTagPage keeps its
    ''' default 0, so this instance's menu handlers act whenever the tab at index 0 is selected.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Try
            Call SetPopupMen()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The popup menu and its items belong to objMain and are shared by every search tab. The
    ''' fields are WithEvents, so each clsSearch instance attaches its own Handles methods to the
    ''' same items, and one click runs the handler of every open instance. That is why the handlers
    ''' first compare intSelTagPage with the selected tab before acting.
    ''' </summary>
    Private Sub SetPopupMen()
        Try
            ' gvSearch_MouseUp shows this popup through objMain.PopupSearch directly; the field
            ' mainly keeps the popup reachable from the instance.
            popSr = objMain.PopupSearch
            miOpen = objMain.miOpen_Search
            miDel = objMain.miDelete_Search
            miProp = objMain.miProperty_Search
            miCheckout = objMain.miCheckout_Search
            miCheckin = objMain.miCheckin_Search
            miFolder = objMain.miFolder_Search
            miEmail = objMain.miEmail_Search
            miBurn = objMain.miBurn_Search
            miUndoCheckout = objMain.miUndoCheckout_Search
            miSend = objMain.miSubSendto_Search
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Styles the view: white group rows with bold blue text, no grid lines, no focus rectangle,
    ''' skinned painting. MultiSelect must stay on, because every menu handler works over
    ''' GetSelectedRows rather than just the focused row.
    ''' </summary>
    Private Sub setGridSearchFormat()
        Try
            gvSearch.Appearance.GroupButton.ForeColor = Color.RoyalBlue
            gvSearch.Appearance.GroupButton.Options.UseForeColor = True
            gvSearch.Appearance.GroupRow.BackColor = Color.White
            gvSearch.Appearance.GroupRow.BackColor2 = Color.White
            gvSearch.Appearance.GroupRow.BorderColor = Color.White
            gvSearch.Appearance.GroupRow.Font = New Font("Tahoma", 8.25!, FontStyle.Bold, GraphicsUnit.Millimeter)
            gvSearch.Appearance.GroupRow.ForeColor = Color.RoyalBlue
            gvSearch.Appearance.GroupRow.Options.UseBackColor = True
            gvSearch.Appearance.GroupRow.Options.UseBorderColor = True
            gvSearch.Appearance.GroupRow.Options.UseFont = True
            gvSearch.Appearance.GroupRow.Options.UseForeColor = True
            gvSearch.Appearance.GroupRow.Options.UseImage = True
            gvSearch.CustomizationFormBounds = New System.Drawing.Rectangle(414, 368, 208, 156)
            gvSearch.OptionsSelection.EnableAppearanceFocusedCell = False
            gvSearch.FixedLineWidth = 1
            gvSearch.GridControl = gdSearch
            gvSearch.Name = "gvSearch"
            ' Groups open automatically, so grouped results show their rows without an extra
            ' click.
            gvSearch.OptionsBehavior.AutoExpandAllGroups = True
            gvSearch.OptionsPrint.ExpandAllDetails = True
            gvSearch.OptionsView.ShowChildrenInGroupPanel = True
            gvSearch.OptionsView.ShowDetailButtons = False
            gvSearch.OptionsCustomization.AllowColumnMoving = False
            gvSearch.PaintStyleName = "Skin"
            gvSearch.OptionsSelection.MultiSelect = True
            gvSearch.OptionsView.ShowHorzLines = False
            gvSearch.OptionsView.ShowVertLines = False
            gvSearch.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
            ' setcolor runs last, so any appearance property it sets wins over the values assigned
            ' above.
            setcolor(gvSearch)
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Creates the results table, makes it the only table in objMain.dtSearch and binds the grid to
    ''' it. The grid auto-creates its columns in the table's order, so gvSearch.Columns(n) matches
    ''' the DataColumn position: 0 Name, 1 Description, 2 PathID, 3 Size, 4 Created, 5 Modified, 6
    ''' Accessed, 7 Result, 8 Path, 9 FileID, 10 Icon, 11 Size1, 12 Fol_File, 13 Picture, 14
    ''' Thumbnail. The numeric index calls below and in other handlers rely on this order.
    ''' </summary>
    Private Sub FillDataTable()
        Try
            Dim dt As New DataTable
            Dim cols(15) As DataColumn
            cols(0) = New DataColumn("Name", Type.GetType("System.String"))
            cols(1) = New DataColumn("Description", Type.GetType("System.String"))
            cols(2) = New DataColumn("PathID", Type.GetType("System.String"))
            ' Size is numeric and stays hidden; Size1 carries the text shown under the caption
            ' "Size". The header sort uses this numeric column, so sizes order by value.
            cols(3) = New DataColumn("Size", Type.GetType("System.Double"))
            cols(4) = New DataColumn("Created", Type.GetType("System.DateTime"))
            cols(5) = New DataColumn("Modified", Type.GetType("System.DateTime"))
            cols(6) = New DataColumn("Accessed", Type.GetType("System.DateTime"))
            cols(7) = New DataColumn("Result", Type.GetType("System.String"))
            cols(8) = New DataColumn("Path", Type.GetType("System.String"))
            cols(9) = New DataColumn("FileID", Type.GetType("System.String"))
            cols(10) = New DataColumn("Icon", Type.GetType("System.Object"))
            cols(11) = New DataColumn("Size1", Type.GetType("System.String"))
            ' Hidden column used as the first sort key when the table is sorted by
            ' "Fol_File,Name".
            cols(12) = New DataColumn("Fol_File", Type.GetType("System.String"))
            cols(13) = New DataColumn("Picture", Type.GetType("System.Object"))
            cols(14) = New DataColumn("Thumbnail", Type.GetType("System.Object"))
            dt.Columns.AddRange(cols)
            ' Clearing first means dtSearch only ever holds the newest tab's table. Older tabs
            ' keep their own table through their grid's DataSource, which is why Change_Icon reads
            ' gdSearch.DataSource.
            objMain.dtSearch.Tables.Clear()
            objMain.dtSearch.Tables.Add(dt)
            gdSearch.DataSource = (objMain.dtSearch.Tables(0))
            gvSearch.OptionsCustomization.AllowSort = True
            gvSearch.OptionsCustomization.AllowFilter = False
            gvSearch.OptionsView.ShowIndicator = False
            gvSearch.OptionsView.ShowFilterPanel = True
            gvSearch.OptionsMenu.EnableColumnMenu = False
            gvSearch.Columns(0).SortMode = DevExpress.XtraGrid.ColumnSortMode.Default
            gvSearch.Columns(0).OptionsColumn.AllowSize = True
            ' "g" is the general short-date plus short-time pattern of the current culture,
            ' applied to all three date columns.
            gvSearch.Columns("Created").DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
            gvSearch.Columns("Modified").DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
            gvSearch.Columns("Accessed").DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
            gvSearch.Columns("Created").DisplayFormat.FormatString = "g"
            gvSearch.Columns("Modified").DisplayFormat.FormatString = "g"
            gvSearch.Columns("Accessed").DisplayFormat.FormatString = "g"
            gvSearch.Columns(0).Width = 90
            gvSearch.Columns(1).Width = 90
            gvSearch.Columns(2).Visible = False
            gvSearch.Columns(3).Visible = False
            gvSearch.Columns(7).Visible = False
            gvSearch.Columns(8).Caption = "Path"
            gvSearch.Columns(8).Visible = False
            gvSearch.Columns(9).Visible = False
            ' iconCombo is shared with objMain and must be in this grid's repository before it
            ' becomes the Icon column's editor. Its item values are image positions, and
            ' Change_Icon writes those same numbers into the Icon column so that each cell picks
            ' its picture.
            gdSearch.RepositoryItems.Add(objMain.iconCombo)
            gvSearch.Columns(10).ColumnEdit = objMain.iconCombo
            ' Puts the icon first at a fixed narrow width with no caption, so it reads as a row
            ' marker rather than a data column.
            gvSearch.Columns(10).VisibleIndex = 0
            gvSearch.Columns(10).Width = 5
            gvSearch.Columns(10).Caption = ""
            gvSearch.Columns(10).OptionsColumn.AllowSize = False
            ' Shows the text size third under the caption "Size", right-aligned as numbers usually
            ' are.
            gvSearch.Columns(11).VisibleIndex = 3
            gvSearch.Columns(11).Caption = "Size"
            gvSearch.Columns(11).Width = 70
            gvSearch.Columns(11).AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
            gvSearch.Columns(12).Visible = False
            gvSearch.Columns("Picture").Visible = False
            gvSearch.Columns("Thumbnail").Visible = False
            ' With editing off, clicks select rows instead of opening cell editors. The mouse
            ' handlers rely on this to treat every click as selection.
            gvSearch.OptionsBehavior.Editable = False

            gvSearch.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Opens the double-clicked file; only rows whose last Path segment starts with "FL" are
    ''' handled. A file that is not checked out is checked out first when the OpenCheckout setting
    ''' is "True"; otherwise the stored copy under strMainPath is opened. A checked-out file is
    ''' opened from the checkout folder instead. Every open is audited, and items with 10-character
    ''' IDs also get FILEACCESSEDDATE stamped.
    ''' </summary>
    Public Sub gvSearch_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles gdSearch.DoubleClick
        Dim frmpdfView As frmPreviewPdf = Nothing
        Dim Filepath As String
        Try
            ' Negative handles are group rows or the grid's invalid handle; neither carries a data
            ' row to open.
            If gvSearch.FocusedRowHandle < 0 Then
                Return
            End If
            ' Tests HitPoint, the point recorded by the latest mouse handler. The same test
            ' therefore gates Enter pressed in gvSearch_KeyDown.
            If gvSearch.CalcHitInfo(Me.HitPoint).InRow Then
                Dim oldWaitCursor As Cursor = Cursor.Current
                Cursor.Current = Cursors.WaitCursor
                If gvSearch.RowCount > 0 Then
                    ' Takes the first two characters after Path's last backslash. For example,
                    ' "A\FLxxxxxxxx" yields "FL", while "A\FDxxxxxxxx" yields "FD" and the
                    ' double-click does nothing.
                    If gvSearch.GetDataRow(gvSearch.FocusedRowHandle).Item("Path").ToString.Substring(gvSearch.GetDataRow(gvSearch.FocusedRowHandle).Item("Path").ToString.LastIndexOf("\") + 1, 2) = "FL" Then
                        ' The FileID column's last segment is the ID that CheckoutFileCheck looks
                        ' up in CONTAINER.
                        Filepath = gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("FileID")

                        ' CheckoutFileCheck returns False both for CHECKOUTFLG "0" and for an ID
                        ' with no CONTAINER row, so an unknown ID takes the not-checked-out
                        ' branch.
                        If Not CheckoutFileCheck(Filepath.Substring(Filepath.LastIndexOf("\") + 1)) Then
                            Dim filename As String = gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Name")
                            ' Only the exact text "True" in the OpenCheckout setting makes a
                            ' double-click check the file out instead of opening it read-only.
                            If getXml("OpenCheckout") = "True" Then
                                Dim ObjCheckCheckout As New clsCheckinCheckout
                                If InStr(filename, ".") <> 0 Then
                                    ' EditFile gets the store-relative Path plus the extension
                                    ' taken from Name. For example, Name "plan.v2.docx" appends
                                    ' ".docx", because only the text after the last dot counts.
                                    ' The icon pass and refresh that follow show the new checkout
                                    ' state.
                                    ObjCheckCheckout.EditFile(gvSearch.GetRowCellValue(gvSearch.FocusedRowHandle, gvSearch.Columns("Path")).ToString + (filename.ToString.Substring(filename.LastIndexOf("."))), gvSearch.GetRowCellValue(gvSearch.FocusedRowHandle, gvSearch.Columns("Name")).ToString, False)
                                Else
                                    ObjCheckCheckout.EditFile(gvSearch.GetRowCellValue(gvSearch.FocusedRowHandle, gvSearch.Columns("Path")).ToString, gvSearch.GetRowCellValue(gvSearch.FocusedRowHandle, gvSearch.Columns("Name")).ToString, False)
                                End If
                                Change_Icon()
                                gdSearch.RefreshDataSource()
                                ObjCheckCheckout = Nothing
                            Else
                                If InStr(filename, ".") <> 0 Then
                                    Try
                                        Dim temp_FILEID As String = gvSearch.GetRowCellValue(gvSearch.FocusedRowHandle, "Path")
                                        temp_FILEID = temp_FILEID.Substring(temp_FILEID.LastIndexOf("\") + 1)
                                        ' Whether a thumbnail is stored picks the viewer. With a
                                        ' thumbnail and useDVPDFView on, the built-in preview form
                                        ' opens; otherwise the file goes to its associated
                                        ' application.
                                        Dim cmdThumbnail As New FbCommand("select thumbnail from container where fileid= @FILEID", fbcon)
                                        ' Only the first 10 characters of the segment are kept, so
                                        ' a 15-character version ID is looked up by its leading 10
                                        ' in CONTAINER.
                                        cmdThumbnail.Parameters.Add("@FILEID", temp_FILEID.Substring(0, 10))
                                        Dim objThumbnail As Object = cmdThumbnail.ExecuteScalar
                                        ' IsNot DBNull.Value is also True when no row matches and
                                        ' ExecuteScalar returns Nothing. With useDVPDFView on,
                                        ' that case also opens the preview form.
                                        If objThumbnail IsNot System.DBNull.Value AndAlso useDVPDFView Then
                                            Try
                                                ' The stored file sits at strMainPath, then the
                                                ' store-relative Path, then the extension taken from
                                                ' Name.
                                                frmpdfView = New frmPreviewPdf(strMainPath & "\" & gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Path").ToString & (filename.Substring(filename.LastIndexOf("."))), 0, True, False, False)
                                                frmpdfView.ShowDialog()
                                            Catch ex As Exception
                                                ' A failure inside the preview form only triggers
                                                ' optimizeMemory; the form is still disposed right
                                                ' after.
                                                optimizeMemory()
                                            End Try
                                            frmpdfView.Dispose()
                                        Else
                                            ' SetAttributes replaces all attributes with ReadOnly
                                            ' before the associated application gets the stored
                                            ' file. That application then cannot write back into
                                            ' the copy under strMainPath; changes go through
                                            ' check-out instead.
                                            File.SetAttributes(strMainPath & "\" & gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Path").ToString & (filename.Substring(filename.LastIndexOf("."))), FileAttributes.ReadOnly)
                                            ' Starting a document path launches the program
                                            ' associated with its extension.
                                            Process.Start(strMainPath & "\" & gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Path").ToString & (filename.Substring(filename.LastIndexOf("."))))
                                        End If
                                    Catch ex As Exception
                                        ' The match is on the exact English message text (or Mono's
                                        ' refusal of a file it cannot run). Any other exception, or
                                        ' this one worded differently, is dropped without a message.
                                        If ex.Message = "No application is associated with the specified file for this operation" OrElse ex.Message = "Access denied" Then
                                            ' Reached only when the exception text is one of the
                                            ' two listed messages. The file is marked read-only
                                            ' again before the system's Open With dialog is shown
                                            ' for it.
                                            File.SetAttributes(strMainPath & "\" & gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Path").ToString & (filename.Substring(filename.LastIndexOf("."))), FileAttributes.ReadOnly)
                                            ' With Wait set to True, Shell blocks this handler
                                            ' until the Open With dialog process exits, so the
                                            ' audit and access stamp below run after the user's
                                            ' choice.
                                            Shell("rundll32.exe shell32.dll,OpenAs_RunDLL " & strMainPath & "\" & gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Path").ToString & (filename.Substring(filename.LastIndexOf("."))), AppWinStyle.NormalFocus, True)
                                        End If
                                    End Try
                                Else
                                    ' A name without an extension has no association to use, so
                                    ' the Open With dialog is shown directly.
                                    File.SetAttributes(strMainPath & "\" & gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Path").ToString, FileAttributes.ReadOnly)
                                    Shell("rundll32.exe shell32.dll,OpenAs_RunDLL " & strMainPath & "\" & gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Path").ToString, AppWinStyle.NormalFocus, True)
                                End If
                            End If
                        Else
                            ' A checked-out file is opened from the checkout folder at the item's
                            ' relative path. That path is vals(1), the second ">"-separated field
                            ' from getPath. For example, CheckoutPath "D:\Out" and vals(1)
                            ' "A\B.txt" give "D:\Out\A\B.txt".
                            Dim strcheckoutPath As String = getXml("CheckoutPath")
                            Dim vals() As String = getPath(Filepath.Substring(Filepath.LastIndexOf("\") + 1), gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Name"), 0, Nothing).Split(">")
                            If InStr(gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Name"), ".") <> 0 Then
                                ' An empty or missing CheckoutPath falls back to the Melranex
                                ' folder in My Documents.
                                If strcheckoutPath = "" Or strcheckoutPath Is Nothing Then
                                    ' Unlike the configured folder below, the My Documents
                                    ' fallback is started without first checking that the file
                                    ' exists there.
                                    System.Diagnostics.Process.Start(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\" & "Melranex\" & vals(1))
                                Else
                                    ' A configured folder is checked first. A missing file shows
                                    ' the A181 and A182 messages instead of an error.
                                    If File.Exists(strcheckoutPath & "\" & vals(1)) Then
                                        Try
                                            System.Diagnostics.Process.Start(strcheckoutPath & "\" & vals(1))
                                        Catch ex As Exception
                                            If ex.Message = "No application is associated with the specified file for this operation" OrElse ex.Message = "Access denied" Then
                                                Shell("rundll32.exe shell32.dll,OpenAs_RunDLL " & strcheckoutPath & "\" & vals(1), AppWinStyle.NormalFocus, True)
                                            End If
                                        End Try
                                    Else
                                        DevExpress.XtraEditors.XtraMessageBox.Show(Message("A181") & vbCrLf & Message("A182"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End If
                                End If
                            Else
                                ' Without an extension the Open With dialog is used for the
                                ' checked-out copy too, choosing the same folder rule as above.
                                If strcheckoutPath = "" Or strcheckoutPath Is Nothing Then
                                    Shell("rundll32.exe shell32.dll,OpenAs_RunDLL " & Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\" & "Melranex\" & vals(1), AppWinStyle.NormalFocus, True)
                                Else
                                    Shell("rundll32.exe shell32.dll,OpenAs_RunDLL " & strcheckoutPath & "\" & vals(1), AppWinStyle.NormalFocus, True)
                                End If
                            End If
                        End If

                        ' Recomputed from Path rather than FileID for the audit entry and the
                        ' access-date update.
                        Filepath = gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Path").ToString.Substring(gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Path").ToString.LastIndexOf("\") + 1)
                        Call AddEvent(Filepath, AuditEvent.opened, Nothing, False)
                        ' Only 10-character IDs are CONTAINER entries. Other lengths, such as
                        ' 15-character version IDs, are audited but not stamped.
                        If Filepath.Length = 10 Then
                            Dim cmd_acc As New FbCommand
                            cmd_acc.Connection = fbcon
                            ' The server's time is written into the SQL text as
                            ' month/day/four-digit year and 24-hour time with an unpadded hour.
                            ' Name and ID are passed as parameters.
                            cmd_acc.CommandText = "update container set FILEACCESSEDDATE = '" & Format(GetServerDateTime(Nothing), "MM/dd/yyyy H:mm:ss") & "' where FILENAME = @FILENAME AND " & "FILEID = @FILEID"
                            cmd_acc.Parameters.Add("@FILENAME", gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Name"))
                            cmd_acc.Parameters.Add("@FILEID", gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Path").ToString.Substring(gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Path").ToString.LastIndexOf("\") + 1, 10))
                            cmd_acc.ExecuteNonQuery()
                            cmd_acc.Dispose()
                        End If
                    End If
                End If
                ' Restores the cursor saved before the open work started.
                Cursor.Current = oldWaitCursor
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs each time the group panel is painted and lays lblSearchCond exactly over the panel's
    ''' bounds. The panel area therefore shows the selected item's path instead of the grid's
    ''' grouping prompt.
    ''' </summary>
    Private Sub gvSearch_CustomDrawGroupPanel(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.CustomDrawEventArgs) Handles gvSearch.CustomDrawGroupPanel
        Try
            lblSearchCond.Location = New Point(gdSearch.Location.X + e.Bounds.X, gdSearch.Location.Y + e.Bounds.Y)
            lblSearchCond.Size = New Size(e.Bounds.Width, e.Bounds.Height)
            lblSearchCond.Visible = True
            lblSearchCond.BackColor = Color.White
            ' Keeps the label above the grid's own drawing of the panel.
            lblSearchCond.BringToFront()
            lblSearchCond.Font = New Font("Tahoma", 8, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
            lblSearchCond.BackColor = Color.White
            ' The image is read again from the assembly resources on each paint.
            lblSearchCond.Image = SetSearchImage()
            lblSearchCond.ImageAlign = ContentAlignment.MiddleLeft
            lblSearchCond.TextAlign = ContentAlignment.MiddleLeft
            ' Adding the label to gdSearch makes its Location relative to the grid, which is the
            ' frame e.Bounds uses.
            gdSearch.Controls.Add(lblSearchCond)
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Looks up CHECKOUTFLG for strFlID in CONTAINER. On the first row whose flag is "0" or "1", it
    ''' returns False or True respectively. No row, any other flag value, or a failure (after the
    ''' optional message) ends the function with the Boolean default False.
    ''' </summary>
    Public Function CheckoutFileCheck(ByVal strFlID As String) As Boolean
        Try
            Dim CheckoutCmd As FbCommand
            Dim CheckoutDr As FbDataReader
            CheckoutCmd = New FbCommand("select CHECKOUTFLG from CONTAINER where FILEID = @FILEID", fbcon)
            CheckoutCmd.Parameters.Add("@FILEID", strFlID)
            CheckoutDr = CheckoutCmd.ExecuteReader()
            While CheckoutDr.Read()
                If CheckoutDr("CHECKOUTFLG") = "0" Then
                    Return False
                ElseIf CheckoutDr("CHECKOUTFLG") = "1" Then
                    Return True
                End If
            End While
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Parameterless delegate used to run setProfView on objMain's thread through Invoke.
    ''' </summary>
    Private Delegate Sub Display()
    ''' <summary>
    ''' Loads the embedded savesearch_28.png; passing objMain's type scopes the resource name to
    ''' that type's namespace. If the stream cannot be found or decoded, the error is caught and the
    ''' function returns Nothing.
    ''' </summary>
    Public Function SetSearchImage() As Image
        Try
            Dim prj As String = System.Reflection.Assembly.GetExecutingAssembly.GetName.Name.ToString()
            Dim s As Stream = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(objMain.GetType, "savesearch_28.png")
            Return Image.FromStream(s)
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function

    ''' <summary>
    ''' On a left press, records the hit row and sets the selection. With Ctrl held, only focus
    ''' moves and the existing multi-selection stays. A plain press on an unselected row clears the
    ''' others and selects it. A plain press on an already selected row keeps the whole selection,
    ''' so a following right-click menu still covers every selected row.
    ''' </summary>
    Private Sub gdSearch_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gdSearch.MouseDown
        Try
            If e.Button = MouseButtons.Left Then
                Me.hitInfo = gvSearch.CalcHitInfo(New Point(e.X, e.Y))
                ' Seeds the drag-select in gdSearch_MouseMove, so the pressed row is not toggled
                ' again while the pointer stays on it.
                rowindex = hitInfo.RowHandle
                ' Negative handles mean the press was not on a data row; hitInfo is dropped and
                ' drag is marked off.
                If hitInfo.RowHandle < 0 Then
                    hitInfo = Nothing
                    blnDragDrop = False
                Else
                    blnDragDrop = True
                    ' Compares the whole modifier state, so Ctrl combined with Shift or Alt takes
                    ' the plain-press path.
                    If Control.ModifierKeys = Keys.Control Then
                        gvSearch.FocusedRowHandle = hitInfo.RowHandle
                    Else
                        Dim aRowsSelected() As Integer
                        Dim idx As Short
                        aRowsSelected = gvSearch.GetSelectedRows()
                        ' The clear happens only when the pressed row is not already selected. The
                        ' Or operator evaluates both sides, so IsRowSelected is called even when
                        ' the array is Nothing.
                        If Not (aRowsSelected Is Nothing Or gvSearch.IsRowSelected(hitInfo.RowHandle)) Then
                            For idx = 0 To aRowsSelected.Length - 1
                                gvSearch.UnselectRow(aRowsSelected(idx))
                            Next
                        End If
                        gvSearch.SelectRow(hitInfo.RowHandle)
                    End If
                End If
            End If
            ' The point is recorded for every button, so DoubleClick and Click test the latest
            ' press.
            Me.HitPoint.X = e.X
            Me.HitPoint.Y = e.Y
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' View-level release for this tab only. It focuses the hit row, fills the row's PathID and the
    ''' path label, shows the shared popup on a right click, and updates objMain's menu state. A
    ''' release on a column header or empty area disables the delete and profile commands, shows the
    ''' no-preview image and stops. Any exception is dropped without a message.
    ''' </summary>
    Private Sub gvSearch_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gvSearch.MouseUp
        Try
            Dim Filepath As String
            Dim vals() As String
            Dim ghInfo As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo
            ghInfo = New DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo()

            ' Guards against the shared grid events of other search tabs being handled here while
            ' another tab is selected.
            If Me.intSelTagPage = objMain.tabcMain.SelectedTabPageIndex Then
                ghInfo = gvSearch.CalcHitInfo(New Point(e.X, e.Y))
                ' The hit test is compared by the name of its enum value.
                If ghInfo.HitTest.ToString = "RowCell" Or ghInfo.HitTest.ToString = "RowIndicator" Then
                    gvSearch.FocusedRowHandle = ghInfo.RowHandle
                    gvSearch.SelectRow(ghInfo.RowHandle)
                ElseIf ghInfo.HitTest.ToString = "Column" Or ghInfo.HitTest.ToString = "EmptyRow" Then
                    objMain.btnDelete.Enabled = False
                    objMain.btnProfile.Enabled = False
                    objMain.miDeletefile.Enabled = False
                    objMain.miProfile.Enabled = False
                    objMain.picPrev.Image = SetNoPreviewImage()
                    Exit Sub
                End If
                Filepath = gvSearch.GetRowCellValue(gvSearch.FocusedRowHandle, "Path").ToString
                ' The 10 characters after the last backslash are the item ID that getPath takes. A
                ' shorter segment throws here, and the empty Catch ends the handler.
                Filepath = Filepath.Substring(Filepath.LastIndexOf("\") + 1, 10)
                vals = getPath(Filepath, CStr(gvSearch.GetRowCellValue(gvSearch.FocusedRowHandle, "Name")), 0, Nothing).Split(">")
                ' Storing vals(1) in PathID lets miProp_ItemClick pass it on without calling
                ' getPath again.
                gvSearch.SetRowCellValue(gvSearch.FocusedRowHandle, "PathID", vals(1))
                ' The leading spaces leave room for the label's left-aligned image. "&" is doubled
                ' because a WinForms Label treats a single & as a mnemonic marker. For example,
                ' vals(1) "R&D\a.txt" becomes "R&&D\a.txt" and displays as R&D\a.txt.
                lblSearchCond.Text = Replace("          Melranex\" & vals(1), "&", "&&")
                If e.Button = MouseButtons.Right Then
                    ' A right click that leaves no focused data row shows no menu.
                    If gvSearch.FocusedRowHandle < 0 Then
                        Exit Sub
                    Else

                        objMain.btnDelete.Enabled = True
                        ' SetPopMenu must run before ShowPopup so item visibility matches the
                        ' focused row when the menu appears.
                        Call SetPopMenu()
                        objMain.PopupSearch.ShowPopup(Control.MousePosition)
                    End If
                End If
                ' Row hits enable the search commands. Other hits pass fixed arguments to
                ' objMain.LCMenuEnableDisable.
                If ghInfo.HitTest.ToString = "RowCell" Or ghInfo.HitTest.ToString = "RowIndicator" Then
                    objMain.SearchMenuEnableDisable()
                Else
                    objMain.LCMenuEnableDisable(2, "")
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sets which items of the shared popup are visible for the focused row. It runs only when the
    ''' selected tab is this search's own tab. A row with an empty Name leaves the menu as it was.
    ''' </summary>
    Private Sub SetPopMenu()
        Try
            Dim Checkout_status As Boolean
            ' Repeats the tab check because SetPopMenu can be reached from any instance sharing
            ' the menu.
            If Me.intSelTagPage = objMain.tabcMain.SelectedTabPageIndex Then
                If Not (gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Name").ToString = "") Then
                    If gvSearch.GetDataRow(gvSearch.FocusedRowHandle).Item("path").ToString.Substring(gvSearch.GetDataRow(gvSearch.FocusedRowHandle).Item("Path").ToString.LastIndexOf("\") + 1, 2) = "FD" Then
                        miOpen.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    Else
                        miOpen.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                    End If
                    ' Rows whose Result is "VERSION NOTE" get none of the three checkout items.
                    If gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Result").ToString <> "VERSION NOTE" Then
                        ' IsCheckOut returns a Boolean and reports a second flag through
                        ' Checkout_status. A True result shows Check in and Undo. A False result
                        ' with the flag set shows only Undo. If neither holds, Check out is shown.
                        If IsCheckOut(gvSearch.GetDataRow(gvSearch.FocusedRowHandle).Item("Path").ToString.Substring(gvSearch.GetDataRow(gvSearch.FocusedRowHandle).Item("Path").ToString.LastIndexOf("\") + 1, 10), Checkout_status) Then
                            miCheckin.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                            miUndoCheckout.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                            miCheckout.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                        Else
                            If Checkout_status = True Then
                                miCheckin.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                                miUndoCheckout.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                                miCheckout.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                            Else
                                miCheckin.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                                miUndoCheckout.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                                ' Check out stays visible either way but is enabled only for a
                                ' 10-character ID segment. A 15-character version entry shows it
                                ' greyed out.
                                If gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Path").ToString.Substring(gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Path").ToString.LastIndexOf("\") + 1).ToString.Length = 10 Then
                                    miCheckout.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                                    miCheckout.Enabled = True
                                Else
                                    miCheckout.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                                    miCheckout.Enabled = False
                                End If
                                miDel.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                            End If
                        End If
                    Else
                        miCheckin.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                        miUndoCheckout.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                        miCheckout.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    End If
                    ' These items are made visible for every row with a Name, whatever its
                    ' checkout state.
                    miProp.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                    miBurn.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                    miOpen.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                    miFolder.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                    miEmail.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                    miBurn.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                    miSend.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                End If
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Open from the shared popup, for this tab only. Unlike a double-click, it first checks that
    ''' the item still exists in the database and never checks the file out or consults the checkout
    ''' folder; it always opens the stored copy under strMainPath. Folder rows pass the existence
    ''' check but are not opened.
    ''' </summary>
    Public Sub miOpen_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miOpen.ItemClick
        Dim frmpdfView As frmPreviewPdf = Nothing
        Dim Filepath As String
        Try
            If Me.intSelTagPage = objMain.tabcMain.SelectedTabPageIndex Then
                Dim cmd_acc As FbCommand
                Dim aRowsSelected As Array
                blnOpenFile = True
                aRowsSelected = gvSearch.GetSelectedRows()
                ' GetSelectedRows gives Nothing when nothing is selected, and the handler then has
                ' no row to work on.
                If aRowsSelected Is Nothing Then Exit Sub
                If aRowsSelected.Length > 0 Then
                    ' Path can hold a full store path with extension. It is cut back to the
                    ' store-relative form that the rest of the code expects and written back into
                    ' the row. For example, strMainPath "C:\Store" with Path
                    ' "C:\Store\A\FLxxxxxxxx.doc" becomes "A\FLxxxxxxxx".
                    If InStr(gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Path").ToString, strMainPath) Then
                        Dim temp_path As String = gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Path").ToString
                        temp_path = temp_path.Replace(strMainPath & "\", "")
                        temp_path = temp_path.Substring(0, temp_path.LastIndexOf("."))
                        gvSearch.SetRowCellValue(gvSearch.FocusedRowHandle, "Path", temp_path)
                    End If
                    ' Passing exactly 10 characters makes FileExists check CONTAINER, even for a
                    ' 15-character version segment.
                    If FileExists(gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Path").ToString.Substring(gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Path").ToString.LastIndexOf("\") + 1, 10)) Then
                        If gvSearch.GetDataRow(gvSearch.FocusedRowHandle).Item("Path").ToString.Substring(gvSearch.GetDataRow(gvSearch.FocusedRowHandle).Item("Path").ToString.LastIndexOf("\") + 1, 2) = "FL" Then
                            Dim filename As String = gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Name")
                            If InStr(filename, ".") <> 0 Then
                                Try
                                    Dim temp_FILEID As String = gvSearch.GetRowCellValue(gvSearch.FocusedRowHandle, "Path")
                                    temp_FILEID = temp_FILEID.Substring(temp_FILEID.LastIndexOf("\") + 1, 10)
                                    Dim cmdThumbnail As New FbCommand("select thumbnail from container where fileid= @FILEID", fbcon)
                                    cmdThumbnail.Parameters.Add("@FILEID", temp_FILEID)
                                    Dim objThumbnail As Object = cmdThumbnail.ExecuteScalar
                                    ' Here the preview form needs both a stored thumbnail and
                                    ' useDVPDFView on; a missing thumbnail goes straight to the
                                    ' associated application.
                                    If objThumbnail IsNot System.DBNull.Value Then
                                        If useDVPDFView Then
                                            Try
                                                frmpdfView = New frmPreviewPdf(strMainPath & "\" & gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Path").ToString & (filename.Substring(filename.LastIndexOf("."))), 0, True, False, False)
                                                frmpdfView.ShowDialog()
                                            Catch ex As Exception
                                                optimizeMemory()
                                            End Try
                                            frmpdfView.Dispose()
                                        Else
                                            File.SetAttributes(strMainPath & "\" & gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Path").ToString & (filename.Substring(filename.LastIndexOf("."))), FileAttributes.ReadOnly)
                                            Process.Start(strMainPath & "\" & gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Path").ToString & (filename.Substring(filename.LastIndexOf("."))))
                                        End If
                                    Else
                                        ' With no thumbnail, the stored file is marked read-only
                                        ' and handed to its associated application, the same as
                                        ' when useDVPDFView is off.
                                        File.SetAttributes(strMainPath & "\" & gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Path").ToString & (filename.Substring(filename.LastIndexOf("."))), FileAttributes.ReadOnly)
                                        Process.Start(strMainPath & "\" & gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Path").ToString & (filename.Substring(filename.LastIndexOf("."))))
                                    End If
                                Catch ex As Exception
                                    ' Only these two exact exception texts lead to the Open With
                                    ' dialog; any other failure to open is dropped here without a
                                    ' message.
                                    If ex.Message = "No application is associated with the specified file for this operation" OrElse ex.Message = "Access denied" Then
                                        File.SetAttributes(strMainPath & "\" & gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Path").ToString & (filename.Substring(filename.LastIndexOf("."))), FileAttributes.ReadOnly)
                                        Shell("rundll32.exe shell32.dll,OpenAs_RunDLL " & strMainPath & "\" & gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Path").ToString & (filename.Substring(filename.LastIndexOf("."))), AppWinStyle.NormalFocus, True)
                                    End If
                                End Try
                            Else
                                File.SetAttributes(strMainPath & "\" & gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Path").ToString, FileAttributes.ReadOnly)
                                Shell("rundll32.exe shell32.dll,OpenAs_RunDLL " & strMainPath & "\" & gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Path").ToString, AppWinStyle.NormalFocus, True)
                            End If
                            ' The audit entry and access stamp follow every open of an "FL" row,
                            ' including one routed through the Open With dialog.
                            Filepath = gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Path").ToString.Substring(gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Path").ToString.LastIndexOf("\") + 1)
                            Call AddEvent(Filepath, AuditEvent.opened, Nothing, False)
                            If Filepath.Length = 10 Then
                                cmd_acc = New FbCommand
                                cmd_acc.Connection = fbcon
                                cmd_acc.CommandText = "update container set FILEACCESSEDDATE = '" & Format(GetServerDateTime(Nothing), "MM/dd/yyyy H:mm:ss") & "' where FILENAME = @FILENAME AND " & "FILEID = @FILEID"
                                cmd_acc.Parameters.Add("@FILENAME", gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Name"))
                                cmd_acc.Parameters.Add("@FILEID", gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Path").ToString.Substring(gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Path").ToString.LastIndexOf("\") + 1, 10))
                                cmd_acc.ExecuteNonQuery()
                                cmd_acc.Dispose()
                            End If
                        End If
                    Else
                        ' A95 is shown when the item is no longer found in the database.
                        DevExpress.XtraEditors.XtraMessageBox.Show(Message("A95"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If
        Catch ex As Exception
            ' Err.Number 91 is the object-variable-not-set error, raised for example when a row
            ' lookup yields Nothing. It is cleared without a message; other errors follow
            ' Show_Error.
            If Err.Number = 91 Then
                Err.Clear()
            Else
                If Show_Error Then
                    MessageBox.Show(ex.ToString)
                End If
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Deletes the selected items after one Yes/No confirmation, and only while
    ''' objMain.blnSearchTreeGrid is False. Each row is checked against the database: files ("FL")
    ''' and folders ("FD") go to clsDeleteFileFolders, and a missing one gets the A94 notice. Every
    ''' selected row is then removed from the grid, including the ones reported missing, and the
    ''' recycle-bin icon is refreshed.
    ''' </summary>
    Private Sub miDel_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miDel.ItemClick
        Try
            Dim idx As Short
            If Me.intSelTagPage = objMain.tabcMain.SelectedTabPageIndex Then
                ' When objMain.blnSearchTreeGrid is True, the menu item does nothing in this grid.
                If Not objMain.blnSearchTreeGrid Then


                    Dim aRowsSelected As Array
                    aRowsSelected = gvSearch.GetSelectedRows()
                    If aRowsSelected Is Nothing Or aRowsSelected.Length = 0 Then Exit Sub

                    For idx = 0 To aRowsSelected.Length - 1
                        If idx = 0 Then
                            ' The question is asked only for the first row, so answering No leaves
                            ' every selected item untouched.
                            If DevExpress.XtraEditors.XtraMessageBox.Show(Message("A12"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                                Exit Sub
                            End If
                        End If
                        ' Same store-path trimming as in the Open handler, written back so the ID
                        ' extraction below works on the relative form.
                        If InStr(gvSearch.GetDataRow(aRowsSelected(idx))("Path").ToString, strMainPath) Then
                            Dim temp_path As String = gvSearch.GetDataRow(aRowsSelected(idx))("Path").ToString
                            temp_path = temp_path.Replace(strMainPath & "\", "")
                            temp_path = temp_path.Substring(0, temp_path.LastIndexOf("."))
                            gvSearch.SetRowCellValue(aRowsSelected(idx), "Path", temp_path)
                        End If
                        ' The 10 characters after the last backslash go to FileExists, which makes
                        ' it look up CONTAINER.
                        If FileExists(gvSearch.GetDataRow(aRowsSelected(idx))("Path").ToString.Substring(gvSearch.GetDataRow(aRowsSelected(idx))("Path").ToString.LastIndexOf("\") + 1, 10)) Then
                            If gvSearch.GetDataRow(aRowsSelected(idx))("Path") IsNot Nothing Then
                                If gvSearch.GetDataRow(aRowsSelected(idx))("Path").ToString.Substring(gvSearch.GetDataRow(aRowsSelected(idx))("Path").ToString.LastIndexOf("\") + 1, 2) = "FL" Then
                                    Dim dr As DataRow
                                    dr = gvSearch.GetDataRow(aRowsSelected(idx))
                                    Dim delobj As New clsDeleteFileFolders("")
                                    ' Arguments are FileID, Name, kind 0 for a file, and the 10
                                    ' characters just before the last backslash, which is the
                                    ' parent segment of Path. They also include the value
                                    ' GetDrawerID returns for Path's first 10 characters, and Size
                                    ' as text. For example, "AAAAAAAAAA\BBBBBBBBBB\FLxxxxxxxx"
                                    ' gives parent "BBBBBBBBBB" and lookup key "AAAAAAAAAA".
                                    delobj.DeleteFileFolder(dr("FileID"), dr("Name"), 0, dr("Path").ToString.Substring(dr("Path").ToString.LastIndexOf("\") - 10, 10), delobj.GetDrawerID(dr("Path").ToString.Substring(0, 10)), (gvSearch.GetDataRow(aRowsSelected(idx))("Size").ToString))
                                    delobj.Connection(False)
                                    delobj = Nothing
                                    dr = Nothing
                                Else
                                    If gvSearch.GetDataRow(aRowsSelected(idx))("Path").ToString.Substring(gvSearch.GetDataRow(aRowsSelected(idx))("Path").ToString.LastIndexOf("\") + 1, 2) = "FD" Then
                                        Dim dr As DataRow
                                        dr = gvSearch.GetDataRow(aRowsSelected(idx))
                                        Dim delobj As New clsDeleteFileFolders("")
                                        ' Folders use kind 1 and a size of "0"; the parent and
                                        ' lookup arguments are built the same way as for files.
                                        delobj.DeleteFileFolder(dr("FileID"), dr("Name"), 1, dr("Path").ToString.Substring(dr("Path").ToString.LastIndexOf("\") - 10, 10), delobj.GetDrawerID(dr("Path").ToString.Substring(0, 10)), "0")
                                        delobj.Connection(False)
                                        delobj = Nothing
                                        dr = Nothing
                                    End If
                                End If
                            End If
                        Else
                            ' A missing item is reported, but its row is still removed from the
                            ' grid by the loop below.
                            DevExpress.XtraEditors.XtraMessageBox.Show(Message("A94"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Next
                    ' Grid handles shift down by one after each DeleteRow, so each stored handle
                    ' is reduced by the number already removed. With an ascending selection of 2,
                    ' 5 and 7, the calls delete handles 2, 4 and 5, which are the original rows 2,
                    ' 5 and 7.
                    Dim int_delcnt As Integer = 0
                    For idx = 0 To aRowsSelected.Length - 1
                        gvSearch.DeleteRow(aRowsSelected(idx) - int_delcnt)
                        int_delcnt += 1
                    Next
                    ' The label described a row that may now be gone, so it is cleared.
                    lblSearchCond.Text = ""

                    ' Deleted items affect the recycle bin, so its icon on objMain is refreshed.
                    objMain.SetRecyclebinIcon(Nothing)
                End If
            End If
        Catch ex As Exception
            If Err.Number = 91 Then
                Err.Clear()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Control-level release, handled without a tab check. It gives the grid keyboard focus and
    ''' focuses the hit row. A left click refreshes objMain's profile panel and preview, and a
    ''' header click sorts the bound table.
    ''' </summary>
    Private Sub gdSearch_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gdSearch.MouseUp
        Try
            Dim Filepath As String
            ' Selecting the control gives it keyboard focus, so KeyDown and KeyPress reach
            ' gvSearch after a click.
            gdSearch.Select()
            Dim ghInfo As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo
            ghInfo = New DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo()
            ghInfo = gvSearch.CalcHitInfo(New Point(e.X, e.Y))
            If ghInfo.HitTest.ToString = "RowCell" Or ghInfo.HitTest.ToString = "RowIndicator" Then
                gvSearch.FocusedRowHandle = ghInfo.RowHandle
                gvSearch.SelectRow(ghInfo.RowHandle)
            ElseIf ghInfo.HitTest.ToString = "EmptyRow" Then
                ' A release in the empty area ends here, before HitPoint and the sort settings are
                ' updated.
                Exit Sub

            End If

            If e.Button = MouseButtons.Left Then
                ' A header whose column Name is "Name" sorts folders and files apart by Fol_File,
                ' then by Name.
                If gvSearch.CalcHitInfo(New Point(e.X, e.Y)).InColumn Then
                    If (gvSearch.CalcHitInfo(New Point(e.X, e.Y)).Column.Name) = "Name" Then
                        CType(gdSearch.DataSource, DataTable).DefaultView.Sort = "Fol_File,Name"
                    End If
                End If
                If gvSearch.SelectedRowsCount > 0 Then
                    If Not IsDBNull(gvSearch.GetRowCellValue(gvSearch.FocusedRowHandle, "Path")) Then

                        If gvSearch.GetRowCellValue(gvSearch.FocusedRowHandle, "Path") IsNot Nothing Then
                            Filepath = (gvSearch.GetRowCellValue(gvSearch.FocusedRowHandle, "Path")).ToString
                            Filepath = Filepath.Substring(Filepath.LastIndexOf("\") + 1)
                            ' Only file rows have a profile and preview; any other segment clears
                            ' the panel back to its plain "Profile" state.
                            If Filepath.StartsWith("FL") Then
                                stoprofile_search(Filepath, gvSearch.GetRowCellValue(gvSearch.FocusedRowHandle, gvSearch.Columns("Path")), gvSearch.GetRowCellValue(gvSearch.FocusedRowHandle, gvSearch.Columns("Name")))
                            Else
                                ' Resets the panel: no-preview image, no profile rows, and the
                                ' plain caption and tooltip.
                                objMain.picPrev.Image = SetNoPreviewImage()
                                objMain.gdProf.DataSource = Nothing
                                objMain.GrpProfile.Text = "Profile"
                                objMain.ToolTipController1.SetToolTip(objMain.GrpProfile, "Profile")
                            End If
                        Else
                            objMain.picPrev.Image = SetNoPreviewImage()
                            objMain.gdProf.DataSource = Nothing
                            objMain.GrpProfile.Text = "Profile"
                            objMain.ToolTipController1.SetToolTip(objMain.GrpProfile, "Profile")
                        End If
                    Else
                        objMain.picPrev.Image = SetNoPreviewImage()
                        objMain.gdProf.DataSource = Nothing
                        objMain.GrpProfile.Text = "Profile"
                        objMain.ToolTipController1.SetToolTip(objMain.GrpProfile, "Profile")
                    End If
                Else
                    objMain.picPrev.Image = SetNoPreviewImage()
                    objMain.gdProf.DataSource = Nothing
                    objMain.GrpProfile.Text = "Profile"
                    objMain.ToolTipController1.SetToolTip(objMain.GrpProfile, "Profile")
                End If


            End If
            ' HitPoint is updated here too, so a Click right after a release tests this point.
            Me.HitPoint.X = e.X
            Me.HitPoint.Y = e.Y
            ' Header sort markers are drawn from objMain.imgUpdoico through each column's
            ' ImageIndex.
            gvSearch.Images = objMain.imgUpdoico
            Me.blnDragDrop = True
            ' Grid-side sorting is switched off, so a header click reorders rows only through the
            ' bound DataTable's DefaultView below.
            gvSearch.OptionsCustomization.AllowSort = False
            If e.Button = System.Windows.Forms.MouseButtons.Left Then
                If gvSearch.CalcHitInfo(New System.Drawing.Point(e.X, e.Y)).InColumn Then
                    If gvSearch.CalcHitInfo(New System.Drawing.Point(e.X, e.Y)).Column.Name = "colName" Then
                        ' The three flags flip together, so after any descending sort all are True
                        ' and the next click on any of the three headers sorts ascending. Starting
                        ' from all False, a first click on Name gives "Name Desc", and a following
                        ' click on Modified gives "Modified".
                        If blnname Then
                            CType(gdSearch.DataSource, DataTable).DefaultView.Sort = "Name"
                            blnname = False
                            blndate = False
                            blnsize = False
                            ' One of two header images marks the sorted column and -1 clears the
                            ' others. The indices used are the view's Columns(0), (4) and (2).
                            gvSearch.Columns(0).ImageIndex = 3
                            gvSearch.Columns(4).ImageIndex = -1
                            gvSearch.Columns(2).ImageIndex = -1
                            gvSearch.Columns(0).ImageAlignment = StringAlignment.Far
                        Else
                            CType(gdSearch.DataSource, DataTable).DefaultView.Sort = "Name Desc"
                            blnname = True
                            blndate = True
                            blnsize = True
                            gvSearch.Columns(0).ImageIndex = 4
                            gvSearch.Columns(4).ImageIndex = -1
                            gvSearch.Columns(2).ImageIndex = -1
                            gvSearch.Columns(0).ImageAlignment = StringAlignment.Far
                        End If
                    End If
                    ' Same toggle for the Modified header. Its marker goes on Columns(5), which
                    ' holds the Modified field.
                    If gvSearch.CalcHitInfo(New System.Drawing.Point(e.X, e.Y)).Column.Name = "colModified" Then
                        If blndate Then
                            CType(gdSearch.DataSource, DataTable).DefaultView.Sort = "Modified"
                            blndate = False
                            blnsize = False
                            blnname = False
                            gvSearch.Columns(5).ImageIndex = 3
                            gvSearch.Columns(0).ImageIndex = -1
                            gvSearch.Columns(2).ImageIndex = -1
                            gvSearch.Columns(5).ImageAlignment = StringAlignment.Far
                        Else
                            CType(gdSearch.DataSource, DataTable).DefaultView.Sort = "Modified Desc"
                            blndate = True
                            blnsize = True
                            blnname = True
                            gvSearch.Columns(5).ImageIndex = 4
                            gvSearch.Columns(0).ImageIndex = -1
                            gvSearch.Columns(2).ImageIndex = -1
                            gvSearch.Columns(5).ImageAlignment = StringAlignment.Far
                        End If
                    End If
                    ' Clicking the visible "Size" header (Size1) sorts by the hidden numeric Size
                    ' column. Sizes therefore order by value, so 900 comes before 1200, where text
                    ' order would put "1200" first.
                    If gvSearch.CalcHitInfo(New System.Drawing.Point(e.X, e.Y)).Column.Name = "colSize1" Then
                        If blnsize Then
                            CType(gdSearch.DataSource, DataTable).DefaultView.Sort = "size"
                            blnsize = False
                            blndate = False
                            blnname = False
                            gvSearch.Columns(2).ImageIndex = 3
                            gvSearch.Columns(0).ImageIndex = -1
                            gvSearch.Columns(4).ImageIndex = -1
                            gvSearch.Columns(2).ImageAlignment = StringAlignment.Far
                        Else
                            CType(gdSearch.DataSource, DataTable).DefaultView.Sort = "Size Desc"
                            blnsize = True
                            blndate = True
                            blnname = True
                            gvSearch.Columns(2).ImageIndex = 4
                            gvSearch.Columns(0).ImageIndex = -1
                            gvSearch.Columns(4).ImageIndex = -1
                            gvSearch.Columns(2).ImageAlignment = StringAlignment.Far
                        End If
                    End If
                End If
            End If
            Me.HitPoint.X = e.X
            Me.HitPoint.Y = e.Y
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Opens the properties dialog for the focused item in this tab. PathID is passed as the ID
    ''' argument; it is filled by the selection and mouse-up handlers. The whole last segment of
    ''' Path, 10 or 15 characters, decides which table FileExists checks.
    ''' </summary>
    Public Sub miProp_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miProp.ItemClick
        Try
            If Me.intSelTagPage = objMain.tabcMain.SelectedTabPageIndex Then
                If gvSearch.FocusedRowHandle < 0 AndAlso gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Path") Is Nothing Then
                Else
                    If gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Path") IsNot Nothing Then

                        If InStr(gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Path").ToString, strMainPath) Then
                            Dim temp_path As String = gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Path").ToString
                            temp_path = temp_path.Replace(strMainPath & "\", "")
                            temp_path = temp_path.Substring(0, temp_path.LastIndexOf("."))
                            gvSearch.SetRowCellValue(gvSearch.FocusedRowHandle, "Path", temp_path)
                        End If
                        ' Path is read after the trimming above, so the properties object gets the
                        ' store-relative form.
                        Dim path As String = gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Path")
                        Dim strFLID As String = gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("PathID")
                        Dim strName As String = gvSearch.GetDataRow(gvSearch.FocusedRowHandle)("Name")
                        ' A202 is shown instead of the dialog when the item is no longer in the
                        ' database.
                        If FileExists(path.ToString.Substring(path.ToString.LastIndexOf("\") + 1)) Then
                            Dim objProperty As New clsfolproperties(path, strFLID, strName, gvSearch.GetDataRow(gvSearch.FocusedRowHandle), Nothing)
                            objProperty.folderexists(3)
                            objProperty = Nothing
                        Else
                            DevExpress.XtraEditors.XtraMessageBox.Show(Message("A202"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            If Err.Number = 91 Then
                Err.Clear()
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Checks out every selected row. A usable checkout folder must exist first: CheckCheckoutPath
    ''' confirms the configured one or lets the user pick one. A progress form counts the rows, and
    ''' icons are recomputed once for the whole table afterwards.
    ''' </summary>
    Private Sub miCheckout_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miCheckout.ItemClick
        Try
            Dim ObjCheckCheckout As New clsCheckinCheckout
            Dim blnPath As Boolean = False
            Dim aRowsSelected As Array
            If Me.intSelTagPage = objMain.tabcMain.SelectedTabPageIndex Then
                ' The flag starts False for each run and is raised part-way through the loop
                ' below.
                objMain.blnChkoutFileOpen = False
                aRowsSelected = gvSearch.GetSelectedRows()
                If aRowsSelected Is Nothing Or aRowsSelected.Length = 0 Then Exit Sub
                ' blnPath starts False, and CheckCheckoutPath sets it True only when a folder is
                ' confirmed or chosen; otherwise nothing is checked out.
                CheckCheckoutPath(blnPath)
                If Not blnPath Then
                    Exit Sub
                End If
                Dim filename As String
                Dim ObjProgress As New frmProgress(True)
                ' Maximum is one less than the row count while each row adds one. For example,
                ' four rows give a Maximum of 3 and four increments.
                ObjProgress.pbcFile.Properties.Maximum = (aRowsSelected.Length - 1)
                ObjProgress.Show()
                For idx As Short = 0 To aRowsSelected.Length - 1
                    If InStr(gvSearch.GetDataRow(aRowsSelected(idx))("Path").ToString, strMainPath) Then
                        Dim temp_path As String = gvSearch.GetDataRow(aRowsSelected(idx))("Path").ToString
                        temp_path = temp_path.Replace(strMainPath & "\", "")
                        temp_path = temp_path.Substring(0, temp_path.LastIndexOf("."))
                        gvSearch.SetRowCellValue(aRowsSelected(idx), "Path", temp_path)
                    End If
                    ObjProgress.pbcFile.Increment(1)
                    ObjProgress.pbcFile.Update()
                    ' objMain.blnChkoutFileOpen is False while the first three rows are processed
                    ' (idx 0 to 2). It turns True when idx reaches 3 and stays True for the rest
                    ' of the loop.
                    If idx = 3 Then
                        objMain.blnChkoutFileOpen = True
                    End If
                    ' The extension is taken after the last dot. For example, "report.final.docx"
                    ' gives ".docx", and a name without a dot adds nothing to Path.
                    filename = gvSearch.GetRowCellValue(aRowsSelected(idx), "Name")
                    If InStr(filename, ".") > 0 Then
                        filename = filename.Substring(filename.LastIndexOf("."))
                    Else
                        filename = ""
                    End If
                    ' EditFile gets the store-relative Path plus that extension, and the item's
                    ' Name.
                    ObjCheckCheckout.EditFile(gvSearch.GetRowCellValue(aRowsSelected(idx), gvSearch.Columns("Path")).ToString + filename, gvSearch.GetRowCellValue(aRowsSelected(idx), gvSearch.Columns("Name")).ToString, False)
                Next
                ' The progress form is closed before the icon pass, which reads every row's
                ' checkout state again.
                ObjProgress.Dispose()
                Change_Icon()
                gdSearch.RefreshDataSource()
                ObjCheckCheckout = Nothing
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Sets blnPath True when the configured CheckoutPath can be listed; otherwise it asks the user
    ''' for a folder. The real test is that Directory.GetFiles returns at all, since Length &gt;= 0
    ''' holds for any array. A missing or unreadable folder throws instead. Only the exact
    ''' access-denied message leads to a second folder prompt in the Catch. Other errors, including
    ''' a Nothing setting, leave blnPath as the caller passed it.
    ''' </summary>
    Private Sub CheckCheckoutPath(ByRef blnPath As Boolean)
        Dim path As String
        Try
            path = getXml("CheckoutPath")
            ' A blank setting skips the listing and goes straight to the prompt below.
            If Not path.ToString.Trim = "" Then
                If System.IO.Directory.GetFiles(path.ToString).Length >= 0 Then
                    blnPath = True
                    Exit Sub
                End If
            End If
            ' A267 explains the prompt before the folder browser opens.
            DevExpress.XtraEditors.XtraMessageBox.Show(Message("A267"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Question)
            Dim newfolder As New FolderBrowserDialog
            If newfolder.ShowDialog = DialogResult.OK Then
                ' If the dialog yields no path, the handler leaves without storing anything, and
                ' blnPath keeps the caller's value.
                If newfolder.SelectedPath Is Nothing Then
                    Exit Sub
                End If
                path = newfolder.SelectedPath
                ' The picked folder is stored with a subfolder name appended: "D:\Work" is saved
                ' as "D:\Work\Melranex Checked Out Files".
                Call editXml("CheckoutPath", path & "\Melranex Checked Out Files")
                blnPath = True
            Else
                blnPath = False
            End If
        Catch ex As Exception
            ' Matches the framework's English access-denied text for exactly this path. A message
            ' worded differently, or a different error, gets no prompt.
            If ex.Message = "Access to the path """ & path & """ is denied." Then
                DevExpress.XtraEditors.XtraMessageBox.Show(Message("A160"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Question)
                Dim newfolder As New FolderBrowserDialog
                If newfolder.ShowDialog = DialogResult.OK Then
                    If newfolder.SelectedPath Is Nothing Then
                        Exit Sub
                    End If
                    path = newfolder.SelectedPath
                    Call editXml("CheckoutPath", path & "\Melranex Checked Out Files")
                    blnPath = True
                Else
                    blnPath = False
                End If
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Checks in every selected row after the frmCheckin dialog returns OK. Its version note strVN
    ''' and blnVersion choice go to Save_File for each row. Icons are recomputed and the grid
    ''' refreshed whether or not the dialog was confirmed.
    ''' </summary>
    Private Sub miCheckin_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miCheckin.ItemClick
        Try
            Dim idx As Integer
            Dim aRowsSelected As Array
            Dim ObjCheckCheckout As New clsCheckinCheckout
            Dim frmChkin As New frmCheckin
            If Me.intSelTagPage = objMain.tabcMain.SelectedTabPageIndex Then
                aRowsSelected = gvSearch.GetSelectedRows()
                If aRowsSelected Is Nothing Or aRowsSelected.Length = 0 Then Exit Sub
                If Not aRowsSelected Is Nothing Then
                    ' Cancelling the dialog skips Save_File for every row but still runs the icon
                    ' pass below.
                    If frmChkin.ShowDialog = DialogResult.OK Then
                        Dim strVN As String
                        strVN = frmChkin.strVN
                        Dim ObjProgress As New frmProgress(True)
                        ' A single row uses a Maximum of 10, filled by two steps of 5 around
                        ' Save_File. Several rows use one step each, so three rows give a Maximum
                        ' of 3 and three steps.
                        If aRowsSelected.Length = 1 Then
                            ObjProgress.pbcFile.Properties.Maximum = 10
                        Else
                            ObjProgress.pbcFile.Properties.Maximum = aRowsSelected.Length
                        End If
                        ObjProgress.Show()
                        For idx = 0 To aRowsSelected.Length - 1
                            If InStr(gvSearch.GetDataRow(aRowsSelected(idx))("Path").ToString, strMainPath) Then
                                Dim temp_path As String = gvSearch.GetDataRow(aRowsSelected(idx))("Path").ToString
                                temp_path = temp_path.Replace(strMainPath & "\", "")
                                temp_path = temp_path.Substring(0, temp_path.LastIndexOf("."))
                                gvSearch.SetRowCellValue(aRowsSelected(idx), "Path", temp_path)
                            End If
                            If aRowsSelected.Length = 1 Then
                                ObjProgress.pbcFile.Increment(5)
                                ObjProgress.pbcFile.Update()
                            End If

                            ' The first argument is the store-relative Path plus the extension
                            ' taken after the last dot of the name. For example, "a.b.txt" appends
                            ' ".txt". The data row itself is passed last.
                            ObjCheckCheckout.Save_File(gvSearch.GetDataRow(aRowsSelected(idx))("Path") & gvSearch.GetDataRow(aRowsSelected(idx))("name").ToString.Substring(gvSearch.GetDataRow(aRowsSelected(idx))("name").ToString.LastIndexOf(".")), gvSearch.GetDataRow(aRowsSelected(idx))("name"), strVN, frmChkin.blnVersion, gvSearch.GetDataRow(aRowsSelected(idx)))
                            If aRowsSelected.Length = 1 Then
                                ObjProgress.pbcFile.Increment(5)
                                ObjProgress.pbcFile.Update()
                            Else
                                ObjProgress.pbcFile.Increment(1)
                                ObjProgress.pbcFile.Update()
                            End If
                        Next
                        ObjCheckCheckout = Nothing
                        ObjProgress.Dispose()
                    End If
                End If

                ' The icon pass runs after every row is saved, so the Check in result shows for
                ' all of them at once.
                Change_Icon()
                gdSearch.RefreshDataSource()
                frmChkin.Dispose()
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes the Icon column (index 10) of every row in this tab's search table from the
    ''' current checkout state. A row is treated as a folder or a file when "FD" or "FL" appears
    ''' anywhere in its FileID; rows with neither keep their icon.
    ''' </summary>
    Private Sub Change_Icon()
        Dim strIconKey As String
        Dim strExtension As String
        Dim strFileID As String
        Dim f As Boolean
        Dim indx As Integer
        Dim f_chkout As Boolean
        Dim idx_NEWLIST As Integer
        ' This tab's own table: objMain.dtSearch holds only the newest search's.
        Dim dtResults As DataTable = gdSearch.DataSource
        indx = 0
        For v As Integer = indx To dtResults.Rows.Count - 1
            ' FileID decides the icon family below, and for files also the checkout lookups.
            strFileID = dtResults.Rows(v)("FileID")
            If InStr(strFileID, "FD") > 0 Then
                ' Folder icons use three fixed positions chosen by IsCheckOut's result and the
                ' flag it returns through f.
                If IsCheckOut(strFileID, f) Then
                    dtResults.Rows(v).Item(10) = 18
                ElseIf f Then
                    dtResults.Rows(v).Item(10) = 14
                Else
                    dtResults.Rows(v).Item(10) = 0
                End If
            ElseIf InStr(strFileID, "FL") > 0 Then
                ' For files the checkout state comes from objmyimg rather than IsCheckOut.
                f_chkout = objmyimg.IsCheckOut(strFileID)
                strIconKey = dtResults.Rows(v)("Name")
                ' The icon key is the extension after the last dot. For example, "plan.xlsx" gives
                ' ".xlsx".
                If InStr(strIconKey, ".") > 0 Then
                    strExtension = strIconKey.Substring(strIconKey.LastIndexOf("."))
                    strIconKey = strIconKey.Substring(strIconKey.LastIndexOf("."))
                Else
                    ' Names without a dot use "Dirgh" as both key and extension.
                    strExtension = "Dirgh"
                    strIconKey = "Dirgh"
                End If
                ' The key gets a suffix from the checkout state. For example, ".xlsx" becomes
                ' ".xlsxme" when the current user holds the file, or ".xlsxOutOthers" when someone
                ' else does.
                Dim CheckoutByMe As Boolean = objmyimg.IsCheckOutbyMe(strFileID)
                If f_chkout Then
                    If CheckoutByMe Then
                        strIconKey = strIconKey & "me"
                    Else
                        strIconKey = strIconKey & "OutOthers"
                    End If
                End If
                ' A key already in IconArray reuses its position, so each key's image is built
                ' only once for all rows and tabs.
                idx_NEWLIST = IconArray.IndexOf(strIconKey)
                If idx_NEWLIST <> -1 Then
                    nidx = idx_NEWLIST
                End If
                ' nidx is still -1 only when the key was not found above, so a new image is built
                ' and registered.
                If nidx = -1 Then
                    If f_chkout Then
                        iconList.ColorDepth = ColorDepth.Depth32Bit
                        If CheckoutByMe Then
                            ' The middle argument picks the icon variant for the checkout state,
                            ' and the extension picks the file type.
                            iconList.Images.Add(objmyimg.GetDefaultIcon(strExtension, 2, True))
                            IconArray.Add(strExtension & "me")
                        Else
                            iconList.Images.Add(objmyimg.GetDefaultIcon(strExtension, 1, True))
                            fileListcoll.Add(strExtension & "OutOthers")
                            IconArray.Add(strExtension & "OutOthers")
                        End If
                        iconList.ColorDepth = ColorDepth.Depth32Bit
                    Else
                        iconList.Images.Add(objmyimg.GetDefaultIcon(strExtension, IconType.select_file, True))
                        iconList.ColorDepth = ColorDepth.Depth32Bit
                        IconArray.Add(strExtension)
                    End If
                    ' The new combo item's value and image index are both the new image's
                    ' position. IconArray and iconList must grow in step for IconArray.Count - 1
                    ' to equal that same position, which is then written into the Icon cell.
                    objMain.iconCombo.Items.AddRange(New DevExpress.XtraEditors.Controls.ImageComboBoxItem() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", iconList.Images.Count - 1, (iconList.Images.Count - 1))})
                    nidx = IconArray.Count - 1
                End If
                ' The Icon column holds the position, which iconCombo turns into the picture.
                dtResults.Rows(v).Item(10) = nidx
                ' The field idx is still -1 here, which clears nidx before the next row.
                nidx = idx
            End If
        Next
    End Sub
    ''' <summary>
    ''' Passes each selected data row to UndoCheckout, then runs one icon pass and one refresh for
    ''' the whole table. ObjCheckCheckout is released in the Finally, even after an error.
    ''' </summary>
    Private Sub miUndoCheckout_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miUndoCheckout.ItemClick
        Dim cmdCheck As New FbCommand
        Dim ObjCheckCheckout As New clsCheckinCheckout
        Try
            Dim aRowsSelected As Array
            Dim idx As Short
            If Me.intSelTagPage = objMain.tabcMain.SelectedTabPageIndex Then
                aRowsSelected = gvSearch.GetSelectedRows()
                If aRowsSelected Is Nothing Or aRowsSelected.Length = 0 Then Exit Sub
                For idx = 0 To aRowsSelected.Length - 1
                    ' Each selected row is handed over unchanged; there is no existence check or
                    ' Path trimming here, unlike Open or Delete.
                    ObjCheckCheckout.UndoCheckout(gvSearch.GetDataRow(aRowsSelected(idx)))
                Next
                Change_Icon()
                gdSearch.RefreshDataSource()
            End If
        Catch ex As Exception
            If Err.Number = 91 Then
                Err.Clear()
            Else
                If Show_Error Then
                    MessageBox.Show(ex.ToString)
                End If
            End If
        Finally
            ' Runs on both normal and failed exits.
            ObjCheckCheckout = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Exports the selected items to a folder picked through modBrowseFolder.BrowseForFolder. For
    ''' each item, the scratch row dr is refilled with its Path, Name and Size and handed to
    ''' PasteFolderFile. An item missing from the database stops the loop with the A202 notice, and
    ''' items already exported stay in place.
    ''' </summary>
    Private Sub miFolder_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miFolder.ItemClick
        Try
            Dim i As Short
            Dim strItemID As String
            Dim fbd As New FolderBrowserDialog
            Dim pst As Boolean
            Dim dt As New DataTable()
            Dim dr As DataRow
            dt.TableName = "Temp_Table"
            dt.Columns.Add("Path")
            dt.Columns.Add("Name")
            dt.Columns.Add("Size")
            Dim Path As String
            ' A single scratch row created from dt's schema. It is reused for every item and never
            ' added to the table.
            dr = dt.NewRow
            If Me.intSelTagPage = objMain.tabcMain.SelectedTabPageIndex Then
                Dim aRowsSelected As Array
                aRowsSelected = gvSearch.GetSelectedRows()
                If aRowsSelected Is Nothing Or aRowsSelected.Length = 0 Then Exit Sub
                If aRowsSelected.Length = 1 Then
                    Path = gvSearch.GetDataRow(aRowsSelected(i))("Path").ToString.Substring(gvSearch.GetDataRow(aRowsSelected(i))("Path").ToString.LastIndexOf("\") + 1)
                End If
                If Not pst Then
                    ' Nothing means the user cancelled the folder picker, and nothing is exported.
                    Dim strDestFolder As String = modBrowseFolder.BrowseForFolder(objMain.Handle.ToInt32, strDPETitle, True, False)
                    If strDestFolder Is Nothing Then Exit Sub
                    Dim obPaste As New clsCheckinCheckout
                    Dim ObjProgress As New frmProgress(True)
                    ObjProgress.lblMsg.Text = "Exporting..."
                    If aRowsSelected.Length = 1 Then
                        ObjProgress.pbcFile.Properties.Maximum = 10
                    Else
                        ObjProgress.pbcFile.Properties.Maximum = aRowsSelected.Length
                    End If
                    If Not aRowsSelected Is Nothing Then
                        ObjProgress.Show()
                        Dim Temp_Path As String
                        ' blnChrLimit is cleared before the loop and checked before each paste.
                        ' Once it becomes True, the remaining rows are skipped.
                        blnChrLimit = False
                        For i = 0 To aRowsSelected.Length - 1
                            If InStr(gvSearch.GetDataRow(aRowsSelected(i))("Path").ToString, strMainPath) Then
                                Temp_Path = gvSearch.GetDataRow(aRowsSelected(i))("Path").ToString
                                Temp_Path = Temp_Path.Replace(strMainPath & "\", "")
                                Temp_Path = Temp_Path.Substring(0, Temp_Path.LastIndexOf("."))
                                gvSearch.SetRowCellValue(aRowsSelected(i), "Path", Temp_Path)
                            End If
                            If gvSearch.GetDataRow(aRowsSelected(i))("Path") IsNot Nothing Then
                                If aRowsSelected.Length = 1 Then
                                    ObjProgress.pbcFile.Increment(5)
                                    ObjProgress.pbcFile.Update()
                                End If
                                ' The previous item's values are overwritten here, so dr describes
                                ' only the current item when it is pasted.
                                dr("Path") = gvSearch.GetDataRow(aRowsSelected(i))("Path").ToString
                                dr("Name") = gvSearch.GetDataRow(aRowsSelected(i))("Name").ToString
                                dr("Size") = gvSearch.GetDataRow(aRowsSelected(i))("Size").ToString
                                Dim strItemPath As String = gvSearch.GetDataRow(aRowsSelected(i))("Path").ToString
                                ' The whole last segment is checked, so a 10-character ID is
                                ' looked up in CONTAINER and a 15-character one in FILEVERSION.
                                strItemID = strItemPath.Substring(strItemPath.LastIndexOf("\") + 1)

                                ' Existence is checked before pasting so that a deleted item stops
                                ' the export with a message instead of an error.
                                If FileExists(strItemID) Then
                                    If blnChrLimit Then
                                        Exit For
                                    End If
                                    obPaste.PasteFolderFile(dr, strDestFolder.ToString, False, Nothing, False, False)
                                    If aRowsSelected.Length = 1 Then
                                        ObjProgress.pbcFile.Increment(5)
                                        ObjProgress.pbcFile.Update()
                                    Else
                                        ObjProgress.pbcFile.Increment(1)
                                        ObjProgress.pbcFile.Update()
                                    End If

                                Else
                                    ' The loop stops at the first missing item; later items are
                                    ' not exported.
                                    DevExpress.XtraEditors.XtraMessageBox.Show(Message("A202"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                    ObjProgress.Dispose()
                    obPaste = Nothing
                End If
            End If
        Catch ex As Exception
            If Err.Number = 91 Then
                Err.Clear()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Counts rows for strFLID. A 15-character ID is looked up in FILEVERSION and a 10-character
    ''' one in CONTAINER. Any other length leaves RowCount at 0, so the function returns False, and
    ''' any database error also returns False. For example, "FLxxxxxxxx" (10 characters) checks
    ''' CONTAINER.
    ''' </summary>
    Public Function FileExists(ByVal strFLID As String) As Boolean
        Dim cmd As FbCommand
        Dim RowCount As Short
        Try
            cmd = New FbCommand
            cmd.Connection = fbcon
            cmd.Parameters.Add("@FILEID", strFLID)

            ' The ID's length alone selects the table; its prefix is not checked here.
            If strFLID.ToString.Length = 15 Then
                cmd.CommandText = "Select count(*) from FILEVERSION WHERE FILEID = @FILEID"
                RowCount = cmd.ExecuteScalar
            ElseIf strFLID.ToString.Length = 10 Then
                cmd.CommandText = "Select count(*) from CONTAINER WHERE FILEID = @FILEID"
                RowCount = cmd.ExecuteScalar
            End If

            ' A count of one or more means the item exists.
            If RowCount > 0 Then
                cmd.Dispose()
                Return True
            Else
                cmd.Dispose()
                Return False
            End If
        Catch ex As Exception
            ' Database failures count as "not found", so callers show their missing-item message
            ' instead of an error.
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Emails the selected items. They are exported into an Email folder under the temp path, then
    ''' attached by index to a MAPI message, which is sent with its dialog shown. For the two error
    ''' numbers handled in the Catch, an Outlook interop mail is built instead, attaching every file
    ''' in that folder. The MAPI session is signed off in the Finally whenever one was opened.
    ''' </summary>
    Private Sub miEmail_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miEmail.ItemClick
        Dim strEmptyFolderPath As String
        Try
            If Me.intSelTagPage = objMain.tabcMain.SelectedTabPageIndex Then
                Dim aRowsSelected() As Integer = gvSearch.GetSelectedRows()
                If aRowsSelected Is Nothing Or aRowsSelected.Length = 0 Then Exit Sub
                ' The folder is created if it is missing, or emptied of files otherwise. It must
                ' hold only this run's exports, because the Outlook fallback attaches every file
                ' in it.
                strEmptyFolderPath = System.IO.Path.GetTempPath & "Melranex" & "\Email"
                If Not Directory.Exists(strEmptyFolderPath) Then
                    Directory.CreateDirectory(strEmptyFolderPath)
                Else
                    Dim dir As DirectoryInfo
                    dir = New DirectoryInfo(strEmptyFolderPath)
                    dir.Attributes = FileAttributes.Normal
                    ' Only files directly in the folder are deleted; subfolders are left as they
                    ' are.
                    Dim aryFI As FileInfo() = dir.GetFiles()
                    For Each fi As FileInfo In aryFI
                        fi.Delete()
                    Next
                End If
                Try
                    ' A failure to sign on is ignored here. Errors from Compose or Send then reach
                    ' the outer Catch and its error-number switch.
                    objMain.AxMAPISession1.SignOn()
                    Application.DoEvents()
                Catch ex As Exception
                End Try
                objMain.AxMAPIMessages1.SessionID = objMain.AxMAPISession1.SessionID
                objMain.AxMAPIMessages1.Compose()
                frmScroll = New frmProgress(False)
                frmScroll.lblMsg.Text = "Exporting..."
                ' One progress step per selected row.
                frmScroll.pbcFile.Properties.Maximum = (gvSearch.GetSelectedRows()).Length
                frmScroll.Show()
                Try
                    Dim objPaste As clsCheckinCheckout
                    blnChrLimit = False
                    For idx As Integer = 0 To aRowsSelected.Length - 1
                        If InStr(gvSearch.GetDataRow(aRowsSelected(idx))("Path").ToString, strMainPath) Then
                            Dim temp_path As String = gvSearch.GetDataRow(aRowsSelected(idx))("Path").ToString
                            temp_path = temp_path.Replace(strMainPath & "\", "")
                            temp_path = temp_path.Substring(0, temp_path.LastIndexOf("."))
                            gvSearch.SetRowCellValue(aRowsSelected(idx), "Path", temp_path)
                        End If
                        ' The whole last segment goes to FileExists, so version entries are
                        ' checked in FILEVERSION.
                        If FileExists(gvSearch.GetRowCellValue(aRowsSelected(idx), "Path").ToString.Substring(gvSearch.GetRowCellValue(aRowsSelected(idx), "Path").ToString.LastIndexOf("\") + 1)) Then
                            objPaste = New clsCheckinCheckout
                            If blnChrLimit Then
                                Exit For
                            End If
                            objPaste.PasteFolderFile(gvSearch.GetDataRow(aRowsSelected(idx)), strEmptyFolderPath, False, Nothing, False, False)
                            frmScroll.pbcFile.Increment(1)
                            frmScroll.pbcFile.Update()
                        Else
                            ' A missing item closes the progress form and aborts the whole send.
                            ' The Finally still signs off the MAPI session.
                            frmScroll.Close()
                            DevExpress.XtraEditors.XtraMessageBox.Show(Message("A202"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    Next
                    objPaste = Nothing
                Catch ex As Exception
                End Try
                ' Each selected row becomes one attachment, found at the Email folder plus the
                ' row's Name.
                For idx As Integer = 0 To aRowsSelected.Length - 1
                    objMain.AxMAPIMessages1.AttachmentType = 0
                    objMain.AxMAPIMessages1.AttachmentIndex = idx
                    objMain.AxMAPIMessages1.AttachmentPathName = strEmptyFolderPath & "\" & gvSearch.GetRowCellValue(aRowsSelected(idx), "Name")
                Next
                ' Send(True) shows the mail dialog to the user instead of sending silently.
                objMain.AxMAPIMessages1.Send(True)
                frmScroll.Close()
            End If
        Catch ex As Exception
            ' For error numbers 32002 and 32011, an Outlook mail is drafted with every file in the
            ' Email folder attached and then shown. Error 91 is cleared. Any other error follows
            ' Show_Error.
            Select Case Err.Number
                Case 32002, 32011
                    Dim appOutlook As New Microsoft.Office.Interop.Outlook.ApplicationClass
                    Dim msgMessage As Microsoft.Office.Interop.Outlook.MailItem
                    msgMessage = appOutlook.CreateItem(Microsoft.Office.Interop.Outlook.OlItemType.olMailItem)
                    Dim di As DirectoryInfo = New DirectoryInfo(strEmptyFolderPath)
                    Dim aryFi As FileInfo() = di.GetFiles()
                    Dim Fi As FileInfo
                    For Each Fi In aryFi
                        msgMessage.Attachments.Add(Fi.FullName)
                    Next
                    msgMessage.Display()
                Case 91
                    Err.Clear()
                Case Else
                    If Show_Error Then
                        MessageBox.Show(ex.ToString)
                    End If
            End Select
        Finally
            ' A nonzero SessionID means a session was opened, so it is closed on every path out,
            ' including the early exit for a missing item.
            If objMain.AxMAPISession1.SessionID <> 0 Then
                objMain.AxMAPISession1.SignOff()
            End If
        End Try
        ' frmScroll is Nothing when the handler stopped before the progress form was created.
        If frmScroll Is Nothing Then
            Exit Sub
        End If
        frmScroll.Close()
        frmScroll.Dispose()
    End Sub

    ''' <summary>
    ''' Prepares the selected items for burning. Each item is exported into a Burn folder under the
    ''' temp path, with a Name/Path/Size row collected in dtbBurn, and frmBurnToCD is then opened
    ''' with that table. A missing item stops the run with A202, and the burn form is not opened.
    ''' </summary>
    Private Sub miBurn_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles miBurn.ItemClick
        Dim ObjBurnToCD As frmBurnToCD
        Dim dtbBurn As New DataTable
        Dim fbd As New FolderBrowserDialog
        Dim ObjProgres As New frmProgress(False)
        ObjProgres.lblMsg.Text = "Exporting..."
        Dim i As Integer
        Dim obj(2)
        ' dtbBurn's columns are Name, Path and Size, in the same order as obj(0) to obj(2) filled
        ' below.
        dtbBurn.Columns.Add("Name")
        dtbBurn.Columns.Add("Path")
        dtbBurn.Columns.Add("Size")
        Try
            If Me.intSelTagPage = objMain.tabcMain.SelectedTabPageIndex Then
                Dim aRowsSelected() As Integer
                aRowsSelected = gvSearch.GetSelectedRows()
                If aRowsSelected Is Nothing Or aRowsSelected.Length = 0 Then Exit Sub
                obj(0) = gvSearch.GetRowCellValue(i, "Name")
                obj(1) = gvSearch.GetRowCellValue(i, "Path")
                obj(2) = gvSearch.GetRowCellValue(i, "Size")
                Dim obBurn As New clsCheckinCheckout
                blnChrLimit = False
                ' blnChrLimit, cleared just before, stops the loop once it is True at the check
                ' before each paste.
                For i = 0 To aRowsSelected.Length - 1
                    If InStr(gvSearch.GetDataRow(aRowsSelected(i))("Path").ToString, strMainPath) Then
                        Dim temp_path As String = gvSearch.GetDataRow(aRowsSelected(i))("Path").ToString
                        temp_path = temp_path.Replace(strMainPath & "\", "")
                        temp_path = temp_path.Substring(0, temp_path.LastIndexOf("."))
                        gvSearch.SetRowCellValue(aRowsSelected(i), "Path", temp_path)
                    End If
                    obj(0) = gvSearch.GetRowCellValue(aRowsSelected(i), "Name")
                    obj(1) = gvSearch.GetRowCellValue(aRowsSelected(i), "Path")
                    obj(2) = gvSearch.GetRowCellValue(aRowsSelected(i), "Size")
                    ' The row is added before the existence check, but a missing item ends the
                    ' handler, so the table never reaches the burn form in that case.
                    dtbBurn.Rows.Add(obj)
                    If FileExists(obj(1).ToString.Substring(obj(1).ToString.LastIndexOf("\") + 1)) Then
                        If blnChrLimit Then
                            Exit For
                        End If
                        ' Every item goes to the same temp Burn folder, with the True argument
                        ' passed for this export.
                        obBurn.PasteFolderFile(gvSearch.GetDataRow(aRowsSelected(i)), System.IO.Path.GetTempPath & "\Melranex\Burn\", True, Nothing, False, False)
                    Else
                        DevExpress.XtraEditors.XtraMessageBox.Show(Message("A202"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' Stops at the first missing item; earlier exports stay in the temp
                        ' folder.
                        Exit Sub
                    End If
                Next
                obBurn = Nothing
                ' The burn form receives the collected table describing the exported items.
                ObjBurnToCD = New frmBurnToCD(dtbBurn, False)
                ObjBurnToCD.Show()
            End If

        Catch ex As Exception
            If Err.Number = 91 Then
                Err.Clear()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' A click whose recorded point lies outside every row clears the selection by unselecting
    ''' handles 0 to RowCount - 1.
    ''' </summary>
    Private Sub gdSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles gdSearch.Click
        Try
            Dim intIndex As Short
            ' Uses HitPoint, which the preceding MouseDown or MouseUp recorded for this click.
            If Not gvSearch.CalcHitInfo(HitPoint).InRow Then
                For intIndex = 0 To gvSearch.RowCount - 1
                    gvSearch.UnselectRow(intIndex)
                Next
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Drag-select: while the left button is held, each row the pointer enters has its selection
    ''' toggled. rowindex keeps the last toggled handle between calls, so moving within the same
    ''' row does not flip it again.
    ''' </summary>
    Private Sub gdSearch_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gdSearch.MouseMove
        Try
            If e.Button <> MouseButtons.Left Then Exit Sub
            Dim ghInfo As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo
            ghInfo = New DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo()
            ' Only a hit on a row cell toggles; the header, indicator and empty area are ignored
            ' while dragging.
            ghInfo = gvSearch.CalcHitInfo(New Point(e.X, e.Y))
            If ghInfo.HitTest.ToString = "RowCell" Then

                ' Staying on the same row does nothing, so moving the mouse within one row does
                ' not flip its selection back and forth.
                If rowindex = ghInfo.RowHandle Then
                    Exit Sub
                Else
                    If Not gvSearch.IsRowSelected(ghInfo.RowHandle) Then
                        gvSearch.SelectRow(ghInfo.RowHandle)
                        rowindex = ghInfo.RowHandle
                    Else
                        gvSearch.UnselectRow(ghInfo.RowHandle)
                        rowindex = ghInfo.RowHandle
                    End If
                End If
            End If
            ' Keeps HitPoint current while dragging, so a later Click tests the final position.
            Me.HitPoint.X = e.X
            Me.HitPoint.Y = e.Y
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' For this tab only, updates the path label and the status count when the selection changes.
    ''' With exactly one row selected, the focused row's PathID is filled from getPath and the label
    ''' shows it. With none or several selected, the label is cleared. The status bar caption always
    ''' shows the count, for example "3 object(s) selected".
    ''' </summary>
    Private Sub gvSearch_SelectionChanged(ByVal sender As Object, ByVal e As DevExpress.Data.SelectionChangedEventArgs) Handles gvSearch.SelectionChanged
        Dim aRowsSelected As Array
        Dim strFileID As String
        Dim vals() As String
        Try
            ' Selection events from other tabs' instances are ignored here, so the shared label
            ' and status bar reflect only the visible tab.
            If Me.intSelTagPage = objMain.tabcMain.SelectedTabPageIndex Then
                aRowsSelected = gvSearch.GetSelectedRows()
                If Not aRowsSelected Is Nothing Then
                    ' Only a single selection has one path to show.
                    If aRowsSelected.Length = 1 Then
                        strFileID = gvSearch.GetRowCellValue(gvSearch.FocusedRowHandle, "Path").ToString
                        strFileID = strFileID.Substring(strFileID.LastIndexOf("\") + 1, 10)
                        ' vals(1), the second ">"-separated field from getPath, is the item's
                        ' relative path used in the label.
                        vals = getPath(strFileID, CStr(gvSearch.GetRowCellValue(gvSearch.FocusedRowHandle, "Name")), 0, Nothing).Split(">")
                        gvSearch.SetRowCellValue(gvSearch.FocusedRowHandle, "PathID", vals(1))
                        lblSearchCond.Text = Replace("          Melranex\" & gvSearch.GetRowCellValue(aRowsSelected(0), "PathID"), "&", "&&")
                    Else
                        lblSearchCond.Text = ""
                    End If
                End If
                ' The caption reflects the selection count even when the label was cleared.
                objMain.Barbtnstatic.Caption = gvSearch.SelectedRowsCount.ToString & " object(s) selected"
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Keeps the status count in step after keyboard selection, which changes the selection without
    ''' a mouse release.
    ''' </summary>
    Private Sub gvSearch_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gvSearch.KeyUp
        Try
            objMain.Barbtnstatic.Caption = gvSearch.SelectedRowsCount.ToString & " object(s) selected"
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Refreshes objMain's profile panel and preview for the newly focused row. File rows ("FL")
    ''' load the profile and thumbnail, and other rows reset the panel. When nothing is selected,
    ''' setProfView is run through objMain.Invoke.
    ''' </summary>
    Private Sub gvSearch_FocusedRowChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles gvSearch.FocusedRowChanged
        Try
            ' Focus can move while no row is selected; the Else branch below then clears the
            ' profile panel.
            If gvSearch.SelectedRowsCount > 0 Then
                objMain.intNoOfPages = 0 'variable used in pervious and next page in View
                Dim strFileID As String
                strFileID = (gvSearch.GetRowCellValue(gvSearch.FocusedRowHandle, "Path")).ToString
                ' The 10 characters after Path's last backslash are the ID used for the profile
                ' lookup.
                strFileID = strFileID.Substring(strFileID.LastIndexOf("\") + 1, 10)
                If Not IsDBNull(gvSearch.GetRowCellValue(gvSearch.FocusedRowHandle, "Path")) Then
                    If gvSearch.GetRowCellValue(gvSearch.FocusedRowHandle, "Path") IsNot Nothing Then
                        If strFileID.StartsWith("FL") Then
                            stoprofile_search(strFileID, gvSearch.GetRowCellValue(gvSearch.FocusedRowHandle, gvSearch.Columns("Path")), gvSearch.GetRowCellValue(gvSearch.FocusedRowHandle, gvSearch.Columns("Name")))
                        Else
                            objMain.picPrev.Image = SetNoPreviewImage()
                            objMain.gdProf.DataSource = Nothing
                            objMain.GrpProfile.Text = "Profile"
                            objMain.ToolTipController1.SetToolTip(objMain.GrpProfile, "Profile")
                        End If
                    Else
                        objMain.picPrev.Image = SetNoPreviewImage()
                        objMain.gdProf.DataSource = Nothing
                        objMain.GrpProfile.Text = "Profile"
                        objMain.ToolTipController1.SetToolTip(objMain.GrpProfile, "Profile")
                    End If
                Else
                    objMain.picPrev.Image = SetNoPreviewImage()
                    objMain.gdProf.DataSource = Nothing
                    objMain.GrpProfile.Text = "Profile"
                    objMain.ToolTipController1.SetToolTip(objMain.GrpProfile, "Profile")
                End If
                ' Deleting from the file menu is disabled whenever focus moves in the results.
                objMain.miDeletefile.Enabled = False
            Else
                ' Invoke runs setProfView synchronously on the thread that owns objMain.
                Dim clsdispla As New Display(AddressOf setProfView)
                objMain.Invoke(clsdispla)
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Clears the profile grid, resets the caption and tooltip to "Profile", and disables the file
    ''' menu's delete item.
    ''' </summary>
    Private Sub setProfView()
        objMain.gdProf.DataSource = Nothing
        objMain.GrpProfile.Text = "Profile"
        objMain.ToolTipController1.SetToolTip(objMain.GrpProfile, "Profile")
        objMain.miDeletefile.Enabled = False
    End Sub
    ''' <summary>
    ''' Loads the profile of strfileid into objMain's profile grid and the thumbnail of the focused
    ''' row into the preview box. The ext argument receives the item's Name from every caller here,
    ''' and only its extension is used. optimizeMemory runs in the Finally after every call.
    ''' </summary>
    Private Sub stoprofile_search(ByVal strfileid As String, ByVal path As String, ByVal ext As String, Optional ByVal mytrans As FbTransaction = Nothing)
        Dim cmdgetprofile As FbCommand
        Dim drs As FbDataReader
        Dim dr As DataRow
        Dim filestream As FileStream = Nothing
        Try
            ' Joins the file's property values with their property and profile names.
            cmdgetprofile = New FbCommand("Select pf.profilename,pr.propertyname,fp.propertyvalue from fileprofile fp, profile pf, properties pr where (fp.profileid=pf.profileid) and (pr.propertyid=fp.propertyid) and (fp.fileid=@FILEID)", fbcon)
            cmdgetprofile.Parameters.Add("@FILEID", strfileid)
            ' The command joins the given transaction only when one is supplied.
            If mytrans IsNot Nothing Then
                cmdgetprofile.Transaction = mytrans
            End If
            drs = cmdgetprofile.ExecuteReader
            'Create a new DataTable.
            Dim fprof As DataTable = New DataTable("tabprof")
            'Create new DataColumn, set DataType, ColumnName and add to DataTable.
            Dim MyCol(0) As DataColumn
            ' A single text column holds names and values in alternating rows.
            MyCol(0) = New DataColumn("Profile", Type.GetType("System.String"))
            fprof.Columns.AddRange(MyCol)
            ' Each result row adds two rows, the property name and then its value, and the caption
            ' takes the row's profile name, so the last row's name wins. For example, (P, Status,
            ' Draft) and (P, Owner, Sales) give "Status", "Draft", "Owner", "Sales" and the
            ' caption "Profile: P".
            While drs.Read
                ' "&" is doubled so the caption shows it literally instead of treating it as a
                ' mnemonic.
                objMain.GrpProfile.Text = "Profile: " & Replace(drs(0), "&", "&&")
                objMain.ToolTipController1.SetToolTip(objMain.GrpProfile, Replace(drs(0), "&", "&&"))
                dr = fprof.NewRow
                dr(0) = drs(1)
                fprof.Rows.Add(dr)
                dr = fprof.NewRow
                dr(0) = drs(2)
                fprof.Rows.Add(dr)
            End While
            drs.Close()

            ' An item with no profile rows gets an empty grid and the plain caption.
            If fprof.Rows.Count > 0 Then
                objMain.gdProf.DataSource = (fprof)
                objMain.gvProf.Columns(0).ColumnEdit = objMain.memoProfile
                ' Leaves no row focused, so nothing in the profile list appears highlighted.
                objMain.gvProf.FocusedRowHandle = -1
            Else
                objMain.gdProf.DataSource = Nothing
                objMain.GrpProfile.Text = "Profile"
                objMain.ToolTipController1.SetToolTip(objMain.GrpProfile, "Profile")
            End If

            ' Only a name with a dot gets a preview; the rest get the no-preview image.
            If InStr(ext, ".") > 0 Then
                ext = ext.Substring(ext.LastIndexOf("."))
                Try
                    objMain.picPrev.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Clip
                    Dim strPath As String = strMainPath & "\" & path & ext
                    ' The thumbnail is looked up by the focused row's full last Path segment, not
                    ' by strfileid.
                    Dim strFlID As String = CStr(gvSearch.GetRowCellValue(gvSearch.FocusedRowHandle, "Path"))
                    strFlID = strFlID.Substring(strFlID.LastIndexOf("\") + 1)
                    Dim c As New FbCommand("select thumbnail from container where fileid= @FILEID", fbcon)
                    c.Parameters.Add("@FILEID", strFlID)
                    Dim objThumbnail As Object = c.ExecuteScalar
                    ' A missing thumbnail hides the open button and the page controls along with
                    ' the preview.
                    If objThumbnail Is System.DBNull.Value Then
                        objMain.picPrev.Image = SetNoPreviewImage()
                        objMain.cmdOPenFile.Visible = False
                        objMain.PanelControl4.Visible = False
                        objMain.cmdPrevPg.Visible = False
                        objMain.cmdNextPg.Visible = False
                        objMain.pnlPrevNext.Visible = False
                    Else
                        Dim blob() As Byte
                        blob = objThumbnail
                        objMain.picPrev.Image = ShowThumbnails(blob)
                        objMain.cmdOPenFile.Visible = True
                        objMain.PanelControl4.Visible = True
                        ' Page buttons appear only for .pdf, .tiff and .tif names, compared in
                        ' lower case.
                        If gvSearch.GetRowCellValue(gvSearch.FocusedRowHandle, gvSearch.Columns("Name")).ToString.ToLower.EndsWith(".pdf") Or gvSearch.GetRowCellValue(gvSearch.FocusedRowHandle, gvSearch.Columns("Name")).ToString.ToLower.EndsWith(".tiff") Or gvSearch.GetRowCellValue(gvSearch.FocusedRowHandle, gvSearch.Columns("Name")).ToString.ToLower.EndsWith(".tif") Then
                            objMain.cmdPrevPg.Visible = True
                            objMain.cmdNextPg.Visible = True
                            objMain.pnlPrevNext.Visible = True
                        Else
                            objMain.cmdPrevPg.Visible = False
                            objMain.cmdNextPg.Visible = False
                            objMain.pnlPrevNext.Visible = False
                        End If
                    End If
                    c.Dispose()
                    ' Zoom is used when the image exceeds the box in either dimension, and Clip
                    ' otherwise. A 400 by 300 image in a 250 by 300 box zooms because of its
                    ' width; a 200 by 150 image is clipped, which shows it at full size.
                    If objMain.picPrev.Image.Width > objMain.picPrev.Width Or objMain.picPrev.Image.Height > objMain.picPrev.Height Then
                        objMain.picPrev.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom
                    Else
                        objMain.picPrev.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Clip
                    End If
                    ' Lets the preview repaint before the handler continues.
                    Application.DoEvents()
                Catch ex As Exception
                    ' Any preview failure falls back to the no-preview image instead of reporting
                    ' an error.
                    objMain.picPrev.Image = SetNoPreviewImage()
                    If filestream IsNot Nothing Then
                        filestream.Close()
                    End If
                End Try
            Else
                objMain.picPrev.Image = SetNoPreviewImage()
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
            ' Runs after every call, whether or not a profile or preview was found.
            optimizeMemory()
        End Try
    End Sub

    ''' <summary>
    ''' Enter routes to the double-click handler, which also requires HitPoint to lie over a row.
    ''' Delete repeats the Delete menu's per-row logic for this tab, without the step that trims the
    ''' main path from Path.
    ''' </summary>
    Private Sub gvSearch_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gvSearch.KeyDown
        Try
            ' A KeyEventArgs is an EventArgs, so it can be passed straight to the double-click
            ' handler.
            If e.KeyCode = Keys.Enter Then
                gvSearch_DoubleClick(gdSearch, e)
            ElseIf e.KeyCode = Keys.Delete Then
                Try
                    Dim idx As Short
                    If Me.intSelTagPage = objMain.tabcMain.SelectedTabPageIndex Then
                        ' As with the menu item, nothing is deleted while
                        ' objMain.blnSearchTreeGrid is True.
                        If Not objMain.blnSearchTreeGrid Then


                            Dim aRowsSelected As Array
                            aRowsSelected = gvSearch.GetSelectedRows()
                            For idx = 0 To aRowsSelected.Length - 1
                                If idx = 0 Then
                                    If DevExpress.XtraEditors.XtraMessageBox.Show(Message("A12"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                                        Exit Sub
                                    End If
                                End If
                                ' The ID check uses the 10 characters after the last backslash, so
                                ' it always looks up CONTAINER.
                                If FileExists(gvSearch.GetDataRow(aRowsSelected(idx))("Path").ToString.Substring(gvSearch.GetDataRow(aRowsSelected(idx))("Path").ToString.LastIndexOf("\") + 1, 10)) Then
                                    If gvSearch.GetDataRow(aRowsSelected(idx))("Path") IsNot Nothing Then
                                        If gvSearch.GetDataRow(aRowsSelected(idx))("Path").ToString.Substring(gvSearch.GetDataRow(aRowsSelected(idx))("Path").ToString.LastIndexOf("\") + 1, 2) = "FL" Then
                                            Dim dr As DataRow
                                            dr = gvSearch.GetDataRow(aRowsSelected(idx))
                                            Dim delobj As New clsDeleteFileFolders("")
                                            delobj.DeleteFileFolder(dr("FileID"), dr("Name"), 0, dr("Path").ToString.Substring(dr("Path").ToString.LastIndexOf("\") - 10, 10), delobj.GetDrawerID(dr("Path").ToString.Substring(0, 10)), (gvSearch.GetDataRow(aRowsSelected(idx))("Size").ToString))
                                            delobj.Connection(False)
                                            delobj = Nothing
                                            dr = Nothing
                                        Else
                                            If gvSearch.GetDataRow(aRowsSelected(idx))("Path").ToString.Substring(gvSearch.GetDataRow(aRowsSelected(idx))("Path").ToString.LastIndexOf("\") + 1, 2) = "FD" Then
                                                Dim dr As DataRow
                                                dr = gvSearch.GetDataRow(aRowsSelected(idx))
                                                Dim delobj As New clsDeleteFileFolders("")
                                                delobj.DeleteFileFolder(dr("FileID"), dr("Name"), 1, dr("Path").ToString.Substring(dr("Path").ToString.LastIndexOf("\") - 10, 10), delobj.GetDrawerID(dr("Path").ToString.Substring(0, 10)), "0")
                                                delobj.Connection(False)
                                                delobj = Nothing
                                                dr = Nothing
                                            End If
                                        End If
                                    End If
                                Else
                                    DevExpress.XtraEditors.XtraMessageBox.Show(Message("A94"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                            Next
                            ' Same handle shift as in the menu delete: each handle is reduced by
                            ' the number of rows already removed.
                            Dim int_delcnt As Integer = 0
                            For idx = 0 To aRowsSelected.Length - 1
                                gvSearch.DeleteRow(aRowsSelected(idx) - int_delcnt)
                                int_delcnt += 1
                            Next
                            ' The label is cleared because the row it described may be gone.
                            lblSearchCond.Text = ""

                            objMain.SetRecyclebinIcon(Nothing)
                        End If
                    End If
                Catch ex As Exception
                    If Err.Number = 91 Then
                        Err.Clear()
                    Else
                        If Show_Error Then
                            MessageBox.Show(ex.ToString)
                        End If
                    End If
                End Try
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Type-ahead. If both the focused row's Name and the next row's Name start with the typed
    ''' letter, ignoring case, the selection steps to the next row. Otherwise FindRowHandleByKey
    ''' picks the row. For example, with "alpha", "apple" and "bravo" and "alpha" focused, pressing
    ''' "a" moves to "apple". A failure, such as an empty Name, is ignored.
    ''' </summary>
    Private Sub gvsearch_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles gvSearch.KeyPress
        Try
            Dim CurrPos As Integer
            Dim NewPoz As Integer
            CurrPos = gvSearch.FocusedRowHandle
            ' Compares only the first character, in lower case on both sides.
            If gvSearch.GetRowCellValue(gvSearch.FocusedRowHandle, gvSearch.Columns("Name")).ToString.Substring(0, 1).ToLower = e.KeyChar.ToString.ToLower Then
                ' IsValidRowHandle keeps the look-ahead from reading past the last row.
                If gvSearch.IsValidRowHandle(gvSearch.FocusedRowHandle + 1) AndAlso gvSearch.GetRowCellValue(gvSearch.FocusedRowHandle + 1, gvSearch.Columns("Name")).ToString.Substring(0, 1).ToLower = e.KeyChar.ToString.ToLower Then
                    gvSearch.UnselectRow(CurrPos)
                    NewPoz = gvSearch.FocusedRowHandle + 1
                    gvSearch.SelectRow(NewPoz)
                    gvSearch.FocusedRowHandle = NewPoz
                    Exit Sub
                End If
            End If
            ' The current row is unselected before the search, so exactly one row ends up
            ' selected.
            gvSearch.UnselectRow(CurrPos)
            NewPoz = FindRowHandleByKey(gvSearch, e.KeyChar)
            ' -999999 is the grid's invalid row handle. When no row matches, the previous row is
            ' selected and focused again.
            If NewPoz = -999999 Then
                gvSearch.SelectRow(CurrPos)
                gvSearch.FocusedRowHandle = CurrPos
            Else
                gvSearch.SelectRow(NewPoz)
                gvSearch.FocusedRowHandle = NewPoz
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' While the Picture column is visible, its focused cell is highlighted in gray, and any other
    ''' column shows no focused-cell highlight. While it is hidden, nothing changes.
    ''' </summary>
    Private Sub gvSearch_FocusedColumnChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.FocusedColumnChangedEventArgs) Handles gvSearch.FocusedColumnChanged
        If gvSearch.Columns("Picture").Visible Then
            If gvSearch.FocusedColumn Is gvSearch.Columns("Picture") Then
                gvSearch.OptionsSelection.EnableAppearanceFocusedCell = True
                gvSearch.Appearance.FocusedCell.BackColor = Color.Gray
            Else
                gvSearch.Appearance.FocusedCell.BackColor = Color.White
                gvSearch.OptionsSelection.EnableAppearanceFocusedCell = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' On focus, reloads the profile panel and preview for the focused row, just as
    ''' FocusedRowChanged does. It stops early when focus is on the grid's invalid handle, which is
    ''' compared as the text "-999999".
    ''' </summary>
    Private Sub gvSearch_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles gvSearch.GotFocus
        Try
            If gvSearch.SelectedRowsCount > 0 Then
                objMain.intNoOfPages = 0 'variable used in pervious and next page in View

                ' The invalid handle has no Path to read, so nothing is loaded.
                If gvSearch.FocusedRowHandle.ToString = "-999999" Then
                    Exit Sub
                End If
                Dim strFileID As String
                strFileID = (gvSearch.GetRowCellValue(gvSearch.FocusedRowHandle, "Path")).ToString
                strFileID = strFileID.Substring(strFileID.LastIndexOf("\") + 1, 10)
                If Not IsDBNull(gvSearch.GetRowCellValue(gvSearch.FocusedRowHandle, "Path")) Then
                    If gvSearch.GetRowCellValue(gvSearch.FocusedRowHandle, "Path") IsNot Nothing Then
                        If strFileID.StartsWith("FL") Then
                            stoprofile_search(strFileID, gvSearch.GetRowCellValue(gvSearch.FocusedRowHandle, gvSearch.Columns("Path")), gvSearch.GetRowCellValue(gvSearch.FocusedRowHandle, gvSearch.Columns("Name")))
                        Else
                            objMain.picPrev.Image = SetNoPreviewImage()
                            objMain.gdProf.DataSource = Nothing
                            objMain.GrpProfile.Text = "Profile"
                            objMain.ToolTipController1.SetToolTip(objMain.GrpProfile, "Profile")
                        End If
                    Else
                        objMain.picPrev.Image = SetNoPreviewImage()
                        objMain.gdProf.DataSource = Nothing
                        objMain.GrpProfile.Text = "Profile"
                        objMain.ToolTipController1.SetToolTip(objMain.GrpProfile, "Profile")
                    End If
                Else
                    objMain.picPrev.Image = SetNoPreviewImage()
                    objMain.gdProf.DataSource = Nothing
                    objMain.GrpProfile.Text = "Profile"
                    objMain.ToolTipController1.SetToolTip(objMain.GrpProfile, "Profile")
                End If
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

#End Region

End Class
