// Stand-in for XtraGrid's ColumnView (DevExpress.XtraGrid.Views.Base): the view that reads the
// GridControl's data source (DataTable, DataView or any list), keeps its rows in display order (row
// handle = position after sorting), the focused row, the selected rows and the columns, and draws them
// on the GridControl's DataGridView, with in-place editing through the columns' repository editors.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Data;
using DevExpress.Utils;
using DevExpress.Utils.Drawing;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Columns;

namespace DevExpress.XtraGrid.Views.Base {
    public abstract class ColumnView : BaseView {
        IList list;
        PropertyDescriptorCollection props;
        IBindingList watched;
        List<int> order = new List<int>();              // row handle -> index in the list
        int focused = InvalidRowHandle;
        readonly SortedSet<int> selected = new SortedSet<int>();
        int sortLock;
        bool dirty, syncing, syncQueued;
        internal readonly List<GridColumn> VisibleColumnList = new List<GridColumn>();
        readonly ColumnViewOptionsBehavior optionsBehavior;
        readonly ColumnViewOptionsSelection optionsSelection;
        readonly ColumnViewOptionsView optionsView;
        BaseEdit activeEditor;
        int editRow = InvalidRowHandle;
        GridColumn editColumn;

        protected ColumnView() {
            Columns = new GridColumnCollection(this);
            optionsBehavior = CreateOptionsBehavior();
            optionsSelection = CreateOptionsSelection();
            optionsView = CreateOptionsView();
        }
        protected virtual ColumnViewOptionsBehavior CreateOptionsBehavior() { return new ColumnViewOptionsBehavior(); }
        protected virtual ColumnViewOptionsSelection CreateOptionsSelection() { return new ColumnViewOptionsSelection(); }
        protected virtual ColumnViewOptionsView CreateOptionsView() { return new ColumnViewOptionsView(); }

        public ColumnViewOptionsBehavior OptionsBehavior { get { return optionsBehavior; } }
        public ColumnViewOptionsSelection OptionsSelection { get { return optionsSelection; } }
        public ColumnViewOptionsView OptionsView { get { return optionsView; } }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public GridColumnCollection Columns { get; }
        public GridColumnCollection VisibleColumns { get { return new GridColumnCollection(this, VisibleColumnList); } }
        public GridColumnCollection SortedColumns { get { return new GridColumnCollection(this, SortColumns()); } }
        public virtual GridColumn FocusedColumn { get; set; }
        public object DataSource { get { return list; } }

        // --- events
        public event FocusedRowChangedEventHandler FocusedRowChanged;
        public event FocusedColumnChangedEventHandler FocusedColumnChanged;
        public event SelectionChangedEventHandler SelectionChanged;
        public event CellValueChangedEventHandler CellValueChanged, CellValueChanging;
        public event CancelEventHandler ShowingEditor;
        /// <summary>
        /// ColumnFilterChanged is declared but never raised by this stub, which does no filtering
        /// at all; XtraGrid raises it whenever the view's column filter changes and then shows only
        /// the matching rows.
        /// </summary>
        public event EventHandler ShownEditor, HiddenEditor, TopRowChanged, ColumnFilterChanged, DataSourceChanged, EndSorting;
        public event CustomColumnSortEventHandler CustomColumnSort;
        public event CustomColumnDisplayTextEventHandler CustomColumnDisplayText;
        public event ColumnEventHandler ColumnWidthChanged;

        // ================= data =================
        internal override void OnDataSourceChanged() {
            if (watched != null) watched.ListChanged -= OnListChanged;
            list = null; props = null; watched = null;
            object src = GridControl?.DataSource;
            if (src != null && IsMain) {
                if (src is DataSet ds) {
                    string member = GridControl.DataMember;
                    src = member != "" && ds.Tables.Contains(member) ? ds.Tables[member] : ds.Tables.Count > 0 ? ds.Tables[0] : null;
                }
                if (src is IListSource ls) src = ls.GetList();
                list = src as IList;
                if (list != null) {
                    props = ListBindingHelper.GetListItemProperties(list);
                    watched = list as IBindingList;
                    if (watched != null) watched.ListChanged += OnListChanged;
                }
            }
            if (Columns.Count == 0 && props != null) PopulateColumns();
            BuildOrder();
            selected.Clear();
            int prev = focused;
            focused = RowCount > 0 ? 0 : InvalidRowHandle;
            if (focused >= 0 && !IsMultiSelect) selected.Add(focused);
            LayoutChanged();
            DataSourceChanged?.Invoke(this, EventArgs.Empty);
            FocusedRowChanged?.Invoke(this, new FocusedRowChangedEventArgs(prev, focused));
        }

        protected override void Dispose(bool disposing) {
            if (disposing && watched != null) { watched.ListChanged -= OnListChanged; watched = null; }
            base.Dispose(disposing);
        }

        void OnListChanged(object sender, ListChangedEventArgs e) {
            if (e.ListChangedType == ListChangedType.ItemChanged && e.NewIndex >= 0) {
                int h = order.IndexOf(e.NewIndex);
                if (h >= 0) UpdateGridRow(h);
                return;
            }
            if (e.ListChangedType == ListChangedType.PropertyDescriptorAdded || e.ListChangedType == ListChangedType.PropertyDescriptorDeleted
                || e.ListChangedType == ListChangedType.PropertyDescriptorChanged)
                props = ListBindingHelper.GetListItemProperties(list);
            RefreshData();
        }

