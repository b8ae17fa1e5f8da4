// Stand-in for XtraGrid's GridControl: a WinForms control that hosts a DataGridView on which its
// main view shows the bound rows; it passes the DataGridView's mouse, key, drag and paint events on
// as its own, and holds the non-public EditorHelper and `cache` members the program reads by reflection.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.Utils.Drawing;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Views.Grid.Drawing;

namespace DevExpress.XtraGrid {
    public enum ColumnSortMode { Default, Value, DisplayText, Custom }

    public static class CategoryName {
        public const string Options = "Options", Appearance = "Appearance", Behavior = "Behavior", Data = "Data";
    }

    public class OptionsLayoutBase { }
    public class OptionsLayoutGrid : OptionsLayoutBase { public bool StoreAllOptions { get; set; } }

    public class GroupSummarySortInfoCollection : List<object> { }

    /// <summary>Summary items of a view; the stand-in computes no summaries, it only keeps the items.</summary>
    public class GridSummaryItemCollection : List<object> {
        int lockCount;
        public void BeginUpdate() { lockCount++; }
        public void EndUpdate() { if (lockCount > 0) lockCount--; }
        public void CancelUpdate() { if (lockCount > 0) lockCount--; }
        public void Assign(GridSummaryItemCollection source) { Clear(); if (source != null) AddRange(source); }
    }

    public class ViewRepositoryCollection : List<BaseView> {
        readonly GridControl grid;
        internal ViewRepositoryCollection(GridControl grid) { this.grid = grid; }
        public new void Add(BaseView view) { if (view == null || Contains(view)) return; base.Add(view); view.GridControl = grid; }
        public new void AddRange(IEnumerable<BaseView> views) { foreach (var v in views) Add(v); }
    }

    public class GridRepositoryItemCollection : List<RepositoryItem> {
        public new void AddRange(IEnumerable<RepositoryItem> items) { foreach (var i in items) if (!Contains(i)) Add(i); }
        public new void Add(RepositoryItem item) { if (item != null && !Contains(item)) base.Add(item); }
    }

    /// <summary>Draws a cell's text the way the grid shows it (used by custom-draw handlers).</summary>
    public class GridEditorContainerHelper {
        public void DrawCellEdit(GridViewDrawArgs e, RepositoryItem item, object viewInfo, AppearanceObject appearance, Point location) {
            var cell = viewInfo as Views.Grid.ViewInfo.GridCellInfo;
            if (e == null || e.Graphics == null || cell == null) return;
            var r = new Rectangle(location, cell.CellValueRect.Size);
            Color fore = appearance != null && !appearance.ForeColor.IsEmpty ? appearance.ForeColor : SystemColors.ControlText;
            Font font = appearance != null && appearance.Font != null ? appearance.Font : Control.DefaultFont;
            TextRenderer.DrawText(e.Graphics, cell.DisplayText, font, r, fore,
                TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix);
        }
    }

    public class GridEmbeddedNavigator { public string Name { get; set; } = ""; }

    public class GridControl : UserControl, ISupportInitialize {
        public const int InvalidRowHandle = int.MinValue;
        public const int NewItemRowHandle = int.MinValue + 1;
        public const int AutoFilterRowHandle = int.MinValue + 2;

        internal readonly GridDataView Grid;
        object dataSource;
        string dataMember = "";
        BaseView mainView;
        readonly GridEditorContainerHelper editorHelper = new GridEditorContainerHelper();
        GraphicsCache cache;   // read by reflection; holds the cache of the paint in progress

