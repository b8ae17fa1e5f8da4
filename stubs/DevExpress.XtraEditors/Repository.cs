// Stand-in for DevExpress.XtraEditors.Repository: the settings objects ("Properties") of each editor,
// also used as in-place editors of grid columns, tree lists and bar edit items. Each one creates
// its editor (CreateEditor) and raises its events with the editor as sender.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.LookAndFeel;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Mask;

// the grid raises a check column's editor events for the clicks it takes on the editor's behalf
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("DevExpress.XtraGrid")]

namespace DevExpress.XtraEditors.Repository
{
    public class RepositoryItem : Component, ISupportInitialize
    {
        bool readOnly, enabled = true;
        BorderStyles borderStyle = BorderStyles.Default;
        /// <summary>Raised when a setting changes that the owning editor shows.</summary>
        public event EventHandler PropertiesChanged;
        public RepositoryItem()
        {
            Appearance.Changed += (s, e) => OnPropertiesChanged();
        }
        public string Name { get; set; } = "";
        public object Tag { get; set; }
        public BaseEdit OwnerEdit { get; internal set; }
        public bool ReadOnly { get => readOnly; set { readOnly = value; OnPropertiesChanged(); } }
        public bool Enabled { get => enabled; set { enabled = value; OnPropertiesChanged(); } }
        public bool AutoHeight { get; set; } = true;
        public bool AllowFocused { get; set; } = true;
        public BorderStyles BorderStyle { get => borderStyle; set { borderStyle = value; OnPropertiesChanged(); } }
        public string NullText { get; set; } = "";
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public AppearanceObject AppearanceFocused { get; } = new AppearanceObject();
        public AppearanceObject AppearanceDisabled { get; } = new AppearanceObject();
        public AppearanceObject AppearanceReadOnly { get; } = new AppearanceObject();
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel();
        public FormatInfo DisplayFormat { get; } = new FormatInfo();
        public FormatInfo EditFormat { get; } = new FormatInfo();
        public virtual string EditorTypeName => "BaseEdit";
        /// <summary>
        /// IsLoading is fixed at false in this stub, even between BeginInit and EndInit, unlike
        /// DevExpress, where it is true while the item is being initialized.
        /// </summary>
        public bool IsLoading => false;

        public event EventHandler EditValueChanged;
        public event ChangingEventHandler EditValueChanging;
        public event EventHandler Click, DoubleClick, Enter, Leave;
        public event KeyEventHandler KeyDown, KeyUp;
        public event KeyPressEventHandler KeyPress;
        public event MouseEventHandler MouseDown, MouseUp;
        public event CancelEventHandler Validating;
        public event CustomDisplayTextEventHandler CustomDisplayText;

        protected internal void OnPropertiesChanged() => PropertiesChanged?.Invoke(this, EventArgs.Empty);
        protected internal virtual void RaiseEditValueChanged(object sender) => EditValueChanged?.Invoke(sender, EventArgs.Empty);
        protected internal virtual void RaiseEditValueChanging(object sender, ChangingEventArgs e) => EditValueChanging?.Invoke(sender, e);
        protected internal void RaiseClick(object sender) => Click?.Invoke(sender, EventArgs.Empty);
        protected internal void RaiseDoubleClick(object sender) => DoubleClick?.Invoke(sender, EventArgs.Empty);
        protected internal void RaiseEnter(object sender) => Enter?.Invoke(sender, EventArgs.Empty);
        protected internal void RaiseLeave(object sender) => Leave?.Invoke(sender, EventArgs.Empty);
        protected internal void RaiseKeyDown(object sender, KeyEventArgs e) => KeyDown?.Invoke(sender, e);
        protected internal void RaiseKeyUp(object sender, KeyEventArgs e) => KeyUp?.Invoke(sender, e);
        protected internal void RaiseKeyPress(object sender, KeyPressEventArgs e) => KeyPress?.Invoke(sender, e);
        protected internal void RaiseMouseDown(object sender, MouseEventArgs e) => MouseDown?.Invoke(sender, e);
        protected internal void RaiseMouseUp(object sender, MouseEventArgs e) => MouseUp?.Invoke(sender, e);
        protected internal void RaiseValidating(object sender, CancelEventArgs e) => Validating?.Invoke(sender, e);

