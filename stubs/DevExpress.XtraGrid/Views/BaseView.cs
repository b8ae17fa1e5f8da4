// Stand-in for XtraGrid's BaseView (DevExpress.XtraGrid.Views.Base): the component every grid view
// derives from; it belongs to a GridControl, keeps the update/loading locks, and raises the view-level
// mouse, key and focus events that the GridControl passes on from its DataGridView.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Utils;

namespace DevExpress.XtraGrid.Views.Base.ViewInfo {
    public class BaseViewInfo {
        public static readonly Point EmptyPoint = new Point(-10000, -10000);
    }
}

namespace DevExpress.XtraGrid.Views.Base {
    public enum ScrollVisibility { Never, Always, Auto }

    public class ViewStyles { }

    /// <summary>Plain option set: Reset puts every property back to its initial value, Assign copies them.</summary>
    public class ViewBaseOptions {
        public virtual void Reset() { Assign(Activator.CreateInstance(GetType())); }
        public virtual void Assign(object source) {
            if (source == null) return;
            foreach (var p in GetType().GetProperties())
                if (p.CanRead && p.CanWrite && p.GetIndexParameters().Length == 0 && p.DeclaringType.IsInstanceOfType(source))
                    p.SetValue(this, p.GetValue(source, null), null);
        }
        internal bool ShouldSerializeCore(IComponent owner) {
            object fresh = Activator.CreateInstance(GetType());
            foreach (var p in GetType().GetProperties())
                if (p.CanRead && p.CanWrite && p.GetIndexParameters().Length == 0 && !Equals(p.GetValue(this, null), p.GetValue(fresh, null))) return true;
            return false;
        }
        /// <summary>Old flag sets: each flag sets the bool option of the same name.</summary>
        public void ConvertFromFlags(Enum flags) {
            long value = Convert.ToInt64(flags);
            foreach (string name in Enum.GetNames(flags.GetType())) {
                var p = GetType().GetProperty(name);
                long bit = Convert.ToInt64(Enum.Parse(flags.GetType(), name));
                if (p != null && bit != 0 && p.PropertyType == typeof(bool) && p.CanWrite) p.SetValue(this, (value & bit) == bit, null);
            }
        }
    }

    public class ColumnViewOptionsBehavior : ViewBaseOptions {
        public bool Editable { get; set; } = true;
        public bool ReadOnly { get; set; }
        public bool AllowIncrementalSearch { get; set; }
        public bool AutoSelectAllInEditor { get; set; } = true;
        public bool ImmediateUpdateRowPosition { get; set; } = true;
    }
    public class ColumnViewOptionsSelection : ViewBaseOptions {
        public bool MultiSelect { get; set; }
        public bool EnableAppearanceFocusedCell { get; set; } = true;
        public bool EnableAppearanceFocusedRow { get; set; } = true;
        public bool EnableAppearanceHideSelection { get; set; } = true;
    }
    public class ColumnViewOptionsView : ViewBaseOptions {
        public bool ShowFilterPanel { get; set; } = true;
        public bool ShowViewCaption { get; set; }
    }

    public abstract class BaseView : Component, ISupportInitialize {
        public const int InvalidRowHandle = GridControl.InvalidRowHandle;
        GridControl grid;
        int updateLock, initLock, syncLock;

        public string Name { get; set; } = "";
        public object Tag { get; set; }
        public string ViewCaption { get; set; } = "";

        [Browsable(false)]
        public GridControl GridControl {
            get { return grid; }
            set {
                if (grid == value) return;
                grid = value;
                if (value != null) { value.ViewCollection.Add(this); OnGridControlChanged(); }
            }
        }

        internal virtual void OnGridControlChanged() { }
        internal virtual void OnDataSourceChanged() { }
        internal virtual void SyncNow() { }
        internal bool IsMain { get { return grid != null && grid.IsMainView(this); } }

