// Stand-in for DevExpress.XtraNavBar: a NavBarControl is a panel listing its groups (a caption
// line each) and their item links (a button each, with the item's image); clicking one raises the
// item's LinkClicked.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Utils;

namespace DevExpress.XtraNavBar
{
    public enum NavBarGroupStyle { Default, SmallIconsText, LargeIconsText, SmallIconsList, LargeIconsList, ControlContainer }

    public class NavBarLinkEventArgs : EventArgs
    {
        public NavBarLinkEventArgs(NavBarItemLink link) { Link = link; }
        public NavBarItemLink Link { get; }
    }
    public delegate void NavBarLinkEventHandler(object sender, NavBarLinkEventArgs e);

    public class NavElement : Component
    {
        public string Name { get; set; }
        public string Caption { get; set; } = "";
        public object Tag { get; set; }
        public bool Visible { get; set; } = true;
        public AppearanceObject Appearance { get; } = new AppearanceObject();
    }

    public class NavBarItem : NavElement
    {
        public NavBarItem() { }
        public NavBarItem(string caption) { Caption = caption; }
        public Image LargeImage { get; set; }
        public Image SmallImage { get; set; }
        public int LargeImageIndex { get; set; } = -1;
        public int SmallImageIndex { get; set; } = -1;
        public bool Enabled { get; set; } = true;
        public string Hint { get; set; }
        public event NavBarLinkEventHandler LinkClicked;
        public event NavBarLinkEventHandler LinkPressed;
        internal void Raise(NavBarItemLink link)
        {
            var e = new NavBarLinkEventArgs(link);
            LinkPressed?.Invoke(this, e);
            LinkClicked?.Invoke(this, e);
        }
    }

    public class NavBarItemLink
    {
        public NavBarItemLink(NavBarItem item) { Item = item; }
        public NavBarItem Item { get; }
        public NavBarGroup Group { get; internal set; }
        public string Caption => Item.Caption;
    }

    public class NavBarItemLinkCollection : List<NavBarItemLink>
    {
        readonly NavBarGroup group;
        internal NavBarItemLinkCollection(NavBarGroup group) { this.group = group; }
        public new void Add(NavBarItemLink link) { link.Group = group; base.Add(link); group.NavBar?.Rebuild(); }
        public NavBarItemLink Add(NavBarItem item) { var l = new NavBarItemLink(item); Add(l); return l; }
        public new void AddRange(IEnumerable<NavBarItemLink> links) { foreach (var l in links) Add(l); }
    }

    public class NavBarGroup : NavElement
    {
        public NavBarGroup() { ItemLinks = new NavBarItemLinkCollection(this); }
        public NavBarGroup(string caption) : this() { Caption = caption; }
        public NavBarItemLinkCollection ItemLinks { get; }
        public bool Expanded { get; set; } = true;
        public NavBarGroupStyle GroupStyle { get; set; }
        public NavBarControl NavBar { get; internal set; }
    }

    public class NavBarGroupCollection : List<NavBarGroup>
    {
        readonly NavBarControl owner;
        internal NavBarGroupCollection(NavBarControl owner) { this.owner = owner; }
        public new void Add(NavBarGroup g) { g.NavBar = owner; base.Add(g); owner.Rebuild(); }
        public new void AddRange(IEnumerable<NavBarGroup> groups) { foreach (var g in groups) Add(g); }
    }

    public class NavBarControl : Panel, ISupportInitialize
    {
        readonly FlowLayoutPanel list = new FlowLayoutPanel { Dock = DockStyle.Fill, FlowDirection = FlowDirection.TopDown, WrapContents = false, AutoScroll = true };
        bool initializing;

        public NavBarControl()
        {
            Groups = new NavBarGroupCollection(this);
            Controls.Add(list);
        }

        public NavBarGroupCollection Groups { get; }
        public List<NavBarItem> Items { get; } = new List<NavBarItem>();
        public NavBarGroup ActiveGroup { get; set; }
        public bool HideGroupCaptions { get; set; }
        public object LargeImages { get; set; }
        public object SmallImages { get; set; }
        public int LinkInterval { get; set; }
        public bool StoreDefaultPaintStyleName { get; set; }

        static Image FromList(object images, int index)
        {
            if (index < 0) return null;
            if (images is ImageList il && index < il.Images.Count) return il.Images[index];
            if (images is ImageCollection ic && index < ic.Images.Count) return ic.Images[index];
            return null;
        }

        /// <summary>Lays out a caption per group and a button per item link.</summary>
        internal void Rebuild()
        {
            if (initializing) return;
            list.SuspendLayout();
            list.Controls.Clear();
            foreach (var g in Groups)
            {
                if (!g.Visible) continue;
                if (!HideGroupCaptions)
                    list.Controls.Add(new Label { Text = g.Caption, AutoSize = false, Width = Math.Max(60, Width - 8), Font = new Font(Font, FontStyle.Bold) });
                if (!g.Expanded) continue;
                bool large = g.GroupStyle == NavBarGroupStyle.LargeIconsText || g.GroupStyle == NavBarGroupStyle.LargeIconsList;
                foreach (var link in g.ItemLinks)
                {
                    var item = link.Item;
                    if (!item.Visible) continue;
                    var img = large ? item.LargeImage ?? FromList(LargeImages, item.LargeImageIndex) : item.SmallImage ?? FromList(SmallImages, item.SmallImageIndex);
                    var b = new Button
                    {
                        Text = item.Caption, Image = img, Enabled = item.Enabled, FlatStyle = FlatStyle.Flat,
                        TextImageRelation = large ? TextImageRelation.ImageAboveText : TextImageRelation.ImageBeforeText,
                        Width = Math.Max(60, Width - 8), Height = large ? 56 : 24, Margin = new Padding(2, LinkInterval, 2, 0),
                    };
                    b.FlatAppearance.BorderSize = 0;
                    b.Click += (s, e) => link.Item.Raise(link);
                    list.Controls.Add(b);
                }
            }
            list.ResumeLayout();
        }

        protected override void OnSizeChanged(EventArgs e)
        {
            base.OnSizeChanged(e);
            foreach (Control c in list.Controls) c.Width = Math.Max(60, Width - 8);
        }

        public void BeginInit() { initializing = true; }
        public void EndInit() { initializing = false; Rebuild(); }
    }
}

namespace DevExpress.XtraNavBar.ViewInfo
{
    public class CustomDrawNavBarElementEventArgs : EventArgs
    {
        public CustomDrawNavBarElementEventArgs(Graphics graphics, Rectangle bounds) { Graphics = graphics; RealBounds = bounds; }
        public Graphics Graphics { get; }
        public Rectangle RealBounds { get; }
        public bool Handled { get; set; }
        public NavElementInfo ObjectInfo { get; } = new NavElementInfo();
    }

    public class NavElementInfo
    {
        public DevExpress.Utils.Drawing.ObjectState State { get; set; }
    }
}
