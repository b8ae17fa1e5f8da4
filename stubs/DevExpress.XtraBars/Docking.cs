// Stand-in for DevExpress.XtraBars.Docking: a DockPanel is a panel docked to one side of the
// DockManager's form, with its Text as a caption line; hidden panels stay off the form.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.XtraBars.Docking
{
    public enum DockingStyle { Float, Top, Bottom, Left, Right, Fill }
    public enum DockVisibility { Visible, Hidden, AutoHide }

    public class DockPanelCancelEventArgs : CancelEventArgs
    {
        public DockPanelCancelEventArgs(DockPanel panel) { Panel = panel; }
        public DockPanel Panel { get; }
    }
    public delegate void DockPanelCancelEventHandler(object sender, DockPanelCancelEventArgs e);

    /// <summary>
    /// None of these flags is read in this stub, so, for example, the X label still shows when
    /// ShowCloseButton is false, unlike DevExpress, where these options hide caption buttons and
    /// limit where a panel may dock or float.
    /// </summary>
    public class DockPanelOptions
    {
        public bool AllowDockBottom { get; set; } = true;
        public bool AllowDockFill { get; set; } = true;
        public bool AllowDockLeft { get; set; } = true;
        public bool AllowDockRight { get; set; } = true;
        public bool AllowDockTop { get; set; } = true;
        public bool AllowFloating { get; set; } = true;
        public bool FloatOnDblClick { get; set; } = true;
        public bool ShowAutoHideButton { get; set; } = true;
        public bool ShowCloseButton { get; set; } = true;
        public bool ShowMaximizeButton { get; set; } = true;
    }

    /// <summary>The client area of a dock panel.</summary>
    public class ControlContainer : Panel { }

    public class DockPanel : Panel
    {
        DockingStyle dock = DockingStyle.Left;
        DockVisibility visibility = DockVisibility.Visible;
        readonly Label caption = new Label { Dock = System.Windows.Forms.DockStyle.Top, Height = 18, TextAlign = ContentAlignment.MiddleLeft };
        readonly Label close = new Label { Text = "X", Dock = System.Windows.Forms.DockStyle.Right, Width = 18, TextAlign = ContentAlignment.MiddleCenter, Cursor = Cursors.Hand };

        public DockPanel()
        {
            caption.Controls.Add(close);
            close.Click += (s, e) => Close();
            Controls.Add(caption);
        }

        public DockManager DockManager { get; internal set; }
        public DevExpress.Utils.AppearanceObject Appearance { get; } = new DevExpress.Utils.AppearanceObject();
        public DockPanelOptions Options { get; } = new DockPanelOptions();
        public Guid ID { get; set; }
        public Size FloatSize { get; set; }
        public DockingStyle SavedDock { get; set; }
        public int SavedIndex { get; set; }
        public event DockPanelCancelEventHandler ClosingPanel;
        public event EventHandler ClosedPanel;

        public override string Text { get => base.Text; set { base.Text = value; caption.Text = value; } }

        public new DockingStyle Dock
        {
            get => dock;
            set
            {
                dock = value;
                // Float maps to DockStyle.None here, so a floating panel stays on the form, unlike
                // DevExpress, where it moves into its own floating window.
                base.Dock = value == DockingStyle.Top ? System.Windows.Forms.DockStyle.Top : value == DockingStyle.Bottom ? System.Windows.Forms.DockStyle.Bottom
                    : value == DockingStyle.Right ? System.Windows.Forms.DockStyle.Right : value == DockingStyle.Fill ? System.Windows.Forms.DockStyle.Fill
                    : value == DockingStyle.Left ? System.Windows.Forms.DockStyle.Left : System.Windows.Forms.DockStyle.None;
            }
        }

        public DockVisibility Visibility
        {
            get => visibility;
            // AutoHide leaves the panel fully shown in this stub, unlike DevExpress, where it
            // collapses the panel to a tab on the form's edge.
            set { visibility = value; DockManager?.Arrange(this); Visible = value != DockVisibility.Hidden; }
        }

        public void Close()
        {
            var e = new DockPanelCancelEventArgs(this);
            ClosingPanel?.Invoke(this, e);
            if (e.Cancel) return;
            Visibility = DockVisibility.Hidden;
            ClosedPanel?.Invoke(this, EventArgs.Empty);
        }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            if (e.Control is ControlContainer cc) { cc.Dock = System.Windows.Forms.DockStyle.Fill; cc.BringToFront(); }
        }
    }

    public class DockPanelCollection : List<DockPanel>
    {
        readonly DockManager manager;
        readonly bool hidden;
        internal DockPanelCollection(DockManager manager, bool hidden) { this.manager = manager; this.hidden = hidden; }
        public new void Add(DockPanel p) { base.Add(p); manager.Attach(p, hidden); }
        public new void AddRange(IEnumerable<DockPanel> panels) { foreach (var p in panels) Add(p); }
    }

    public class DockManager : Component, ISupportInitialize
    {
        Control form;
        public DockManager() { RootPanels = new DockPanelCollection(this, false); HiddenPanels = new DockPanelCollection(this, true); }
        public DockManager(IContainer container) : this() { container?.Add(this); }

        public DockPanelCollection RootPanels { get; }
        public DockPanelCollection HiddenPanels { get; }
        public List<string> TopZIndexControls { get; } = new List<string>();
        public Control Form { get => form; set { form = value; foreach (var p in RootPanels) Arrange(p); foreach (var p in HiddenPanels) Arrange(p); } }

        public DockPanel AddPanel(DockingStyle dock)
        {
            var p = new DockPanel { Dock = dock };
            RootPanels.Add(p);
            return p;
        }

        internal void Attach(DockPanel p, bool hidden)
        {
            p.DockManager = this;
            if (hidden) p.Visibility = DockVisibility.Hidden; else Arrange(p);
        }

        /// <summary>A visible panel sits on the form, docked; a hidden one is taken off it.</summary>
        internal void Arrange(DockPanel p)
        {
            if (form == null) return;
            if (p.Visibility == DockVisibility.Hidden) { if (p.Parent == form) form.Controls.Remove(p); return; }
            if (p.Parent != form)
            {
                // Docked just inside the bars' areas (which are docked first, being last in the list).
                int k = form.Controls.Count;
                foreach (Control c in form.Controls) if (c is BarDockControl) k = Math.Min(k, form.Controls.GetChildIndex(c));
                form.Controls.Add(p);
                form.Controls.SetChildIndex(p, k);
            }
        }

        public void BeginInit() { }
        public void EndInit() { }
    }
}
