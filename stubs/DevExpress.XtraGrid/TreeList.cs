// Stand-in for XtraTreeList (DevExpress.XtraTreeList, .Nodes, .Columns): a TreeList control hosting a
// WinForms TreeView. Nodes carry their column values, tag, id and image indexes; the first visible
// column's text is shown. Focus, expand/collapse (with lazy "has children" nodes), in-place rename
// (label edit raising CellValueChanged), sorting through CompareNodeValues and CalcHitInfo work on it.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Data;
using DevExpress.Utils;
using DevExpress.XtraTreeList.Columns;
using DevExpress.XtraTreeList.Nodes;

namespace DevExpress.XtraTreeList.Columns {
    public class TreeListOptionsColumn {
        public bool AllowEdit { get; set; } = true;
        public bool AllowSort { get; set; } = true;
        public bool AllowMove { get; set; } = true;
        public bool AllowSize { get; set; } = true;
        public bool AllowFocus { get; set; } = true;
        public bool ReadOnly { get; set; }
        public bool FixedWidth { get; set; }
        public bool AllowMoveToCustomizationForm { get; set; } = true;
        public bool ShowInCustomizationForm { get; set; } = true;
    }

    /// <summary>
    /// This stub draws only the text of the first visible column and no header row, so Caption,
    /// Width, MinWidth, the appearances and ImageIndex change nothing on screen. The real tree
    /// shows every visible column under its header.
    /// </summary>
    public class TreeListColumn : Component {
        int visibleIndex = -1;
        ColumnSortOrder sortOrder;
        [Browsable(false)] public TreeList TreeList { get; internal set; }
        public string Name { get; set; } = "";
        public string Caption { get; set; } = "";
        public string FieldName { get; set; } = "";
        public int Width { get; set; } = 75;
        public int MinWidth { get; set; } = 20;
        public object Tag { get; set; }
        public int AbsoluteIndex { get { return TreeList == null ? -1 : TreeList.Columns.IndexOf(this); } }
        public int VisibleIndex { get { return visibleIndex; } set { visibleIndex = value; TreeList?.RefreshTexts(); } }
        public bool Visible { get { return visibleIndex >= 0; } set { VisibleIndex = value ? Math.Max(0, visibleIndex) : -1; } }
        public TreeListOptionsColumn OptionsColumn { get; } = new TreeListOptionsColumn();
        public AppearanceObject AppearanceCell { get; } = new AppearanceObject();
        public AppearanceObject AppearanceHeader { get; } = new AppearanceObject();
        public object ColumnEdit { get; set; }
        public System.Drawing.StringAlignment ImageAlignment { get; set; }
        public int ImageIndex { get; set; } = -1;
        /// <summary>
        /// Sorting here uses only the first column in Columns whose SortOrder is set, and SortIndex
        /// is ignored. The real tree can sort by several columns in SortIndex order.
        /// </summary>
        public ColumnSortOrder SortOrder { get { return sortOrder; } set { sortOrder = value; TreeList?.ApplySort(); } }
        public int SortIndex { get; set; } = -1;
        /// <summary>
        /// BestFit does nothing in this stub, unlike the real column, which resizes itself to fit
        /// its content.
        /// </summary>
        public void BestFit() { }
    }

    public class TreeListColumnCollection : Collection<TreeListColumn> {
        readonly TreeList tree;
        internal TreeListColumnCollection(TreeList tree) { this.tree = tree; }
        public TreeListColumn this[string fieldName] {
            get { return this.FirstOrDefault(c => string.Equals(c.FieldName, fieldName, StringComparison.OrdinalIgnoreCase)) ?? this.FirstOrDefault(c => c.Name == fieldName); }
        }
        public TreeListColumn ColumnByFieldName(string fieldName) { return this[fieldName]; }
        public TreeListColumn ColumnByName(string name) { return this.FirstOrDefault(c => c.Name == name); }
        public void AddRange(TreeListColumn[] columns) { foreach (var c in columns) Add(c); }
        public TreeListColumn Add() { var c = new TreeListColumn(); Add(c); return c; }
        protected override void InsertItem(int index, TreeListColumn item) { base.InsertItem(index, item); item.TreeList = tree; tree.RefreshTexts(); }
    }
}

namespace DevExpress.XtraTreeList.Nodes {
    /// <summary>A tree node: values by column, tag, id, images; wraps the shown TreeNode.</summary>
    public class TreeListNode {
        internal readonly TreeNode Shown;
        readonly Dictionary<int, object> values = new Dictionary<int, object>();
        int imageIndex = -1, selectImageIndex = -1, stateImageIndex = -1;
        bool hasChildren;