        // --- update, loading and synchronization locks
        public void BeginInit() { initLock++; }
        public void EndInit() { if (initLock > 0) initLock--; if (initLock == 0) LayoutChanged(); }
        [Browsable(false)] public bool IsLoading { get { return initLock > 0; } }
        public virtual void BeginUpdate() { updateLock++; }
        public virtual void EndUpdate() { if (updateLock > 0) updateLock--; if (updateLock == 0) LayoutChanged(); }
        public virtual void CancelUpdate() { if (updateLock > 0) updateLock--; }
        [Browsable(false)] public bool IsLockUpdate { get { return updateLock > 0 || initLock > 0; } }
        public virtual void BeginDataUpdate() { BeginUpdate(); }
        public virtual void EndDataUpdate() { EndUpdate(); RefreshData(); }
        protected void BeginSynchronization() { syncLock++; }
        protected void EndSynchronization() { if (syncLock > 0) syncLock--; }

        /// <summary>Marks the view's look as changed; the DataGridView is brought in line when it next shows.</summary>
        public virtual void LayoutChanged() { }
        public virtual void RefreshData() { }
        public virtual void Invalidate() { grid?.Grid.Invalidate(); }
        public void Focus() { grid?.Focus(); }
        public bool IsFocusedView { get { return grid != null && grid.Focused; } }
        public virtual int RowCount { get { return 0; } }

        public virtual ViewStyles ViewStyles { get { return null; } }
        /// <summary>
        /// These state flags are fixed in the stub (always the default state, never dragging or
        /// sizing), unlike XtraGrid, where they follow what the user is doing with the view.
        /// </summary>
        [Browsable(false)] public virtual bool IsDefaultState { get { return true; } }
        [Browsable(false)] public virtual bool IsDraggingState { get { return false; } }
        [Browsable(false)] public virtual bool IsSizingState { get { return false; } }
        /// <summary>
        /// IsEditing stays false in this stub even while ColumnView has an editor open
        /// (ActiveEditor not null), unlike XtraGrid, where it is true whenever an in-place editor
        /// is shown.
        /// </summary>
        [Browsable(false)] public virtual bool IsEditing { get { return false; } }
        public virtual object EditingValue { get; set; }
        /// <summary>
        /// Both synchronize methods have empty bodies here and copy nothing, unlike XtraGrid, which
        /// copies the source view's data or visual settings to this view.
        /// </summary>
        public virtual void SynchronizeData(BaseView viewSource) { }
        public virtual void SynchronizeVisual(BaseView viewSource) { }
        protected virtual void OnResetSerializationProperties(OptionsLayoutBase options) { }
        protected internal virtual object Handler { get { return null; } }

        // --- view-level events, raised from the GridControl's DataGridView
        public event MouseEventHandler MouseDown, MouseUp, MouseMove, MouseWheel;
        public event EventHandler Click, DoubleClick, GotFocus, LostFocus;
        public event KeyEventHandler KeyDown, KeyUp;
        public event KeyPressEventHandler KeyPress;

        internal virtual void RaiseMouse(string kind, MouseEventArgs e) {
            switch (kind) {
                case "down": MouseDown?.Invoke(this, e); break;
                case "up": MouseUp?.Invoke(this, e); break;
                case "move": MouseMove?.Invoke(this, e); break;
                default: MouseWheel?.Invoke(this, e); break;
            }
        }
        internal void RaiseClick(EventArgs e, bool twice) { if (twice) DoubleClick?.Invoke(this, e); else Click?.Invoke(this, e); }
        internal virtual void RaiseKey(KeyEventArgs e) { KeyDown?.Invoke(this, e); }
        internal void RaiseKeyUp(KeyEventArgs e) { KeyUp?.Invoke(this, e); }
        internal void RaiseKeyPress(KeyPressEventArgs e) { KeyPress?.Invoke(this, e); }
        internal void RaiseGotFocus(EventArgs e) { GotFocus?.Invoke(this, e); }
        internal void RaiseLostFocus(EventArgs e) { LostFocus?.Invoke(this, e); }
    }
}
