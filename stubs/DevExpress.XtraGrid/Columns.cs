// Stand-in for XtraGrid's columns (DevExpress.XtraGrid.Columns): GridColumn with its caption, field,
// visibility and visible order, width, sort and editor, and the view's column collection.
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using DevExpress.Data;
using DevExpress.Utils;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Views.Base;

namespace DevExpress.XtraGrid.Columns {
    public enum AutoFilterCondition { Default, Like, Equals }
    public enum FixedStyle { None, Left, Right }

    public class OptionsColumn {
        public bool AllowEdit { get; set; } = true;
        public bool AllowFocus { get; set; } = true;
        public bool AllowSort { get; set; } = true;
        public bool AllowMove { get; set; } = true;
        public bool AllowSize { get; set; } = true;
        public bool AllowGroup { get; set; } = true;
        public bool ReadOnly { get; set; }
        public bool FixedWidth { get; set; }
        public bool ShowInCustomizationForm { get; set; } = true;
    }

    public class GridColumn : Component {
        string caption, fieldName = "";
        int width = 75;
        ColumnSortOrder sortOrder;
        RepositoryItem columnEdit;
        internal int pendingVisibleIndex = -1;   // visible index set before the column joined a view

        public GridColumn() { }

        [Browsable(false)] public ColumnView View { get; internal set; }
        public string Name { get; set; } = "";
        public object Tag { get; set; }
        public string ToolTip { get; set; }
        public string Caption { get { return caption ?? fieldName; } set { caption = value; Changed(); } }
        public string CustomizationCaption { get; set; }
        public string FieldName { get { return fieldName; } set { fieldName = value ?? ""; View?.ColumnDataChanged(); } }
        public int Width { get { return width; } set { if (value < 1) value = 1; if (width == value) return; width = value; Changed(); } }
        public int MinWidth { get; set; } = 20;
        public FixedStyle Fixed { get; set; }
        public OptionsColumn OptionsColumn { get; } = new OptionsColumn();
        public AppearanceObject AppearanceCell { get; } = new AppearanceObject();
        public AppearanceObject AppearanceHeader { get; } = new AppearanceObject();
        public ColumnSortMode SortMode { get; set; }
        public FormatInfo DisplayFormat { get; } = new FormatInfo();
        public int ImageIndex { get; set; } = -1;
        public System.Drawing.StringAlignment ImageAlignment { get; set; }
        /// <summary>The width the column has on screen (its width when not shown yet).</summary>
        public int VisibleWidth { get { return View == null ? width : View.ShownWidth(this); } }
        public int SortIndex { get; set; } = -1;
        public ColumnSortOrder SortOrder {
            get { return sortOrder; }
            set { if (sortOrder == value) return; sortOrder = value; if (value != ColumnSortOrder.None && SortIndex < 0) SortIndex = 0; View?.ColumnDataChanged(); }
        }
        public RepositoryItem ColumnEdit { get { return columnEdit; } set { columnEdit = value; Changed(); } }
        public Type ColumnType { get { return View?.GetFieldType(fieldName) ?? typeof(object); } }

        [Browsable(false)] public int AbsoluteIndex { get { return View == null ? -1 : View.Columns.IndexOf(this); } }
        public int VisibleIndex {
            get { return View == null ? pendingVisibleIndex : View.VisibleColumnList.IndexOf(this); }
            set { if (View == null) pendingVisibleIndex = value; else View.SetVisibleIndex(this, value); }
        }
        public bool Visible { get { return VisibleIndex >= 0; } set { if (value == Visible) return; VisibleIndex = value ? int.MaxValue : -1; } }

        public void BestFit() { View?.BestFitColumn(this); }
        public override string ToString() { return Caption; }
        void Changed() { View?.LayoutChanged(); }
    }

    /// <summary>A view's columns; the string indexer finds a column by field name (then by name).</summary>
    public class GridColumnCollection : Collection<GridColumn> {
        readonly ColumnView view;
        readonly bool owned = true;
        public GridColumnCollection(ColumnView view) { this.view = view; }
        /// <summary>A read-only snapshot (visible or sorted columns) that does not own its columns.</summary>
        internal GridColumnCollection(ColumnView view, System.Collections.Generic.IEnumerable<GridColumn> columns) : base(new System.Collections.Generic.List<GridColumn>(columns)) { this.view = view; owned = false; }
        public ColumnView View { get { return view; } }

        public GridColumn this[string fieldName] { get { return ColumnByFieldName(fieldName) ?? ColumnByName(fieldName); } }
        public GridColumn ColumnByFieldName(string fieldName) {
            foreach (var c in this) if (string.Equals(c.FieldName, fieldName, StringComparison.OrdinalIgnoreCase)) return c;
            return null;
        }
        public GridColumn ColumnByName(string name) {
            foreach (var c in this) if (c.Name == name) return c;
            return null;
        }
        public GridColumn AddField(string fieldName) { var c = new GridColumn { FieldName = fieldName }; Add(c); return c; }
        public GridColumn AddVisible(string fieldName) { var c = AddField(fieldName); c.Visible = true; return c; }
        public GridColumn AddVisible(string fieldName, string caption) { var c = AddVisible(fieldName); c.Caption = caption; return c; }
        public void AddRange(GridColumn[] columns) { view.BeginUpdate(); foreach (var c in columns) Add(c); view.EndUpdate(); }

        protected override void InsertItem(int index, GridColumn item) {
            base.InsertItem(index, item);
            if (!owned) return;
            item.View = view;
            view.OnColumnAdded(item);
        }
        protected override void RemoveItem(int index) {
            var c = this[index];
            base.RemoveItem(index);
            if (owned) view.OnColumnRemoved(c);
        }
        protected override void ClearItems() {
            var old = new GridColumn[Count];
            CopyTo(old, 0);
            base.ClearItems();
            if (owned) foreach (var c in old) view.OnColumnRemoved(c);
        }
        protected override void SetItem(int index, GridColumn item) { RemoveItem(index); InsertItem(index, item); }
    }
}