        internal TreeListNode(TreeList tree, int id) {
            TreeList = tree; Id = id;
            Shown = new TreeNode { Tag = this };
            Nodes = new TreeListNodes(tree, this);
        }
        public TreeList TreeList { get; }
        public int Id { get; }
        public object Tag { get; set; }
        public TreeListNodes Nodes { get; }
        public TreeListNode ParentNode { get { return Shown.Parent?.Tag as TreeListNode; } }
        public TreeListNode RootNode { get { var n = this; while (n.ParentNode != null) n = n.ParentNode; return n; } }
        public int Level { get { return Shown.Level; } }
        public int Index { get { return ParentNode != null ? ParentNode.Nodes.IndexOf(this) : TreeList.Nodes.IndexOf(this); } }
        public TreeListNode FirstNode { get { return Nodes.FirstNode; } }
        public TreeListNode LastNode { get { return Nodes.LastNode; } }
        public TreeListNode PrevNode { get { return Shown.PrevNode?.Tag as TreeListNode; } }
        public TreeListNode NextNode { get { return Shown.NextNode?.Tag as TreeListNode; } }
        public TreeListNode PrevVisibleNode { get { return Shown.PrevVisibleNode?.Tag as TreeListNode; } }
        public TreeListNode NextVisibleNode { get { return Shown.NextVisibleNode?.Tag as TreeListNode; } }
        public bool Focused { get { return TreeList.FocusedNode == this; } }
        /// <summary>
        /// In this stub, selection is the focus. Setting Selected to false is ignored, and there is
        /// no multi-node selection even with MultiSelect. The real tree keeps its selected nodes
        /// apart from the focused one.
        /// </summary>
        public bool Selected { get { return Focused; } set { if (value) TreeList.FocusedNode = this; } }
        /// <summary>
        /// This stub only stores Visible, while the real tree hides a node whose Visible is false.
        /// </summary>
        public bool Visible { get; set; } = true;
        /// <summary>
        /// Checked is only stored here, and no check box is drawn even with ShowCheckBoxes, unlike
        /// the real tree.
        /// </summary>
        public bool Checked { get; set; }
        /// <summary>
        /// Setting Indeterminate reads back as Unchecked in this stub, while the real tree keeps
        /// all three check states.
        /// </summary>
        public CheckState CheckState { get { return Checked ? CheckState.Checked : CheckState.Unchecked; } set { Checked = value == CheckState.Checked; } }

        public bool HasChildren {
            get { return Nodes.Count > 0 || hasChildren; }
            set { hasChildren = value; TreeList.SetPlaceholder(this, value && Nodes.Count == 0); }
        }
        public bool Expanded {
            get { return Shown.IsExpanded; }
            set { if (value) Shown.Expand(); else Shown.Collapse(); }
        }
        public void ExpandAll() { Shown.ExpandAll(); }

        public int ImageIndex { get { return imageIndex; } set { imageIndex = value; TreeList.ShowImages(this); } }
        public int SelectImageIndex { get { return selectImageIndex; } set { selectImageIndex = value; TreeList.ShowImages(this); } }
        public int StateImageIndex { get { return stateImageIndex; } set { stateImageIndex = value; TreeList.ShowImages(this); } }

        public object this[object column] { get { return GetValue(column); } set { SetValue(column, value); } }
        public object GetValue(object column) { int i = TreeList.ColumnIndex(column); object v; return values.TryGetValue(i, out v) ? v : null; }
        public void SetValue(object column, object value) {
            int i = TreeList.ColumnIndex(column);
            if (i < 0) return;
            values[i] = value;
            TreeList.ShowText(this);
        }
        public string GetDisplayText(object column) {
            object v = GetValue(column);
            return v == null || v is DBNull ? "" : Convert.ToString(v);
        }
        public bool IsVisible { get { return Shown.IsVisible; } }
        public override string ToString() { return GetDisplayText(0); }
    }

    /// <summary>The children of a node (or the root nodes of a tree).</summary>
    public class TreeListNodes : IEnumerable {
        readonly TreeList tree;
        internal TreeListNodes(TreeList tree, TreeListNode owner) { this.tree = tree; ParentNode = owner; }
        public TreeListNode ParentNode { get; }
        public TreeList TreeList { get { return tree; } }
        TreeNodeCollection Shown { get { return ParentNode == null ? tree.View.Nodes : ParentNode.Shown.Nodes; } }
        List<TreeListNode> Items { get { return Shown.Cast<TreeNode>().Select(t => t.Tag as TreeListNode).Where(n => n != null).ToList(); } }
        public int Count { get { return Items.Count; } }
        public TreeListNode this[int index] { get { return Items[index]; } }
        public int IndexOf(TreeListNode node) { return Items.IndexOf(node); }
        public TreeListNode FirstNode { get { return Items.FirstOrDefault(); } }
        public TreeListNode LastNode { get { return Items.LastOrDefault(); } }
        public TreeListNode Add(object nodeData) { return tree.AppendNode(nodeData, ParentNode); }
        public void Remove(TreeListNode node) { tree.DeleteNode(node); }
        public void Clear() { foreach (var n in Items) tree.DeleteNode(n); }
        public IEnumerator GetEnumerator() { return Items.GetEnumerator(); }
    }
}