        /// <summary>The text shown for a value (display format, then CustomDisplayText).</summary>
        public virtual string GetDisplayText(object editValue) => GetDisplayText(DisplayFormat, editValue);
        public virtual string GetDisplayText(FormatInfo format, object editValue)
        {
            string t = (editValue == null || editValue is DBNull) ? NullText ?? "" : format.GetDisplayText(editValue);
            if (CustomDisplayText != null) { var e = new CustomDisplayTextEventArgs(editValue, t); CustomDisplayText(OwnerEdit ?? (object)this, e); t = e.DisplayText; }
            return t;
        }

        /// <summary>Makes a new editor that uses a copy of these settings and handlers (in-place editing): what is
        /// set on the editor's Properties stays with that editor.</summary>
        public virtual BaseEdit CreateEditor()
        {
            var e = CreateEditorCore();
            var copy = (RepositoryItem)MemberwiseClone();
            copy.PropertiesChanged = null;
            e.AttachProperties(copy);
            return e;
        }
        protected virtual BaseEdit CreateEditorCore() => new TextEdit();
        /// <summary>
        /// This stub's Assign copies only the fields listed below and leaves out the other
        /// appearances, AutoHeight and handlers of base events such as EditValueChanged, unlike
        /// DevExpress, whose Assign copies the source item's settings and event handlers.
        /// </summary>
        public virtual void Assign(RepositoryItem item)
        {
            if (item == null) return;
            readOnly = item.readOnly; enabled = item.enabled; borderStyle = item.borderStyle; NullText = item.NullText;
            Appearance.Assign(item.Appearance);
            DisplayFormat.FormatType = item.DisplayFormat.FormatType; DisplayFormat.FormatString = item.DisplayFormat.FormatString;
            EditFormat.FormatType = item.EditFormat.FormatType; EditFormat.FormatString = item.EditFormat.FormatString;
        }
        /// <summary>
        /// BeginUpdate has an empty body in this stub, so each setter still raises
        /// PropertiesChanged at once, and EndUpdate raises it once more; DevExpress instead holds
        /// change notifications back until the matching EndUpdate.
        /// </summary>
        public void BeginUpdate() { }
        public void EndUpdate() => OnPropertiesChanged();
        /// <summary>
        /// BeginInit has an empty body in this stub, so settings made during initialization still
        /// raise PropertiesChanged one by one; DevExpress defers that work until EndInit.
        /// </summary>
        public void BeginInit() { }
        public void EndInit() => OnPropertiesChanged();
    }

    public class RepositoryItemTextEdit : RepositoryItem
    {
        int maxLength; char passwordChar; CharacterCasing casing;
        public int MaxLength { get => maxLength; set { maxLength = value; OnPropertiesChanged(); } }
        public char PasswordChar { get => passwordChar; set { passwordChar = value; OnPropertiesChanged(); } }
        public bool UseSystemPasswordChar { get; set; }
        public CharacterCasing CharacterCasing { get => casing; set { casing = value; OnPropertiesChanged(); } }
        public MaskProperties Mask { get; } = new MaskProperties();
        public bool HideSelection { get; set; } = true;
        public bool ValidateOnEnterKey { get; set; }
        public DefaultBoolean AllowNullInput { get; set; } = DefaultBoolean.Default;
        public override string EditorTypeName => "TextEdit";
        protected override BaseEdit CreateEditorCore() => new TextEdit();
        public override void Assign(RepositoryItem item)
        {
            base.Assign(item);
            if (item is RepositoryItemTextEdit t) { maxLength = t.maxLength; passwordChar = t.passwordChar; casing = t.casing; Mask.EditMask = t.Mask.EditMask; Mask.MaskType = t.Mask.MaskType; }
        }
    }

