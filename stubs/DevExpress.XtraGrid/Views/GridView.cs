// Stand-in for XtraGrid's GridView (DevExpress.XtraGrid.Views.Grid) — the rest of the class whose
// other part is src/DevExpress.XtraGrid/Views/Grid/GridView.cs (compiled in as is): the fields and
// helpers that part uses, the option sets, the look applied to the DataGridView, the custom-draw and
// custom-editor events, CalcHitInfo, and the non-public ViewInfo/fViewInfo the program reads by reflection.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Data;
using DevExpress.Utils;
using DevExpress.Utils.Drawing;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Grid.Customization;
using DevExpress.XtraGrid.Views.Grid.Handler;
using DevExpress.XtraGrid.Views.Grid.ViewInfo;

namespace DevExpress.XtraGrid.Views.Grid {
    public interface IGridDesignTime { }

    [Flags] public enum ScrollStyleFlags { None = 0, LiveVertScroll = 1, LiveHorzScroll = 2 }
    public enum DrawFocusRectStyle { None, CellFocus, RowFocus, RowFullFocus }
    public enum GridState { Normal, Editing, ColumnDown, ColumnDragging, ColumnSizing, RowDetailSizing, RowSizing, Selection, Scrolling }
    public enum GroupFooterShowMode { Hidden, VisibleIfExpanded, VisibleAlways }
    [Flags] public enum BehaviorOptionsFlags { None = 0, Editable = 1, AllowIncrementalSearch = 2, AutoExpandAllGroups = 4, RowAutoHeight = 8, MultiSelect = 16, EnableMasterViewMode = 32, UseTabKey = 64, EnterMoveNextColumn = 128, AllowSort = 256, AllowFilter = 512, AllowGroup = 1024, AllowColumnMoving = 2048 }
    [Flags] public enum PrintOptionsFlags { None = 0, PrintHorzLines = 1, PrintVertLines = 2, PrintPreview = 4, UsePrintStyles = 8, ExpandAllDetails = 16, PrintHeader = 32, PrintFooter = 64 }
    [Flags] public enum ViewOptionsFlags { None = 0, ShowGroupPanel = 1, ShowIndicator = 2, ColumnAutoWidth = 4, ShowColumnHeaders = 8, ShowHorzLines = 16, ShowVertLines = 32, ShowFooter = 64, ShowDetailButtons = 128, ShowFilterPanel = 256, EnableAppearanceEvenRow = 512, EnableAppearanceOddRow = 1024 }
    [Flags] public enum MenuOptionsFlags { None = 0, EnableColumnMenu = 1, EnableFooterMenu = 2, EnableGroupPanelMenu = 4 }

    public class GridOptionsBehavior : ColumnViewOptionsBehavior {
        public bool AutoExpandAllGroups { get; set; }
        public bool AllowAddRows { get; set; } = true;
        public bool AllowDeleteRows { get; set; } = true;
    }
    public class GridOptionsSelection : ColumnViewOptionsSelection {
        public bool InvertSelection { get; set; }
        public bool UseIndicatorForSelection { get; set; } = true;
    }
    public class GridOptionsView : ColumnViewOptionsView {
        public bool ShowGroupPanel { get; set; } = true;
        public bool ShowIndicator { get; set; } = true;
        public bool ShowColumnHeaders { get; set; } = true;
        public bool ShowHorzLines { get; set; } = true;
        public bool ShowVertLines { get; set; } = true;
        public bool ShowDetailButtons { get; set; } = true;
        public bool ShowChildrenInGroupPanel { get; set; }
        public bool ShowFooter { get; set; }
        public bool ShowPreview { get; set; }
        public bool ShowAutoFilterRow { get; set; }
        public bool ShowNewItemRow { get; set; }
        public bool ShowGroupedColumns { get; set; }
        public bool ColumnAutoWidth { get; set; } = true;
        public bool RowAutoHeight { get; set; }
        public bool EnableAppearanceEvenRow { get; set; }
        public bool EnableAppearanceOddRow { get; set; }
    }
    public class GridOptionsHint : ViewBaseOptions {
        public bool ShowCellHints { get; set; } = true;
        public bool ShowColumnHeaderHints { get; set; } = true;
    }
    public class GridOptionsDetail : ViewBaseOptions {
        public bool EnableMasterViewMode { get; set; } = true;
        public bool ShowDetailTabs { get; set; } = true;
        public bool AllowZoomDetail { get; set; } = true;
    }
    public class GridOptionsCustomization : ViewBaseOptions {
        public bool AllowColumnMoving { get; set; } = true;
        public bool AllowColumnResizing { get; set; } = true;
        public bool AllowFilter { get; set; } = true;
        public bool AllowSort { get; set; } = true;
        public bool AllowGroup { get; set; } = true;
        public bool AllowRowSizing { get; set; }
    }
    public class GridOptionsNavigation : ViewBaseOptions {
        public bool UseTabKey { get; set; } = true;
        public bool EnterMoveNextColumn { get; set; }
        public bool AutoFocusNewRow { get; set; }
        public bool AutoMoveRowFocus { get; set; } = true;
    }
    public class GridOptionsMenu : ViewBaseOptions {
        public bool EnableColumnMenu { get; set; } = true;
        public bool EnableFooterMenu { get; set; } = true;
        public bool EnableGroupPanelMenu { get; set; } = true;
    }
    public class GridOptionsPrint : ViewBaseOptions {
        public bool ExpandAllDetails { get; set; }
        public bool PrintHorzLines { get; set; } = true;
        public bool PrintVertLines { get; set; } = true;
        public bool PrintPreview { get; set; }
        public bool UsePrintStyles { get; set; }
        public bool PrintHeader { get; set; } = true;
        public bool PrintFooter { get; set; } = true;
    }