namespace DevExpress.XtraTreeList {
    public enum LineStyle { None, Percent50, Dark, Solid, Light, Wide, Large }
    public enum ScrollVisibility { Never, Always, Auto }
    public enum HitInfoType { None, Empty, Cell, SelectImage, StateImage, Button, Column, ColumnPanel, RowIndicator, Row, VScrollBar, HScrollBar }

    public class TreeListHitInfo {
        public HitInfoType HitInfoType { get; internal set; } = HitInfoType.None;
        public TreeListNode Node { get; internal set; }
        public TreeListColumn Column { get; internal set; }
        public Point MousePoint { get; internal set; }
    }

    public class TreeListOptionsBehavior {
        public bool Editable { get; set; } = true;
        public bool DragNodes { get; set; }
        public bool CanCloneNodesOnDrop { get; set; }
        public bool AllowIncrementalSearch { get; set; }
        public bool ImmediateEditor { get; set; } = true;
        public bool ExpandNodeOnDrag { get; set; } = true;
        public bool AutoChangeParent { get; set; } = true;
    }
    public class TreeListOptionsView {
        public bool ShowIndicator { get; set; } = true;
        public bool ShowVertLines { get; set; } = true;
        public bool ShowHorzLines { get; set; } = true;
        public bool ShowColumns { get; set; } = true;
        public bool ShowButtons { get; set; } = true;
        public bool ShowRoot { get; set; } = true;
        public bool ShowIndentAsRowStyle { get; set; }
        public bool ShowFocusedFrame { get; set; } = true;
        public bool AutoWidth { get; set; } = true;
        public bool ShowCheckBoxes { get; set; }
    }
    public class TreeListOptionsSelection {
        public bool InvertSelection { get; set; }
        public bool EnableAppearanceFocusedCell { get; set; } = true;
        public bool EnableAppearanceFocusedRow { get; set; } = true;
        public bool MultiSelect { get; set; }
    }
    public class TreeListOptionsMenu {
        public bool EnableColumnMenu { get; set; } = true;
        public bool EnableFooterMenu { get; set; } = true;
    }
    public class TreeListAppearanceCollection {
        public AppearanceObject Row { get; } = new AppearanceObject();
        public AppearanceObject FocusedRow { get; } = new AppearanceObject();
        public AppearanceObject FocusedCell { get; } = new AppearanceObject();
        public AppearanceObject SelectedRow { get; } = new AppearanceObject();
        public AppearanceObject HideSelectionRow { get; } = new AppearanceObject();
        public AppearanceObject HeaderPanel { get; } = new AppearanceObject();
        public AppearanceObject Empty { get; } = new AppearanceObject();
        public AppearanceObject EvenRow { get; } = new AppearanceObject();
        public AppearanceObject OddRow { get; } = new AppearanceObject();
        public AppearanceObject TreeLine { get; } = new AppearanceObject();
    }