    public class RepositoryItemButtonEdit : RepositoryItemTextEdit
    {
        TextEditStyles textEditStyle;
        public RepositoryItemButtonEdit()
        {
            Buttons.CollectionChanged += (s, e) => OnPropertiesChanged();
            Buttons.Add(new EditorButton(DefaultButtonKind));
        }
        protected virtual ButtonPredefines DefaultButtonKind => ButtonPredefines.Ellipsis;
        public EditorButtonCollection Buttons { get; } = new EditorButtonCollection();
        public TextEditStyles TextEditStyle { get => textEditStyle; set { textEditStyle = value; OnPropertiesChanged(); } }
        public event ButtonPressedEventHandler ButtonClick, ButtonPressed;
        protected internal void RaiseButtonClick(object sender, ButtonPressedEventArgs e) => ButtonClick?.Invoke(sender, e);
        protected internal void RaiseButtonPressed(object sender, ButtonPressedEventArgs e) => ButtonPressed?.Invoke(sender, e);
        public override string EditorTypeName => "ButtonEdit";
        protected override BaseEdit CreateEditorCore() => new ButtonEdit();
        public override void Assign(RepositoryItem item)
        {
            base.Assign(item);
            if (item is RepositoryItemButtonEdit b)
            {
                textEditStyle = b.textEditStyle;
                Buttons.BeginUpdate(); Buttons.Clear(); foreach (var x in b.Buttons) Buttons.Add(x); Buttons.EndUpdate();
                ButtonClick = b.ButtonClick; ButtonPressed = b.ButtonPressed;
            }
        }
    }

    public class RepositoryItemPopupBase : RepositoryItemButtonEdit
    {
        protected override ButtonPredefines DefaultButtonKind => ButtonPredefines.Combo;
        public bool ImmediatePopup { get; set; }
        public bool PopupSizeable { get; set; }
        public bool ShowPopupShadow { get; set; }
        public Size PopupFormSize { get; set; }
        public Size PopupFormMinSize { get; set; }
        public event EventHandler Popup, QueryPopUp;
        public event CloseUpEventHandler CloseUp;
        public event ClosedEventHandler Closed;
        protected internal void RaisePopup(object sender) => Popup?.Invoke(sender, EventArgs.Empty);
        protected internal void RaiseQueryPopUp(object sender, CancelEventArgs e) => QueryPopUp?.Invoke(sender, e);
        protected internal void RaiseCloseUp(object sender, CloseUpEventArgs e) => CloseUp?.Invoke(sender, e);
        protected internal void RaiseClosed(object sender, ClosedEventArgs e) => Closed?.Invoke(sender, e);
        public override void Assign(RepositoryItem item)
        {
            base.Assign(item);
            if (item is RepositoryItemPopupBase p) { ImmediatePopup = p.ImmediatePopup; Popup = p.Popup; QueryPopUp = p.QueryPopUp; CloseUp = p.CloseUp; Closed = p.Closed; }
        }
    }

    public class RepositoryItemComboBox : RepositoryItemPopupBase
    {
        public RepositoryItemComboBox() { Items.CollectionChanged += (s, e) => OnPropertiesChanged(); }
        protected virtual ComboBoxItemCollection CreateItems() => new ComboBoxItemCollection();
        ComboBoxItemCollection items;
        public ComboBoxItemCollection Items => items ?? (items = CreateItems());
        public int DropDownRows { get; set; } = 7;
        public bool Sorted { get; set; }
        public bool HotTrackItems { get; set; } = true;
        public bool AutoComplete { get; set; } = true;
        public event EventHandler SelectedIndexChanged, SelectedValueChanged;
        protected internal void RaiseSelectedIndexChanged(object sender) { SelectedIndexChanged?.Invoke(sender, EventArgs.Empty); SelectedValueChanged?.Invoke(sender, EventArgs.Empty); }
        public override string EditorTypeName => "ComboBoxEdit";
        protected override BaseEdit CreateEditorCore() => new ComboBoxEdit();
        public override void Assign(RepositoryItem item)
        {
            base.Assign(item);
            if (item is RepositoryItemComboBox c)
            {
                Items.BeginUpdate(); Items.Clear(); foreach (var x in c.Items) Items.Add(x); Items.EndUpdate();
                SelectedIndexChanged = c.SelectedIndexChanged; SelectedValueChanged = c.SelectedValueChanged;
            }
        }
    }