    /// <summary>The view's appearance sets; the row, even/odd, selected and empty-area colours reach the DataGridView.</summary>
    public class GridViewAppearances {
        public AppearanceObject Row { get; } = new AppearanceObject();
        public AppearanceObject EvenRow { get; } = new AppearanceObject();
        public AppearanceObject OddRow { get; } = new AppearanceObject();
        public AppearanceObject FocusedRow { get; } = new AppearanceObject();
        public AppearanceObject FocusedCell { get; } = new AppearanceObject();
        public AppearanceObject SelectedRow { get; } = new AppearanceObject();
        public AppearanceObject HideSelectionRow { get; } = new AppearanceObject();
        public AppearanceObject Empty { get; } = new AppearanceObject();
        public AppearanceObject HeaderPanel { get; } = new AppearanceObject();
        public AppearanceObject GroupPanel { get; } = new AppearanceObject();
        public AppearanceObject GroupRow { get; } = new AppearanceObject();
        public AppearanceObject GroupButton { get; } = new AppearanceObject();
        public AppearanceObject GroupFooter { get; } = new AppearanceObject();
        public AppearanceObject FooterPanel { get; } = new AppearanceObject();
        public AppearanceObject ColumnFilterButton { get; } = new AppearanceObject();
        public AppearanceObject ColumnFilterButtonActive { get; } = new AppearanceObject();
        public AppearanceObject FilterPanel { get; } = new AppearanceObject();
        public AppearanceObject RowSeparator { get; } = new AppearanceObject();
        public AppearanceObject HorzLine { get; } = new AppearanceObject();
        public AppearanceObject VertLine { get; } = new AppearanceObject();
        public AppearanceObject Preview { get; } = new AppearanceObject();
        public AppearanceObject TopNewRow { get; } = new AppearanceObject();
        public AppearanceObject ViewCaption { get; } = new AppearanceObject();
        public AppearanceObject FixedLine { get; } = new AppearanceObject();
        public AppearanceObject DetailTip { get; } = new AppearanceObject();
    }