        public GridControl() {
            ViewCollection = new ViewRepositoryCollection(this);
            RepositoryItems = new GridRepositoryItemCollection();
            Grid = new GridDataView { Dock = DockStyle.Fill };
            Controls.Add(Grid);
            Grid.MouseDownDone += (s, e) => { OnMouseDown(e); mainView?.RaiseMouse("down", DX(e)); };
            Grid.MouseUp += (s, e) => { OnMouseUp(e); mainView?.RaiseMouse("up", DX(e)); };
            Grid.MouseMove += (s, e) => { OnMouseMove(e); mainView?.RaiseMouse("move", DX(e)); };
            Grid.MouseWheel += (s, e) => { OnMouseWheel(e); mainView?.RaiseMouse("wheel", DX(e)); };
            Grid.MouseClick += (s, e) => { OnClick(DX(e)); mainView?.RaiseClick(DX(e), false); };
            Grid.MouseDoubleClick += (s, e) => { OnDoubleClick(DX(e)); mainView?.RaiseClick(DX(e), true); };
            Grid.KeyDown += (s, e) => { OnKeyDown(e); mainView?.RaiseKey(e); };
            Grid.KeyUp += (s, e) => { OnKeyUp(e); mainView?.RaiseKeyUp(e); };
            Grid.KeyPress += (s, e) => { OnKeyPress(e); mainView?.RaiseKeyPress(e); };
            Grid.GotFocus += (s, e) => { OnGotFocus(e); mainView?.RaiseGotFocus(e); };
            Grid.LostFocus += (s, e) => { OnLostFocus(e); mainView?.RaiseLostFocus(e); };
            Grid.DragEnter += (s, e) => OnDragEnter(e);
            Grid.DragOver += (s, e) => OnDragOver(e);
            Grid.DragDrop += (s, e) => OnDragDrop(e);
            Grid.DragLeave += (s, e) => OnDragLeave(e);
            Grid.GiveFeedback += (s, e) => OnGiveFeedback(e);
            Grid.QueryContinueDrag += (s, e) => OnQueryContinueDrag(e);
            Grid.Paint += (s, e) => {
                cache = new GraphicsCache(e.Graphics);
                try { OnPaint(e); } finally { cache = null; }
            };
        }

        static DXMouseEventArgs DX(MouseEventArgs e) { return new DXMouseEventArgs(e.Button, e.Clicks, e.X, e.Y, e.Delta); }

        internal GridEditorContainerHelper EditorHelper { get { return editorHelper; } }
        internal GraphicsCache Cache { get { return cache; } set { cache = value; } }

        public object DataSource {
            get { return dataSource; }
            set {
                if (value is DBNull) value = null;
                dataSource = value;
                foreach (var v in ViewCollection) v.OnDataSourceChanged();
                if (mainView != null && !ViewCollection.Contains(mainView)) mainView.OnDataSourceChanged();
            }
        }

        public string DataMember {
            get { return dataMember; }
            set { dataMember = value ?? ""; DataSource = dataSource; }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public ViewRepositoryCollection ViewCollection { get; }
        public GridRepositoryItemCollection RepositoryItems { get; }

        public BaseView MainView {
            get {
                if (mainView == null) MainView = new GridView();
                return mainView;
            }
            set {
                if (mainView == value) return;
                mainView = value;
                if (value != null) {
                    ViewCollection.Add(value);
                    value.GridControl = this;
                    value.OnDataSourceChanged();
                }
            }
        }

        public BaseView DefaultView { get { return MainView; } }
        public BaseView FocusedView { get { return MainView; } set { } }
        internal bool IsMainView(BaseView v) { return mainView == v; }

        public bool UseEmbeddedNavigator { get; set; }
        public DevExpress.LookAndFeel.UserLookAndFeel LookAndFeel { get; } = new DevExpress.LookAndFeel.UserLookAndFeel();
        public GridEmbeddedNavigator EmbeddedNavigator { get; } = new GridEmbeddedNavigator();
        /// <summary>Printing goes through the printing stand-in; the grid itself offers no preview.</summary>
        public bool IsPrintingAvailable { get { return false; } }
        public void ShowPreview() { }
        public void Print() { }
        public bool ShowOnlyPredefinedDetails { get; set; }

        public override bool AllowDrop {
            get { return base.AllowDrop; }
            set { base.AllowDrop = value; Grid.AllowDrop = value; }
        }

        public override ContextMenuStrip ContextMenuStrip {
            get { return base.ContextMenuStrip; }
            set { base.ContextMenuStrip = value; Grid.ContextMenuStrip = value; }
        }

        public void RefreshDataSource() { foreach (var v in ViewCollection) v.RefreshData(); }
        public void ForceInitialize() { }
        public void BeginUpdate() { mainView?.BeginUpdate(); }
        public void EndUpdate() { mainView?.EndUpdate(); }

        public new bool Focus() { return Grid.Focus(); }
        public new bool Focused { get { return Grid.Focused || base.Focused; } }

        public void BeginInit() { }
        public void EndInit() { mainView?.SyncNow(); }

        protected override void OnHandleCreated(EventArgs e) { base.OnHandleCreated(e); mainView?.SyncNow(); }
        protected override void Dispose(bool disposing) {
            if (disposing) foreach (var v in ViewCollection.ToArray()) v.Dispose();   // they stop following the data source
            base.Dispose(disposing);
        }
    }

