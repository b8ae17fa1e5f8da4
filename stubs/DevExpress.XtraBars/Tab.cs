// Stand-in for DevExpress.XtraTab: XtraTabControl over a WinForms TabControl, XtraTabPage over a
// TabPage. The control keeps every page in TabPages (hidden ones too, PageVisible = False) and shows
// the visible ones; SelectedPageChanged tells the old and the new page.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraTab.ViewInfo;

namespace DevExpress.XtraTab
{
    [Flags] public enum TabButtons { None = 0, Prev = 1, Next = 2, Close = 4, Default = 8, DropDown = 16 }
    public enum TabButtonShowMode { Default, Always, WhenNeeded, Never }

    public class TabPageChangedEventArgs : EventArgs
    {
        public TabPageChangedEventArgs(XtraTabPage prevPage, XtraTabPage page) { PrevPage = prevPage; Page = page; }
        public XtraTabPage Page { get; }
        public XtraTabPage PrevPage { get; }
    }
    public delegate void TabPageChangedEventHandler(object sender, TabPageChangedEventArgs e);

    public class PageAppearance
    {
        public AppearanceObject Header { get; } = new AppearanceObject();
        public AppearanceObject HeaderActive { get; } = new AppearanceObject();
        public AppearanceObject HeaderDisabled { get; } = new AppearanceObject();
        public AppearanceObject HeaderHotTracked { get; } = new AppearanceObject();
        public AppearanceObject PageClient { get; } = new AppearanceObject();
    }

    public class XtraTabPage : TabPage
    {
        bool pageVisible = true;
        public XtraTabPage()
        {
            UseVisualStyleBackColor = false;
            Appearance.PageClient.Changed += (s, e) => Appearance.PageClient.ApplyTo(this);
        }
        public XtraTabPage(string text) : this() { Text = text; }

        public PageAppearance Appearance { get; } = new PageAppearance();
        public XtraTabControl TabControl => Owner;
        internal XtraTabControl Owner;
        public bool PageEnabled { get => Enabled; set => Enabled = value; }

        public bool PageVisible
        {
            get => pageVisible;
            set { pageVisible = value; Owner?.SyncPages(); }
        }
    }

    public class XtraTabPageCollection : IEnumerable
    {
        readonly XtraTabControl owner;
        internal readonly List<XtraTabPage> list = new List<XtraTabPage>();
        internal XtraTabPageCollection(XtraTabControl owner) { this.owner = owner; }

        public int Count => list.Count;
        public XtraTabPage this[int index] => list[index];
        public IEnumerator GetEnumerator() => list.ToList().GetEnumerator();
        public int IndexOf(XtraTabPage page) => list.IndexOf(page);
        public bool Contains(XtraTabPage page) => list.Contains(page);

        public XtraTabPage Add() => Add("");
        public XtraTabPage Add(string text) { var p = new XtraTabPage(text); Add(p); return p; }
        public void Add(XtraTabPage page) { Insert(list.Count, page); }
        public void AddRange(XtraTabPage[] pages) { foreach (var p in pages) Add(p); }
        public void Insert(int index, XtraTabPage page)
        {
            if (page == null || list.Contains(page)) return;
            page.Owner = owner;
            list.Insert(Math.Min(index, list.Count), page);
            owner.SyncPages();
        }
        public void Remove(XtraTabPage page)
        {
            if (page == null || !list.Remove(page)) return;
            page.Owner = null;
            owner.SyncPages();
        }
        public void RemoveAt(int index) => Remove(list[index]);
        public void Clear() { foreach (var p in list.ToArray()) Remove(p); }
    }

    public class XtraTabControl : TabControl, ISupportInitialize
    {
        XtraTabPage lastSelected;
        bool syncing;

        public XtraTabControl() { TabPages = new XtraTabPageCollection(this); }

