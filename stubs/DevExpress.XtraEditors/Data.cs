// Stand-in for DevExpress.Data: sort order, unbound column type and the selection-changed arguments
// the grid raises.
using System;
using System.ComponentModel;

namespace DevExpress.Data
{
    /// <summary>
    /// Enums for sort order and unbound column type, plus selection-change arguments that carry an
    /// action and a row.
    /// </summary>
    public enum ColumnSortOrder { None, Ascending, Descending }
    public enum UnboundColumnType { Bound, Integer, Decimal, DateTime, String, Boolean, Object }

    public class SelectionChangedEventArgs : EventArgs
    {
        public SelectionChangedEventArgs() : this(CollectionChangeAction.Refresh, -1) { }
        public SelectionChangedEventArgs(CollectionChangeAction action, int controllerRow) { Action = action; ControllerRow = controllerRow; }
        public CollectionChangeAction Action { get; }
        public int ControllerRow { get; }
    }
    public delegate void SelectionChangedEventHandler(object sender, SelectionChangedEventArgs e);
}

namespace DevExpress.Data.Filtering { public class CriteriaOperator { } }
namespace DevExpress.Data.Mask { public class MaskManager { } }