    public partial class GridView {
        // fields of the other part (src/DevExpress.XtraGrid), with their initial values
        readonly GridOptionsHint _optionsHint = new GridOptionsHint();
        readonly GridOptionsDetail _optionsDetail = new GridOptionsDetail();
        readonly GridOptionsCustomization _optionsCustomization = new GridOptionsCustomization();
        readonly GridOptionsNavigation _optionsNavigation = new GridOptionsNavigation();
        readonly GridOptionsMenu _optionsMenu = new GridOptionsMenu();
        readonly GridOptionsPrint _optionsPrint = new GridOptionsPrint();
        int fixedLineWidth = 2, indicatorWidth = -1, columnPanelRowHeight = -1, rowSeparatorHeight = 0, footerPanelHeight = -1;
        ScrollVisibility horzScrollVisibility = ScrollVisibility.Auto, vertScrollVisibility = ScrollVisibility.Auto;
        int rowHeight = -1, groupRowHeight = -1, previewFieldHandle = -1, previewLineCount = -1, bestFitMaxRowCount = -1, defaultRelationIndex = 0;
        string groupFormat = "{0}: [#image]{1} {2}", childGridLevelName = "", vertScrollTipFieldName = "", previewFieldName = "", groupPanelText = "", newItemRowText = "";
        GroupFooterShowMode groupFooterShowMode = GroupFooterShowMode.VisibleIfExpanded;
        readonly ViewStyles viewStyles = new ViewStyles();
        Rectangle customizationFormBounds = Rectangle.Empty;
        CustomizationForm customizationForm = null;
        GridColumn fFocusedColumn;
        int lockSummary, leftCoord, topRowIndex;
        bool requireCheckTopRowIndex;
        readonly GroupSummarySortInfoCollection groupSummarySortInfo = new GroupSummarySortInfoCollection();

        // the program reads these two by reflection (clsMyInfo, frmScanner, frmAddFileFolder, frmFolProfile)
        readonly GridViewInfo fViewInfo;
        internal GridViewInfo ViewInfo { get { return fViewInfo; } }

        readonly GridHandler handler = new GridHandler();
        GridState state = GridState.Normal;
        DrawFocusRectStyle focusRectStyle = DrawFocusRectStyle.CellFocus;

        public GridView() { fViewInfo = new GridViewInfo(this); }
        public GridView(GridControl grid) : this() { GridControl = grid; }

        protected override ColumnViewOptionsBehavior CreateOptionsBehavior() { return new GridOptionsBehavior(); }
        protected override ColumnViewOptionsSelection CreateOptionsSelection() { return new GridOptionsSelection(); }
        protected override ColumnViewOptionsView CreateOptionsView() { return new GridOptionsView(); }

        protected internal override object Handler { get { return handler; } }
        protected internal GridState State { get { return state; } }
        internal override void OnEditorStateChanged(bool editing) { state = editing ? GridState.Editing : GridState.Normal; }

        public GridViewAppearances Appearance { get; } = new GridViewAppearances();
        public GridViewAppearances AppearancePrint { get; } = new GridViewAppearances();
        public DrawFocusRectStyle FocusRectStyle { get { return focusRectStyle; } set { focusRectStyle = value; LayoutChanged(); } }
        public BorderStyle BorderStyle { get; set; } = BorderStyle.Fixed3D;
        public GridSummaryItemCollection TotalSummary { get; } = new GridSummaryItemCollection();
        public GridSummaryItemCollection GroupSummary { get; } = new GridSummaryItemCollection();
        /// <summary>
        /// GroupCount is always 0 in this stub, whereas in XtraGrid it is the number of columns the
        /// view is grouped by.
        /// </summary>
        public int GroupCount { get { return 0; } }
        public ScrollStyleFlags ScrollStyle { get; set; } = ScrollStyleFlags.LiveHorzScroll | ScrollStyleFlags.LiveVertScroll;
        public string PaintStyleName { get; set; } = "Default";
        /// <summary>Images for the column headers (ImageList or ImageCollection); kept only.</summary>
        public object Images { get; set; }
        public bool IsEmpty { get { return RowCount == 0; } }
        /// <summary>
        /// ZoomView, ExpandAllGroups, CollapseAllGroups, ShowCustomization and HideCustomization
        /// have empty bodies in this stub. In XtraGrid they zoom the view, expand or collapse the
        /// group rows, and show or hide the column customization form.
        /// </summary>
        public void ZoomView() { }
        public void SetFocusedValue(object value) { SetRowCellValue(FocusedRowHandle, FocusedColumn, value); }
        public void ExpandAllGroups() { }
        public void CollapseAllGroups() { }
        public void ShowCustomization() { }
        public void HideCustomization() { }
        /// <summary>
        /// This stub ignores the invalidate argument and does the same as
        /// MakeRowVisible(rowHandle). In XtraGrid the argument says whether the view is redrawn.
        /// </summary>
        public void MakeRowVisible(int rowHandle, bool invalidate) { MakeRowVisible(rowHandle); }
        public void MakeRowVisible(int rowHandle) {
            var g = Grid;
            if (g == null || !IsValidRowHandle(rowHandle)) return;
            EnsureSynced();
            if (rowHandle < g.Rows.Count && (rowHandle < g.FirstDisplayedScrollingRowIndex || rowHandle >= g.FirstDisplayedScrollingRowIndex + g.DisplayedRowCount(false)))
                try { g.FirstDisplayedScrollingRowIndex = rowHandle; } catch (InvalidOperationException) { }
        }

