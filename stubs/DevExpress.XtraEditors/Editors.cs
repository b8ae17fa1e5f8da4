// Stand-in for the DevExpress.XtraEditors text-based editors (TextEdit, ButtonEdit, MemoEdit,
// HyperLinkEdit, SpinEdit, TimeEdit, DateEdit, PopupContainerEdit) over TextBox, NumericUpDown and
// DateTimePicker.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    /// <summary>
    /// Each editor wraps a WinForms TextBox, NumericUpDown or DateTimePicker that it creates in
    /// CreateInner. ApplyProperties copies the repository settings onto that control, and
    /// UpdateInner pushes EditValue into it. The control's change events go back to SetEditValue
    /// only while the updating counter is zero. ButtonEdit rebuilds a panel of WinForms buttons
    /// from Properties.Buttons. DateEdit keeps typed text and turns it into the value only on Enter
    /// or when the focus leaves.
    /// </summary>
    public class TextEdit : BaseEdit
    {
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemTextEdit();
        protected override Control CreateInner()
        {
            var t = new TextBox();
            t.TextChanged += (s, e) => { if (updating == 0) OnInnerTextChanged(); };
            return t;
        }
        public new RepositoryItemTextEdit Properties => (RepositoryItemTextEdit)base.Properties;
        protected TextBox TextBox => inner as TextBox;
        /// <summary>The user typed: the text becomes the value.</summary>
        protected virtual void OnInnerTextChanged()
        {
            OnTextChanged(EventArgs.Empty);
            SetEditValue(inner.Text, false);
        }
        protected override void UpdateInner(object value)
        {
            if (inner == null) return;
            string t = value == null || value is DBNull ? "" : (value is string s ? s : Properties.GetDisplayText(value));
            if (inner.Text != t) { inner.Text = t; OnTextChanged(EventArgs.Empty); }
        }
        public override string Text
        {
            get => inner != null ? inner.Text : "";
            set => EditValue = value;
        }
        protected override void ApplyProperties()
        {
            base.ApplyProperties();
            var t = TextBox;
            if (t == null) return;
            t.ReadOnly = Properties.ReadOnly;
            // A MaxLength of 0 caps the text at 32767 characters here, whereas DevExpress treats 0
            // as no limit.
            t.MaxLength = Properties.MaxLength > 0 ? Properties.MaxLength : 32767;
            t.PasswordChar = Properties.PasswordChar;
            t.CharacterCasing = Properties.CharacterCasing;
            t.BorderStyle = Properties.BorderStyle == BorderStyles.NoBorder ? BorderStyle.None : Properties.BorderStyle == BorderStyles.Simple || Properties.BorderStyle == BorderStyles.Flat ? BorderStyle.FixedSingle : BorderStyle.Fixed3D;
            t.HideSelection = Properties.HideSelection;
            if (Properties.ReadOnly && !Properties.Appearance.Options.UseBackColor) t.BackColor = SystemColors.Window;
        }
        public override void SelectAll() => TextBox?.SelectAll();
        public int SelectionStart { get => TextBox?.SelectionStart ?? 0; set { if (TextBox != null) TextBox.SelectionStart = value; } }
        public int SelectionLength { get => TextBox?.SelectionLength ?? 0; set { if (TextBox != null) TextBox.SelectionLength = value; } }
        public string SelectedText { get => TextBox?.SelectedText ?? ""; set { if (TextBox != null) TextBox.SelectedText = value; } }
        public void Select(int start, int length) => TextBox?.Select(start, length);
        public void DeselectAll() => TextBox?.DeselectAll();
        public void Copy() => TextBox?.Copy();
        public void Cut() => TextBox?.Cut();
        public void Paste() => TextBox?.Paste();
        public void Undo() => TextBox?.Undo();
        public void ScrollToCaret() => TextBox?.ScrollToCaret();
        public bool CanUndo => TextBox?.CanUndo ?? false;
        public int MaskBoxSelectionStart => SelectionStart;
    }

    public class MemoEdit : TextEdit
    {
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemMemoEdit();
        protected override Control CreateInner()
        {
            var t = (TextBox)base.CreateInner();
            t.Multiline = true;
            t.ScrollBars = ScrollBars.Vertical;
            t.AcceptsReturn = true;
            return t;
        }
        public new RepositoryItemMemoEdit Properties => (RepositoryItemMemoEdit)base.Properties;
        protected override void ApplyProperties()
        {
            base.ApplyProperties();
            if (TextBox == null) return;
            TextBox.ScrollBars = Properties.ScrollBars;
            TextBox.WordWrap = Properties.WordWrap;
            TextBox.AcceptsReturn = Properties.AcceptsReturn;
            TextBox.AcceptsTab = Properties.AcceptsTab;
        }
        public string[] Lines { get => TextBox.Lines; set => EditValue = string.Join(Environment.NewLine, value); }
    }

    /// <summary>A text box with buttons on its right that raise ButtonClick.</summary>
    public class ButtonEdit : TextEdit
    {
        readonly FlowLayoutPanel buttonPanel = new FlowLayoutPanel { Dock = DockStyle.Right, AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink, WrapContents = false, Margin = Padding.Empty, Padding = Padding.Empty };
        public ButtonEdit()
        {
            Controls.Add(buttonPanel);
            buttonPanel.SendToBack();
            inner?.BringToFront();
            BuildButtons();
        }
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemButtonEdit();
        public new RepositoryItemButtonEdit Properties => (RepositoryItemButtonEdit)base.Properties;
        /// <summary>Whether the buttons are drawn as WinForms buttons (a combo box draws its own arrow).</summary>
        protected virtual bool ShowButtons => true;
        protected override void ApplyProperties()
        {
            base.ApplyProperties();
            if (TextBox != null)
            {
                TextBox.Visible = Properties.TextEditStyle != TextEditStyles.HideTextEditor;
                if (Properties.TextEditStyle == TextEditStyles.DisableTextEditor) TextBox.ReadOnly = true;
            }
            BuildButtons();
        }
        void BuildButtons()
        {
            if (buttonPanel == null) return;
            buttonPanel.Controls.Clear();
            if (!ShowButtons) { buttonPanel.Visible = false; return; }
            foreach (var b in Properties.Buttons)
            {
                if (!b.Visible) continue;
                var btn = new Button
                {
                    Text = b.Face(), Image = b.Image, Enabled = b.Enabled, Margin = Padding.Empty, // a read-only editor keeps its buttons
                    Width = b.Width > 0 ? b.Width : (string.IsNullOrEmpty(b.Caption) ? 20 : TextRenderer.MeasureText(b.Caption, Font).Width + 10),
                    Height = 20, TabStop = false, FlatStyle = FlatStyle.System
                };
                btn.MouseDown += (s, e) => { if (e.Button == MouseButtons.Left) Properties.RaiseButtonPressed(this, new ButtonPressedEventArgs(b)); };
                btn.Click += (s, e) => PerformClick(b);
                buttonPanel.Controls.Add(btn);
            }
            buttonPanel.Visible = buttonPanel.Controls.Count > 0;
        }
        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            if (buttonPanel != null) foreach (Control c in buttonPanel.Controls) c.Height = Math.Max(16, ClientSize.Height);
        }
        public event ButtonPressedEventHandler ButtonClick, ButtonPressed;
        public virtual void PerformClick(EditorButton button)
        {
            var e = new ButtonPressedEventArgs(button);
            ButtonPressed?.Invoke(this, e);
            ButtonClick?.Invoke(this, e);
            Properties.RaiseButtonClick(this, e);
        }
        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.Handled) return;
            foreach (var b in Properties.Buttons)
                if (b.Shortcut != null && b.Shortcut.IsExist && b.Shortcut.Key == e.KeyData) { PerformClick(b); e.Handled = true; return; }
        }
    }

    public class HyperLinkEdit : ButtonEdit
    {
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemHyperLinkEdit();
        public new RepositoryItemHyperLinkEdit Properties => (RepositoryItemHyperLinkEdit)base.Properties;
        public event OpenLinkEventHandler OpenLink;
        protected override void ApplyProperties()
        {
            base.ApplyProperties();
            if (TextBox == null) return;
            TextBox.ForeColor = Properties.LinkColor;
            TextBox.Font = new Font(Properties.Appearance.Font, FontStyle.Underline);
            TextBox.Cursor = Cursors.Hand;
            TextBox.ReadOnly = true;
            if (!string.IsNullOrEmpty(Properties.Caption) && (EditValue == null || EditValue is DBNull)) TextBox.Text = Properties.Caption;
        }
        protected override void OnClick(EventArgs e) { base.OnClick(e); ShowBrowser(); }
        /// <summary>Raises OpenLink; unless handled, opens the link with the system.</summary>
        public void ShowBrowser()
        {
            var a = new OpenLinkEventArgs(EditValue ?? Text);
            OpenLink?.Invoke(this, a);
            if (Properties.RaiseOpenLink(this, a)) return;
            if (!a.Handled && a.EditValue != null && a.EditValue.ToString().Length > 0)
                try { System.Diagnostics.Process.Start(a.EditValue.ToString()); } catch (Exception) { }
        }
    }

    public class SpinEdit : BaseEdit
    {
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemSpinEdit();
        protected override Control CreateInner()
        {
            var n = new TypingSpin { Minimum = decimal.MinValue, Maximum = decimal.MaxValue };
            n.ValueChanged += (s, e) => { if (updating == 0) SetEditValue(n.Value, false); };
            return n;
        }
        /// <summary>Mono's spin box keeps its mark of setting its own text when the text it sets is unchanged,
        /// and then takes the next text typed for its own, not the user's: the mark goes once the text is set.</summary>
        class TypingSpin : NumericUpDown
        {
            protected override void UpdateEditText() { base.UpdateEditText(); ChangingText = false; }
        }
        public new RepositoryItemSpinEdit Properties => (RepositoryItemSpinEdit)base.Properties;
        NumericUpDown Spin => (NumericUpDown)inner;
        protected override void ApplyProperties()
        {
            base.ApplyProperties();
            if (Spin == null) return;
            updating++;
            try
            {
                bool limited = Properties.MinValue != 0 || Properties.MaxValue != 0;
                Spin.Minimum = limited ? Properties.MinValue : decimal.MinValue;
                Spin.Maximum = limited ? Properties.MaxValue : decimal.MaxValue;
                Spin.Increment = Properties.Increment;
                string m = Properties.Mask.EditMask ?? "";
                Spin.DecimalPlaces = Properties.IsFloatValue && !m.StartsWith("N0") && !m.StartsWith("d") && Spin.Value != decimal.Truncate(Spin.Value) ? 2 : 0;
                Spin.ReadOnly = Properties.ReadOnly;
                Spin.InterceptArrowKeys = !Properties.ReadOnly;
            }
            finally { updating--; }
        }
        protected override void UpdateInner(object value)
        {
            decimal d = 0;
            if (value != null && !(value is DBNull)) decimal.TryParse(Convert.ToString(value), out d);
            if (d != decimal.Truncate(d) && Properties.IsFloatValue) Spin.DecimalPlaces = 2;
            Spin.Value = Math.Max(Spin.Minimum, Math.Min(Spin.Maximum, d));
        }
        public decimal Value
        {
            get
            {
                _ = Spin.Value; // text typed while the focus is still in the box becomes Mono's value when its Value is read
                return EditValue == null || EditValue is DBNull ? 0m : Convert.ToDecimal(EditValue);
            }
            set => EditValue = value;
        }
        public override object EditValue { get => base.EditValue ?? 0m; set => base.EditValue = value; }
        public override string Text
        {
            get => inner.Text;
            set { decimal d; EditValue = decimal.TryParse(value, out d) ? d : 0m; }
        }
    }

    public class DateEdit : BaseEdit
    {
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemDateEdit();
        protected virtual string PickerPattern => System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern;
        protected override Control CreateInner()
        {
            var d = new TypingPicker { Format = DateTimePickerFormat.Custom, CustomFormat = " ", CalendarFont = MonthFont };
            d.ValueChanged += (s, e) => { if (updating == 0) { d.Typed = null; ShowFormat(true); SetEditValue(d.Value, false); } };
            d.KeyDown += (s, e) => { if (e.KeyCode == Keys.Enter) TakeTyped(); };
            d.Leave += (s, e) => TakeTyped();
            return d;
        }
        /// <summary>Mono's drop-down calendar leaves out each day whose line is taller than its font's Height
        /// (its cells' height): it takes the largest size, up to the usual one, whose line fits.</summary>
        static readonly Font MonthFont = FittingFont(Control.DefaultFont);
        static Font FittingFont(Font f)
        {
            using (var b = new Bitmap(1, 1))
            using (var g = Graphics.FromImage(b))
                while (f.Size > 6 && g.MeasureString("Wed", f, int.MaxValue, StringFormat.GenericTypographic).Height > f.Height)
                    f = new Font(f.FontFamily, f.Size - 0.25f, f.Style);
            return f;
        }
        /// <summary>Mono's picker takes a typed digit into one part of the date only: here what is typed
        /// is kept and shown, and taken as the value on Enter or when the focus leaves (an emptied text
        /// empties the value). A click focuses it, which Mono's picker leaves undone while its form is not
        /// active (after a message box). Typed letters are its input, as in the real editor's text box,
        /// not the form's mnemonics.</summary>
        class TypingPicker : DateTimePicker
        {
            internal string Typed;
            protected override void OnMouseDown(MouseEventArgs e) { if (!Focused) Focus(); base.OnMouseDown(e); }
            protected override bool IsInputChar(char charCode) => true;
            protected override void OnKeyPress(KeyPressEventArgs e)
            {
                if (char.IsControl(e.KeyChar) && e.KeyChar != '\b') { base.OnKeyPress(e); return; }
                string t = Typed ?? "";
                Typed = e.KeyChar == '\b' ? t.Substring(0, Math.Max(0, t.Length - 1)) : t + e.KeyChar;
                CustomFormat = "'" + Typed + "' "; Invalidate();
            }
        }
        void TakeTyped()
        {
            string t = ((TypingPicker)inner).Typed; ((TypingPicker)inner).Typed = null;
            if (t == null) return;
            if (t == "") { SetEditValue(null, false); ShowEditValue(); }
            else if (DateTime.TryParse(t, out var v)) { SetEditValue(v, false); ShowEditValue(); } else ShowFormat(base.EditValue is DateTime);
        }
        public new RepositoryItemDateEdit Properties => (RepositoryItemDateEdit)base.Properties;
        DateTimePicker Picker => (DateTimePicker)inner;
        void ShowFormat(bool hasValue)
        {
            // Always a custom format: Mono makes the picker anew, and it loses the focus, when its Format changes.
            string f = Properties.DisplayFormat.FormatString;
            Picker.CustomFormat = !hasValue ? " " : !string.IsNullOrEmpty(f) && f.Length > 1 && Properties.DisplayFormat.FormatType == FormatType.DateTime && !f.Contains("{") ? f : PickerPattern;
        }
        protected override void ApplyProperties()
        {
            base.ApplyProperties();
            if (Picker == null) return;
            Picker.Enabled = Properties.Enabled && !Properties.ReadOnly;
            ShowFormat(base.EditValue is DateTime);
        }
        protected override void UpdateInner(object value)
        {
            if (value is DateTime d || (value is string s && DateTime.TryParse(s, out d)))
            {
                if (d < Picker.MinDate) d = Picker.MinDate.Date + d.TimeOfDay; // a time alone (year 1) keeps its time
                if (d > Picker.MaxDate) d = Picker.MaxDate;
                Picker.Value = d;
                ShowFormat(true);
            }
            else { Picker.Value = DateTime.Today; ShowFormat(false); }   // with no value the calendar opens on today, a day picked there at 00:00
        }
        public override object EditValue
        {
            get => base.EditValue;
            set => base.EditValue = value is string s ? (DateTime.TryParse(s, out var d) ? d : (object)null) : value;
        }
        public DateTime DateTime
        {
            get => base.EditValue is DateTime d ? d : DateTime.MinValue;
            set => EditValue = value;
        }
        public override string Text
        {
            get => base.EditValue is DateTime d ? Properties.GetDisplayText(d) : "";
            set => EditValue = value;
        }
        public void ShowPopup() { Picker.Focus(); SendKeys.Send("%{DOWN}"); }
        /// <summary>
        /// This does nothing here, unlike DevExpress, which closes an open popup.
        /// </summary>
        public void ClosePopup() { }
    }

    public class TimeEdit : DateEdit
    {
        protected override RepositoryItem CreateRepositoryItem() => new RepositoryItemTimeEdit();
        protected override string PickerPattern => System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongTimePattern;
        protected override Control CreateInner() { var d = (DateTimePicker)base.CreateInner(); d.ShowUpDown = true; return d; }
        public new RepositoryItemTimeEdit Properties => (RepositoryItemTimeEdit)base.Properties;
        public DateTime Time { get => DateTime; set => EditValue = value; }
    }
}