    public class RepositoryItemImageComboBox : RepositoryItemComboBox
    {
        protected override ComboBoxItemCollection CreateItems() => new ImageComboBoxItemCollection();
        public new ImageComboBoxItemCollection Items => (ImageComboBoxItemCollection)base.Items;
        object smallImages, largeImages;
        public object SmallImages { get => smallImages; set { smallImages = value; OnPropertiesChanged(); } }
        public object LargeImages { get => largeImages; set { largeImages = value; OnPropertiesChanged(); } }
        public HorzAlignment GlyphAlignment { get; set; }
        public override string EditorTypeName => "ImageComboBoxEdit";
        protected override BaseEdit CreateEditorCore() => new ImageComboBoxEdit();
        public override string GetDisplayText(FormatInfo format, object editValue)
        {
            var i = Items.GetItem(editValue);
            return i != null ? i.Description : base.GetDisplayText(format, editValue);
        }
        public override void Assign(RepositoryItem item)
        {
            base.Assign(item);
            if (item is RepositoryItemImageComboBox c) { smallImages = c.smallImages; largeImages = c.largeImages; }
        }
        /// <summary>The image of an item, from SmallImages (ImageList or ImageCollection).</summary>
        internal Image GetImage(int index)
        {
            if (index < 0) return null;
            if (SmallImages is ImageList il) return index < il.Images.Count ? il.Images[index] : null;
            if (SmallImages is ImageCollection ic) return ic.Images[index];
            if (LargeImages is ImageList il2) return index < il2.Images.Count ? il2.Images[index] : null;
            if (LargeImages is ImageCollection ic2) return ic2.Images[index];
            return null;
        }
    }

    public class RepositoryItemCheckEdit : RepositoryItem
    {
        string caption = "";
        public string Caption { get => caption; set { caption = value ?? ""; OnPropertiesChanged(); } }
        public CheckStyles CheckStyle { get; set; }
        public StyleIndeterminate NullStyle { get; set; } = StyleIndeterminate.Grayed;
        public object ValueChecked { get; set; } = true;
        public object ValueUnchecked { get; set; } = false;
        public object ValueGrayed { get; set; }
        public bool AllowGrayed { get; set; }
        public HorzAlignment GlyphAlignment { get; set; }
        public int RadioGroupIndex { get; set; } = -1;
        public Image PictureChecked { get; set; }
        public Image PictureUnchecked { get; set; }
        public Image PictureGrayed { get; set; }
        public event EventHandler CheckedChanged, CheckStateChanged;
        public event QueryCheckStateByValueEventHandler QueryCheckStateByValue;
        protected internal void RaiseCheckedChanged(object sender) { CheckedChanged?.Invoke(sender, EventArgs.Empty); CheckStateChanged?.Invoke(sender, EventArgs.Empty); }
        public override string EditorTypeName => "CheckEdit";
        protected override BaseEdit CreateEditorCore() => new CheckEdit();
        /// <summary>The check state a value stands for (QueryCheckStateByValue first).</summary>
        public CheckState GetStateByValue(object value, object sender)
        {
            if (QueryCheckStateByValue != null)
            {
                var e = new QueryCheckStateByValueEventArgs(value);
                QueryCheckStateByValue(sender, e);
                if (e.Handled) return e.CheckState;
            }
            if (Same(value, ValueChecked)) return CheckState.Checked;
            if (Same(value, ValueUnchecked)) return CheckState.Unchecked;
            if (value is bool b) return b ? CheckState.Checked : CheckState.Unchecked;
            if (value == null || value is DBNull) return AllowGrayed ? CheckState.Indeterminate : CheckState.Unchecked;
            var s = value.ToString().Trim();
            if (s == "1" || s.Equals("true", StringComparison.OrdinalIgnoreCase) || s.Equals("Y", StringComparison.OrdinalIgnoreCase)) return CheckState.Checked;
            if (s == "0" || s.Equals("false", StringComparison.OrdinalIgnoreCase) || s.Equals("N", StringComparison.OrdinalIgnoreCase) || s == "") return CheckState.Unchecked;
            return AllowGrayed ? CheckState.Indeterminate : CheckState.Unchecked;
        }
        public object GetValueByState(CheckState state) => state == CheckState.Checked ? ValueChecked : state == CheckState.Unchecked ? ValueUnchecked : ValueGrayed;
        static bool Same(object a, object b) => Equals(a, b) || (a != null && b != null && !(a is DBNull) && a.ToString() == b.ToString());
        public override string GetDisplayText(FormatInfo format, object editValue) => GetStateByValue(editValue, this) == CheckState.Checked ? "Checked" : "Unchecked";
        public override void Assign(RepositoryItem item)
        {
            base.Assign(item);
            if (item is RepositoryItemCheckEdit c)
            {
                caption = c.caption; CheckStyle = c.CheckStyle; NullStyle = c.NullStyle; ValueChecked = c.ValueChecked; ValueUnchecked = c.ValueUnchecked; ValueGrayed = c.ValueGrayed; AllowGrayed = c.AllowGrayed;
                CheckedChanged = c.CheckedChanged; CheckStateChanged = c.CheckStateChanged; QueryCheckStateByValue = c.QueryCheckStateByValue;
            }
        }
    }