    public class NodeEventArgs : EventArgs {
        public NodeEventArgs(TreeListNode node) { Node = node; }
        public TreeListNode Node { get; }
    }
    public delegate void NodeEventHandler(object sender, NodeEventArgs e);
    public class BeforeExpandEventArgs : NodeEventArgs {
        public BeforeExpandEventArgs(TreeListNode node) : base(node) { }
        public bool CanExpand { get; set; } = true;
    }
    public delegate void BeforeExpandEventHandler(object sender, BeforeExpandEventArgs e);
    public class BeforeCollapseEventArgs : NodeEventArgs {
        public BeforeCollapseEventArgs(TreeListNode node) : base(node) { }
        public bool CanCollapse { get; set; } = true;
    }
    public delegate void BeforeCollapseEventHandler(object sender, BeforeCollapseEventArgs e);
    public class FocusedNodeChangedEventArgs : NodeEventArgs {
        public FocusedNodeChangedEventArgs(TreeListNode oldNode, TreeListNode node) : base(node) { OldNode = oldNode; }
        public TreeListNode OldNode { get; }
    }
    public delegate void FocusedNodeChangedEventHandler(object sender, FocusedNodeChangedEventArgs e);
    public class CellValueChangedEventArgs : NodeEventArgs {
        public CellValueChangedEventArgs(TreeListNode node, TreeListColumn column, object value) : base(node) { Column = column; Value = value; }
        public TreeListColumn Column { get; }
        public object Value { get; }
    }
    public delegate void CellValueChangedEventHandler(object sender, CellValueChangedEventArgs e);
    public class CompareNodeValuesEventArgs : EventArgs {
        public CompareNodeValuesEventArgs(TreeListNode node1, TreeListNode node2, object value1, object value2, TreeListColumn column, ColumnSortOrder sortOrder) {
            Node1 = node1; Node2 = node2; NodeValue1 = value1; NodeValue2 = value2; Column = column; SortOrder = sortOrder;
        }
        public TreeListNode Node1 { get; }
        public TreeListNode Node2 { get; }
        public object NodeValue1 { get; }
        public object NodeValue2 { get; }
        public TreeListColumn Column { get; }
        public ColumnSortOrder SortOrder { get; }
        public int Result { get; set; }
    }
    public delegate void CompareNodeValuesEventHandler(object sender, CompareNodeValuesEventArgs e);
    public class CustomDrawNodeCellEventArgs : EventArgs {
        public CustomDrawNodeCellEventArgs(Graphics graphics, Rectangle bounds, TreeListNode node, TreeListColumn column, string cellText, AppearanceObject appearance) {
            Graphics = graphics; Bounds = bounds; Node = node; Column = column; CellText = cellText; Appearance = appearance;
            CellValue = node?.GetValue(column);
        }
        public Graphics Graphics { get; }
        public Rectangle Bounds { get; }
        public TreeListNode Node { get; }
        public TreeListColumn Column { get; }
        public string CellText { get; set; }
        public object CellValue { get; set; }
        public AppearanceObject Appearance { get; }
        public bool Handled { get; set; }
    }
    public delegate void CustomDrawNodeCellEventHandler(object sender, CustomDrawNodeCellEventArgs e);

    public class TreeList : UserControl, ISupportInitialize {
        internal readonly TreeView View;
        readonly Dictionary<int, TreeListNode> byId = new Dictionary<int, TreeListNode>();
        int nextId, loadLock;
        TreeListNode lastFocused;
        object stateImageList, selectImageList;
        bool quiet;

        DevExpress.XtraEditors.Controls.BorderStyles borderStyle;
        public new DevExpress.XtraEditors.Controls.BorderStyles BorderStyle {
            get => borderStyle;
            set { borderStyle = value; base.BorderStyle = value == DevExpress.XtraEditors.Controls.BorderStyles.NoBorder ? System.Windows.Forms.BorderStyle.None : System.Windows.Forms.BorderStyle.Fixed3D; }
        }

        public TreeList() {
            Columns = new TreeListColumnCollection(this);
            Nodes = new TreeListNodes(this, null);
            View = new TreeView { Dock = DockStyle.Fill, HideSelection = false, BorderStyle = System.Windows.Forms.BorderStyle.None, FullRowSelect = true };
            Controls.Add(View);
            View.AfterSelect += (s, e) => CheckFocusChanged();
            View.BeforeExpand += (s, e) => {
                var n = e.Node.Tag as TreeListNode;
                if (n == null) return;
                var a = new BeforeExpandEventArgs(n);
                BeforeExpand?.Invoke(this, a);
                if (!a.CanExpand) { e.Cancel = true; return; }
                SetPlaceholder(n, false);
            };
            View.AfterExpand += (s, e) => { if (e.Node.Tag is TreeListNode n) AfterExpand?.Invoke(this, new NodeEventArgs(n)); };
            View.BeforeCollapse += (s, e) => {
                if (!(e.Node.Tag is TreeListNode n)) return;
                var a = new BeforeCollapseEventArgs(n);
                BeforeCollapse?.Invoke(this, a);
                e.Cancel = !a.CanCollapse;
            };
            View.AfterCollapse += (s, e) => { if (e.Node.Tag is TreeListNode n) AfterCollapse?.Invoke(this, new NodeEventArgs(n)); };
            View.BeforeLabelEdit += (s, e) => { if (!showing && !CanEditFocused) e.CancelEdit = true; };
            View.AfterLabelEdit += (s, e) => {
                if (e.Label == null || !(e.Node.Tag is TreeListNode n)) return;
                var col = ShownColumn;
                int ci = col == null ? 0 : col.AbsoluteIndex;
                e.CancelEdit = true;   // the text comes from the node's value
                n.SetValue(ci, e.Label);
                CellValueChanged?.Invoke(this, new CellValueChangedEventArgs(n, col, e.Label));
            };
            View.KeyDown += (s, e) => KeyDownOnView(e);
            View.KeyUp += (s, e) => OnKeyUp(e);
            View.KeyPress += (s, e) => OnKeyPress(e);
            View.MouseDown += (s, e) => {
                // MouseDown first (handlers read the click point before the focus moves); then the node under the
                // mouse takes the focus as the left button goes down (Mono's tree moves it after Click), except on
                // its expand button; the right button leaves the focus where it is (it opens the context menu)
                OnMouseDown(e);
                var t = View.GetNodeAt(e.Location);
                if (t != null && e.Button == MouseButtons.Left && View.HitTest(e.Location).Location != TreeViewHitTestLocations.PlusMinus) View.SelectedNode = t;
            };
            View.MouseUp += (s, e) => OnMouseUp(e);
            View.MouseMove += (s, e) => OnMouseMove(e);
            View.MouseClick += (s, e) => OnClick(e);
            View.MouseDoubleClick += (s, e) => OnDoubleClick(e);
            View.GotFocus += (s, e) => OnGotFocus(e);
            View.LostFocus += (s, e) => OnLostFocus(e);
            View.DragEnter += (s, e) => OnDragEnter(e);
            View.DragOver += (s, e) => OnDragOver(e);
            View.DragDrop += (s, e) => OnDragDrop(e);
            View.DragLeave += (s, e) => OnDragLeave(e);
            View.ItemDrag += (s, e) => { if (e.Item is TreeNode t) View.SelectedNode = t; };
        }