        /// <summary>Re-reads the rows, keeping the focused row where it still exists.</summary>
        public override void RefreshData() {
            object focusedKey = RowKey(focused);
            var selectedKeys = selected.Select(RowKey).ToList();
            BuildOrder();
            selected.Clear();
            foreach (var k in selectedKeys) { int h = HandleOfKey(k); if (h >= 0) selected.Add(h); }
            int newFocused = HandleOfKey(focusedKey);
            if (newFocused < 0 && RowCount > 0) newFocused = Math.Min(Math.Max(focused, 0), RowCount - 1);
            if (newFocused < 0) newFocused = InvalidRowHandle;
            int prev = focused;
            focused = newFocused;
            if (!IsMultiSelect) { selected.Clear(); if (focused >= 0) selected.Add(focused); }
            LayoutChanged();
            if (prev != focused) FocusedRowChanged?.Invoke(this, new FocusedRowChangedEventArgs(prev, focused));
        }

        object RowKey(int handle) {
            if (handle < 0 || handle >= order.Count || order[handle] >= list.Count) return null;
            object item = list[order[handle]];
            return item is DataRowView drv ? drv.Row : item;
        }
        int HandleOfKey(object key) {
            if (key == null) return -1;
            for (int h = 0; h < order.Count; h++) if (Equals(RowKey(h), key)) return h;
            return -1;
        }

        void BuildOrder() {
            // while sorting, the handles are the list positions, so a CustomColumnSort handler reading
            // GetRowCellValue(e.RowHandle1, ...) gets the compared rows
            order = new List<int>();
            if (list == null) return;
            for (int i = 0; i < list.Count; i++) order.Add(i);
            var sorts = SortColumns();
            if (sorts.Count == 0) return;
            var sorted = new List<int>(order);
            try {
                sorted.Sort((a, b) => {
                    foreach (var c in sorts) {
                        int r = CompareRows(c, a, b);
                        if (r != 0) return c.SortOrder == ColumnSortOrder.Descending ? -r : r;
                    }
                    return a.CompareTo(b);
                });
            } catch (InvalidOperationException) { }
            order = sorted;
        }

        List<GridColumn> SortColumns() {
            return Columns.Where(c => c.SortOrder != ColumnSortOrder.None).OrderBy(c => c.SortIndex).ToList();
        }

        int CompareRows(GridColumn c, int i1, int i2) {
            object v1 = GetListValue(i1, c.FieldName), v2 = GetListValue(i2, c.FieldName);
            if (c.SortMode == ColumnSortMode.Custom && CustomColumnSort != null) {
                var e = new CustomColumnSortEventArgs(c, v1, v2, i1, i2, c.SortOrder);
                CustomColumnSort(this, e);
                if (e.Handled) return c.SortOrder == ColumnSortOrder.Descending ? -e.Result : e.Result;
            }
            if (c.SortMode == ColumnSortMode.DisplayText) { v1 = DisplayTextOf(c, v1, i1); v2 = DisplayTextOf(c, v2, i2); }
            bool n1 = v1 == null || v1 is DBNull, n2 = v2 == null || v2 is DBNull;
            if (n1 || n2) return n1 == n2 ? 0 : n1 ? -1 : 1;
            if (v1 is string s1 && v2 is string s2) return string.Compare(s1, s2, StringComparison.CurrentCultureIgnoreCase);
            if (v1 is IComparable a && v1.GetType() == v2.GetType()) return a.CompareTo(v2);
            return string.Compare(v1.ToString(), v2.ToString(), StringComparison.CurrentCultureIgnoreCase);
        }

        object GetListValue(int listIndex, string field) {
            if (list == null || listIndex < 0 || listIndex >= list.Count || props == null || string.IsNullOrEmpty(field)) return null;
            var p = props.Find(field, true);
            return p == null ? null : p.GetValue(list[listIndex]);
        }

        internal Type GetFieldType(string field) {
            var p = props?.Find(field ?? "", true);
            return p?.PropertyType;
        }

        public void PopulateColumns() {
            BeginUpdate();
            Columns.Clear();
            if (props != null)
                foreach (PropertyDescriptor p in props) { var c = new GridColumn { FieldName = p.Name, Caption = p.DisplayName, Name = "col" + p.Name }; Columns.Add(c); c.Visible = true; }
            EndUpdate();
        }

        // ================= rows =================
        public override int RowCount { get { return order.Count; } }
        public int DataRowCount { get { return order.Count; } }
        public bool IsValidRowHandle(int rowHandle) { return rowHandle >= 0 && rowHandle < order.Count; }
        public bool IsDataRow(int rowHandle) { return IsValidRowHandle(rowHandle); }
        /// <summary>
        /// Always false because the stub does no grouping, so every valid handle is a data row,
        /// whereas XtraGrid gives group rows negative handles for which this returns true.
        /// </summary>
        public bool IsGroupRow(int rowHandle) { return false; }
        public bool IsNewItemRow(int rowHandle) { return rowHandle == GridControl.NewItemRowHandle; }
        public int GetVisibleIndex(int rowHandle) { return IsValidRowHandle(rowHandle) ? rowHandle : -1; }
        public int GetVisibleRowHandle(int visibleIndex) { return IsValidRowHandle(visibleIndex) ? visibleIndex : InvalidRowHandle; }
        public int GetDataSourceRowIndex(int rowHandle) { return IsValidRowHandle(rowHandle) ? order[rowHandle] : -1; }
        public int GetRowHandle(int dataSourceIndex) { int h = order.IndexOf(dataSourceIndex); return h < 0 ? InvalidRowHandle : h; }

