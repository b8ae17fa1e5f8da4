' Sets up a read-only explorer grid inside a tab page, tied to a tree's focused node, and hands it
' to a clsExplorerGridFill helper for its contents. The three-argument constructor stores the tab
' and tree, stamps the tab's Tag with the focused node's Id, and turns off most grid menus and
' customization. It then attaches the given popup menu, docks the grid into the tab and asks the
' helper to fill it.
Partial Public Class clsExplorer
    Private WithEvents PopupGridFileFolder As DevExpress.XtraBars.PopupMenu ' popup of gridview on rightclick
    Private WithEvents gvExplorer As DevExpress.XtraGrid.Views.Grid.GridView
    Private WithEvents gdExplorer As New DevExpress.XtraGrid.GridControl
    Private focNode As DevExpress.XtraTreeList.Nodes.TreeListNode
    Private trvExplorer As New DevExpress.XtraTreeList.TreeList
    Private tpExplorer As DevExpress.XtraTab.XtraTabPage
    Private objFillExplorer As clsExplorerGridFill
    Dim HitPoint As New System.Drawing.Point
    Dim HitPoint4DblClk As New System.Drawing.Point
    Dim hitInfo As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo = Nothing
    Dim blnDragDrop As Boolean = True
    Public blnname As Boolean
    Public blndate As Boolean
    Public blnsize As Boolean
    Dim blnMouseDown As Boolean = False

    ''' <summary>
    ''' Leaves the grid view, popup and fill helper unset; only the three-argument constructor
    ''' builds them.
    ''' </summary>
    Public Sub New()
    End Sub
    Public Sub New(ByRef tpMain As DevExpress.XtraTab.XtraTabPage, ByRef trvMain As DevExpress.XtraTreeList.TreeList, ByVal popupmenu As DevExpress.XtraBars.PopupMenu)
        Try
            trvExplorer = trvMain
            tpExplorer = tpMain
            ' If the tree has no focused node this throws, and the catch ends construction before
            ' the grid is added to the tab.
            tpExplorer.Tag = trvMain.FocusedNode.Id
            focNode = trvExplorer.FocusedNode()
            tpExplorer.Tag = focNode.Id
            gvExplorer = New DevExpress.XtraGrid.Views.Grid.GridView
            gdExplorer.AllowDrop = True

            'set properties of explorer grid
            gdExplorer.MainView = gvExplorer
            gvExplorer.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.None 'hides gridview focus rectangle inside grid
            gvExplorer.OptionsView.ShowGroupPanel = False
            gvExplorer.OptionsView.ShowIndicator = False
            gvExplorer.OptionsCustomization.AllowFilter = False
            gvExplorer.OptionsSelection.EnableAppearanceFocusedCell = False
            gvExplorer.OptionsBehavior.Editable = False
            gdExplorer.Size = New System.Drawing.Size(240, 176)
            gdExplorer.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {gvExplorer})
            gdExplorer.Dock = DockStyle.Fill
            gvExplorer.OptionsMenu.EnableColumnMenu = False
            gvExplorer.OptionsMenu.EnableFooterMenu = False
            gvExplorer.OptionsMenu.EnableGroupPanelMenu = False
            gvExplorer.OptionsCustomization.AllowColumnMoving = False 'disallow column moving for grid
            gvExplorer.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder ' to remove gridview border
            ' HideSelectionRow colours apply to selected rows while the grid lacks focus, and take
            ' effect only because the Use flags below are True.
            gvExplorer.Appearance.HideSelectionRow.BackColor = System.Drawing.SystemColors.InactiveCaptionText
            gvExplorer.Appearance.HideSelectionRow.ForeColor = System.Drawing.Color.Black
            gvExplorer.Appearance.HideSelectionRow.Options.UseBackColor = True
            gvExplorer.Appearance.HideSelectionRow.Options.UseForeColor = True
            'popup of right click of gridview
            PopupGridFileFolder = popupmenu
            ' The grid joins the tab before it is raised with BringToFront, so it draws above any
            ' other Fill-docked control there.
            tpExplorer.Controls.Add(gdExplorer)
            gdExplorer.BringToFront()
            ' The helper gets the same tab, tree and grid, and treeClickEvent runs only after the
            ' grid is already in the tab.
            objFillExplorer = New clsExplorerGridFill(tpExplorer, trvExplorer, gdExplorer)
            objFillExplorer.treeClickEvent()
        Catch ex As Exception
            ' When Show_Error is False, setup failures are swallowed silently.
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub
    Private Sub gvExplorer_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles gvExplorer.GotFocus
    End Sub

End Class
