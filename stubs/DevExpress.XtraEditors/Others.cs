// Stand-in for the other DevExpress.XtraEditors controls: CheckEdit, RadioGroup, PictureEdit,
// ProgressBarControl, the list boxes, GroupControl, PanelControl, SplitterControl, SimpleButton,
// LabelControl, scroll bars, XtraForm, XtraUserControl and XtraMessageBox, on plain WinForms.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.LookAndFeel;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;

[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("DevExpress.XtraBars")]

namespace DevExpress.XtraEditors
{
    /// <summary>Missing art: a blank placeholder image (every pixel fully transparent).</summary>
    internal static class Placeholder
    {
        internal static bool IsBlank(Image img)
        {
            if (!(img is Bitmap b)) return false;
            for (int x = 0; x < b.Width; x++)
                for (int y = 0; y < b.Height; y++)
                    if (b.GetPixel(x, y).A != 0) return false;
            return true;
        }
    }

    public class CheckEdit : BaseEdit
    {
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemCheckEdit();
        protected override Control CreateInner()
        {
            var c = new CheckBox { AutoSize = false, UseVisualStyleBackColor = true, BackColor = Color.Transparent };
            c.CheckStateChanged += (s, e) => { if (updating == 0) OnUserCheck(); };
            c.CheckedChanged += (s, e) => { if (updating == 0) OnUserCheck(); };
            c.AutoCheck = true;
            return c;
        }
        public new RepositoryItemCheckEdit Properties => (RepositoryItemCheckEdit)base.Properties;
        CheckBox Box => (CheckBox)inner;
        public event EventHandler CheckedChanged, CheckStateChanged;
        public event QueryCheckStateByValueEventHandler QueryCheckStateByValue;

        void OnUserCheck()
        {
            var st = Box.CheckState;
            if (StateOf(base.EditValue) == st && base.EditValue != null) return;
            if (Properties.CheckStyle == CheckStyles.Radio && Properties.RadioGroupIndex >= 0 && st == CheckState.Checked && Parent != null)
                foreach (Control c in Parent.Controls)
                    if (c != this && c is CheckEdit o && o.Properties.RadioGroupIndex == Properties.RadioGroupIndex) o.Checked = false;
            SetEditValue(Properties.GetValueByState(st), false);
        }
        protected override void OnEditValueChanged()
        {
            base.OnEditValueChanged();
            CheckedChanged?.Invoke(this, EventArgs.Empty);
            CheckStateChanged?.Invoke(this, EventArgs.Empty);
            Properties.RaiseCheckedChanged(this);
        }
        CheckState StateOf(object value)
        {
            if (QueryCheckStateByValue != null)
            {
                var e = new QueryCheckStateByValueEventArgs(value);
                QueryCheckStateByValue(this, e);
                if (e.Handled) return e.CheckState;
            }
            return Properties.GetStateByValue(value, this);
        }
        protected override void UpdateInner(object value) => Box.CheckState = StateOf(value);
        protected override void ApplyProperties()
        {
            base.ApplyProperties();
            if (Box == null) return;
            Box.Text = Properties.Caption;
            Box.AutoCheck = !Properties.ReadOnly;
            Box.ThreeState = Properties.AllowGrayed;
            Box.CheckAlign = Properties.GlyphAlignment == HorzAlignment.Far ? ContentAlignment.MiddleRight : Properties.GlyphAlignment == HorzAlignment.Center ? ContentAlignment.MiddleCenter : ContentAlignment.MiddleLeft;
            if (Properties.Appearance.TextOptions.WordWrap == WordWrap.Wrap) Box.AutoEllipsis = false;
            if (!Properties.Appearance.Options.UseBackColor) Box.BackColor = Color.Transparent;
        }
        public override object EditValue { get => base.EditValue ?? Properties.ValueUnchecked; set => base.EditValue = value; }
        public bool Checked
        {
            get => Box.CheckState == CheckState.Checked;
            set => EditValue = Properties.GetValueByState(value ? CheckState.Checked : CheckState.Unchecked);
        }
        public CheckState CheckState
        {
            get => Box.CheckState;
            set => EditValue = Properties.GetValueByState(value);
        }
        public override string Text { get => Properties.Caption; set => Properties.Caption = value; }
        public void Toggle() => Checked = !Checked;
    }