    public class RepositoryItemDateEdit : RepositoryItemPopupBase
    {
        public DateTime MinValue { get; set; } = DateTime.MinValue;
        public DateTime MaxValue { get; set; } = DateTime.MinValue;
        public DefaultBoolean ShowToday { get; set; }
        public bool ShowClear { get; set; } = true;
        public override string EditorTypeName => "DateEdit";
        protected override BaseEdit CreateEditorCore() => new DateEdit();
        public override string GetDisplayText(FormatInfo format, object editValue)
        {
            if (editValue is DateTime d && format.FormatType == FormatType.None) return d.ToShortDateString();
            return base.GetDisplayText(format, editValue);
        }
    }

    public class RepositoryItemSpinEdit : RepositoryItemButtonEdit
    {
        decimal min, max;
        protected override ButtonPredefines DefaultButtonKind => ButtonPredefines.SpinUp;
        public decimal MinValue { get => min; set { min = value; OnPropertiesChanged(); } }
        public decimal MaxValue { get => max; set { max = value; OnPropertiesChanged(); } }
        public decimal Increment { get; set; } = 1;
        public bool IsFloatValue { get; set; } = true;
        public override string EditorTypeName => "SpinEdit";
        protected override BaseEdit CreateEditorCore() => new SpinEdit();
        public override void Assign(RepositoryItem item)
        {
            base.Assign(item);
            if (item is RepositoryItemSpinEdit s) { min = s.min; max = s.max; Increment = s.Increment; IsFloatValue = s.IsFloatValue; }
        }
    }

    public class RepositoryItemTimeEdit : RepositoryItemDateEdit
    {
        public override string EditorTypeName => "TimeEdit";
        protected override BaseEdit CreateEditorCore() => new TimeEdit();
    }

    public class RepositoryItemLookUpEditBase : RepositoryItemComboBox
    {
        object dataSource; string displayMember = "", valueMember = "";
        public object DataSource { get => dataSource; set { dataSource = value; OnPropertiesChanged(); } }
        public string DisplayMember { get => displayMember; set { displayMember = value ?? ""; OnPropertiesChanged(); } }
        public string ValueMember { get => valueMember; set { valueMember = value ?? ""; OnPropertiesChanged(); } }
        public event ProcessNewValueEventHandler ProcessNewValue;
        protected internal bool RaiseProcessNewValue(object sender, ProcessNewValueEventArgs e) { ProcessNewValue?.Invoke(sender, e); return e.Handled; }