        public new XtraTabPageCollection TabPages { get; }
        public new AppearanceObject Appearance { get; } = new AppearanceObject();
        /// <summary>
        /// AppearancePage is only stored in this stub and nothing here applies it to the pages,
        /// whereas DevExpress paints every page's header and client area with it.
        /// </summary>
        public PageAppearance AppearancePage { get; } = new PageAppearance();
        public BorderStyles BorderStyle { get; set; }
        public BorderStyles BorderStylePage { get; set; }
        public DefaultBoolean HeaderAutoFill { get; set; }
        /// <summary>
        /// HeaderButtons, HeaderButtonsShowMode and ClosePageButtonShowMode are only stored in this
        /// stub: it draws no header buttons, and CalcHitInfo never returns PageHeaderButtons.
        /// DevExpress shows the chosen buttons in the tab header.
        /// </summary>
        public TabButtons HeaderButtons { get; set; }
        public TabButtonShowMode HeaderButtonsShowMode { get; set; }
        public TabButtonShowMode ClosePageButtonShowMode { get; set; }

        public event TabPageChangedEventHandler SelectedPageChanged;
        public event EventHandler CloseButtonClick;

        public XtraTabPage SelectedTabPage
        {
            get => SelectedTab as XtraTabPage;
            set { if (value != null && value.PageVisible && base.TabPages.Contains(value)) SelectedTab = value; }
        }

        /// <summary>Index into TabPages (hidden pages counted), -1 with no page.</summary>
        public int SelectedTabPageIndex
        {
            get => SelectedTabPage == null ? -1 : TabPages.IndexOf(SelectedTabPage);
            set { if (value >= 0 && value < TabPages.Count) SelectedTabPage = TabPages[value]; }
        }

        public XtraTabHitInfo CalcHitInfo(Point point)
        {
            var hi = new XtraTabHitInfo { HitPoint = point };
            for (int i = 0; i < base.TabPages.Count; i++)
                if (GetTabRect(i).Contains(point)) { hi.Page = (XtraTabPage)base.TabPages[i]; hi.HitTest = XtraTabHitTest.PageHeader; return hi; }
            if (SelectedTab != null && DisplayRectangle.Contains(point)) { hi.Page = SelectedTabPage; hi.HitTest = XtraTabHitTest.PageClient; }
            return hi;
        }

        /// <summary>Shows the visible pages of TabPages, in order, in the underlying TabControl.</summary>
        internal void SyncPages()
        {
            var want = TabPages.list.Where(p => p.PageVisible).ToList();
            syncing = true;
            try
            {
                foreach (var p in base.TabPages.Cast<TabPage>().ToArray())
                    if (!want.Contains(p as XtraTabPage)) base.TabPages.Remove(p);
                for (int i = 0; i < want.Count; i++)
                {
                    int at = base.TabPages.IndexOf(want[i]);
                    if (at == i) continue;
                    if (at >= 0) base.TabPages.Remove(want[i]);
                    base.TabPages.Insert(i, want[i]);
                }
                // Mono leaves hidden the page that takes the place of a removed selected page
                if (SelectedTab != null && !SelectedTab.Visible) SelectedTab.Show();
            }
            finally { syncing = false; }
            RaiseIfChanged();
        }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            // A page added through Controls.Add belongs to TabPages too.
            if (!syncing && e.Control is XtraTabPage p && !TabPages.Contains(p)) TabPages.Add(p);
            else if (!syncing) RaiseIfChanged();
        }

        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            base.OnSelectedIndexChanged(e);
            if (!syncing) RaiseIfChanged();
        }

        void RaiseIfChanged()
        {
            var now = SelectedTabPage;
            if (now == lastSelected) return;
            var prev = lastSelected;
            lastSelected = now;
            SelectedPageChanged?.Invoke(this, new TabPageChangedEventArgs(prev, now));
        }

        protected override void OnCreateControl()
        {
            base.OnCreateControl();
            // Appearance is copied onto the control only once, when the control is created, so
            // later changes to it have no effect in this stub. DevExpress applies appearance
            // changes as they are made.
            Appearance.ApplyTo(this);
        }

        internal void RaiseCloseButtonClick() => CloseButtonClick?.Invoke(this, EventArgs.Empty);

        public void BeginInit() { }
        public void EndInit() { SyncPages(); }
    }
}

namespace DevExpress.XtraTab.ViewInfo
{
    public enum XtraTabHitTest { None, PageHeader, PageHeaderButtons, PageClient }

    public class XtraTabHitInfo
    {
        public XtraTab.XtraTabPage Page { get; set; }
        public XtraTabHitTest HitTest { get; set; }
        public Point HitPoint { get; set; }
    }
}

namespace DevExpress.XtraTab.Buttons
{
    public class TabButtonInfo { }
}