        // --- events
        public event CustomRowCellEditEventHandler CustomRowCellEdit;
        public event RowCellCustomDrawEventHandler CustomDrawCell;
        public event CustomDrawEventHandler CustomDrawGroupPanel, CustomDrawEmptyForeground;
        public event EventHandler LeftCoordChanged;

        protected internal override RepositoryItem GetRowCellRepositoryItem(int rowHandle, GridColumn column) {
            var item = base.GetRowCellRepositoryItem(rowHandle, column);
            if (CustomRowCellEdit == null || column == null) return item;
            var e = new CustomRowCellEditEventArgs(rowHandle, column, item);
            CustomRowCellEdit(this, e);
            return e.RepositoryItem;
        }

        internal override void RaiseMouse(string kind, MouseEventArgs e) {
            if (kind == "down") handler.DownPointHitInfo = CalcHitInfo(e.Location);
            base.RaiseMouse(kind, e);
        }

        // --- helpers the other part calls
        protected void SynchronizeSummary() { }
        protected void SyncGridProperties(GridView source) {
            OptionsHint.Assign(source.OptionsHint); OptionsDetail.Assign(source.OptionsDetail);
            OptionsCustomization.Assign(source.OptionsCustomization); OptionsNavigation.Assign(source.OptionsNavigation);
            OptionsMenu.Assign(source.OptionsMenu); OptionsPrint.Assign(source.OptionsPrint);
            OptionsView.Assign(source.OptionsView); OptionsBehavior.Assign(source.OptionsBehavior); OptionsSelection.Assign(source.OptionsSelection);
            RowHeight = source.RowHeight; RowSeparatorHeight = source.RowSeparatorHeight; GroupRowHeight = source.GroupRowHeight;
            FixedLineWidth = source.FixedLineWidth; IndicatorWidth = source.IndicatorWidth; ColumnPanelRowHeight = source.ColumnPanelRowHeight;
            GroupPanelText = source.GroupPanelText; FocusRectStyle = source.FocusRectStyle;
        }
        protected object GetDetailInfo(int rowHandle, bool onlyVisible) { return null; }
        protected int CalcHScrollRange() {
            int w = 0;
            var g = Grid;
            if (g != null) { EnsureSynced(); foreach (DataGridViewColumn c in g.Columns) w += c.Width; }
            else foreach (var c in VisibleColumnList) w += c.Width;
            return w;
        }
        protected void DoLeftCoordChanged() {
            var g = Grid;
            if (g != null) { EnsureSynced(); try { g.HorizontalScrollingOffset = leftCoord; } catch (Exception) { } }
            LeftCoordChanged?.Invoke(this, EventArgs.Empty);
        }
        protected int CheckTopRowIndex(int value) { return value; }
        protected void InternalSetTopRowIndex(int value) {
            topRowIndex = value;
            var g = Grid;
            if (g != null) { EnsureSynced(); if (value < g.Rows.Count) try { g.FirstDisplayedScrollingRowIndex = value; } catch (InvalidOperationException) { } }
            RaiseTopRowChanged();
        }
        internal override void OnGridScroll(ScrollEventArgs e) {
            var g = Grid;
            if (e.ScrollOrientation == ScrollOrientation.HorizontalScroll) { leftCoord = g.HorizontalScrollingOffset; LeftCoordChanged?.Invoke(this, EventArgs.Empty); }
            else { topRowIndex = Math.Max(0, g.FirstDisplayedScrollingRowIndex); RaiseTopRowChanged(); }
        }
        protected internal override bool AllowSortByUser { get { return OptionsCustomization.AllowSort; } }

