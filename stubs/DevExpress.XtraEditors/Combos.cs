// Stand-in for the DevExpress.XtraEditors drop-down editors (PopupBaseEdit, ComboBoxEdit,
// ImageComboBoxEdit, LookUpEdit, PopupContainerEdit, PopupContainerControl) over a WinForms ComboBox
// or a ToolStripDropDown.
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    public class PopupBaseEdit : ButtonEdit
    {
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemPopupBase();
        public new RepositoryItemPopupBase Properties => (RepositoryItemPopupBase)base.Properties;
        public event EventHandler Popup;
        public event CloseUpEventHandler CloseUp;
        public event ClosedEventHandler Closed;
        public virtual bool IsPopupOpen => false;
        public virtual void ShowPopup() { }
        public virtual void ClosePopup() { }
        public virtual void CancelPopup() => ClosePopup();
        protected void RaisePopup() { Popup?.Invoke(this, EventArgs.Empty); Properties.RaisePopup(this); }
        protected void RaiseCloseUp(CloseUpEventArgs e) { CloseUp?.Invoke(this, e); Properties.RaiseCloseUp(this, e); }
        protected void RaiseClosed(PopupCloseMode mode) { var e = new ClosedEventArgs(mode); Closed?.Invoke(this, e); Properties.RaiseClosed(this, e); }
        protected bool RaiseQueryPopUp() { var e = new CancelEventArgs(); Properties.RaiseQueryPopUp(this, e); return !e.Cancel; }
    }

    /// <summary>A combo box over a WinForms ComboBox; Properties.Items are its items.</summary>
    public class ComboBoxEdit : PopupBaseEdit
    {
        int lastIndex = -1;
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemComboBox();
        protected override bool ShowButtons => false;
        protected override Control CreateInner()
        {
            var c = new ListCombo { DropDownStyle = ComboBoxStyle.DropDown, IntegralHeight = false };
            c.SelectedIndexChanged += (s, e) => OnComboIndexChanged();
            c.TextChanged += (s, e) =>
            {
                if (updating != 0 || c.DropDownStyle != ComboBoxStyle.DropDown || TextLocked) return;
                int i = c.SelectedIndex;
                if (i >= 0 && i < c.Items.Count && c.GetItemText(c.Items[i]) == c.Text) return;
                OnTypedText(c.Text);
            };
            c.DropDown += (s, e) => { if (Properties.ReadOnly || !RaiseQueryPopUp()) BeginInvoke((Action)(() => c.DroppedDown = false)); else RaisePopup(); };
            c.DropDownClosed += (s, e) => { RaiseCloseUp(new CloseUpEventArgs(EditValue)); RaiseClosed(PopupCloseMode.Normal); };
            c.KeyPress += (s, e) => { if (Properties.ReadOnly || (TextLocked && e.KeyChar != (char)13 && e.KeyChar != (char)27)) e.Handled = true; };
            c.KeyDown += (s, e) =>
            {
                if (Properties.ReadOnly && (e.KeyCode == Keys.Up || e.KeyCode == Keys.Down || e.KeyCode == Keys.Delete || e.KeyCode == Keys.PageUp || e.KeyCode == Keys.PageDown)) e.Handled = true;
                if (TextLocked && (e.KeyCode == Keys.Delete || e.KeyCode == Keys.Back)) { e.Handled = true; e.SuppressKeyPress = true; }
            };
            c.MouseDown += (s, e) => { if (TextLocked && !Properties.ReadOnly && e.Button == MouseButtons.Left && c.DropDownStyle == ComboBoxStyle.DropDown && !c.DroppedDown) c.DroppedDown = true; };
            return c;
        }
        /// <summary>Escape with the list open closes the list (the editor's popup), not the form.</summary>
        sealed class ListCombo : ComboBox
        {
            protected override bool ProcessDialogKey(Keys keyData)
            {
                if (keyData != Keys.Escape || !DroppedDown) return base.ProcessDialogKey(keyData);
                DroppedDown = false;
                return true;
            }
        }
        public new RepositoryItemComboBox Properties => (RepositoryItemComboBox)base.Properties;
        protected ComboBox Combo => inner as ComboBox;
        public event EventHandler SelectedIndexChanged, SelectedValueChanged;

        protected virtual void OnComboIndexChanged()
        {
            var c = Combo;
            if (updating == 0 && c.SelectedIndex >= 0) SetEditValue(ItemValue(c.SelectedIndex), false);
            if (c.SelectedIndex != lastIndex)
            {
                lastIndex = c.SelectedIndex;
                SelectedIndexChanged?.Invoke(this, EventArgs.Empty);
                SelectedValueChanged?.Invoke(this, EventArgs.Empty);
                Properties.RaiseSelectedIndexChanged(this);
            }
        }
        /// <summary>The user typed text that is no item.</summary>
        protected virtual void OnTypedText(string text)
        {
            var c = Combo;
            if (c.SelectedIndex >= 0)
            {
                updating++;
                try { int selectionStart = c.SelectionStart; c.SelectedIndex = -1; c.Text = text; c.SelectionStart = Math.Min(selectionStart, text.Length); }
                finally { updating--; }
            }
            OnTextChanged(EventArgs.Empty);
            SetEditValue(text, false);
        }
        /// <summary>The value an item stands for (the item itself for a plain combo).</summary>
        protected virtual object ItemValue(int index) => Properties.Items[index];
        protected virtual IList SourceItems => Properties.Items;
        protected virtual ComboBoxStyle Style => ComboBoxStyle.DropDown;
        /// <summary>The text part takes no typing (TextEditStyle other than Standard).</summary>
        protected bool TextLocked => Properties.TextEditStyle != TextEditStyles.Standard;

        protected override void ApplyProperties()
        {
            base.ApplyProperties();
            var c = Combo;
            if (c == null) return;
            updating++;
            try
            {
                if (c.DropDownStyle != Style) c.DropDownStyle = Style;
                // The trailing "|| true" keeps the inner combo visible, so HideTextEditor hides
                // nothing in this stub. DevExpress hides the text area and shows only the editor's
                // buttons.
                c.Visible = Properties.TextEditStyle != TextEditStyles.HideTextEditor || true;
                c.FlatStyle = Properties.BorderStyle == BorderStyles.NoBorder || Properties.BorderStyle == BorderStyles.HotFlat || Properties.BorderStyle == BorderStyles.UltraFlat ? FlatStyle.Flat : FlatStyle.Standard;
                c.MaxDropDownItems = Math.Max(1, Properties.DropDownRows);
                if (c.DropDownStyle == ComboBoxStyle.DropDown) c.MaxLength = Properties.MaxLength;
                var src = SourceItems;
                bool same = src.Count == c.Items.Count;
                for (int i = 0; same && i < src.Count; i++) same = ReferenceEquals(src[i], c.Items[i]);
                if (!same)
                {
                    c.BeginUpdate();
                    c.Items.Clear();
                    foreach (var o in src) c.Items.Add(o ?? "");
                    c.EndUpdate();
                    UpdateInner(base.EditValue);
                }
            }
            finally { updating--; }
        }
        protected override void UpdateInner(object value)
        {
            var c = Combo;
            if (c == null) return;
            int idx = FindIndex(value);
            if (c.SelectedIndex != idx) c.SelectedIndex = idx;
            if (idx < 0)
            {
                string t = value == null || value is DBNull ? "" : value.ToString();
                if (c.DropDownStyle == ComboBoxStyle.DropDown && c.Text != t) c.Text = t;
            }
            if (lastIndex != c.SelectedIndex) OnComboIndexChanged();
        }
        protected virtual int FindIndex(object value)
        {
            if (value == null || value is DBNull) return -1;
            var items = Properties.Items;
            for (int i = 0; i < items.Count; i++) if (Equals(items[i], value)) return i;
            string s = value.ToString();
            for (int i = 0; i < items.Count; i++) if (items[i] != null && items[i].ToString() == s) return i;
            return -1;
        }
        public int SelectedIndex
        {
            get => Combo.SelectedIndex;
            set => EditValue = value >= 0 && value < SourceItems.Count ? ItemValue(value) : null;
        }
        public object SelectedItem
        {
            get => Combo.SelectedIndex >= 0 ? SourceItems[Combo.SelectedIndex] : base.EditValue;
            set => EditValue = value;
        }
        public override string Text
        {
            get => Combo.Text;
            set => EditValue = value;
        }
        public override bool IsPopupOpen => Combo.DroppedDown;
        public override void ShowPopup() { if (Properties.ReadOnly) return; Combo.Focus(); Combo.DroppedDown = true; }
        public override void ClosePopup() => Combo.DroppedDown = false;
        public override void SelectAll() { if (Combo.DropDownStyle == ComboBoxStyle.DropDown) Combo.SelectAll(); }
        public new int SelectionStart { get => Combo.SelectionStart; set => Combo.SelectionStart = value; }
        public new int SelectionLength { get => Combo.SelectionLength; set => Combo.SelectionLength = value; }
    }

    /// <summary>A combo box whose items carry a description, a value and an image.</summary>
    public class ImageComboBoxEdit : ComboBoxEdit
    {
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemImageComboBox();
        protected override Control CreateInner()
        {
            var c = (ComboBox)base.CreateInner();
            c.DrawMode = DrawMode.OwnerDrawFixed;
            // Items are given a fixed 16-pixel height, and DrawItem scales every image to 16 by
            // 16, whatever the size of the images. DevExpress sizes image combo items from the
            // images they show.
            c.ItemHeight = 16;
            c.DrawItem += DrawItem;
            return c;
        }
        public new RepositoryItemImageComboBox Properties => (RepositoryItemImageComboBox)base.Properties;
        protected override ComboBoxStyle Style => ComboBoxStyle.DropDownList;
        protected override object ItemValue(int index) => Properties.Items[index].Value;
        protected override int FindIndex(object value)
        {
            var items = Properties.Items;
            if (value is ImageComboBoxItem it) { int k = items.IndexOf(it); if (k >= 0) return k; value = it.Value; }
            for (int i = 0; i < items.Count; i++) if (Equals(items[i].Value, value)) return i;
            if (value == null || value is DBNull) return -1;
            string s = value.ToString();
            for (int i = 0; i < items.Count; i++) if (items[i].Value != null && items[i].Value.ToString() == s) return i;
            return -1;
        }
        public new ImageComboBoxItem SelectedItem
        {
            get => Combo.SelectedIndex >= 0 ? Properties.Items[Combo.SelectedIndex] : null;
            set => EditValue = value?.Value;
        }
        public override object EditValue
        {
            get => base.EditValue;
            set => base.EditValue = value is ImageComboBoxItem i ? i.Value : value;
        }
        void DrawItem(object sender, DrawItemEventArgs e)
        {
            e.DrawBackground();
            if (e.Index < 0 || e.Index >= Properties.Items.Count) return;
            var item = Properties.Items[e.Index];
            int x = e.Bounds.X + 1;
            var img = Properties.GetImage(item.ImageIndex);
            if (img != null) { e.Graphics.DrawImage(img, new Rectangle(x, e.Bounds.Y + (e.Bounds.Height - 16) / 2, 16, 16)); x += 18; }
            TextRenderer.DrawText(e.Graphics, item.Description, e.Font, new Rectangle(x, e.Bounds.Y, e.Bounds.Right - x, e.Bounds.Height), e.ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
            e.DrawFocusRectangle();
        }
    }

    /// <summary>A drop-down list of the rows of Properties.DataSource: shows DisplayMember, gives ValueMember.</summary>
    public class LookUpEditBase : ComboBoxEdit
    {
        /// <summary>
        /// This stub shows the rows as a plain combo list with only the DisplayMember text of each
        /// row. DevExpress drops down a grid that can show several columns of each row.
        /// </summary>
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemLookUpEditBase();
        public new RepositoryItemLookUpEditBase Properties => (RepositoryItemLookUpEditBase)base.Properties;
        protected override Control CreateInner()
        {
            var c = (ComboBox)base.CreateInner();
            c.FormattingEnabled = true;
            c.Format += (s, e) => { var d = Properties.GetField(e.ListItem, Properties.DisplayMember); e.Value = d == null || d is DBNull ? "" : d.ToString(); };
            return c;
        }
        protected override ComboBoxStyle Style => Properties.TextEditStyle == TextEditStyles.Standard ? ComboBoxStyle.DropDown : ComboBoxStyle.DropDownList;
        public event ProcessNewValueEventHandler ProcessNewValue;
        protected override void OnTypedText(string text) => OnTextChanged(EventArgs.Empty);
        /// <summary>On leaving, typed text that names no row goes to ProcessNewValue; if handled, the new row is chosen.</summary>
        protected override void OnValidating(CancelEventArgs e)
        {
            base.OnValidating(e);
            var c = Combo;
            if (c.DropDownStyle != ComboBoxStyle.DropDown || c.SelectedIndex >= 0) return;
            string text = c.Text;
            if (string.IsNullOrEmpty(text)) { if (base.EditValue != null) EditValue = null; return; }
            int idx = FindDisplay(text);
            if (idx < 0)
            {
                var a = new ProcessNewValueEventArgs(text);
                ProcessNewValue?.Invoke(this, a);
                Properties.RaiseProcessNewValue(this, a);
                if (a.Handled) { ApplyProperties(); idx = FindDisplay(Convert.ToString(a.DisplayValue)); }
            }
            if (idx >= 0) SelectedIndex = idx; else ShowEditValue();
        }
        int FindDisplay(string text)
        {
            var rows = SourceItems;
            for (int i = 0; i < rows.Count; i++) if (string.Equals(Convert.ToString(Properties.GetField(rows[i], Properties.DisplayMember)), text, StringComparison.CurrentCultureIgnoreCase)) return i;
            return -1;
        }
        protected override IList SourceItems => (IList)Properties.GetRows() ?? new object[0];
        protected override object ItemValue(int index) => Properties.GetField(SourceItems[index], Properties.ValueMember);
        protected override int FindIndex(object value)
        {
            if (value == null || value is DBNull) return -1;
            var rows = SourceItems;
            for (int i = 0; i < rows.Count; i++)
            {
                var v = Properties.GetField(rows[i], Properties.ValueMember);
                if (Equals(v, value) || (v != null && v.ToString() == value.ToString())) return i;
            }
            return -1;
        }
        public int ItemIndex { get => SelectedIndex; set => SelectedIndex = value; }
        public object GetSelectedDataRow() => Combo.SelectedIndex >= 0 ? SourceItems[Combo.SelectedIndex] : null;
        public object GetColumnValue(string fieldName) => Properties.GetField(GetSelectedDataRow(), fieldName);
        public override string Text
        {
            get => Combo.SelectedIndex >= 0 ? Combo.GetItemText(Combo.SelectedItem) : (base.EditValue == null ? "" : Properties.NullText);
            set
            {
                int i = FindDisplay(value);
                if (i >= 0) SelectedIndex = i;
                else if (Combo.DropDownStyle == ComboBoxStyle.DropDown) { updating++; try { Combo.SelectedIndex = -1; Combo.Text = value ?? ""; } finally { updating--; } }
            }
        }
    }

    public class LookUpEdit : LookUpEditBase
    {
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemLookUpEdit();
        public new RepositoryItemLookUpEdit Properties => (RepositoryItemLookUpEdit)base.Properties;
    }

    /// <summary>A text box whose button drops down Properties.PopupControl.</summary>
    public class PopupContainerEdit : PopupBaseEdit
    {
        ToolStripDropDown dropDown;
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemPopupContainerEdit();
        public new RepositoryItemPopupContainerEdit Properties => (RepositoryItemPopupContainerEdit)base.Properties;
        public event QueryResultValueEventHandler QueryResultValue;
        public event QueryDisplayTextEventHandler QueryDisplayText;
        public override bool IsPopupOpen => dropDown != null && dropDown.Visible;
        public override void PerformClick(EditorButton button)
        {
            base.PerformClick(button);
            if (button != null && (button.Kind == ButtonPredefines.Combo || button.Kind == ButtonPredefines.DropDown)) { if (IsPopupOpen) ClosePopup(); else ShowPopup(); }
        }
        public override void ShowPopup()
        {
            var pc = Properties.PopupControl;
            if (pc == null || Properties.ReadOnly || !RaiseQueryPopUp()) return;
            if (dropDown == null)
            {
                dropDown = new ToolStripDropDown { AutoClose = Properties.CloseOnOuterMouseClick, Padding = Padding.Empty };
                dropDown.Closed += (s, e) => Finish(e.CloseReason == ToolStripDropDownCloseReason.CloseCalled ? PopupCloseMode.Normal : PopupCloseMode.Cancel);
            }
            dropDown.Items.Clear();
            pc.Visible = true;
            var host = new ToolStripControlHost(pc) { Margin = Padding.Empty, Padding = Padding.Empty, AutoSize = false, Size = pc.Size };
            dropDown.Items.Add(host);
            pc.OwnerEdit = this;
            RaisePopup();
            dropDown.Show(this, new Point(0, Height));
        }
        public override void ClosePopup() { if (IsPopupOpen) dropDown.Close(ToolStripDropDownCloseReason.CloseCalled); }
        void Finish(PopupCloseMode mode)
        {
            var q = new QueryResultValueEventArgs { Value = EditValue };
            QueryResultValue?.Invoke(this, q);
            var cu = new CloseUpEventArgs(q.Value, mode == PopupCloseMode.Normal);
            RaiseCloseUp(cu);
            if (cu.AcceptValue) EditValue = cu.Value;
            RaiseClosed(mode);
        }
        protected override void UpdateInner(object value)
        {
            var e = new QueryDisplayTextEventArgs(value, value == null || value is DBNull ? "" : value.ToString());
            QueryDisplayText?.Invoke(this, e);
            if (inner != null) inner.Text = e.DisplayText;
        }
    }

    public class QueryResultValueEventArgs : EventArgs { public object Value { get; set; } }
    public delegate void QueryResultValueEventHandler(object sender, QueryResultValueEventArgs e);
    public class QueryDisplayTextEventArgs : EventArgs
    {
        public QueryDisplayTextEventArgs(object editValue, string displayText) { EditValue = editValue; DisplayText = displayText; }
        public object EditValue { get; }
        public string DisplayText { get; set; }
    }
    public delegate void QueryDisplayTextEventHandler(object sender, QueryDisplayTextEventArgs e);

    /// <summary>The panel a PopupContainerEdit drops down.</summary>
    public class PopupContainerControl : Panel, ISupportInitialize
    {
        public PopupContainerControl() { BorderStyle = BorderStyle.FixedSingle; Visible = false; }
        public PopupContainerEdit OwnerEdit { get; internal set; }
        public void BeginInit() { }
        public void EndInit() { }
    }
}