        void KeyDownOnView(KeyEventArgs e) {
            OnKeyDown(e);
            if (!e.Handled && e.KeyCode == Keys.Enter && CanEditFocused) { ShowEditor(); e.Handled = true; }
        }
        /// <summary>Enter on the tree (not an input key of Mono's TreeView) reaches KeyDown, as the tree's other keys do.</summary>
        protected override bool ProcessDialogKey(Keys keyData) {
            if (keyData != Keys.Enter || !View.Focused) return base.ProcessDialogKey(keyData);
            var e = new KeyEventArgs(keyData);
            KeyDownOnView(e);
            return e.Handled || base.ProcessDialogKey(keyData);
        }

        public TreeListColumnCollection Columns { get; }
        public TreeListNodes Nodes { get; }
        public DevExpress.LookAndFeel.UserLookAndFeel LookAndFeel { get; } = new DevExpress.LookAndFeel.UserLookAndFeel();
        public TreeListOptionsBehavior OptionsBehavior { get; } = new TreeListOptionsBehavior();
        public TreeListOptionsView OptionsView { get; } = new TreeListOptionsView();
        public TreeListOptionsSelection OptionsSelection { get; } = new TreeListOptionsSelection();
        public TreeListOptionsMenu OptionsMenu { get; } = new TreeListOptionsMenu();
        public TreeListAppearanceCollection Appearance { get; } = new TreeListAppearanceCollection();
        /// <summary>
        /// For any style other than None, the getter returns Percent50 in this stub, so a style set
        /// as Solid does not come back as Solid, unlike the real tree.
        /// </summary>
        public LineStyle TreeLineStyle { get { return View.ShowLines ? LineStyle.Percent50 : LineStyle.None; } set { View.ShowLines = value != LineStyle.None; } }
        /// <summary>
        /// The two scroll settings are only stored here; the TreeView shows its scroll bars as it
        /// needs them, unlike the real tree, which applies these settings.
        /// </summary>
        public ScrollVisibility VertScrollVisibility { get; set; } = ScrollVisibility.Auto;
        public ScrollVisibility HorzScrollVisibility { get; set; } = ScrollVisibility.Auto;
        public int RowHeight { get { return View.ItemHeight; } set { if (value > 0) View.ItemHeight = value; } }
        public Rectangle CustomizationFormBounds { get; set; }
        /// <summary>
        /// RootValue, KeyFieldName and ParentFieldName are only stored. This stub takes no bound
        /// data, so nodes come only from AppendNode, unlike the real tree, which builds its nodes
        /// from a data source with these fields.
        /// </summary>
        public object RootValue { get; set; } = 0;
        public string KeyFieldName { get; set; } = "";
        public string ParentFieldName { get; set; } = "";
        public TreeListColumn FocusedColumn { get; set; }
        public TreeListNode TopVisibleNode { get { return View.TopNode?.Tag as TreeListNode; } set { if (value != null) View.TopNode = value.Shown; } }
        public int AllNodesCount { get { return byId.Count; } }

