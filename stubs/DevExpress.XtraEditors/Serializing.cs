// Stand-in for DevExpress.Utils.Serializing attributes and DevExpress.Utils.ControlUtils, and the
// DevExpress.Data data-controller interfaces: markers that the grid's own GridView part uses.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.Utils.Serializing
{
    public enum XtraSerializationVisibility { Hidden, Visible, Content, Collection, Reference, SimpleCollection, NameCollection }
    [Flags] public enum XtraSerializationFlags { None = 0, DefaultValue = 1, Cloneable = 2, AutoCreateItem = 4, UseAssign = 8, DeserializeCollectionItemBeforeCallSetIndex = 16, LoadOnly = 32, SuppressDefaultValue = 64 }

    [AttributeUsage(AttributeTargets.Property | AttributeTargets.Field)]
    public class XtraSerializablePropertyAttribute : Attribute
    {
        public XtraSerializablePropertyAttribute() : this(XtraSerializationVisibility.Visible, XtraSerializationFlags.None) { }
        public XtraSerializablePropertyAttribute(XtraSerializationVisibility visibility) : this(visibility, XtraSerializationFlags.None) { }
        public XtraSerializablePropertyAttribute(bool useCreateItem) : this(XtraSerializationVisibility.Visible, XtraSerializationFlags.None) { }
        public XtraSerializablePropertyAttribute(XtraSerializationVisibility visibility, XtraSerializationFlags flags) { Visibility = visibility; Flags = flags; }
        public XtraSerializablePropertyAttribute(XtraSerializationVisibility visibility, bool useCreateItem) : this(visibility, XtraSerializationFlags.None) { }
        public XtraSerializablePropertyAttribute(int order) : this() { Order = order; }
        public XtraSerializationVisibility Visibility { get; }
        public XtraSerializationFlags Flags { get; }
        public int Order { get; }
    }

    [AttributeUsage(AttributeTargets.Property | AttributeTargets.Field)]
    public class XtraSerializablePropertyIdAttribute : Attribute
    {
        public XtraSerializablePropertyIdAttribute(int id) { Id = id; }
        public int Id { get; }
    }
}

namespace DevExpress.Utils
{
    public static class ControlUtils
    {
        /// <summary>Where to put a window of this size: at location if set (else defaultLocation), kept on the screen.</summary>
        public static Point CalcLocation(Point location, Point defaultLocation, Size size)
        {
            var p = location.X == -10000 || location == Point.Empty ? defaultLocation : location;
            var wa = Screen.GetWorkingArea(p);
            if (p.X + size.Width > wa.Right) p.X = wa.Right - size.Width;
            if (p.Y + size.Height > wa.Bottom) p.Y = wa.Bottom - size.Height;
            if (p.X < wa.Left) p.X = wa.Left;
            if (p.Y < wa.Top) p.Y = wa.Top;
            return p;
        }
    }
}

namespace DevExpress.Data
{
    public interface IDataControllerRelationSupport { }
    public interface IDataControllerValidationSupport { }
}