        // --- hit test
        public GridHitInfo CalcHitInfo(Point pt) {
            // This stub maps the DataGridView's own hit test, so it never reports GroupPanel,
            // Footer, ColumnEdge or Row, whereas XtraGrid reports those areas as well.
            var hi = new GridHitInfo { HitPoint = pt };
            var g = Grid;
            if (g == null) return hi;
            EnsureSynced();
            var ht = g.HitTest(pt.X - g.Left, pt.Y - g.Top);
            switch (ht.Type) {
                case DataGridViewHitTestType.Cell:
                    hi.HitTest = GridHitTest.RowCell; hi.RowHandle = ht.RowIndex; hi.Column = GetVisibleColumn(ht.ColumnIndex); break;
                case DataGridViewHitTestType.RowHeader:
                    hi.HitTest = GridHitTest.RowIndicator; hi.RowHandle = ht.RowIndex; break;
                case DataGridViewHitTestType.ColumnHeader:
                    hi.HitTest = GridHitTest.Column; hi.Column = GetVisibleColumn(ht.ColumnIndex); break;
                case DataGridViewHitTestType.TopLeftHeader:
                    hi.HitTest = GridHitTest.ColumnPanel; break;
                case DataGridViewHitTestType.HorizontalScrollBar:
                    hi.HitTest = GridHitTest.HScrollBar; break;
                case DataGridViewHitTestType.VerticalScrollBar:
                    hi.HitTest = GridHitTest.VScrollBar; break;
                default:
                    if (g.ClientRectangle.Contains(pt.X - g.Left, pt.Y - g.Top)) hi.HitTest = GridHitTest.EmptyRow;
                    break;
            }
            return hi;
        }
        public GridHitInfo CalcHitInfo(int x, int y) { return CalcHitInfo(new Point(x, y)); }

        // --- look on the DataGridView
        protected internal override void ApplyLook(DataGridView g) {
            base.ApplyLook(g);
            g.RowHeadersVisible = OptionsView.ShowIndicator;
            if (IndicatorWidth >= 4) g.RowHeadersWidth = IndicatorWidth;
            g.ColumnHeadersVisible = OptionsView.ShowColumnHeaders;
            if (ColumnPanelRowHeight > 0) g.ColumnHeadersHeight = ColumnPanelRowHeight;
            bool h = OptionsView.ShowHorzLines, v = OptionsView.ShowVertLines;
            g.CellBorderStyle = h && v ? DataGridViewCellBorderStyle.Single : h ? DataGridViewCellBorderStyle.SingleHorizontal
                : v ? DataGridViewCellBorderStyle.SingleVertical : DataGridViewCellBorderStyle.None;
            g.RowTemplate.Height = RowHeight > 0 ? RowHeight : Control.DefaultFont.Height + 8;
            g.RowTemplate.DividerHeight = RowSeparatorHeight;
            g.AutoSizeRowsMode = OptionsView.RowAutoHeight ? DataGridViewAutoSizeRowsMode.AllCells : DataGridViewAutoSizeRowsMode.None;
            g.AutoSizeColumnsMode = OptionsView.ColumnAutoWidth ? DataGridViewAutoSizeColumnsMode.Fill : DataGridViewAutoSizeColumnsMode.None;
            g.StandardTab = !OptionsNavigation.UseTabKey;
            g.ScrollBars = (HorzScrollVisibility == ScrollVisibility.Never ? ScrollBars.None : ScrollBars.Horizontal)
                | (VertScrollVisibility == ScrollVisibility.Never ? ScrollBars.None : ScrollBars.Vertical);
            var style = g.DefaultCellStyle;
            Color back = Appearance.Row.BackColor.IsEmpty ? SystemColors.Window : Appearance.Row.BackColor;
            Color fore = Appearance.Row.ForeColor.IsEmpty ? SystemColors.WindowText : Appearance.Row.ForeColor;
            style.BackColor = back; style.ForeColor = fore;
            if (Appearance.Row.Font != null) style.Font = Appearance.Row.Font;
            g.BackgroundColor = Appearance.Empty.BackColor.IsEmpty ? SystemColors.Window : Appearance.Empty.BackColor;
            bool showFocus = OptionsSelection.EnableAppearanceFocusedRow || OptionsSelection.MultiSelect;
            style.SelectionBackColor = !showFocus ? back : !Appearance.FocusedRow.BackColor.IsEmpty ? Appearance.FocusedRow.BackColor : SystemColors.Highlight;
            style.SelectionForeColor = !showFocus ? fore : !Appearance.FocusedRow.ForeColor.IsEmpty ? Appearance.FocusedRow.ForeColor : SystemColors.HighlightText;
            g.AlternatingRowsDefaultCellStyle.BackColor = OptionsView.EnableAppearanceOddRow && !Appearance.OddRow.BackColor.IsEmpty ? Appearance.OddRow.BackColor : back;
            g.RowsDefaultCellStyle.BackColor = OptionsView.EnableAppearanceEvenRow && !Appearance.EvenRow.BackColor.IsEmpty ? Appearance.EvenRow.BackColor : back;
        }
        internal override void AfterSync(DataGridView g) {
            if (fFocusedColumn == null && VisibleColumnList.Count > 0) fFocusedColumn = VisibleColumnList[0]; // a shown grid always has one
            if (OptionsView.ColumnAutoWidth)
                foreach (DataGridViewColumn c in g.Columns) if (c.Tag is GridColumn gc) c.FillWeight = Math.Max(1, gc.Width);
            if (leftCoord > 0) try { g.HorizontalScrollingOffset = leftCoord; } catch (Exception) { }
        }

