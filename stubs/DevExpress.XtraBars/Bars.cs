// Stand-in for DevExpress.XtraBars (BarManager, Bar, bar items and links, PopupMenu): the bars become
// a MenuStrip (main menu), ToolStrips (toolbars) and a StatusStrip (status bar) inside the form's
// BarDockControls, PopupMenu a ContextMenuStrip; clicking an item raises its ItemClick.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraBars
{
    public enum BarItemVisibility { Always, Never, OnlyInCustomizing, OnlyInRuntime }
    public enum BarItemPaintStyle { Standard, Caption, CaptionInMenu, CaptionGlyph }
    [Flags] public enum BarLinkUserDefines { None = 0, Caption = 1, Glyph = 2, PaintStyle = 4, Width = 8, Visible = 16 }
    public enum BarDockStyle { None, Left, Top, Right, Bottom, Standalone }
    [Flags] public enum BarCanDockStyle { Floating = 1, Left = 2, Top = 4, Right = 8, Bottom = 16, Standalone = 32, All = 63 }
    public enum BarButtonStyle { Default, Check, DropDown, CheckDropDown }
    public enum BarStaticItemSize { None, Content, Spring }

    public class BarShortcut
    {
        public BarShortcut() { }
        public BarShortcut(Keys key) { Key = key; }
        public Keys Key { get; set; }
    }

    public class ItemClickEventArgs : EventArgs
    {
        public ItemClickEventArgs(BarItem item, BarItemLink link) { Item = item; Link = link; }
        public BarItem Item { get; }
        public BarItemLink Link { get; }
    }
    public delegate void ItemClickEventHandler(object sender, ItemClickEventArgs e);

    /// <summary>Where a link is shown: a drop-down menu, the main menu row, a toolbar or the status bar.</summary>
    internal enum Place { Menu, MainMenu, Toolbar, Status }

    /// <summary>Something holding item links (a bar, a sub menu, a popup menu).</summary>
    public interface ILinksOwner
    {
        BarManager Manager { get; }
        void LinksChanged();
    }

    // ---------------- items ----------------

    public class BarItem : Component
    {
        string caption = "", hint;
        bool enabled = true;
        BarItemVisibility visibility = BarItemVisibility.Always;
        Image glyph;
        int imageIndex = -1;
        Font ownFont;
        bool useOwnFont;
        internal readonly List<ToolStripItem> ui = new List<ToolStripItem>();

        public BarManager Manager { get; set; }
        public int Id { get; set; }
        public string Name { get; set; } = "";
        public object Tag { get; set; }
        public string Description { get; set; }
        public BarShortcut ItemShortcut { get; set; }
        public BorderStyles Border { get; set; }
        public Size MinSize { get; set; }
        public int Width { get; set; }
        public string Caption { get => caption; set { caption = value ?? ""; Refresh(); } }
        public string Hint { get => hint; set { hint = value; Refresh(); } }
        public bool Enabled { get => enabled; set { enabled = value; Refresh(); } }
        public BarItemVisibility Visibility { get => visibility; set { visibility = value; Refresh(); } }
        public Image Glyph { get => glyph; set { glyph = value; Refresh(); } }
        public int ImageIndex { get => imageIndex; set { imageIndex = value; Refresh(); } }
        public Font OwnFont { get => ownFont; set { ownFont = value; Refresh(); } }
        public bool UseOwnFont { get => useOwnFont; set { useOwnFont = value; Refresh(); } }
        public List<BarItemLink> Links { get; } = new List<BarItemLink>();

        public event ItemClickEventHandler ItemClick;
        public event ItemClickEventHandler ItemPress;

        public void PerformClick() => OnClick(null);

        internal virtual void OnClick(BarItemLink link)
        {
            var e = new ItemClickEventArgs(this, link);
            ItemPress?.Invoke(this, e);
            ItemClick?.Invoke(this, e);
            Manager?.RaiseItemClick(e);
        }

        internal Image CurrentImage
        {
            get
            {
                if (glyph != null) return glyph;
                if (imageIndex < 0) return null;
                object images = Manager?.Images;
                if (images is ImageList il) return imageIndex < il.Images.Count ? il.Images[imageIndex] : null;
                if (images is DevExpress.Utils.ImageCollection ic) return imageIndex < ic.Images.Count ? ic.Images[imageIndex] : null;
                return null;
            }
        }

        /// <summary>Makes the WinForms item that shows one link of this item.</summary>
        internal virtual ToolStripItem CreateUi(BarItemLink link, Place place)
        {
            ToolStripItem t;
            if (place == Place.Menu || place == Place.MainMenu)
            {
                var mi = new ToolStripMenuItem();
                // Only menu and main-menu links receive the shortcut, so an item linked only on a
                // toolbar has none here; in DevExpress the bar manager handles an item's shortcut
                // from any of its links.
                if (ItemShortcut != null && ItemShortcut.Key != Keys.None) mi.ShortcutKeys = ItemShortcut.Key;
                t = mi;
            }
            else t = new ToolStripButton();
            t.Click += (s, e) => OnClick(link);
            return t;
        }

        internal ToolStripItem MakeUi(BarItemLink link, Place place)
        {
            var t = CreateUi(link, place);
            t.Tag = link;
            t.Name = Name;
            ui.Add(t);
            Apply(t);
            return t;
        }

        internal void Refresh() { foreach (var t in ui.ToArray()) Apply(t); }

        internal virtual void Apply(ToolStripItem t)
        {
            var link = t.Tag as BarItemLink;
            t.Text = link != null && link.UserCaption != null ? link.UserCaption : caption;
            var img = CurrentImage;
            // Missing art is a blank placeholder: the item shows its caption (else its hint, else its name) instead, so it can be seen.
            if (img != null && DevExpress.XtraEditors.Placeholder.IsBlank(img)) { img = null; if (t.Text == "") t.Text = string.IsNullOrEmpty(hint) ? Name : hint; }
            t.Enabled = enabled;
            // Only Never hides an item here, so OnlyInCustomizing items are shown all the time; in
            // DevExpress they appear only in customization mode, which this stub does not have.
            t.Available = visibility != BarItemVisibility.Never && (link == null || link.Visible);
            t.ToolTipText = string.IsNullOrEmpty(hint) ? null : hint;
            if (useOwnFont && ownFont != null) t.Font = ownFont;
            t.Image = img;
            bool inMenu = t is ToolStripMenuItem;
            if (!inMenu && !(t is ToolStripLabel))
            {
                var ps = link?.PaintStyle ?? BarItemPaintStyle.Standard;
                if (img == null) t.DisplayStyle = ToolStripItemDisplayStyle.Text;
                else if (ps == BarItemPaintStyle.CaptionGlyph || (this is BarLargeButtonItem && t.Text != ""))
                    t.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText;
                else t.DisplayStyle = ToolStripItemDisplayStyle.Image;
            }
        }

        internal void Forget(ToolStripItem t) => ui.Remove(t);
    }

    public class BarButtonItem : BarItem
    {
        public BarButtonItem() { }
        public BarButtonItem(BarManager manager, string caption) { Caption = caption; manager?.Items.Add(this); }
        public BarButtonStyle ButtonStyle { get; set; }
        public PopupMenu DropDownControl { get; set; }

        internal override ToolStripItem CreateUi(BarItemLink link, Place place)
        {
            // Only DropDown with a DropDownControl, outside a menu, becomes a split button. Check
            // and CheckDropDown give a plain button that never toggles, unlike DevExpress, where
            // those styles make the button stay pressed.
            if (ButtonStyle == BarButtonStyle.DropDown && DropDownControl != null && place != Place.Menu && place != Place.MainMenu)
            {
                var sb = new ToolStripSplitButton();
                sb.ButtonClick += (s, e) => OnClick(link);
                sb.DropDownItems.Add(new ToolStripMenuItem(" "));
                sb.DropDownOpening += (s, e) => DropDownControl.Fill(sb.DropDownItems);
                return sb;
            }
            return base.CreateUi(link, place);
        }
    }

    public class BarLargeButtonItem : BarButtonItem { }

    public class BarCheckItem : BarItem
    {
        bool isChecked;
        public bool Checked
        {
            get => isChecked;
            set
            {
                if (isChecked == value) return;
                isChecked = value;
                Refresh();
                CheckedChanged?.Invoke(this, new ItemClickEventArgs(this, null));
            }
        }
        public event ItemClickEventHandler CheckedChanged;

        internal override void OnClick(BarItemLink link)
        {
            Checked = !Checked;
            base.OnClick(link);
        }

        internal override void Apply(ToolStripItem t)
        {
            base.Apply(t);
            if (t is ToolStripMenuItem mi) mi.Checked = isChecked;
            else if (t is ToolStripButton b) b.Checked = isChecked;
        }
    }

    public class BarStaticItem : BarItem
    {
        public StringAlignment TextAlignment { get; set; }
        public BarStaticItemSize AutoSize { get; set; } = BarStaticItemSize.Content;

        internal override ToolStripItem CreateUi(BarItemLink link, Place place)
        {
            if (place == Place.Menu) return base.CreateUi(link, place);
            ToolStripLabel l = place == Place.Status ? new ToolStripStatusLabel { Spring = AutoSize == BarStaticItemSize.Spring } : new ToolStripLabel();
            l.TextAlign = TextAlignment == StringAlignment.Near ? ContentAlignment.MiddleLeft
                : TextAlignment == StringAlignment.Far ? ContentAlignment.MiddleRight : ContentAlignment.MiddleCenter;
            if (AutoSize == BarStaticItemSize.None && Width > 0) { l.AutoSize = false; l.Width = Width; }
            l.Click += (s, e) => OnClick(link);
            return l;
        }
    }

    /// <summary>An editor on a bar: a text box holding EditValue (its caption in a menu).</summary>
    public class BarEditItem : BarItem
    {
        object editValue;
        public RepositoryItem Edit { get; set; }
        public object EditValue { get => editValue; set { editValue = value; Refresh(); } }
        public event EventHandler EditValueChanged;

        /// <summary>
        /// Edit is stored but never read, so every BarEditItem is a plain text box here, whereas
        /// DevExpress builds the editor its repository item describes, such as a combo box or a
        /// check box.
        /// </summary>
        internal override ToolStripItem CreateUi(BarItemLink link, Place place)
        {
            if (place == Place.Menu) return base.CreateUi(link, place);
            var tb = new ToolStripTextBox();
            int w = link?.Width > 0 ? link.Width : Width > 0 ? Width : 100;
            tb.Size = new Size(w, tb.Height);
            tb.TextChanged += (s, e) =>
            {
                if (tb.Text == Convert.ToString(editValue)) return;
                editValue = tb.Text;
                EditValueChanged?.Invoke(this, EventArgs.Empty);
            };
            tb.Click += (s, e) => OnClick(link);
            return tb;
        }

        internal override void Apply(ToolStripItem t)
        {
            if (!(t is ToolStripTextBox)) { base.Apply(t); return; }
            t.Enabled = Enabled;
            t.Available = Visibility != BarItemVisibility.Never && ((t.Tag as BarItemLink)?.Visible ?? true);
            t.ToolTipText = Hint;
            string text = Convert.ToString(editValue);
            if (t.Text != text) t.Text = text;
        }
    }

    /// <summary>An item holding links of its own: a sub menu.</summary>
    public class BarSubItem : BarItem, ILinksOwner
    {
        public BarSubItem()
        {
            ItemLinks = new BarItemLinkCollection(this);
            LinksPersistInfo = new LinksInfo(this);
        }
        public BarItemLinkCollection ItemLinks { get; }
        public LinksInfo LinksPersistInfo { get; }
        public event EventHandler Popup;

        BarManager ILinksOwner.Manager => Manager;
        public BarItemLink AddItem(BarItem item) => ItemLinks.Add(item);
        public void AddItems(BarItem[] items) { foreach (var i in items) ItemLinks.Add(i); }

        void ILinksOwner.LinksChanged()
        {
            foreach (var t in ui.ToArray())
                if (t is ToolStripDropDownItem dd) Fill(dd);
        }

        internal override ToolStripItem CreateUi(BarItemLink link, Place place)
        {
            ToolStripDropDownItem dd = place == Place.Menu || place == Place.MainMenu
                ? (ToolStripDropDownItem)new ToolStripMenuItem() : new ToolStripDropDownButton();
            dd.DropDownOpening += (s, e) =>
            {
                Popup?.Invoke(this, EventArgs.Empty);
                Fill(dd);
            };
            return dd;
        }

        internal virtual void Fill(ToolStripDropDownItem dd)
        {
            BarManager.Build(dd.DropDownItems, ItemLinks, Place.Menu);
            if (dd.DropDownItems.Count == 0) dd.DropDownItems.Add(new ToolStripMenuItem("(empty)") { Enabled = false });
        }

        internal override void Apply(ToolStripItem t)
        {
            base.Apply(t);
            if (t is ToolStripDropDownItem dd && dd.DropDownItems.Count == 0) Fill(dd);
        }
    }

    /// <summary>
    /// This stub treats a link container as an ordinary sub menu, unlike DevExpress, which shows
    /// the container's links inline in the bar or menu that holds it.
    /// </summary>
    public class BarLinkContainerItem : BarSubItem { }

    /// <summary>The list of the form's MDI children, as a sub menu that activates the picked one.</summary>
    public class BarMdiChildrenListItem : BarSubItem
    {
        internal override void Fill(ToolStripDropDownItem dd)
        {
            ClearItems(dd.DropDownItems);
            var form = Manager?.Form as Form;
            if (form != null && form.IsMdiContainer)
                foreach (var f in form.MdiChildren)
                {
                    var mi = new ToolStripMenuItem(f.Text) { Checked = f == form.ActiveMdiChild };
                    mi.Click += (s, e) => f.Activate();
                    dd.DropDownItems.Add(mi);
                }
            if (dd.DropDownItems.Count == 0) dd.DropDownItems.Add(new ToolStripMenuItem("(none)") { Enabled = false });
        }

        internal static void ClearItems(ToolStripItemCollection items) => BarManager.Clear(items);
    }

    // ---------------- links ----------------

    public class BarItemLink
    {
        internal BarItemLink(BarItem item, ILinksOwner owner) { Item = item; Owner = owner; }
        public BarItem Item { get; }
        public ILinksOwner Owner { get; }
        public bool BeginGroup { get; set; }
        public bool Visible { get; set; } = true;
        public int Width { get; set; }
        public BarItemPaintStyle PaintStyle { get; set; }
        internal string UserCaption;
        public string Caption { get => UserCaption ?? Item.Caption; set => UserCaption = value; }
    }

    public class BarItemLinkCollection : IEnumerable
    {
        readonly List<BarItemLink> list = new List<BarItemLink>();
        readonly ILinksOwner owner;
        internal BarItemLinkCollection(ILinksOwner owner) { this.owner = owner; }

        public int Count => list.Count;
        public BarItemLink this[int index] => list[index];
        public IEnumerator GetEnumerator() => list.ToList().GetEnumerator();
        public BarItemLink Add(BarItem item) => Add(item, false);
        public BarItemLink Add(BarItem item, bool beginGroup)
        {
            var link = new BarItemLink(item, owner) { BeginGroup = beginGroup };
            if (item.Manager == null) item.Manager = owner.Manager;
            list.Add(link);
            item.Links.Add(link);
            owner.LinksChanged();
            return link;
        }
        public void Remove(BarItemLink link)
        {
            if (list.Remove(link)) { link.Item.Links.Remove(link); owner.LinksChanged(); }
        }
        public void Clear()
        {
            foreach (var l in list) l.Item.Links.Remove(l);
            list.Clear();
            owner.LinksChanged();
        }
    }

    public class LinkPersistInfo
    {
        public LinkPersistInfo() { }
        public LinkPersistInfo(BarItem item) { Item = item; }
        public LinkPersistInfo(BarItem item, bool beginGroup) { Item = item; BeginGroup = beginGroup; }
        public LinkPersistInfo(BarLinkUserDefines userDefine, BarItem item, string caption) { UserDefine = userDefine; Item = item; Caption = caption; }
        public LinkPersistInfo(BarLinkUserDefines userDefine, BarItem item, BarItemPaintStyle paintStyle) { UserDefine = userDefine; Item = item; PaintStyle = paintStyle; }
        public LinkPersistInfo(BarLinkUserDefines userDefine, bool visible, BarItem item, bool beginGroup)
        { UserDefine = userDefine; Visible = visible; Item = item; BeginGroup = beginGroup; }
        public LinkPersistInfo(BarLinkUserDefines userDefine, BarItem item, string caption, bool beginGroup, bool visible, bool mostRecentlyUsed, int width)
        { UserDefine = userDefine; Item = item; Caption = caption; BeginGroup = beginGroup; Visible = visible; MostRecentlyUsed = mostRecentlyUsed; Width = width; }
        public LinkPersistInfo(BarLinkUserDefines userDefine, BarItem item, string caption, bool beginGroup, bool visible, bool mostRecentlyUsed, int width, Image glyph, BarItemPaintStyle paintStyle)
            : this(userDefine, item, caption, beginGroup, visible, mostRecentlyUsed, width) { Glyph = glyph; PaintStyle = paintStyle; }

        public BarLinkUserDefines UserDefine { get; set; }
        public BarItem Item { get; set; }
        public bool BeginGroup { get; set; }
        public string Caption { get; set; }
        public bool Visible { get; set; } = true;
        public bool MostRecentlyUsed { get; set; } = true;
        public int Width { get; set; }
        public Image Glyph { get; set; }
        public BarItemPaintStyle PaintStyle { get; set; }
    }

    /// <summary>A LinksPersistInfo list: each added entry becomes a link of the owner at once.</summary>
    public class LinksInfo : List<LinkPersistInfo>
    {
        readonly ILinksOwner owner;
        internal LinksInfo(ILinksOwner owner) { this.owner = owner; }
        BarItemLinkCollection Links => owner is Bar b ? b.ItemLinks : owner is BarSubItem s ? s.ItemLinks : ((PopupMenu)owner).ItemLinks;

        public new void Add(LinkPersistInfo info)
        {
            base.Add(info);
            if (info?.Item == null) return;
            var link = Links.Add(info.Item, info.BeginGroup);
            if ((info.UserDefine & BarLinkUserDefines.Caption) != 0) link.UserCaption = info.Caption;
            if ((info.UserDefine & BarLinkUserDefines.PaintStyle) != 0) link.PaintStyle = info.PaintStyle;
            if ((info.UserDefine & BarLinkUserDefines.Width) != 0) link.Width = info.Width;
            if ((info.UserDefine & BarLinkUserDefines.Visible) != 0) link.Visible = info.Visible;
        }
        public new void AddRange(IEnumerable<LinkPersistInfo> infos) { foreach (var i in infos) Add(i); }
    }

    // ---------------- bars ----------------

    public class BarOptions
    {
        public bool AllowQuickCustomization { get; set; } = true;
        public bool DrawDragBorder { get; set; } = true;
        public bool UseWholeRow { get; set; }
        public bool MultiLine { get; set; }
        public bool AllowRename { get; set; }
        /// <summary>
        /// Of these options only Hidden is read. MultiLine and UseWholeRow, which wrap a bar's
        /// items and stretch the bar across its row in DevExpress, change nothing here.
        /// </summary>
        public bool Hidden { get; set; }
        public bool RotateWhenVertical { get; set; } = true;
        public bool DisableCustomization { get; set; }
    }

    public class Bar : Component, ILinksOwner
    {
        bool visible = true;
        internal ToolStrip strip;

        public Bar()
        {
            ItemLinks = new BarItemLinkCollection(this);
            LinksPersistInfo = new LinksInfo(this);
        }
        public Bar(BarManager manager) : this() { manager?.Bars.Add(this); }
        public Bar(BarManager manager, string name) : this(manager) { BarName = name; Text = name; }

        public BarManager Manager { get; internal set; }
        public string BarName { get; set; } = "";
        public string Text { get; set; } = "";
        public int DockCol { get; set; }
        public int DockRow { get; set; }
        public BarDockStyle DockStyle { get; set; } = BarDockStyle.Top;
        public BarCanDockStyle CanDockStyle { get; set; } = BarCanDockStyle.All;
        public int Offset { get; set; }
        public Point FloatLocation { get; set; }
        public Size FloatSize { get; set; }
        public int BarItemHorzIndent { get; set; }
        public BarOptions OptionsBar { get; } = new BarOptions();
        public DevExpress.Utils.AppearanceObject Appearance { get; } = new DevExpress.Utils.AppearanceObject();
        public BarItemLinkCollection ItemLinks { get; }
        public LinksInfo LinksPersistInfo { get; }
        public event EventHandler VisibleChanged;

        public bool Visible
        {
            get => visible;
            set
            {
                if (visible == value) return;
                visible = value;
                if (strip != null)
                {
                    strip.Visible = value && !OptionsBar.Hidden;
                    (strip.Parent as BarDockControl)?.UpdateSize();
                }
                VisibleChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        public BarItemLink AddItem(BarItem item) => ItemLinks.Add(item);
        public void AddItems(BarItem[] items) { foreach (var i in items) ItemLinks.Add(i); }

        void ILinksOwner.LinksChanged()
        {
            if (strip != null) BarManager.Build(strip.Items, ItemLinks, PlaceOnBar);
        }

        internal Place PlaceOnBar => Manager != null && Manager.MainMenu == this ? Place.MainMenu
            : Manager != null && Manager.StatusBar == this ? Place.Status : Place.Toolbar;

        internal ToolStrip CreateStrip()
        {
            var place = PlaceOnBar;
            strip = place == Place.MainMenu ? new MenuStrip() : place == Place.Status ? new StatusStrip() : new ToolStrip();
            strip.Name = BarName;
            strip.Text = Text;
            strip.GripStyle = ToolStripGripStyle.Hidden;
            if (DockStyle == BarDockStyle.Left || DockStyle == BarDockStyle.Right) strip.LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow;
            if (Appearance.Options.UseBackColor && !Appearance.BackColor.IsEmpty) strip.BackColor = Appearance.BackColor;
            BarManager.Build(strip.Items, ItemLinks, place);
            strip.Visible = visible && !OptionsBar.Hidden;
            return strip;
        }
    }

    public class Bars : List<Bar>
    {
        readonly BarManager manager;
        internal Bars(BarManager manager) { this.manager = manager; }
        public new void Add(Bar bar) { bar.Manager = manager; base.Add(bar); manager.BarAdded(bar); }
        public new void AddRange(IEnumerable<Bar> bars) { foreach (var b in bars) Add(b); }
        /// <summary>The bar with this BarName (null when there is none).</summary>
        public Bar this[string name] => this.FirstOrDefault(b => string.Equals(b.BarName, name, StringComparison.OrdinalIgnoreCase));
    }

    public class BarItems : List<BarItem>
    {
        readonly BarManager manager;
        internal BarItems(BarManager manager) { this.manager = manager; }
        public new void Add(BarItem item) { item.Manager = manager; if (!Contains(item)) base.Add(item); }
        public new void AddRange(IEnumerable<BarItem> items) { foreach (var i in items) Add(i); }
        public BarItem this[string name] => this.FirstOrDefault(i => i.Name == name);
    }

    /// <summary>The area along one side of the form that holds the bars docked there.</summary>
    public class BarDockControl : Panel
    {
        public BarDockControl() { TabStop = false; }
        public BarManager Manager { get; set; }

        /// <summary>Fits the area to its visible bars.</summary>
        internal void UpdateSize()
        {
            bool vertical = Dock == DockStyle.Left || Dock == DockStyle.Right;
            int size = 0;
            foreach (Control c in Controls) if (c.Visible) size += vertical ? c.Width : c.Height;
            if (vertical) Width = size; else Height = size;
        }
    }

    public class BarManager : Component, ISupportInitialize
    {
        Control form;
        bool built, initializing;

        public BarManager()
        {
            Bars = new Bars(this);
            Items = new BarItems(this);
        }
        public BarManager(IContainer container) : this() { container?.Add(this); }

        public Bars Bars { get; }
        public BarItems Items { get; }
        public List<BarDockControl> DockControls { get; } = new List<BarDockControl>();
        public List<RepositoryItem> RepositoryItems { get; } = new List<RepositoryItem>();
        public object Images { get; set; }
        public object LargeImages { get; set; }
        public object DockManager { get; set; }
        public Bar MainMenu { get; set; }
        public Bar StatusBar { get; set; }
        public int MaxItemId { get; set; }
        /// <summary>
        /// The customization flags are only stored, because the stub offers no customization; in
        /// DevExpress they let the user rearrange bars and items at run time.
        /// </summary>
        public bool AllowCustomization { get; set; } = true;
        public bool AllowMoveBarOnToolbar { get; set; } = true;
        public bool AllowQuickCustomization { get; set; } = true;
        public event ItemClickEventHandler ItemClick;

        public Control Form
        {
            get => form;
            set
            {
                form = value;
                if (form != null) form.HandleCreated += (s, e) => EnsureBuilt();
            }
        }

        internal void RaiseItemClick(ItemClickEventArgs e) => ItemClick?.Invoke(this, e);

        public void BeginInit() { initializing = true; }
        public void EndInit() { initializing = false; EnsureBuilt(); }

        internal void BarAdded(Bar bar)
        {
            if (built && !initializing) PlaceBar(bar);
        }

        void EnsureBuilt()
        {
            if (built || form == null) return;
            built = true;
            // Dock controls the form leaves undocked take their sides from their order (the designer adds Top, Bottom, Left, Right).
            var sides = new[] { DockStyle.Top, DockStyle.Bottom, DockStyle.Left, DockStyle.Right };
            for (int i = 0; i < Math.Min(4, DockControls.Count); i++)
                if (DockControls[i].Dock == DockStyle.None) { DockControls[i].Dock = sides[i]; DockControls[i].UpdateSize(); }
            foreach (var bar in Bars.OrderByDescending(b => b.DockRow).ThenByDescending(b => b.DockCol)) PlaceBar(bar);
        }

        /// <summary>Puts a bar's strip into the dock control on its side (rows added last come first).</summary>
        void PlaceBar(Bar bar)
        {
            var strip = bar.CreateStrip();
            // None and Standalone both land at the top here, and FloatLocation and FloatSize are
            // never read; in DevExpress a bar with DockStyle None floats.
            var side = bar.DockStyle == BarDockStyle.Bottom ? DockStyle.Bottom : bar.DockStyle == BarDockStyle.Left ? DockStyle.Left
                : bar.DockStyle == BarDockStyle.Right ? DockStyle.Right : DockStyle.Top;
            var dc = DockControls.FirstOrDefault(d => d.Dock == side);
            strip.Dock = side == DockStyle.Bottom ? DockStyle.Top : side;
            if (strip is MenuStrip ms && form is Form f && f.MainMenuStrip == null) f.MainMenuStrip = ms;
            if (dc == null)
            {
                strip.Dock = side;
                form.Controls.Add(strip);
                return;
            }
            dc.Controls.Add(strip);
            strip.SizeChanged += (s, e) => dc.UpdateSize();
            strip.VisibleChanged += (s, e) => dc.UpdateSize();
            dc.UpdateSize();
        }

        /// <summary>Replaces the WinForms items in a strip or drop-down by those for the links.</summary>
        internal static void Build(ToolStripItemCollection items, BarItemLinkCollection links, Place place)
        {
            Clear(items);
            var made = new List<ToolStripItem>();
            foreach (BarItemLink link in links)
            {
                if (link.BeginGroup && made.Count > 0) made.Add(new ToolStripSeparator());
                made.Add(link.Item.MakeUi(link, place));
            }
            items.AddRange(made.ToArray());
        }

        internal static void Clear(ToolStripItemCollection items)
        {
            foreach (ToolStripItem t in items.Cast<ToolStripItem>().ToArray())
            {
                if (t is ToolStripDropDownItem dd) Clear(dd.DropDownItems);
                (t.Tag as BarItemLink)?.Item.Forget(t);
            }
            items.Clear();
        }
    }

    /// <summary>A context menu made of item links.</summary>
    public class PopupMenu : Component, ILinksOwner, ISupportInitialize
    {
        ContextMenuStrip menu;

        public PopupMenu()
        {
            ItemLinks = new BarItemLinkCollection(this);
            LinksPersistInfo = new LinksInfo(this);
        }
        public PopupMenu(IContainer container) : this() { container?.Add(this); }
        public PopupMenu(BarManager manager) : this() { Manager = manager; }

        public BarManager Manager { get; set; }
        public string Name { get; set; }
        public BarItemLinkCollection ItemLinks { get; }
        public LinksInfo LinksPersistInfo { get; }
        public event CancelEventHandler BeforePopup;
        public event EventHandler CloseUp;

        public BarItemLink AddItem(BarItem item) => ItemLinks.Add(item);
        public void AddItems(BarItem[] items) { foreach (var i in items) ItemLinks.Add(i); }
        void ILinksOwner.LinksChanged() { }

        internal void Fill(ToolStripItemCollection items) => BarManager.Build(items, ItemLinks, Place.Menu);

        /// <summary>Shows the menu at a point in screen coordinates.</summary>
        public void ShowPopup(Point screenPoint)
        {
            var e = new CancelEventArgs();
            BeforePopup?.Invoke(this, e);
            if (e.Cancel) return;
            if (menu == null)
            {
                menu = new ContextMenuStrip();
                menu.Closed += (s, a) => CloseUp?.Invoke(this, EventArgs.Empty);
            }
            Fill(menu.Items);
            menu.Show(screenPoint);
        }

        public void HidePopup() => menu?.Close();
        public void BeginInit() { }
        public void EndInit() { }

        protected override void Dispose(bool disposing)
        {
            if (disposing && menu != null) { BarManager.Clear(menu.Items); menu.Dispose(); menu = null; }
            base.Dispose(disposing);
        }
    }
}