        public object GetRow(int rowHandle) { return IsValidRowHandle(rowHandle) ? list[order[rowHandle]] : null; }
        public DataRow GetDataRow(int rowHandle) { return (GetRow(rowHandle) as DataRowView)?.Row; }
        public object GetFocusedRow() { return GetRow(focused); }
        public DataRow GetFocusedDataRow() { return GetDataRow(focused); }

        public object GetRowCellValue(int rowHandle, GridColumn column) { return column == null ? null : GetRowCellValue(rowHandle, column.FieldName); }
        public object GetRowCellValue(int rowHandle, string fieldName) {
            return IsValidRowHandle(rowHandle) ? GetListValue(order[rowHandle], fieldName) : null;
        }
        public object GetFocusedRowCellValue(GridColumn column) { return GetRowCellValue(focused, column); }
        public object GetFocusedRowCellValue(string fieldName) { return GetRowCellValue(focused, fieldName); }
        public string GetRowCellDisplayText(int rowHandle, GridColumn column) {
            return column == null || !IsValidRowHandle(rowHandle) ? "" : DisplayTextOf(column, GetRowCellValue(rowHandle, column), rowHandle);
        }
        public string GetRowCellDisplayText(int rowHandle, string fieldName) { return GetRowCellDisplayText(rowHandle, Columns[fieldName]); }
        public string GetFocusedDisplayText() { return GetRowCellDisplayText(focused, FocusedColumn); }
        public object GetFocusedValue() { return GetRowCellValue(focused, FocusedColumn); }
        public string GetFocusedRowCellDisplayText(GridColumn column) { return GetRowCellDisplayText(focused, column); }
        public string GetFocusedRowCellDisplayText(string fieldName) { return GetRowCellDisplayText(focused, fieldName); }
        protected internal string GetFilterDisplayTextByColumn(GridColumn column, object value) { return DisplayTextOf(column, value, -1); }

        string DisplayTextOf(GridColumn column, object value, int rowHandle) {
            string text = value == null || value is DBNull ? "" : column.ColumnEdit != null ? column.ColumnEdit.GetDisplayText(value)
                : column.DisplayFormat.FormatType != FormatType.None ? column.DisplayFormat.GetDisplayText(value) : Convert.ToString(value);
            if (CustomColumnDisplayText != null) {
                var e = new CustomColumnDisplayTextEventArgs(column, value, text, rowHandle, GetDataSourceRowIndex(rowHandle));
                CustomColumnDisplayText(this, e);
                text = e.DisplayText;
            }
            return text ?? "";
        }

        public void SetRowCellValue(int rowHandle, GridColumn column, object value) {
            if (column == null || !IsValidRowHandle(rowHandle)) return;
            object item = list[order[rowHandle]];
            if (value == null) value = DBNull.Value;
            if (rowHandle == checkRow && column == checkColumn) checkSet = true;
            if (item is DataRowView drv && drv.Row.Table.Columns.Contains(column.FieldName)) {
                var dc = drv.Row.Table.Columns[column.FieldName];
                if (value is string s && dc.DataType != typeof(string)) value = s.Length == 0 ? (object)DBNull.Value : Convert.ChangeType(s, dc.DataType);
                drv.Row[dc] = value;
            } else {
                var p = props?.Find(column.FieldName, true);
                if (p == null || p.IsReadOnly) return;
                p.SetValue(item, value is DBNull ? null : value);
            }
            UpdateGridRow(rowHandle);
            CellValueChanged?.Invoke(this, new CellValueChangedEventArgs(rowHandle, column, value));
        }
        public void SetRowCellValue(int rowHandle, string fieldName, object value) { SetRowCellValue(rowHandle, Columns[fieldName], value); }
        public void SetFocusedRowCellValue(GridColumn column, object value) { SetRowCellValue(focused, column, value); }
        public void SetFocusedRowCellValue(string fieldName, object value) { SetRowCellValue(focused, fieldName, value); }

        public void DeleteRow(int rowHandle) {
            if (!IsValidRowHandle(rowHandle)) return;
            object item = list[order[rowHandle]];
            if (item is DataRowView drv) drv.Row.Delete(); else list.RemoveAt(order[rowHandle]);
            if (watched == null) RefreshData();
        }
        public void DeleteSelectedRows() { foreach (int h in GetSelectedRows().OrderByDescending(x => x)) DeleteRow(h); }
        /// <summary>
        /// Unlike XtraGrid, which focuses a new item row (NewItemRowHandle) and commits it only
        /// when the row is posted, the stub adds the row to the data source at once (for a
        /// DataView, straight into its table) and then focuses the last handle, which is the new
        /// row only when no sort column moves it elsewhere.
        /// </summary>
        public void AddNewRow() {
            if (list is DataView dv) dv.Table.Rows.Add(dv.Table.NewRow());
            else if (watched != null && watched.AllowNew) watched.AddNew();
            if (watched == null) RefreshData();
            FocusedRowHandle = RowCount - 1;
        }
        public void RefreshRow(int rowHandle) { UpdateGridRow(rowHandle); }
        /// <summary>
        /// Here this only closes the active editor, posting its value to the cell; XtraGrid's
        /// UpdateCurrentRow also ends editing of the focused row and saves that row to the data
        /// source.
        /// </summary>
        public void UpdateCurrentRow() { CloseEditor(); }
        public void InvalidateRow(int rowHandle) { UpdateGridRow(rowHandle); }