        public override bool AllowDrop { get { return base.AllowDrop; } set { base.AllowDrop = value; View.AllowDrop = value; } }
        public override ContextMenuStrip ContextMenuStrip { get { return base.ContextMenuStrip; } set { base.ContextMenuStrip = value; View.ContextMenuStrip = value; } }
        public override Font Font { get { return base.Font; } set { base.Font = value; View.Font = value; } }
        public new bool Focused { get { return View.Focused || base.Focused; } }
        public new bool Focus() { return View.Focus(); }
        // Mono's Select gives no focus while no control holds it (the focused grid or editor was removed): the tree takes it, as on Windows
        public new void Select() { View.Select(); if (!View.Focused && !Application.OpenForms.Cast<Form>().Any(f => f.ContainsFocus)) View.Focus(); }

        /// <summary>Image list (ImageList, or an image collection with an Images list) for the node images.</summary>
        public object SelectImageList { get { return selectImageList; } set { selectImageList = value; ChooseImageList(); } }
        /// <summary>Image list for the state images; when set, the tree shows them (the vendor draws them left of the node).</summary>
        public object StateImageList { get { return stateImageList; } set { stateImageList = value; ChooseImageList(); } }

        void ChooseImageList() {
            View.ImageList = ToImageList(stateImageList) ?? ToImageList(selectImageList);
            foreach (var n in byId.Values) ShowImages(n);
        }
        static ImageList ToImageList(object images) {
            if (images is ImageList il) return il;
            var p = images?.GetType().GetProperty("Images");
            if (!(p?.GetValue(images, null) is IEnumerable list)) return null;
            var result = new ImageList { ColorDepth = ColorDepth.Depth32Bit };
            bool sized = false;
            foreach (var o in list) if (o is Image img) { if (!sized) { result.ImageSize = img.Size; sized = true; } result.Images.Add(img); }
            return result;
        }
        internal void ShowImages(TreeListNode n) {
            int normal, selected;
            // With a state image list set, the state image takes the node's only image slot and
            // the select image is not shown. The real tree draws both images.
            if (stateImageList != null) normal = selected = n.StateImageIndex;
            else { normal = n.ImageIndex >= 0 ? n.ImageIndex : n.SelectImageIndex; selected = n.SelectImageIndex >= 0 ? n.SelectImageIndex : normal; }
            n.Shown.ImageIndex = normal;
            n.Shown.SelectedImageIndex = selected;
        }

        // --- events
        public event FocusedNodeChangedEventHandler FocusedNodeChanged;
        public event BeforeExpandEventHandler BeforeExpand;
        public event BeforeCollapseEventHandler BeforeCollapse;
        public event NodeEventHandler AfterExpand, AfterCollapse;
        public event CellValueChangedEventHandler CellValueChanged;
        public event CompareNodeValuesEventHandler CompareNodeValues;
        /// <summary>
        /// This stub never raises CustomDrawNodeCell, while the real tree raises it as each cell is
        /// drawn.
        /// </summary>
        public event CustomDrawNodeCellEventHandler CustomDrawNodeCell;

        // --- nodes
        public TreeListNode FocusedNode {
            get { return View.SelectedNode?.Tag as TreeListNode; }
            set { View.SelectedNode = value?.Shown; CheckFocusChanged(); }
        }
        public void SetFocusedNode(TreeListNode node) { FocusedNode = node; }
        void CheckFocusChanged() {
            var now = FocusedNode;
            if (quiet || now == lastFocused) return;
            var old = lastFocused;
            lastFocused = now;
            FocusedNodeChanged?.Invoke(this, new FocusedNodeChangedEventArgs(old, now));
        }

        public TreeListNode AppendNode(object nodeData, TreeListNode parentNode) { return AppendNode(nodeData, parentNode, -1, -1, -1); }
        public TreeListNode AppendNode(object nodeData, int parentNodeId, object tag) { var n = AppendNode(nodeData, parentNodeId); n.Tag = tag; return n; }
        public TreeListNode AppendNode(object nodeData, TreeListNode parentNode, object tag) { var n = AppendNode(nodeData, parentNode); n.Tag = tag; return n; }
        public TreeListNode AppendNode(object nodeData, int parentNodeId, int imageIndex = -1, int selectImageIndex = -1, int stateImageIndex = -1) {
            return AppendNode(nodeData, FindNodeByID(parentNodeId), imageIndex, selectImageIndex, stateImageIndex);
        }
        public TreeListNode AppendNode(object nodeData, int parentNodeId, int imageIndex, int selectImageIndex, int stateImageIndex, object tag) {
            var n = AppendNode(nodeData, parentNodeId, imageIndex, selectImageIndex, stateImageIndex); n.Tag = tag; return n;
        }
        public TreeListNode AppendNode(object nodeData, TreeListNode parentNode, int imageIndex, int selectImageIndex, int stateImageIndex) {
            var n = new TreeListNode(this, nextId++);
            byId[n.Id] = n;
            if (nodeData is object[] values) for (int i = 0; i < values.Length; i++) n.SetValue(i, values[i]);
            else if (nodeData != null) n.SetValue(0, nodeData);
            n.ImageIndex = imageIndex; n.SelectImageIndex = selectImageIndex; n.StateImageIndex = stateImageIndex;
            if (parentNode != null) { SetPlaceholder(parentNode, false); parentNode.Shown.Nodes.Add(n.Shown); }
            else View.Nodes.Add(n.Shown);
            if (loadLock == 0 && FocusedNode == null) FocusedNode = n;
            return n;
        }

