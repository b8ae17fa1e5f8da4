// Stand-in for DevExpress.XtraEditors base classes (BaseControl, BaseEdit): an editor is a WinForms
// control holding one real inner control (TextBox, ComboBox, CheckBox...), with its settings in
// Properties (a RepositoryItem), an EditValue, and the inner control's key and mouse events passed on.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.LookAndFeel;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    public class BaseControl : Control
    {
        public BaseControl() { SetStyle(ControlStyles.SupportsTransparentBackColor, true); }
        public virtual UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel();
        public ToolTipController ToolTipController { get; set; }
        string toolTip = "";
        public string ToolTip
        {
            get => toolTip;
            set { toolTip = value ?? ""; (ToolTipController ?? ToolTipController.DefaultController).SetToolTip(this, toolTip); }
        }
        /// <summary>
        /// ToolTipTitle is only stored in this stub, and only ToolTip reaches the controller.
        /// DevExpress shows the title in the tooltip above its text.
        /// </summary>
        public string ToolTipTitle { get; set; } = "";
    }

    public class BaseEdit : BaseControl
    {
        RepositoryItem properties;
        object editValue;
        protected Control inner;
        protected int updating;

        public BaseEdit()
        {
            SetProperties(CreateRepositoryItem());
            inner = CreateInner();
            if (inner != null)
            {
                inner.Dock = DockStyle.Fill;
                Controls.Add(inner);
                HookInner(inner);
            }
            Size = new Size(100, 20);
            base.TabStop = false;
            ApplyProperties();
        }

        /// <summary>Tabbing reaches the inner control; the editor itself only hands focus on.</summary>
        public new bool TabStop { get => inner?.TabStop ?? base.TabStop; set { if (inner != null) inner.TabStop = value; else base.TabStop = value; } }
        /// <summary>A colour set on the editor itself goes to its inner control.</summary>
        public override Color BackColor
        {
            get => base.BackColor;
            set { base.BackColor = value; if (inner != null && value != Color.Transparent && !value.IsEmpty) try { inner.BackColor = value; } catch (ArgumentException) { } }
        }

        protected virtual RepositoryItem CreateRepositoryItem() => new RepositoryItem();
        protected virtual Control CreateInner() => null;
        public Control InnerControl => inner;
        public virtual string EditorTypeName => Properties.EditorTypeName;

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public RepositoryItem Properties => properties;

        void SetProperties(RepositoryItem item)
        {
            if (properties != null) properties.PropertiesChanged -= OnPropertiesChanged;
            properties = item;
            properties.OwnerEdit = this;
            properties.PropertiesChanged += OnPropertiesChanged;
        }
        void OnPropertiesChanged(object sender, EventArgs e) { if (!IsDisposed) ApplyProperties(); }

        /// <summary>Makes this editor use the given settings object itself (in-place editors of grids and bars).</summary>
        public virtual void AttachProperties(RepositoryItem item)
        {
            if (item == null || item == properties) return;
            SetProperties(item);
            ApplyProperties();
        }

        /// <summary>Puts the settings on the inner control.</summary>
        protected virtual void ApplyProperties()
        {
            if (inner == null) return;
            Properties.Appearance.ApplyTo(inner);
            if (Properties.Appearance.Options.UseBackColor && Properties.Appearance.BackColor == Color.Transparent && inner.GetType() != typeof(TextBox)) try { inner.BackColor = Color.Transparent; } catch (ArgumentException) { } // a ComboBox can't be transparent
            inner.Enabled = Properties.Enabled;
        }

        protected override void OnHandleCreated(EventArgs e) { base.OnHandleCreated(e); ApplyProperties(); }

        protected virtual void HookInner(Control c)
        {
            c.KeyDown += (s, e) => { OnKeyDown(e); };
            c.KeyUp += (s, e) => { OnKeyUp(e); };
            c.KeyPress += (s, e) => { OnKeyPress(e); };
            c.MouseDown += (s, e) => OnMouseDown(Shift(c, e));
            c.MouseUp += (s, e) => OnMouseUp(Shift(c, e));
            c.MouseMove += (s, e) => OnMouseMove(Shift(c, e));
            c.MouseEnter += (s, e) => OnMouseEnter(e);
            c.MouseLeave += (s, e) => OnMouseLeave(e);
            c.Click += (s, e) => OnClick(e);
            c.DoubleClick += (s, e) => OnDoubleClick(e);
            c.GotFocus += (s, e) => OnGotFocus(e);
            c.LostFocus += (s, e) => OnLostFocus(e);
        }
        static MouseEventArgs Shift(Control c, MouseEventArgs e) => new DXMouseEventArgs(e.Button, e.Clicks, e.X + c.Left, e.Y + c.Top, e.Delta);

        /// <summary>Enter moves the focus to the next control.</summary>
        public bool EnterMoveNextControl { get; set; }
        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            Properties.RaiseKeyDown(this, e);
            if (!e.Handled && EnterMoveNextControl && e.KeyCode == Keys.Enter && e.Modifiers == Keys.None && Parent != null)
            { Parent.SelectNextControl(this, true, true, true, true); e.Handled = true; e.SuppressKeyPress = true; }
        }
        protected override void OnKeyUp(KeyEventArgs e) { base.OnKeyUp(e); Properties.RaiseKeyUp(this, e); }
        protected override void OnKeyPress(KeyPressEventArgs e) { base.OnKeyPress(e); Properties.RaiseKeyPress(this, e); }
        protected override void OnMouseDown(MouseEventArgs e) { base.OnMouseDown(e); Properties.RaiseMouseDown(this, e); }
        protected override void OnMouseUp(MouseEventArgs e) { base.OnMouseUp(e); Properties.RaiseMouseUp(this, e); }
        protected override void OnClick(EventArgs e) { base.OnClick(e); Properties.RaiseClick(this); }
        protected override void OnDoubleClick(EventArgs e) { base.OnDoubleClick(e); Properties.RaiseDoubleClick(this); }
        protected override void OnEnter(EventArgs e) { base.OnEnter(e); Properties.RaiseEnter(this); }
        protected override void OnLeave(EventArgs e) { base.OnLeave(e); Properties.RaiseLeave(this); }
        protected override void OnValidating(CancelEventArgs e) { base.OnValidating(e); Properties.RaiseValidating(this, e); }
        protected override void OnGotFocus(EventArgs e)
        {
            base.OnGotFocus(e);
            if (inner != null && !inner.Focused && inner.CanFocus) inner.Focus();
        }
        protected override void OnEnabledChanged(EventArgs e) { base.OnEnabledChanged(e); }

        public event EventHandler EditValueChanged;
        public event ChangingEventHandler EditValueChanging;
        public event EventHandler Modified;

        [Bindable(true)]
        public virtual object EditValue
        {
            get => editValue;
            set => SetEditValue(value, true);
        }
        public object OldEditValue { get; private set; }
        public bool IsModified { get; set; }
        /// <summary>
        /// ErrorText is only stored in this stub and nothing displays it, whereas DevExpress shows
        /// an error icon in the editor with this text as its tooltip.
        /// </summary>
        public string ErrorText { get; set; } = "";
        public bool ReadOnlyState => Properties.ReadOnly;

        /// <summary>Stores a new value; shows it on the inner control when it came from code.</summary>
        protected void SetEditValue(object value, bool fromCode)
        {
            if (Equals(editValue, value)) { if (fromCode) ShowEditValue(); return; }
            var ch = new ChangingEventArgs(editValue, value);
            EditValueChanging?.Invoke(this, ch);
            Properties.RaiseEditValueChanging(this, ch);
            if (ch.Cancel) { ShowEditValue(); return; }
            OldEditValue = editValue;
            editValue = ch.NewValue;
            if (fromCode) ShowEditValue(); else { IsModified = true; Modified?.Invoke(this, EventArgs.Empty); }
            OnEditValueChanged();
        }
        protected virtual void OnEditValueChanged()
        {
            EditValueChanged?.Invoke(this, EventArgs.Empty);
            Properties.RaiseEditValueChanged(this);
        }
        /// <summary>Shows EditValue on the inner control without raising the value events again.</summary>
        protected void ShowEditValue()
        {
            updating++;
            try { UpdateInner(editValue); } finally { updating--; }
        }
        protected virtual void UpdateInner(object value) { }

        public override string Text
        {
            get => inner != null ? inner.Text : base.Text;
            set { if (inner != null) inner.Text = value; else base.Text = value; }
        }
        public virtual bool DoValidate() { var e = new CancelEventArgs(); OnValidating(e); if (!e.Cancel) OnValidated(EventArgs.Empty); return !e.Cancel; }
        public virtual void Reset() => EditValue = null;
        public virtual void SelectAll() { }
        public void SendKey(Keys key) { }
        public override bool Focused => base.Focused || (inner != null && inner.ContainsFocus);
        public bool EditorContainsFocus => ContainsFocus;
        public virtual bool IsNeededKey(Keys keyData) => false;

        protected override void Dispose(bool disposing)
        {
            if (disposing && properties != null) properties.PropertiesChanged -= OnPropertiesChanged;
            base.Dispose(disposing);
        }
    }
}