        // ================= focus =================
        public int FocusedRowHandle {
            get { return focused; }
            set { SetFocused(value, true); }
        }
        internal void SetFocused(int handle, bool toGrid) {
            if (handle >= order.Count) handle = order.Count - 1;
            if (handle < 0) handle = InvalidRowHandle;
            if (handle == focused) return;
            CloseEditor();
            int prev = focused;
            focused = handle;
            // a new focused row (by code or by the DataGridView) becomes the only selected row
            bool selChanged = false;
            if (!IsMultiSelect || toGrid) {
                selected.Clear();
                if (handle >= 0) selected.Add(handle);
                selChanged = true;
            }
            if (toGrid) ShowFocusAndSelection();
            FocusedRowChanged?.Invoke(this, new FocusedRowChangedEventArgs(prev, focused));
            if (selChanged) RaiseSelectionChanged();
        }
        public void MoveFirst() { FocusedRowHandle = 0; }
        public void MoveLast() { FocusedRowHandle = RowCount - 1; }
        public void MoveNext() { if (focused < RowCount - 1) FocusedRowHandle = focused + 1; }
        public void MovePrev() { if (focused > 0) FocusedRowHandle = focused - 1; }
        public void MoveBy(int delta) { FocusedRowHandle = Math.Max(0, focused + delta); }
        public bool IsFirstRow { get { return focused == 0; } }
        public bool IsLastRow { get { return focused == RowCount - 1; } }

        bool fromGrid;
        protected internal void DoFocusedColumnChanged(GridColumn prev, GridColumn current) {
            if (!fromGrid) ShowFocusAndSelection();
            FocusedColumnChanged?.Invoke(this, new FocusedColumnChangedEventArgs(prev, current));
        }

        // ================= selection =================
        bool IsMultiSelect { get { return OptionsSelection.MultiSelect; } }
        public int SelectedRowsCount { get { return GetSelectedRows().Length; } }
        public int[] GetSelectedRows() {
            if (!IsMultiSelect) return focused >= 0 ? new[] { focused } : new int[0];
            return selected.Where(IsValidRowHandle).ToArray();
        }
        public bool IsRowSelected(int rowHandle) { return GetSelectedRows().Contains(rowHandle); }
        public void SelectRow(int rowHandle) {
            if (!IsValidRowHandle(rowHandle)) return;
            if (!IsMultiSelect) { FocusedRowHandle = rowHandle; return; }
            if (selected.Add(rowHandle)) { ShowFocusAndSelection(); RaiseSelectionChanged(CollectionChangeAction.Add, rowHandle); }
        }
        public void UnselectRow(int rowHandle) {
            if (selected.Remove(rowHandle)) { ShowFocusAndSelection(); RaiseSelectionChanged(CollectionChangeAction.Remove, rowHandle); }
        }
        public void SelectRange(int startRowHandle, int endRowHandle) {
            for (int h = Math.Min(startRowHandle, endRowHandle); h <= Math.Max(startRowHandle, endRowHandle); h++) if (IsValidRowHandle(h)) selected.Add(h);
            ShowFocusAndSelection(); RaiseSelectionChanged();
        }
        public void SelectRows(int startRowHandle, int endRowHandle) { SelectRange(startRowHandle, endRowHandle); }
        public void SelectAll() { if (!IsMultiSelect) return; for (int h = 0; h < RowCount; h++) selected.Add(h); ShowFocusAndSelection(); RaiseSelectionChanged(); }
        public void ClearSelection() { if (selected.Count == 0) return; selected.Clear(); ShowFocusAndSelection(); RaiseSelectionChanged(); }
        public void InvertRowSelection(int rowHandle) { if (IsRowSelected(rowHandle)) UnselectRow(rowHandle); else SelectRow(rowHandle); }
        /// <summary>
        /// BeginSelection and EndSelection do nothing in this stub, so selection calls made between
        /// them still raise SelectionChanged as they happen, unlike XtraGrid, where
        /// SelectionChanged is held back until EndSelection.
        /// </summary>
        public void BeginSelection() { }
        public void EndSelection() { }
        void RaiseSelectionChanged(CollectionChangeAction action = CollectionChangeAction.Refresh, int row = InvalidRowHandle) {
            SelectionChanged?.Invoke(this, new SelectionChangedEventArgs(action, row));
        }

        // ================= sorting =================
        protected void BeginSort() { sortLock++; }
        protected void EndSort() { if (sortLock > 0) sortLock--; if (sortLock == 0) RefreshData(); }
        public void ClearSorting() { BeginSort(); foreach (var c in Columns) c.SortOrder = ColumnSortOrder.None; EndSort(); }
        internal void ColumnDataChanged() { if (sortLock == 0) RefreshData(); EndSorting?.Invoke(this, EventArgs.Empty); }