        /// <summary>The rows of the data source (DataTable, DataView, list) as a list.</summary>
        public System.Collections.IList GetRows()
        {
            object ds = dataSource;
            if (ds is System.Data.DataSet set && set.Tables.Count > 0) ds = set.Tables[0];
            if (ds is System.Data.DataTable t) return t.DefaultView;
            if (ds is IListSource ls) return ls.GetList();
            return ds as System.Collections.IList;
        }
        public object GetField(object row, string member)
        {
            if (row == null) return null;
            if (string.IsNullOrEmpty(member)) return row;
            if (row is System.Data.DataRowView rv) return rv.Row.Table.Columns.Contains(member) ? rv[member] : null;
            if (row is System.Data.DataRow dr) return dr.Table.Columns.Contains(member) ? dr[member] : null;
            var p = TypeDescriptor.GetProperties(row)[member];
            return p?.GetValue(row);
        }
        /// <summary>The row whose ValueMember equals the value, or null.</summary>
        public object GetRowByValue(object value)
        {
            var rows = GetRows();
            if (rows == null || value == null || value is DBNull) return null;
            foreach (var r in rows)
            {
                var v = GetField(r, valueMember);
                if (Equals(v, value) || (v != null && v.ToString() == value.ToString())) return r;
            }
            return null;
        }
        public object GetDisplayValueByKeyValue(object keyValue) => GetField(GetRowByValue(keyValue), displayMember);
        public object GetDataSourceValue(string fieldName, int rowIndex)
        {
            var rows = GetRows();
            return rows != null && rowIndex >= 0 && rowIndex < rows.Count ? GetField(rows[rowIndex], fieldName) : null;
        }
        public override string GetDisplayText(FormatInfo format, object editValue)
        {
            var d = GetDisplayValueByKeyValue(editValue);
            return d != null ? d.ToString() : base.GetDisplayText(format, editValue);
        }
    }

    public class RepositoryItemLookUpEdit : RepositoryItemLookUpEditBase
    {
        public RepositoryItemLookUpEdit() { Columns.CollectionChanged += (s, e) => OnPropertiesChanged(); }
        public LookUpColumnInfoCollection Columns { get; } = new LookUpColumnInfoCollection();
        public bool ShowHeader { get; set; } = true;
        public bool ShowFooter { get; set; } = true;
        public bool ShowLines { get; set; } = true;
        public int DropDownRows { get; set; } = 7;
        public int PopupWidth { get; set; }
        public int AutoSearchColumnIndex { get; set; }
        public SearchMode SearchMode { get; set; } = SearchMode.AutoComplete;
        /// <summary>
        /// BestFit has an empty body in this stub and changes no column widths, unlike DevExpress,
        /// which sizes the dropdown's columns to fit their content.
        /// </summary>
        public void BestFit() { }
        public override string EditorTypeName => "LookUpEdit";
        protected override BaseEdit CreateEditorCore() => new LookUpEdit();
        public override void Assign(RepositoryItem item)
        {
            base.Assign(item);
            if (item is RepositoryItemLookUpEdit l)
            {
                DataSource = l.DataSource; DisplayMember = l.DisplayMember; ValueMember = l.ValueMember;
                Columns.BeginUpdate(); Columns.Clear(); foreach (var c in l.Columns) Columns.Add(c); Columns.EndUpdate();
            }
        }
    }

    public class RepositoryItemMemoEdit : RepositoryItemTextEdit
    {
        public ScrollBars ScrollBars { get; set; } = ScrollBars.Vertical;
        public bool WordWrap { get; set; } = true;
        public bool AcceptsReturn { get; set; } = true;
        public bool AcceptsTab { get; set; }
        public int LinesCount { get; set; }
        public override string EditorTypeName => "MemoEdit";
        protected override BaseEdit CreateEditorCore() => new MemoEdit();
    }

    public class RepositoryItemPictureEdit : RepositoryItem
    {
        PictureSizeMode sizeMode;
        public PictureSizeMode SizeMode { get => sizeMode; set { sizeMode = value; OnPropertiesChanged(); } }
        public bool ShowMenu { get; set; } = true;
        public ContentAlignment PictureAlignment { get; set; } = ContentAlignment.MiddleCenter;
        public override string EditorTypeName => "PictureEdit";
        protected override BaseEdit CreateEditorCore() => new PictureEdit();
        public override void Assign(RepositoryItem item) { base.Assign(item); if (item is RepositoryItemPictureEdit p) sizeMode = p.sizeMode; }
    }