        // --- custom draw
        protected override void OnCellPainting(DataGridViewCellPaintingEventArgs e) {
            if (e.RowIndex < 0 || e.ColumnIndex < 0) return;
            var column = GetVisibleColumn(e.ColumnIndex);
            if (column == null) return;
            var image = CellImage(e.RowIndex, column);
            if (CustomDrawCell == null && image == null) return;
            bool sel = (e.State & DataGridViewElementStates.Selected) != 0;
            var app = new AppearanceObject();
            app.BackColor = sel ? e.CellStyle.SelectionBackColor : e.CellStyle.BackColor;
            app.ForeColor = sel ? e.CellStyle.SelectionForeColor : e.CellStyle.ForeColor;
            app.Font = e.CellStyle.Font;
            Color backBefore = app.BackColor;
            var grid = GridControl;
            grid.Cache = new GraphicsCache(e.Graphics);
            try {
                var args = new RowCellCustomDrawEventArgs(grid.Cache, e.CellBounds, app, e.RowIndex, column,
                    GetRowCellValue(e.RowIndex, column), e.FormattedValue as string ?? Convert.ToString(e.FormattedValue));
                // Mono's PaintBackground leaves the selection colour out
                e.Paint(e.ClipBounds, DataGridViewPaintParts.Background | DataGridViewPaintParts.Border | (sel ? DataGridViewPaintParts.SelectionBackground : DataGridViewPaintParts.None));
                CustomDrawCell?.Invoke(this, args);
                if (!args.Handled) {
                    if (app.BackColor != backBefore) using (var b = new SolidBrush(app.BackColor)) e.Graphics.FillRectangle(b, e.CellBounds);
                    if (e.Value is string || e.FormattedValue is string) {
                        var r = e.CellBounds; r.Inflate(-2, 0);
                        if (image != null) {
                            int side = Math.Min(image.Height, r.Height);
                            e.Graphics.DrawImage(image, new Rectangle(r.X, r.Y + (r.Height - side) / 2, side * image.Width / Math.Max(1, image.Height), side));
                            r.X += side + 3; r.Width -= side + 3;
                        }
                        TextRenderer.DrawText(e.Graphics, args.DisplayText, app.Font ?? Control.DefaultFont, r, app.ForeColor,
                            TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix);
                    } else e.PaintContent(e.ClipBounds);
                }
                e.Handled = true;
            } finally { grid.Cache = null; }
        }
    }
}

namespace DevExpress.XtraGrid.Views.Grid.ViewInfo {
    public enum GridHitTest { None, Column, ColumnPanel, ColumnEdge, RowCell, RowIndicator, Row, EmptyRow, GroupPanel, Footer, VScrollBar, HScrollBar }

    public class GridHitInfo {
        public GridHitTest HitTest { get; set; } = GridHitTest.None;
        public int RowHandle { get; set; } = GridControl.InvalidRowHandle;
        public GridColumn Column { get; set; }
        public Point HitPoint { get; set; }
        public bool InRow { get { return RowHandle >= 0 && (HitTest == GridHitTest.RowCell || HitTest == GridHitTest.RowIndicator || HitTest == GridHitTest.Row); } }
        public bool InRowCell { get { return HitTest == GridHitTest.RowCell; } }
        public bool InColumn { get { return HitTest == GridHitTest.Column; } }
        public bool InColumnPanel { get { return HitTest == GridHitTest.Column || HitTest == GridHitTest.ColumnPanel; } }
        public bool InGroupPanel { get { return HitTest == GridHitTest.GroupPanel; } }
        public bool IsValid { get { return HitTest != GridHitTest.None; } }
    }