        // ================= columns =================
        internal void OnColumnAdded(GridColumn c) {
            if (c.pendingVisibleIndex >= 0) { int v = c.pendingVisibleIndex; c.pendingVisibleIndex = -1; SetVisibleIndex(c, v); }
            LayoutChanged();
        }
        internal void OnColumnRemoved(GridColumn c) {
            VisibleColumnList.Remove(c);
            if (FocusedColumn == c) FocusedColumn = null;
            c.View = null;
            LayoutChanged();
        }
        internal void SetVisibleIndex(GridColumn c, int index) {
            int old = VisibleColumnList.IndexOf(c);
            if (old == index) return;
            if (old >= 0) VisibleColumnList.RemoveAt(old);
            if (index >= 0) VisibleColumnList.Insert(Math.Min(index, VisibleColumnList.Count), c);
            LayoutChanged();
        }
        internal void BestFitColumn(GridColumn c) {
            int w = TextRenderer.MeasureText(c.Caption ?? "", Control.DefaultFont).Width + 16;
            for (int h = 0; h < RowCount && h < 500; h++) w = Math.Max(w, TextRenderer.MeasureText(GetRowCellDisplayText(h, c), Control.DefaultFont).Width + 10);
            c.Width = w;
        }
        public void BestFitColumns() { BeginUpdate(); foreach (var c in VisibleColumnList.ToList()) c.BestFit(); EndUpdate(); }
        internal int ShownWidth(GridColumn c) {
            var g = Grid; int ci = VisibleColumnList.IndexOf(c);
            if (ci < 0) return 0;
            return g != null && !dirty && ci < g.Columns.Count ? g.Columns[ci].Width : c.Width;
        }
        /// <summary>The picture an image combo box column shows for a cell (from its items and SmallImages).</summary>
        internal Image CellImage(int rowHandle, GridColumn c) {
            if (!(GetRowCellRepositoryItem(rowHandle, c) is RepositoryItemImageComboBox ic)) return null;
            var item = ic.Items.GetItem(GetRowCellValue(rowHandle, c));
            if (item == null || item.ImageIndex < 0) return null;
            object images = ic.SmallImages ?? ic.LargeImages;
            if (images is ImageList il) return item.ImageIndex < il.Images.Count ? il.Images[item.ImageIndex] : null;
            if (images is ImageCollection col) return item.ImageIndex < col.Images.Count ? col.Images[item.ImageIndex] : null;
            return null;
        }
        public GridColumn GetVisibleColumn(int index) { return index >= 0 && index < VisibleColumnList.Count ? VisibleColumnList[index] : null; }

        // ================= editing =================
        public BaseEdit ActiveEditor { get { return activeEditor; } }
        public override object EditingValue {
            get { return activeEditor?.EditValue; }
            set { if (activeEditor != null) activeEditor.EditValue = value; }
        }
        internal bool CanEdit(int handle, GridColumn c) {
            return c != null && IsValidRowHandle(handle) && OptionsBehavior.Editable && !OptionsBehavior.ReadOnly
                && c.OptionsColumn.AllowEdit && !c.OptionsColumn.ReadOnly;
        }
        internal bool RaiseShowingEditor() {
            var e = new CancelEventArgs();
            ShowingEditor?.Invoke(this, e);
            return !e.Cancel;
        }
        protected internal virtual RepositoryItem GetRowCellRepositoryItem(int rowHandle, GridColumn column) { return column?.ColumnEdit; }
        internal virtual void OnEditorShown() { ShownEditor?.Invoke(this, EventArgs.Empty); }
        internal virtual void OnEditorHidden() { HiddenEditor?.Invoke(this, EventArgs.Empty); }

        public void ShowEditor() {
            var g = Grid; if (g == null) return;
            SyncNow();
            int ci = VisibleColumnList.IndexOf(FocusedColumn ?? VisibleColumnList.FirstOrDefault());
            if (focused >= 0 && ci >= 0 && focused < g.RowCount) {
                syncing = true;
                try { g.CurrentCell = g.Rows[focused].Cells[ci]; ApplyFocusAndSelection(g); } finally { syncing = false; }
                g.BeginEdit(true);
            }
        }
        public void HideEditor() { CloseEditorCore(false); }
        public void CloseEditor() { CloseEditorCore(true); }
        /// <summary>
        /// PostEditor closes the editor and returns true even when the editor's DoValidate fails
        /// and nothing is saved, unlike XtraGrid, whose PostEditor saves the value while leaving
        /// the editor open and returns false when the value could not be posted.
        /// </summary>
        public bool PostEditor() { CloseEditorCore(true); return true; }