    public class RepositoryItemPopupContainerEdit : RepositoryItemPopupBase
    {
        public PopupContainerControl PopupControl { get; set; }
        public bool ShowPopupCloseButton { get; set; } = true;
        public bool CloseOnOuterMouseClick { get; set; } = true;
        public bool CloseOnLostFocus { get; set; } = true;
        public override string EditorTypeName => "PopupContainerEdit";
        protected override BaseEdit CreateEditorCore() => new PopupContainerEdit();
        public override void Assign(RepositoryItem item) { base.Assign(item); if (item is RepositoryItemPopupContainerEdit p) PopupControl = p.PopupControl; }
    }

    public class RepositoryItemHyperLinkEdit : RepositoryItemButtonEdit
    {
        public RepositoryItemHyperLinkEdit() { Buttons.Clear(); }
        public string Caption { get; set; } = "";
        public Color LinkColor { get; set; } = Color.Blue;
        public bool SingleClick { get; set; }
        public event OpenLinkEventHandler OpenLink;
        protected internal bool RaiseOpenLink(object sender, OpenLinkEventArgs e) { OpenLink?.Invoke(sender, e); return e.Handled; }
        public override string EditorTypeName => "HyperLinkEdit";
        protected override BaseEdit CreateEditorCore() => new HyperLinkEdit();
        public override void Assign(RepositoryItem item) { base.Assign(item); if (item is RepositoryItemHyperLinkEdit h) { OpenLink = h.OpenLink; Caption = h.Caption; } }
    }

    public class RepositoryItemRadioGroup : RepositoryItem
    {
        public RepositoryItemRadioGroup() { Items.CollectionChanged += (s, e) => OnPropertiesChanged(); }
        public RadioGroupItemCollection Items { get; } = new RadioGroupItemCollection();
        public int Columns { get; set; }
        public HorzAlignment GlyphAlignment { get; set; }
        public event EventHandler SelectedIndexChanged;
        protected internal void RaiseSelectedIndexChanged(object sender) => SelectedIndexChanged?.Invoke(sender, EventArgs.Empty);
        public override string EditorTypeName => "RadioGroup";
        protected override BaseEdit CreateEditorCore() => new RadioGroup();
    }

    public class RepositoryItemProgressBar : RepositoryItem
    {
        int min, max = 100, step = 10;
        public int Minimum { get => min; set { min = value; OnPropertiesChanged(); } }
        public int Maximum { get => max; set { max = value; OnPropertiesChanged(); } }
        public int Step { get => step; set { step = value; OnPropertiesChanged(); } }
        public Color StartColor { get; set; }
        public Color EndColor { get; set; }
        public bool ShowTitle { get; set; }
        public bool PercentView { get; set; } = true;
        public override string EditorTypeName => "ProgressBarControl";
        protected override BaseEdit CreateEditorCore() => new ProgressBarControl();
    }

    public class RepositoryItemCollection : System.Collections.ObjectModel.Collection<RepositoryItem>
    {
        public void AddRange(RepositoryItem[] items) { foreach (var i in items) Add(i); }
        public RepositoryItem this[string name] { get { foreach (var i in this) if (i.Name == name) return i; return null; } }
    }

    public class PersistentRepository : Component
    {
        public PersistentRepository() { }
        public PersistentRepository(IContainer container) { container?.Add(this); }
        public RepositoryItemCollection Items { get; } = new RepositoryItemCollection();
    }
}

namespace DevExpress.XtraEditors.Mask
{
    public enum MaskType { None, DateTime, DateTimeAdvancingCaret, Numeric, RegEx, Regular, Simple, Custom }
    public enum AutoCompleteType { Default, None, Strong, Optimistic }

    public class MaskProperties
    {
        public string EditMask { get; set; } = "";
        public MaskType MaskType { get; set; }
        public AutoCompleteType AutoComplete { get; set; }
        public bool UseMaskAsDisplayFormat { get; set; }
        public bool IgnoreMaskBlank { get; set; } = true;
        public bool SaveLiteral { get; set; } = true;
        public bool ShowPlaceHolders { get; set; } = true;
        public char PlaceHolder { get; set; } = '_';
        public bool BeepOnError { get; set; }
    }
}