    /// <summary>A set of radio buttons made from Properties.Items; EditValue is the chosen item's value.</summary>
    public class RadioGroup : BaseEdit
    {
        int selectedIndex = -1;
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemRadioGroup();
        protected override Control CreateInner() => new TableLayoutPanel { BackColor = Color.Transparent, Margin = Padding.Empty, Padding = Padding.Empty };
        public new RepositoryItemRadioGroup Properties => (RepositoryItemRadioGroup)base.Properties;
        TableLayoutPanel Table => (TableLayoutPanel)inner;
        public event EventHandler SelectedIndexChanged;

        protected override void ApplyProperties()
        {
            base.ApplyProperties();
            var t = Table;
            if (t == null) return;
            if (!Properties.Appearance.Options.UseBackColor) t.BackColor = Color.Transparent;
            var items = Properties.Items;
            updating++;
            try
            {
                t.SuspendLayout();
                t.Controls.Clear();
                t.ColumnStyles.Clear();
                t.RowStyles.Clear();
                int cols = Properties.Columns > 0 ? Properties.Columns : Math.Max(1, items.Count);
                int rows = Math.Max(1, (items.Count + cols - 1) / cols);
                t.ColumnCount = cols; t.RowCount = rows;
                for (int i = 0; i < cols; i++) t.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100f / cols));
                for (int i = 0; i < rows; i++) t.RowStyles.Add(new RowStyle(SizeType.Percent, 100f / rows));
                for (int i = 0; i < items.Count; i++)
                {
                    int k = i;
                    var rb = new RadioButton { Text = items[i].Description, Dock = DockStyle.Fill, Enabled = items[i].Enabled && Properties.Enabled, AutoCheck = false, Checked = i == selectedIndex, Margin = new Padding(2, 0, 0, 0), BackColor = Color.Transparent };
                    Properties.Appearance.ApplyTo(rb);
                    if (!Properties.Appearance.Options.UseBackColor) rb.BackColor = Color.Transparent;
                    rb.Click += (s, e) => { if (!Properties.ReadOnly) SelectedIndex = k; };
                    HookInner(rb);
                    t.Controls.Add(rb, i % cols, i / cols);
                }
                t.ResumeLayout();
            }
            finally { updating--; }
            // New items: the item whose value equals EditValue is chosen (with no value set, the first item of value Nothing).
            if (items.Count != shownCount) { shownCount = items.Count; if (selectedIndex < 0) UpdateInner(base.EditValue); }
        }
        int shownCount;
        protected override void UpdateInner(object value)
        {
            int idx = -1;
            var items = Properties.Items;
            for (int i = 0; i < items.Count && idx < 0; i++) if (Equals(items[i].Value, value)) idx = i;
            for (int i = 0; i < items.Count && idx < 0; i++) if (value != null && items[i].Value != null && items[i].Value.ToString() == value.ToString()) idx = i;
            SetIndex(idx);
        }
        void SetIndex(int idx)
        {
            if (idx == selectedIndex) return;
            selectedIndex = idx;
            if (Table != null) for (int i = 0; i < Table.Controls.Count; i++) ((RadioButton)Table.Controls[i]).Checked = i == idx;
            SelectedIndexChanged?.Invoke(this, EventArgs.Empty);
            Properties.RaiseSelectedIndexChanged(this);
        }
        public int SelectedIndex
        {
            get => selectedIndex;
            set
            {
                if (value < 0 || value >= Properties.Items.Count) { SetIndex(-1); SetEditValue(null, false); return; }
                // The value may be the same for several items (Nothing): the index still moves.
                SetIndex(value);
                SetEditValue(Properties.Items[value].Value, false);
            }
        }
    }

    public class PictureEdit : BaseEdit
    {
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemPictureEdit();
        protected override Control CreateInner() => new PictureBox { SizeMode = PictureBoxSizeMode.Normal };
        public new RepositoryItemPictureEdit Properties => (RepositoryItemPictureEdit)base.Properties;
        PictureBox Box => (PictureBox)inner;
        protected override void ApplyProperties()
        {
            base.ApplyProperties();
            if (Box == null) return;
            Box.BorderStyle = Properties.BorderStyle == BorderStyles.NoBorder ? BorderStyle.None : BorderStyle.FixedSingle;
            FitImage();
        }
        void FitImage()
        {
            var img = Box.Image;
            switch (Properties.SizeMode)
            {
                case PictureSizeMode.Stretch: Box.SizeMode = PictureBoxSizeMode.StretchImage; break;
                case PictureSizeMode.Zoom: Box.SizeMode = PictureBoxSizeMode.Zoom; break;
                case PictureSizeMode.Squeeze:
                    Box.SizeMode = img != null && (img.Width > Box.Width || img.Height > Box.Height) ? PictureBoxSizeMode.Zoom : PictureBoxSizeMode.CenterImage; break;
                default: Box.SizeMode = PictureBoxSizeMode.Normal; break;
            }
        }
        protected override void OnResize(EventArgs e) { base.OnResize(e); if (Box != null) FitImage(); }
        protected override void UpdateInner(object value)
        {
            Image img = value as Image;
            if (img == null && value is byte[] data && data.Length > 0)
                try { img = Image.FromStream(new System.IO.MemoryStream(data)); } catch (ArgumentException) { }
            Box.Image = img;
            FitImage();
        }
        public Image Image { get => Box.Image; set => EditValue = value; }
        public override string Text { get => ""; set { } }
    }

    public class ProgressBarControl : BaseEdit
    {
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemProgressBar();
        protected override Control CreateInner() => new ProgressBar { Minimum = 0, Maximum = 100 };
        public new RepositoryItemProgressBar Properties => (RepositoryItemProgressBar)base.Properties;
        ProgressBar Bar => (ProgressBar)inner;
        protected override void ApplyProperties()
        {
            base.ApplyProperties();
            if (Bar == null) return;
            Bar.Minimum = Math.Min(Properties.Minimum, Properties.Maximum);
            Bar.Maximum = Math.Max(Properties.Minimum, Properties.Maximum);
            Bar.Step = Properties.Step;
            Bar.Value = Math.Max(Bar.Minimum, Math.Min(Bar.Maximum, Bar.Value));
        }
        protected override void UpdateInner(object value)
        {
            int v = 0;
            if (value != null && !(value is DBNull)) try { v = Convert.ToInt32(value); } catch (FormatException) { }
            Bar.Value = Math.Max(Bar.Minimum, Math.Min(Bar.Maximum, v));
            Bar.Refresh();
        }
        public int Position { get => Bar.Value; set => EditValue = Math.Max(Bar.Minimum, Math.Min(Bar.Maximum, value)); }
        public void Increment(int value) => Position += value;
        public void PerformStep() => Position += Properties.Step;
        public void ResetPosition() => Position = Properties.Minimum;
        public override object EditValue { get => base.EditValue ?? 0; set => base.EditValue = value; }
    }

    /// <summary>Shared part of the list boxes: items, selection, SelectedIndexChanged, data source.</summary>
    public class BaseListBoxControl : BaseControl, ISupportInitialize
    {
        protected readonly ListBox list;
        public BaseListBoxControl()
        {
            list = CreateList();
            list.Dock = DockStyle.Fill;
            list.IntegralHeight = false;
            Controls.Add(list);
            list.SelectedIndexChanged += (s, e) => { SelectedIndexChanged?.Invoke(this, EventArgs.Empty); SelectedValueChanged?.Invoke(this, EventArgs.Empty); };
            list.KeyDown += (s, e) => OnKeyDown(e);
            list.KeyUp += (s, e) => OnKeyUp(e);
            list.KeyPress += (s, e) => OnKeyPress(e);
            list.MouseDown += (s, e) => OnMouseDown(e);
            list.MouseUp += (s, e) => OnMouseUp(e);
            list.MouseMove += (s, e) => OnMouseMove(e);
            list.Click += (s, e) => OnClick(e);
            list.DoubleClick += (s, e) => OnDoubleClick(e);
            Size = new Size(120, 95);
        }
        protected virtual ListBox CreateList() => new ListBox();
        public void BeginInit() { }
        public void EndInit() { }
        public ListBox InnerList => list;
        public event EventHandler SelectedIndexChanged, SelectedValueChanged;
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public BorderStyles BorderStyle { get => list.BorderStyle == System.Windows.Forms.BorderStyle.None ? BorderStyles.NoBorder : BorderStyles.Default; set => list.BorderStyle = value == BorderStyles.NoBorder ? System.Windows.Forms.BorderStyle.None : System.Windows.Forms.BorderStyle.Fixed3D; }
        public int SelectedIndex { get => list.SelectedIndex; set => list.SelectedIndex = value; }
        public object SelectedItem { get => list.SelectedItem; set => list.SelectedItem = value; }
        public object SelectedValue { get => list.SelectedValue ?? list.SelectedItem; set => list.SelectedValue = value; }
        public ListBox.SelectedIndexCollection SelectedIndices => list.SelectedIndices;
        public ListBox.SelectedObjectCollection SelectedItems => list.SelectedItems;
        public SelectionMode SelectionMode { get => list.SelectionMode; set => list.SelectionMode = value; }
        public object DataSource { get => list.DataSource; set => list.DataSource = value; }
        public string DisplayMember { get => list.DisplayMember; set => list.DisplayMember = value; }
        public string ValueMember { get => list.ValueMember; set => list.ValueMember = value; }
        public bool MultiColumn { get => list.MultiColumn; set => list.MultiColumn = value; }
        public int ItemHeight { get => list.ItemHeight; set => list.ItemHeight = value; }
        public int TopIndex { get => list.TopIndex; set => list.TopIndex = value; }
        /// <summary>
        /// Stored only: no item is highlighted under the mouse in this stub, unlike the DevExpress
        /// list boxes, which hot-track the item under the pointer when this is true.
        /// </summary>
        public bool HotTrackItems { get; set; }
        /// <summary>
        /// In this stub, Descending only sets Sorted, so the items sort ascending and the getter
        /// then reports Ascending; the DevExpress list boxes sort in descending order for
        /// Descending.
        /// </summary>
        public SortOrder SortOrder { get => list.Sorted ? SortOrder.Ascending : SortOrder.None; set => list.Sorted = value != SortOrder.None; }
        public int ItemCount => list.Items.Count;
        public int IndexFromPoint(Point p) => list.IndexFromPoint(p);
        public Rectangle GetItemRectangle(int index) => list.GetItemRectangle(index);
        public string GetItemText(int index) => index >= 0 && index < list.Items.Count ? list.GetItemText(list.Items[index]) : "";
        public object GetItemValue(int index) => index >= 0 && index < list.Items.Count ? list.Items[index] : null;
        public void SetSelected(int index, bool value) => list.SetSelected(index, value);
        /// <summary>Replaces the item at index with value.</summary>
        public void SetItemValue(object value, int index) { if (index >= 0 && index < list.Items.Count) list.Items[index] = value; }
        public bool GetSelected(int index) => list.GetSelected(index);
        public void ClearSelected() => list.ClearSelected();
        public void SelectAll() { for (int i = 0; i < list.Items.Count; i++) list.SetSelected(i, true); }
        public void UnSelectAll() => list.ClearSelected();
        public void BeginUpdate() => list.BeginUpdate();
        public void EndUpdate() => list.EndUpdate();
        public int FindString(string s) => list.FindString(s);
        public override string Text { get => list.Text; set => list.Text = value; }
        protected override void OnGotFocus(EventArgs e) { base.OnGotFocus(e); list.Focus(); }
    }

    public class ListBoxControl : BaseListBoxControl
    {
        public ListBox.ObjectCollection Items => list.Items;
    }

    /// <summary>A list of ImageListBoxItem drawn with the image of each from ImageList.</summary>
    public class ImageListBoxControl : BaseListBoxControl
    {
        public ImageListBoxControl()
        {
            list.DrawMode = DrawMode.OwnerDrawFixed;
            list.ItemHeight = 18;
            list.DrawItem += DrawItem;
        }
        public ImageListBoxItemCollection Items { get; private set; }
        protected override ListBox CreateList() { var l = new ListBox(); Items = new ImageListBoxItemCollection(l.Items); return l; }
        public object ImageList { get; set; }
        void DrawItem(object sender, DrawItemEventArgs e)
        {
            e.DrawBackground();
            if (e.Index < 0 || e.Index >= list.Items.Count) return;
            var o = list.Items[e.Index];
            int x = e.Bounds.X + 1;
            if (o is ImageListBoxItem it && it.ImageIndex >= 0)
            {
                Image img = null;
                if (ImageList is ImageList il && it.ImageIndex < il.Images.Count) img = il.Images[it.ImageIndex];
                else if (ImageList is ImageCollection ic) img = ic.Images[it.ImageIndex];
                if (img != null) e.Graphics.DrawImage(img, new Rectangle(x, e.Bounds.Y + (e.Bounds.Height - 16) / 2, 16, 16));
                x += 18;
            }
            TextRenderer.DrawText(e.Graphics, list.GetItemText(o), e.Font, new Rectangle(x, e.Bounds.Y, e.Bounds.Right - x, e.Bounds.Height), e.ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
            e.DrawFocusRectangle();
        }
    }

    public class ImageListBoxItemCollection : IEnumerable
    {
        readonly ListBox.ObjectCollection items;
        internal ImageListBoxItemCollection(ListBox.ObjectCollection items) { this.items = items; }
        public int Count => items.Count;
        public ImageListBoxItem this[int index] { get => (ImageListBoxItem)items[index]; set => items[index] = value; }
        public int Add(ImageListBoxItem item) => items.Add(item);
        public int Add(object value) => items.Add(value as ImageListBoxItem ?? new ImageListBoxItem(value));
        public int Add(object value, int imageIndex) => items.Add(new ImageListBoxItem(value, imageIndex));
        public void AddRange(ImageListBoxItem[] range) => items.AddRange(range);
        public void Insert(int index, ImageListBoxItem item) => items.Insert(index, item);
        public void Remove(object item) => items.Remove(item);
        public void RemoveAt(int index) => items.RemoveAt(index);
        public void Clear() => items.Clear();
        public int IndexOf(object item) => items.IndexOf(item);
        public bool Contains(object item) => items.Contains(item);
        public IEnumerator GetEnumerator() => items.GetEnumerator();
    }

    /// <summary>A list of CheckedListBoxItem with check boxes, over a CheckedListBox.</summary>
    public class CheckedListBoxControl : BaseListBoxControl
    {
        CheckedListBox Box => (CheckedListBox)list;
        public CheckedListBoxItemCollection Items { get; private set; }
        protected override ListBox CreateList()
        {
            var l = new CheckedListBox { CheckOnClick = true };
            Items = new CheckedListBoxItemCollection(l);
            l.ItemCheck += (s, e) =>
            {
                if (e.Index >= 0 && l.Items[e.Index] is CheckedListBoxItem it) it.state = e.NewValue;
                ItemCheck?.Invoke(this, new DevExpress.XtraEditors.Controls.ItemCheckEventArgs(e.Index, e.NewValue));
            };
            return l;
        }
        public event DevExpress.XtraEditors.Controls.ItemCheckEventHandler ItemCheck;
        public bool CheckOnClick { get => Box.CheckOnClick; set => Box.CheckOnClick = value; }
        public CheckState GetItemCheckState(int index) => Box.GetItemCheckState(index);
        public void SetItemCheckState(int index, CheckState state) => Box.SetItemCheckState(index, state);
        public bool GetItemChecked(int index) => Box.GetItemChecked(index);
        public void SetItemChecked(int index, bool value) => Box.SetItemChecked(index, value);
        public void CheckAll() { for (int i = 0; i < Box.Items.Count; i++) Box.SetItemChecked(i, true); }
        public void UnCheckAll() { for (int i = 0; i < Box.Items.Count; i++) Box.SetItemChecked(i, false); }
        public CheckedListBox.CheckedIndexCollection CheckedIndices => Box.CheckedIndices;
        public CheckedListBox.CheckedItemCollection CheckedItems => Box.CheckedItems;
    }

    public class CheckedListBoxItemCollection : IEnumerable
    {
        readonly CheckedListBox box;
        internal CheckedListBoxItemCollection(CheckedListBox box) { this.box = box; }
        public int Count => box.Items.Count;
        public CheckedListBoxItem this[int index] { get => box.Items[index] as CheckedListBoxItem ?? new CheckedListBoxItem(box.Items[index]); set => box.Items[index] = value; }
        public CheckedListBoxItem this[object value] { get { foreach (var o in box.Items) if (o is CheckedListBoxItem c && Equals(c.Value, value)) return c; return null; } }
        public int Add(CheckedListBoxItem item) { int i = box.Items.Add(item); item.Box = box; box.SetItemCheckState(i, item.CheckState); return i; }
        public int Add(object value) => Add(value as CheckedListBoxItem ?? new CheckedListBoxItem(value));
        public int Add(object value, bool isChecked) => Add(new CheckedListBoxItem(value, isChecked));
        public int Add(object value, CheckState state) => Add(new CheckedListBoxItem(value, state));
        public int Add(object value, string description) => Add(new CheckedListBoxItem(value, description));
        public void AddRange(CheckedListBoxItem[] items) { foreach (var i in items) Add(i); }
        public void Remove(object item) => box.Items.Remove(item);
        public void RemoveAt(int index) => box.Items.RemoveAt(index);
        public void Clear() => box.Items.Clear();
        public int IndexOf(object item) => box.Items.IndexOf(item);
        public IEnumerator GetEnumerator() => box.Items.GetEnumerator();
    }

    public class PanelControl : Panel, ISupportInitialize
    {
        BorderStyles borderStyle = BorderStyles.Default;
        public PanelControl()
        {
            SetStyle(ControlStyles.SupportsTransparentBackColor | ControlStyles.ResizeRedraw, true);
            base.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            Appearance.Changed += (s, e) => Appearance.ApplyTo(this);
        }
        public new BorderStyles BorderStyle
        {
            get => borderStyle;
            set { borderStyle = value; base.BorderStyle = value == BorderStyles.NoBorder ? System.Windows.Forms.BorderStyle.None : value == BorderStyles.Style3D ? System.Windows.Forms.BorderStyle.Fixed3D : System.Windows.Forms.BorderStyle.FixedSingle; }
        }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel();
        public Image ContentImage { get; set; }
        public void BeginInit() { }
        public void EndInit() { }
        public ContentAlignment ContentImageAlignment { get; set; }
        protected override void OnCreateControl()
        {
            base.OnCreateControl();
            Appearance.ApplyTo(this);
        }
        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            // The image is always drawn at the top-left corner at its own size, and
            // ContentImageAlignment is never read in this stub; DevExpress places the content
            // image according to ContentImageAlignment.
            if (ContentImage != null) e.Graphics.DrawImage(ContentImage, 0, 0);
        }
    }

    /// <summary>A panel with a caption bar (like a GroupBox).</summary>
    public class GroupControl : PanelControl
    {
        const int CaptionHeight = 20;
        public GroupControl() { base.BorderStyle = BorderStyles.Simple; Padding = new Padding(2, CaptionHeight + 1, 2, 2); }
        bool showCaption = true;
        public bool ShowCaption { get => showCaption; set { showCaption = value; Padding = new Padding(2, value ? CaptionHeight + 1 : 2, 2, 2); Invalidate(); } }
        public AppearanceObject AppearanceCaption { get; } = new AppearanceObject();
        [Browsable(true), EditorBrowsable(EditorBrowsableState.Always), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public override string Text { get => base.Text; set { base.Text = value; Invalidate(); } }
        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (!ShowCaption) return;
            var r = new Rectangle(0, 0, Width, CaptionHeight);
            using (var b = new SolidBrush(AppearanceCaption.Options.UseBackColor ? AppearanceCaption.BackColor : SystemColors.ControlDark)) e.Graphics.FillRectangle(b, r);
            var font = AppearanceCaption.Options.UseFont ? AppearanceCaption.Font : new Font(Font, FontStyle.Bold);
            var fore = AppearanceCaption.Options.UseForeColor ? AppearanceCaption.ForeColor : SystemColors.ControlLightLight;
            TextRenderer.DrawText(e.Graphics, Text, font, new Rectangle(4, 0, Width - 8, CaptionHeight), fore, TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
        }
    }

    public class SplitterControl : Splitter
    {
        public SplitterControl() { Width = 6; }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel();
    }

    /// <summary>A Button with an image.</summary>
    public class SimpleButton : Button
    {
        public SimpleButton() { UseVisualStyleBackColor = true; Appearance.Changed += (s, e) => Appearance.ApplyTo(this); }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel();
        /// <summary>
        /// Stored only in this stub: the border of the underlying Button never changes, unlike
        /// DevExpress, where this property chooses how the button's border is drawn.
        /// </summary>
        public BorderStyles ButtonStyle { get; set; }
        public HorzAlignment ImageAlignment
        {
            get => ImageAlign == ContentAlignment.MiddleLeft ? HorzAlignment.Near : ImageAlign == ContentAlignment.MiddleRight ? HorzAlignment.Far : HorzAlignment.Center;
            set => ImageAlign = value == HorzAlignment.Near ? ContentAlignment.MiddleLeft : value == HorzAlignment.Far ? ContentAlignment.MiddleRight : ContentAlignment.MiddleCenter;
        }
        public bool AllowFocus { get => GetStyle(ControlStyles.Selectable); set => SetStyle(ControlStyles.Selectable, value); }
        public ToolTipController ToolTipController { get; set; }
        string toolTip = "";
        public string ToolTip { get => toolTip; set { toolTip = value ?? ""; (ToolTipController ?? ToolTipController.DefaultController).SetToolTip(this, toolTip); } }
        public new ContentAlignment ImageAlign { get => base.ImageAlign; set => base.ImageAlign = value; }
        public ImageLocation ImageLocation
        {
            // The getter gives Default whatever was set, unlike DevExpress, which returns the
            // stored value; the setter maps only MiddleLeft, MiddleRight and TopCenter onto a
            // TextImageRelation, and every other location becomes Overlay.
            get => ImageLocation.Default;
            set { TextImageRelation = value == ImageLocation.MiddleLeft ? TextImageRelation.ImageBeforeText : value == ImageLocation.MiddleRight ? TextImageRelation.TextBeforeImage : value == ImageLocation.TopCenter ? TextImageRelation.ImageAboveText : TextImageRelation.Overlay; }
        }
        protected override void OnCreateControl()
        {
            base.OnCreateControl();
            Appearance.ApplyTo(this);
            if (Image != null && TextImageRelation == TextImageRelation.Overlay && !string.IsNullOrEmpty(Text)) TextImageRelation = TextImageRelation.ImageBeforeText;
            // A button with no caption whose art is a blank placeholder shows its tooltip instead, so it can be told apart.
            if (string.IsNullOrEmpty(Text) && Placeholder.IsBlank(Image)) Text = toolTip;
        }
    }
    public enum ImageLocation { Default, TopCenter, TopLeft, TopRight, MiddleCenter, MiddleLeft, MiddleRight, BottomCenter, BottomLeft, BottomRight }

    public class LabelControl : Label
    {
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        protected override void OnCreateControl() { base.OnCreateControl(); Appearance.ApplyTo(this); }
    }

    public class HScrollBar : System.Windows.Forms.HScrollBar
    {
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel();
    }
    public class VScrollBar : System.Windows.Forms.VScrollBar
    {
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel();
    }

    public class XtraForm : Form
    {
        public XtraForm() { Appearance.Changed += (s, e) => Appearance.ApplyTo(this); }
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel();
        public AppearanceObject Appearance { get; } = new AppearanceObject();
    }

    public class XtraUserControl : UserControl
    {
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel();
        public AppearanceObject Appearance { get; } = new AppearanceObject();
    }

    /// <summary>Message boxes: handed on to MessageBox.Show, on the UI thread of the owner (else of an open
    /// form) when asked for from another thread, so the box runs in the program's message loop.</summary>
    public static class XtraMessageBox
    {
        public static DialogResult Show(string text) => Show(null, text, "");
        public static DialogResult Show(string text, string caption) => Show(null, text, caption);
        public static DialogResult Show(string text, string caption, MessageBoxButtons buttons) => Show(null, text, caption, buttons);
        public static DialogResult Show(string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon) => Show(null, text, caption, buttons, icon);
        public static DialogResult Show(string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon, MessageBoxDefaultButton def) => Show(null, text, caption, buttons, icon, def);
        public static DialogResult Show(IWin32Window owner, string text) => Show(owner, text, "");
        public static DialogResult Show(IWin32Window owner, string text, string caption) => Show(owner, text, caption, MessageBoxButtons.OK);
        public static DialogResult Show(IWin32Window owner, string text, string caption, MessageBoxButtons buttons) => Show(owner, text, caption, buttons, MessageBoxIcon.None);
        public static DialogResult Show(IWin32Window owner, string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon) => Show(owner, text, caption, buttons, icon, MessageBoxDefaultButton.Button1);
        public static DialogResult Show(IWin32Window owner, string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon, MessageBoxDefaultButton def) {
            // This always ends in the standard Windows message box, unlike DevExpress, whose
            // XtraMessageBox shows its own form painted in the current skin.
            var ui = owner as Control;
            if (ui == null || !ui.IsHandleCreated) ui = Application.OpenForms.Count > 0 ? Application.OpenForms[0] : null;
            if (ui != null && ui.IsHandleCreated && ui.InvokeRequired) return (DialogResult)ui.Invoke(new Func<DialogResult>(() => MessageBox.Show(owner, text, caption, buttons, icon, def)));
            return MessageBox.Show(owner, text, caption, buttons, icon, def);
        }
    }
}

namespace DevExpress.XtraEditors.Controls
{
    public class ItemCheckEventArgs : EventArgs
    {
        public ItemCheckEventArgs(int index, CheckState state) { Index = index; State = state; }
        public int Index { get; }
        public CheckState State { get; }
    }
    public delegate void ItemCheckEventHandler(object sender, ItemCheckEventArgs e);
}

namespace DevExpress.XtraEditors.ViewInfo { public class BaseEditViewInfo { public System.Drawing.Rectangle Bounds { get; set; } } }
namespace DevExpress.XtraEditors.Drawing { public class BaseEditPainter { } }
namespace DevExpress.XtraEditors.Popup { public class PopupBaseForm : System.Windows.Forms.Form { } }
namespace DevExpress.XtraEditors.DXErrorProvider { public class DXErrorProvider : System.Windows.Forms.ErrorProvider { } }