        /// <summary>Opens the repository item's editor over the cell; false when the cell has none.</summary>
        internal bool OpenRepositoryEditor(int handle, GridColumn c, Rectangle bounds) {
            var item = GetRowCellRepositoryItem(handle, c);
            if (item == null) return false;
            var editor = item.CreateEditor();
            if (editor == null) return false;
            editRow = handle; editColumn = c; activeEditor = editor;
            editor.EditValue = GetRowCellValue(handle, c);
            editor.Bounds = bounds;
            Grid.Controls.Add(editor);
            editor.KeyDown += (s, e) => {
                if (e.KeyCode == Keys.Enter) { CloseEditor(); Grid.Focus(); e.Handled = true; }
                else if (e.KeyCode == Keys.Escape) { HideEditor(); Grid.Focus(); e.Handled = true; }
            };
            editor.Leave += (s, e) => { if (activeEditor == editor) CloseEditorCore(true, true); };
            editor.EditValueChanged += (s, e) => { if (activeEditor == editor) CellValueChanging?.Invoke(this, new CellValueChangedEventArgs(editRow, editColumn, editor.EditValue)); };
            OnEditorStateChanged(true);
            editor.Focus();
            OnEditorShown();
            return true;
        }
        internal virtual void OnEditorStateChanged(bool editing) { }
        void CloseEditorCore(bool post, bool leaving = false) {
            var g = Grid;
            if (activeEditor != null) {
                var editor = activeEditor; activeEditor = null;
                int h = editRow; var c = editColumn;
                editRow = InvalidRowHandle; editColumn = null;
                // the editor takes what was typed (a lookup's new value) before its value goes to the cell
                if (post && editor.DoValidate() && !Equals(editor.EditValue, GetRowCellValue(h, c))) SetRowCellValue(h, c, editor.EditValue);
                // an editor the focus is leaving goes once the focus has moved (gone at once, it would take the focus to the grid)
                Action drop = () => { editor.Parent?.Controls.Remove(editor); editor.Dispose(); };
                if (leaving && g != null && g.IsHandleCreated) g.BeginInvoke(drop); else drop();
                OnEditorStateChanged(false);
                OnEditorHidden();
            }
            if (g != null && g.IsCurrentCellInEditMode) { if (post) g.EndEdit(); else g.CancelEdit(); }
        }
        internal void RaiseCellValueChanging(int h, GridColumn c, object v) { CellValueChanging?.Invoke(this, new CellValueChangedEventArgs(h, c, v)); }
        internal void RaiseColumnWidthChanged(GridColumn c) { ColumnWidthChanged?.Invoke(this, new ColumnEventArgs(c)); }
        internal void RaiseTopRowChanged() { TopRowChanged?.Invoke(this, EventArgs.Empty); }

        // ================= drawing on the DataGridView =================
        internal GridDataView Grid { get { return IsMain ? GridControl?.Grid : null; } }

        internal override void OnGridControlChanged() { HookGrid(); LayoutChanged(); }
        GridDataView hooked;
        void HookGrid() {
            var g = GridControl?.Grid;
            if (g == null || g == hooked) return;
            hooked = g;
            g.CurrentCellChanged += (s, e) => { if (!syncing && !g.Busy && Grid == g) FromGridCurrentCell(); };
            g.SelectionChanged += (s, e) => { if (!syncing && !g.Busy && Grid == g) FromGridSelection(); };
            g.ColumnHeaderMouseClick += (s, e) => { if (Grid == g) OnHeaderClick(e.ColumnIndex, e.Button); };
            g.ColumnWidthChanged += (s, e) => {
                if (syncing || Grid != g || !(e.Column.Tag is GridColumn c)) return;
                c.Width = e.Column.Width; RaiseColumnWidthChanged(c);
            };
            g.CellBeginEdit += (s, e) => { if (Grid == g) OnGridBeginEdit(e); };
            g.CellEndEdit += (s, e) => { if (Grid == g && !syncing) OnGridEndEdit(e.RowIndex, e.ColumnIndex); };
            g.CurrentCellDirtyStateChanged += (s, e) => {
                if (Grid != g || syncing || g.CurrentCell == null) return;
                if (g.CurrentCell is DataGridViewCheckBoxCell) g.CommitEdit(DataGridViewDataErrorContexts.Commit);
                else RaiseCellValueChanging(g.CurrentCell.RowIndex, g.Columns[g.CurrentCell.ColumnIndex].Tag as GridColumn, g.CurrentCell.EditedFormattedValue);
            };
            g.CellPainting += (s, e) => { if (Grid == g) OnCellPainting(e); };
            g.Scroll += (s, e) => { if (Grid == g && !syncing) OnGridScroll(e); };
            g.DataError += (s, e) => { e.ThrowException = false; };
            g.VisibleChanged += (s, e) => { if (dirty) SyncNow(); };
            g.Rebound += (s, e) => { if (Grid == g) ShowFocusAndSelection(); };
            g.EnterKey += (s, e) => { if (Grid == g && CanEdit(focused, FocusedColumn)) ShowEditor(); };
            g.CellMouseClick += (s, e) => { if (Grid == g && e.Button == MouseButtons.Left) PressCheck(e.RowIndex, e.ColumnIndex, null); };
            g.KeyUp += (s, e) => { if (Grid == g && e.KeyCode == Keys.Space && g.CurrentCell != null) PressCheck(g.CurrentCell.RowIndex, g.CurrentCell.ColumnIndex, e); };
        }

        public override void LayoutChanged() {
            if (IsLockUpdate) { dirty = true; return; }
            dirty = true;
            var g = Grid;
            if (g == null || syncQueued) return;
            if (g.IsHandleCreated) { syncQueued = true; g.BeginInvoke((Action)(() => { syncQueued = false; if (dirty) SyncNow(); })); }
        }
        internal void EnsureSynced() { if (dirty) SyncNow(); }