    public class GridViewRects {
        readonly GridView view;
        internal GridViewRects(GridView view) { this.view = view; }
        DataGridView Grid { get { return view.GridControl?.Grid; } }
        public int ColumnPanelWidth {
            get { var g = Grid; return g == null ? 0 : g.DisplayRectangle.Width - (g.RowHeadersVisible ? g.RowHeadersWidth : 0); }
        }
        public Rectangle Bounds { get { var g = Grid; return g == null ? Rectangle.Empty : g.Bounds; } }
        public Rectangle Rows { get { var g = Grid; if (g == null) return Rectangle.Empty; var r = g.DisplayRectangle; if (g.ColumnHeadersVisible) { r.Y += g.ColumnHeadersHeight; r.Height -= g.ColumnHeadersHeight; } return r; } }
    }

    /// <summary>One shown cell: its bounds in the GridControl, its editor and text.</summary>
    public class GridCellInfo {
        public Rectangle Bounds { get; internal set; }
        public Rectangle CellValueRect { get; internal set; }
        public int RowHandle { get; internal set; }
        public GridColumn Column { get; internal set; }
        public object CellValue { get; internal set; }
        public string DisplayText { get; internal set; }
        public RepositoryItem Editor { get; internal set; }
        /// <summary>
        /// This stub returns the cell info object itself here, whereas in XtraGrid this property
        /// holds the editor's view info for the cell.
        /// </summary>
        public object ViewInfo { get { return this; } }
    }

    public class GridViewInfo : DevExpress.XtraGrid.Views.Base.ViewInfo.BaseViewInfo {
        public GridViewInfo(GridView view) { View = view; ViewRects = new GridViewRects(view); }
        public GridView View { get; }
        public GridViewRects ViewRects { get; }
        public Size PlusMinusButtonSize { get { return new Size(9, 9); } }

        public GridCellInfo GetGridCellInfo(int rowHandle, int columnAbsoluteIndex) {
            if (columnAbsoluteIndex < 0 || columnAbsoluteIndex >= View.Columns.Count) return null;
            return GetGridCellInfo(rowHandle, View.Columns[columnAbsoluteIndex]);
        }
        public GridCellInfo GetGridCellInfo(int rowHandle, GridColumn column) {
            var g = View.GridControl?.Grid;
            if (g == null || column == null || !View.IsValidRowHandle(rowHandle)) return null;
            View.EnsureSynced();
            int ci = View.VisibleColumnList.IndexOf(column);
            if (ci < 0 || ci >= g.Columns.Count || rowHandle >= g.Rows.Count) return null;
            var r = g.GetCellDisplayRectangle(ci, rowHandle, false);
            if (r.IsEmpty) return null;
            r.Offset(g.Location);
            var valueRect = r; valueRect.Inflate(-2, -1);
            return new GridCellInfo {
                Bounds = r, CellValueRect = valueRect, RowHandle = rowHandle, Column = column,
                CellValue = View.GetRowCellValue(rowHandle, column), DisplayText = View.GetRowCellDisplayText(rowHandle, column),
                Editor = View.GetRowCellRepositoryItem(rowHandle, column)
            };
        }
        public GridCellInfo GetGridCellInfo(GridHitInfo hit) { return hit == null ? null : GetGridCellInfo(hit.RowHandle, hit.Column); }
    }
}

namespace DevExpress.XtraGrid.Views.Grid.Handler {
    public class GridHandler {
        public DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo DownPointHitInfo { get; internal set; } = new DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo();
    }
}

namespace DevExpress.XtraGrid.Views.Grid.Customization {
    public class CustomizationForm : Form { }
}

namespace DevExpress.XtraGrid.Views.Grid.Drawing {
    public class GridViewDrawArgs {
        public GridViewDrawArgs(GraphicsCache cache, DevExpress.XtraGrid.Views.Grid.ViewInfo.GridViewInfo viewInfo, Rectangle bounds) {
            Cache = cache; ViewInfo = viewInfo; Bounds = bounds;
        }
        public GraphicsCache Cache { get; }
        public Graphics Graphics { get { return Cache?.Graphics; } }
        public DevExpress.XtraGrid.Views.Grid.ViewInfo.GridViewInfo ViewInfo { get; }
        public Rectangle Bounds { get; }
    }
}