        // As in the real tree, removing the focused node (or its parent) moves the focus: here to the node
        // shown before it, else to the one after it.
        public void DeleteNode(TreeListNode node) {
            if (node == null) return;
            foreach (var c in node.Nodes.Cast<TreeListNode>().ToList()) Forget(c);
            byId.Remove(node.Id);
            TreeNode f = View.SelectedNode, to = null;
            while (f != null && f != node.Shown) f = f.Parent;
            if (f != null) to = node.Shown.PrevVisibleNode ?? node.Shown.NextNode;
            node.Shown.Remove();
            if (to != null) View.SelectedNode = to;
            CheckFocusChanged();
        }
        void Forget(TreeListNode n) { byId.Remove(n.Id); foreach (var c in n.Nodes.Cast<TreeListNode>().ToList()) Forget(c); }
        public void ClearNodes() { View.Nodes.Clear(); byId.Clear(); CheckFocusChanged(); }
        public TreeListNode FindNodeByID(int id) { TreeListNode n; return byId.TryGetValue(id, out n) ? n : null; }
        public TreeListNode FindNodeByFieldValue(string fieldName, object value) {
            int ci = ColumnIndex(fieldName);
            return byId.Values.FirstOrDefault(n => Equals(n.GetValue(ci), value));
        }
        public TreeListNode GetNodeByVisibleIndex(int index) {
            var t = View.Nodes.Count > 0 ? View.Nodes[0] : null;
            for (int i = 0; t != null && i < index; i++) t = t.NextVisibleNode;
            return t?.Tag as TreeListNode;
        }
        public void BeginUnboundLoad() { loadLock++; View.BeginUpdate(); }
        public void EndUnboundLoad() {
            if (loadLock > 0) loadLock--;
            View.EndUpdate();
            if (loadLock == 0) { ApplySort(); if (FocusedNode == null && View.Nodes.Count > 0) FocusedNode = View.Nodes[0].Tag as TreeListNode; }
        }
        public void BeginUpdate() { View.BeginUpdate(); }
        public void EndUpdate() { View.EndUpdate(); }
        public void BeginInit() { }
        public void EndInit() { RefreshTexts(); }
        public void ExpandAll() { View.ExpandAll(); }
        public void CollapseAll() { View.CollapseAll(); }
        public TreeListNode MoveFirst() { if (View.Nodes.Count > 0) FocusedNode = View.Nodes[0].Tag as TreeListNode; return FocusedNode; }
        public void MoveLast() { var t = View.Nodes.Count > 0 ? View.Nodes[View.Nodes.Count - 1] : null; while (t != null && t.IsExpanded && t.LastNode != null) t = t.LastNode; if (t != null) FocusedNode = t.Tag as TreeListNode; }
        public void MoveNext() { var t = View.SelectedNode?.NextVisibleNode; if (t != null) FocusedNode = t.Tag as TreeListNode; }
        public void MovePrev() { var t = View.SelectedNode?.PrevVisibleNode; if (t != null) FocusedNode = t.Tag as TreeListNode; }
        public void MakeNodeVisible(TreeListNode node) { node?.Shown.EnsureVisible(); }
        // Mono focuses its edit box (the tree's LostFocus handlers run) before it asks BeforeLabelEdit
        bool showing;
        /// <summary>
        /// The editor edits the node's label, which always holds the first visible column's value
        /// whatever FocusedColumn holds. FocusedColumn only decides whether editing is allowed,
        /// unlike the real tree, which edits the focused column.
        /// </summary>
        public void ShowEditor() {
            if (!CanEditFocused) return;
            View.LabelEdit = showing = true;
            try { View.SelectedNode?.BeginEdit(); } finally { showing = false; }
        }
        public void CloseEditor() { View.SelectedNode?.EndEdit(false); }
        public void HideEditor() { View.SelectedNode?.EndEdit(true); }
        /// <summary>
        /// PostEditor closes the editor in this stub, while the real tree saves the value and keeps
        /// the editor open.
        /// </summary>
        public void PostEditor() { CloseEditor(); }