        /// <summary>Puts columns, rows, focus and selection on the DataGridView.</summary>
        internal override void SyncNow() {
            var g = Grid;
            if (g == null || IsLockUpdate) return;
            dirty = false;
            syncing = true;
            try {
                if (g.IsCurrentCellInEditMode) g.CancelEdit();
                ApplyLook(g);
                g.Rows.Clear();
                g.Columns.Clear();
                foreach (var c in VisibleColumnList) g.Columns.Add(MakeGridColumn(c));
                if (g.Columns.Count > 0)
                    for (int h = 0; h < order.Count; h++) g.Rows.Add(RowValues(h));
                ApplyFocusAndSelection(g);
                AfterSync(g);
            } finally { syncing = false; }
        }
        protected internal virtual void ApplyLook(DataGridView g) {
            g.MultiSelect = IsMultiSelect;
            g.ReadOnly = !OptionsBehavior.Editable || OptionsBehavior.ReadOnly;
        }
        internal virtual void AfterSync(DataGridView g) { }

        DataGridViewColumn MakeGridColumn(GridColumn c) {
            Type t = GetFieldType(c.FieldName);
            string kind = c.ColumnEdit?.GetType().Name ?? "";
            DataGridViewColumn col;
            if (kind.Contains("CheckEdit") || (t == typeof(bool) && c.ColumnEdit == null)) col = new DataGridViewCheckBoxColumn();
            else if (kind.Contains("PictureEdit") || kind.Contains("ImageEdit") || typeof(Image).IsAssignableFrom(t ?? typeof(object))) {
                col = new DataGridViewImageColumn { ImageLayout = DataGridViewImageCellLayout.Zoom };
                col.DefaultCellStyle.NullValue = null;
            }
            else col = new DataGridViewTextBoxColumn();
            col.HeaderText = c.Caption;
            col.Name = c.Name;
            col.Tag = c;
            col.MinimumWidth = 2;
            col.Width = Math.Max(c.Width, 2);
            col.ReadOnly = !c.OptionsColumn.AllowEdit || c.OptionsColumn.ReadOnly || c.ColumnEdit is RepositoryItemCheckEdit; // PressCheck toggles
            col.Resizable = c.OptionsColumn.AllowSize && !c.OptionsColumn.FixedWidth ? DataGridViewTriState.True : DataGridViewTriState.False;
            col.SortMode = DataGridViewColumnSortMode.Programmatic;
            col.HeaderCell.SortGlyphDirection = c.SortOrder == ColumnSortOrder.Ascending ? SortOrder.Ascending
                : c.SortOrder == ColumnSortOrder.Descending ? SortOrder.Descending : SortOrder.None;
            col.ToolTipText = c.ToolTip ?? "";
            return col;
        }

        object[] RowValues(int h) {
            var values = new object[VisibleColumnList.Count];
            for (int i = 0; i < values.Length; i++) values[i] = CellShownValue(h, VisibleColumnList[i]);
            return values;
        }
        object CellShownValue(int h, GridColumn c) {
            var g = Grid;
            int ci = VisibleColumnList.IndexOf(c);
            var col = g != null && ci >= 0 && ci < g.Columns.Count ? g.Columns[ci] : null;
            object v = GetRowCellValue(h, c);
            if (col is DataGridViewCheckBoxColumn) return v is bool b ? b : v != null && !(v is DBNull) && Convert.ToString(v) is string s && (s == "1" || s.Equals("true", StringComparison.OrdinalIgnoreCase) || s == "Y");
            if (col is DataGridViewImageColumn) {
                if (v is Image) return v;
                if (v is byte[] bytes && bytes.Length > 0) { try { return Image.FromStream(new MemoryStream(bytes)); } catch { return null; } }
                return null;
            }
            return GetRowCellDisplayText(h, c);
        }
        internal void UpdateGridRow(int h) {
            var g = Grid;
            if (g == null || dirty || h < 0 || h >= g.Rows.Count || g.Columns.Count != VisibleColumnList.Count) return;
            syncing = true;
            try { var vals = RowValues(h); for (int i = 0; i < vals.Length; i++) g.Rows[h].Cells[i].Value = vals[i]; }
            finally { syncing = false; }
        }
        protected internal void UpdateCellViewInfo(int rowHandle, GridColumn column, Point pt) {
            var g = Grid; int ci = VisibleColumnList.IndexOf(column);
            if (g != null && ci >= 0 && rowHandle >= 0 && rowHandle < g.Rows.Count && ci < g.Columns.Count) g.InvalidateCell(ci, rowHandle);
        }
        protected internal void MakeColumnVisible(GridColumn column) {
            var g = Grid; int ci = VisibleColumnList.IndexOf(column);
            if (g != null && !dirty && ci >= 0 && ci < g.Columns.Count && g.Columns[ci].Visible && g.Rows.Count > 0 && g.FirstDisplayedScrollingRowIndex >= 0) {
                try { g.FirstDisplayedScrollingColumnIndex = ci; } catch (InvalidOperationException) { }
            }
        }

