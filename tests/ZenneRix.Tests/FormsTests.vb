Imports System.Reflection
Imports System.Windows.Forms
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraTreeList.Nodes
Imports ZenneRix
Imports ZenneRix.MainModule

Public Class FormsTests
    Inherits VaultTest
    ''' <summary>
    ''' Opens every form of the program over the started main window, made as the program makes it
    ''' (New() unless listed). Show_Error is set so that an exception a form catches reaches a
    ''' message box, which counts as a failure.
    ''' </summary>
    <Fact>
    Public Sub EveryFormOpens()
        Dim main = Vault.Start()
        Dim cab = AllNodes(main.trvExplorer.Nodes).First(Function(n) CStr(n.GetValue(0)) = "My Cabinet")
        Dim path = CStr(cab.GetValue(1))
        Dim burn As New DataTable
        burn.Columns.Add("Name") : burn.Columns.Add("Path") : burn.Columns.Add("Size")
        Dim made As New Dictionary(Of Type, Func(Of Form)) From {
            {GetType(frmAddCategory), Function() New frmAddCategory("N", 0)}, {GetType(frmAddItem), Function() New frmAddItem("N", 0, 0)},
            {GetType(frmAddFileFolder), Function() New frmAddFileFolder(path, True)}, {GetType(frmAdd_EditRepository), Function() New frmAdd_EditRepository(1)},
            {GetType(frmAdvancedScanSettings), Function() New frmAdvancedScanSettings(False, 0, 0, 0, False, False, False, 0, 0)},
            {GetType(frmBurnToCD), Function() New frmBurnToCD(burn, False)}, {GetType(frmCanbinet_Folder), Function() New frmCanbinet_Folder(True, cab)},
            {GetType(frmExportToCD), Function() New frmExportToCD(False)}, {GetType(frmFilProfile), Function() New frmFilProfile("a.txt", path, "0", Date.Today.ToString(), "1")},
            {GetType(frmProfProperty), Function() New frmProfProperty(path, 0)}, {GetType(frmReminder), Function() New frmReminder("1", "Task", Date.Today)},
            {GetType(frmReorder), Function() New frmReorder("N", 0)}, {GetType(frmScanner), Function() New frmScanner(path, Vault.DataFolder, False)},
            {GetType(frmSearch), Function() New frmSearch("", True, "", 0)}, {GetType(frmTask), Function() New frmTask(True)},
            {GetType(frmTemp), Function() New frmTemp("D", Nothing, Nothing)}, {GetType(frmMessageYesNo), Function() New frmMessageYesNo()},
            {GetType(frmOpenVault), Function() New frmOpenVault()}, {GetType(frmProgress), Function() New frmProgress()}, {GetType(frmSaveSearch), Function() New frmSaveSearch()},
            {GetType(frmFolProfile), Function()
                                         Call New clsfolproperties(path, CStr(cab.GetValue(0)), CStr(cab.GetValue(0)), Nothing, cab).folderexists(0)
                                         Return Application.OpenForms.OfType(Of frmFolProfile)().Single()
                                     End Function},
            {GetType(frmCopy), Function() New frmCopy("FL00000001", 0, 1)}, {GetType(frmVersionviewer), Function() New frmVersionviewer("FL00000001", path)},
            {GetType(frmPreviewPdf), Function() New frmPreviewPdf(path & ".pdf")}}
        ' Made (their resources load) but not shown: they show a file of the vault, or (frmforget) the
        ' password question, and open only from the jobs that have one.
        Dim notShown = {GetType(frmCopy), GetType(frmVersionviewer), GetType(frmPreviewPdf), GetType(frmforget)}

        Dim failed As New List(Of String)
        Dim current As String = Nothing
        Dim onError As Threading.ThreadExceptionEventHandler = Sub(s, e) failed.Add(current & ": " & e.Exception.ToString())
        AddHandler Application.ThreadException, onError
        ' Closes the modal boxes and forms a form shows from its Load; a message box is a failure.
        Dim watch As New Timer With {.Interval = 200}
        Vault.Watchers.Add(watch)
        AddHandler watch.Tick, Sub()
                                   For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                                       Dim textField = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                       If textField IsNot Nothing Then failed.Add(current & " showed: " & CStr(textField.GetValue(f)))
                                       f.Close()
                                   Next
                               End Sub
        watch.Start()
        Show_Error = True
        For Each t In GetType(frmMain).Assembly.GetTypes().Where(Function(x) GetType(Form).IsAssignableFrom(x) AndAlso x IsNot GetType(frmMain)).OrderBy(Function(x) x.Name)
            current = t.Name
            Dim form As Form = Nothing
            Try
                form = If(made.ContainsKey(t), made(t)(), CType(Activator.CreateInstance(t), Form))
                If Not notShown.Contains(t) Then
                    form.Show()
                    Application.DoEvents()
                    ' Closing frmRegister unregistered ends the program (the licence check): it is only disposed.
                    If TypeOf form Is frmRegister Then form.Dispose() Else form.Close()
                    Application.DoEvents()
                End If
            Catch ex As Exception
                failed.Add(t.Name & ": " & If(ex.InnerException, ex).ToString())
            End Try
            If form IsNot Nothing Then form.Dispose()
        Next
        Show_Error = False
        watch.Stop()
        RemoveHandler Application.ThreadException, onError
        Vault.Stop()
        Assert.True(failed.Count = 0, String.Join(Environment.NewLine & Environment.NewLine, failed))
    End Sub

    ''' <summary>Raises a protected mouse handler of the control, as a real mouse event does.</summary>
    Private Shared Sub Mouse(c As Control, handler As String, clicks As Integer, x As Integer, y As Integer)
        c.GetType().GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {New MouseEventArgs(MouseButtons.Left, clicks, x, y, 0)})
    End Sub

    ''' <summary>
    ''' The explorer grid of the start lists My Cabinet under the vault root; a click focuses its
    ''' row and a double-click on it opens the cabinet in the tree and the grid.
    ''' </summary>
    <Fact>
    Public Sub ExplorerGridOpensTheCabinetOnDoubleClick()
        Dim main = Vault.Start()
        Dim grid = main.tabcMain.SelectedTabPage.Controls.OfType(Of GridControl)().Single()
        Dim view = CType(grid.MainView, GridView)
        Dim root = main.trvExplorer.FocusedNode
        Dim row = Enumerable.Range(0, view.RowCount).Single(Function(h) CStr(view.GetRowCellValue(h, "Name")) = "My Cabinet")
        ' The grid control draws on a DataGridView: press and release over the row, then again.
        Dim cells = grid.Controls.OfType(Of DataGridView)().Single()
        Dim r = cells.GetRowDisplayRectangle(row, False)
        Dim x = r.Left + 30, y = r.Top + r.Height \ 2
        Mouse(cells, "OnMouseDown", 1, x, y) : Mouse(cells, "OnMouseUp", 1, x, y)
        Assert.Equal("My Cabinet", CStr(view.GetFocusedDataRow()("Name")))
        Mouse(cells, "OnMouseDown", 2, x, y) : Mouse(cells, "OnMouseDoubleClick", 2, x, y) : Mouse(cells, "OnMouseUp", 2, x, y)
        Application.DoEvents()
        Assert.Equal("My Cabinet", CStr(main.trvExplorer.FocusedNode.GetValue(0)))
        Assert.Same(root, main.trvExplorer.FocusedNode.ParentNode)
        Dim viewNow = CType(main.tabcMain.SelectedTabPage.Controls.OfType(Of GridControl)().Single().MainView, GridView)
        Assert.DoesNotContain("My Cabinet", Enumerable.Range(0, viewNow.RowCount).Select(Function(h) CStr(viewNow.GetRowCellValue(h, "Name"))))
        Vault.Stop()
    End Sub
End Class