        bool CanEditFocused {
            get { var c = FocusedColumn ?? ShownColumn; return OptionsBehavior.Editable && FocusedNode != null && (c == null || (c.OptionsColumn.AllowEdit && !c.OptionsColumn.ReadOnly)); }
        }

        public TreeListHitInfo CalcHitInfo(Point pt) {
            var hi = new TreeListHitInfo { MousePoint = pt };
            var h = View.HitTest(pt.X - View.Left, pt.Y - View.Top);
            hi.Node = h.Node?.Tag as TreeListNode;
            // Column is always the one shown column, and Column, ColumnPanel and RowIndicator
            // never come back as hit types, because this stub draws no headers or indicator.
            hi.Column = ShownColumn;
            switch (h.Location) {
                case TreeViewHitTestLocations.Label:
                case TreeViewHitTestLocations.RightOfLabel: hi.HitInfoType = hi.Node != null ? HitInfoType.Cell : HitInfoType.Empty; break;
                case TreeViewHitTestLocations.Image: hi.HitInfoType = stateImageList != null ? HitInfoType.StateImage : HitInfoType.SelectImage; break;
                case TreeViewHitTestLocations.StateImage: hi.HitInfoType = HitInfoType.StateImage; break;
                case TreeViewHitTestLocations.PlusMinus: hi.HitInfoType = HitInfoType.Button; break;
                case TreeViewHitTestLocations.Indent: hi.HitInfoType = hi.Node != null ? HitInfoType.Row : HitInfoType.Empty; break;
                default: hi.HitInfoType = View.ClientRectangle.Contains(pt) ? HitInfoType.Empty : HitInfoType.None; break;
            }
            if (hi.Node == null && hi.HitInfoType != HitInfoType.None) hi.HitInfoType = HitInfoType.Empty;
            return hi;
        }
        public TreeListHitInfo CalcHitInfo(int x, int y) { return CalcHitInfo(new Point(x, y)); }

        // --- helpers for nodes and columns
        internal int ColumnIndex(object column) {
            if (column is TreeListColumn c) return c.AbsoluteIndex;
            if (column is string s) { var col = Columns[s]; return col == null ? -1 : col.AbsoluteIndex; }
            return column == null ? -1 : Convert.ToInt32(column);
        }
        TreeListColumn ShownColumn {
            get { return Columns.Where(c => c.VisibleIndex >= 0).OrderBy(c => c.VisibleIndex).FirstOrDefault() ?? Columns.FirstOrDefault(); }
        }
        internal void ShowText(TreeListNode n) {
            var c = ShownColumn;
            n.Shown.Text = n.GetDisplayText(c == null ? 0 : c.AbsoluteIndex);
        }
        internal void RefreshTexts() { foreach (var n in byId.Values) ShowText(n); }
        internal void SetPlaceholder(TreeListNode n, bool on) {
            var first = n.Shown.Nodes.Count > 0 ? n.Shown.Nodes[0] : null;
            bool has = first != null && first.Tag == null;
            if (on && !has) n.Shown.Nodes.Insert(0, new TreeNode(""));
            else if (!on && has) first.Remove();
        }

        /// <summary>Sorts the nodes by the sorted column, asking CompareNodeValues first.</summary>
        internal void ApplySort() {
            var col = Columns.FirstOrDefault(c => c.SortOrder != ColumnSortOrder.None);
            if (col == null) { if (View.TreeViewNodeSorter != null) View.TreeViewNodeSorter = null; return; }
            View.TreeViewNodeSorter = new NodeSorter(this, col);
        }
        sealed class NodeSorter : IComparer {
            readonly TreeList tree; readonly TreeListColumn col;
            public NodeSorter(TreeList tree, TreeListColumn col) { this.tree = tree; this.col = col; }
            public int Compare(object x, object y) {
                var a = (x as TreeNode)?.Tag as TreeListNode; var b = (y as TreeNode)?.Tag as TreeListNode;
                if (a == null || b == null) return a == null ? (b == null ? 0 : -1) : 1;
                object v1 = a.GetValue(col), v2 = b.GetValue(col);
                var e = new CompareNodeValuesEventArgs(a, b, v1, v2, col, col.SortOrder);
                // By default the values are compared as text ignoring case, so 10 sorts before 9.
                // The real tree compares values by their type.
                e.Result = string.Compare(Convert.ToString(v1), Convert.ToString(v2), StringComparison.CurrentCultureIgnoreCase);
                tree.CompareNodeValues?.Invoke(tree, e);
                return col.SortOrder == ColumnSortOrder.Descending ? -e.Result : e.Result;
            }
        }
    }
}