        void ShowFocusAndSelection() {
            var g = Grid;
            if (g == null) return;
            if (dirty) { LayoutChanged(); return; }
            syncing = true;
            try { ApplyFocusAndSelection(g); } finally { syncing = false; }
        }
        void ApplyFocusAndSelection(DataGridView g) {
            if (g.Columns.Count == 0 || g.Rows.Count != order.Count) return;
            int ci = Math.Max(0, VisibleColumnList.IndexOf(FocusedColumn));
            if (focused >= 0 && focused < g.Rows.Count) {
                if (g.CurrentCell == null || g.CurrentCell.RowIndex != focused || g.CurrentCell.ColumnIndex != ci) {
                    try { g.CurrentCell = g.Rows[focused].Cells[ci]; } catch (InvalidOperationException) { }
                }
            } else if (g.CurrentCell != null) {
                try { g.CurrentCell = null; } catch (InvalidOperationException) { }
            }
            var sel = new HashSet<int>(GetSelectedRows());
            for (int i = 0; i < g.Rows.Count; i++) if (g.Rows[i].Selected != sel.Contains(i)) g.Rows[i].Selected = sel.Contains(i);
        }

        void FromGridCurrentCell() {
            var g = Grid;
            var cell = g.CurrentCell;
            if (cell == null) return;
            if (cell.ColumnIndex >= 0 && cell.ColumnIndex < VisibleColumnList.Count && FocusedColumn != VisibleColumnList[cell.ColumnIndex]) {
                fromGrid = true;   // the DataGridView shows the new cell already
                try { FocusedColumn = VisibleColumnList[cell.ColumnIndex]; } finally { fromGrid = false; }
            }
            if (cell.RowIndex != focused) SetFocused(cell.RowIndex, false);
        }
        void FromGridSelection() {
            var g = Grid;
            if (!IsMultiSelect) return;
            var now = new SortedSet<int>();
            foreach (DataGridViewRow r in g.SelectedRows) now.Add(r.Index);
            if (now.SetEquals(selected)) return;
            selected.Clear();
            foreach (int h in now) selected.Add(h);
            RaiseSelectionChanged();
        }

        void OnHeaderClick(int ci, MouseButtons button) {
            if (button != MouseButtons.Left || ci < 0 || ci >= VisibleColumnList.Count || !AllowSortByUser) return;
            var c = VisibleColumnList[ci];
            if (!c.OptionsColumn.AllowSort) return;
            var next = c.SortOrder == ColumnSortOrder.Ascending ? ColumnSortOrder.Descending : ColumnSortOrder.Ascending;
            BeginSort();
            foreach (var x in Columns) if (x != c) { x.SortOrder = ColumnSortOrder.None; x.SortIndex = -1; }
            c.SortIndex = 0;
            c.SortOrder = next;
            EndSort();
            SyncNow();
        }
        protected internal virtual bool AllowSortByUser { get { return true; } }

        void OnGridBeginEdit(DataGridViewCellCancelEventArgs e) {
            if (syncing) { e.Cancel = true; return; }
            var c = e.ColumnIndex >= 0 && e.ColumnIndex < VisibleColumnList.Count ? VisibleColumnList[e.ColumnIndex] : null;
            if (!CanEdit(e.RowIndex, c) || !RaiseShowingEditor()) { e.Cancel = true; return; }
            var g = Grid;
            if (!(g.Columns[e.ColumnIndex] is DataGridViewCheckBoxColumn)) {
                var r = g.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, false);
                if (OpenRepositoryEditor(e.RowIndex, c, r)) { e.Cancel = true; return; }
            }
            OnEditorStateChanged(true);
            OnEditorShown();
        }
        void OnGridEndEdit(int row, int ci) {
            OnEditorStateChanged(false);
            if (ci < 0 || ci >= VisibleColumnList.Count || !IsValidRowHandle(row)) return;
            var c = VisibleColumnList[ci];
            object v = Grid.Rows[row].Cells[ci].Value;
            object old = GetRowCellValue(row, c);
            if (Grid.Columns[ci] is DataGridViewCheckBoxColumn && !(old is bool) && GetFieldType(c.FieldName) == typeof(string)) v = (v is bool b && b) ? "Y" : "N";
            if (Convert.ToString(v) != Convert.ToString(old is DBNull ? null : old)) SetRowCellValue(row, c, v);
            OnEditorHidden();
        }

        /// <summary>A click or Space on a check column with a check editor: the editor's Click (or KeyUp) handlers
        /// run on the row's old values, then the value toggles unless they set the cell themselves.</summary>
        void PressCheck(int row, int ci, KeyEventArgs key) {
            var c = GetVisibleColumn(ci);
            if (!(GetRowCellRepositoryItem(row, c) is RepositoryItemCheckEdit item) || !CanEdit(row, c) || !RaiseShowingEditor()) return;
            object old = GetRowCellValue(row, c);
            checkRow = row; checkColumn = c; checkSet = false;
            try { if (key == null) item.RaiseClick(GridControl); else item.RaiseKeyUp(GridControl, key); }
            finally { checkRow = InvalidRowHandle; checkColumn = null; }
            if (!checkSet) SetRowCellValue(row, c, item.GetValueByState(item.GetStateByValue(old, item) == CheckState.Checked ? CheckState.Unchecked : CheckState.Checked));
        }
        int checkRow = InvalidRowHandle;
        GridColumn checkColumn;
        bool checkSet;

        protected virtual void OnCellPainting(DataGridViewCellPaintingEventArgs e) { }
        internal virtual void OnGridScroll(ScrollEventArgs e) { }
    }
}