    /// <summary>The DataGridView the main view draws on: Enter goes to the view's KeyDown instead of moving the current cell,
    /// then (unhandled) opens the focused cell's editor; in an editor it closes it on the same row.</summary>
    internal class GridDataView : DataGridView {
        public GridDataView() {
            AllowUserToAddRows = false;
            AllowUserToDeleteRows = false;
            AllowUserToResizeRows = false;
            AllowUserToOrderColumns = false;
            SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2;
            BackgroundColor = SystemColors.Window;
            BorderStyle = BorderStyle.None;
            RowHeadersWidth = 22;
            ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            ShowCellToolTips = false;
        }
        // Mono's DataGridView moves its current cell to the first cell when its handle or binding
        // context is made; the view ignores that (Busy) and puts its own focus back (Rebound).
        internal bool Busy;
        internal event EventHandler Rebound;
        protected override void OnHandleCreated(EventArgs e) {
            Busy = true; try { base.OnHandleCreated(e); } finally { Busy = false; }
            Rebound?.Invoke(this, e);
        }
        protected override void OnBindingContextChanged(EventArgs e) {
            Busy = true; try { base.OnBindingContextChanged(e); } finally { Busy = false; }
            Rebound?.Invoke(this, e);
        }
        // the grid's MouseDown comes once the press has moved the focus and the selection (Ctrl+click
        // handlers add the focused row to what the grid selected); Mono focuses a clicked control only while
        // its form holds the focus, which it no longer does once a dialog, an editor or a grid that had it is gone
        internal event MouseEventHandler MouseDownDone;
        protected override void OnMouseDown(MouseEventArgs e) { if (!Focused) Focus(); base.OnMouseDown(e); MouseDownDone?.Invoke(this, e); }
        // the character of a key that opened an editor over a cell comes here: the editor types it
        protected override void WndProc(ref Message m) {
            Control c = this;
            if (m.Msg == 0x102 && EditingControl == null)
                for (Control next; (next = c.Controls.Cast<Control>().FirstOrDefault(x => x.ContainsFocus)) != null; ) c = next;
            if (c == this || !ReflectMessage(c.Handle, ref m)) base.WndProc(ref m);
        }
        // Mono disposes a cell's editing control when its edit ends, and the focus it held goes to no control:
        // the grid takes it back, as the real grid keeps the keys when its editor closes
        protected override void OnEditingControlShowing(DataGridViewEditingControlShowingEventArgs e) {
            base.OnEditingControlShowing(e);
            e.Control.LostFocus += (s, a) => {
                if (((Control)s).Disposing) BeginInvoke((Action)(() => { if (FindForm() != null && !Application.OpenForms.Cast<Form>().Any(f => f.ContainsFocus)) Focus(); }));
            };
        }
        internal event KeyEventHandler EnterKey;
        protected override bool ProcessDialogKey(Keys keyData) {
            if ((keyData & Keys.KeyCode) != Keys.Enter) return base.ProcessDialogKey(keyData);
            if (IsCurrentCellInEditMode) {
                // Mono's EndEdit focuses the grid after the edit's handlers ran; when they rebuilt the list, this grid
                // is off its form and the focus goes back to the form's active control (the program selected it)
                var form = FindForm();
                EndEdit();
                if (FindForm() == null && Focused) form?.ActiveControl?.Focus();
            }
            else if (Focused) OnKeyDown(new KeyEventArgs(keyData));
            else return false;   // an editor over a cell takes Enter as its own key
            return true;
        }
        protected override bool ProcessDataGridViewKey(KeyEventArgs e) {
            if (e.KeyCode != Keys.Enter || IsCurrentCellInEditMode) return base.ProcessDataGridViewKey(e);
            if (!e.Handled) EnterKey?.Invoke(this, e);
            return true;
        }
    }
}
