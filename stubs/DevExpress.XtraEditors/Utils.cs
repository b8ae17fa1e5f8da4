// Stand-in for DevExpress.Utils: appearance settings, image collections, tool tips, the wait dialog
// and the shared enums, on plain WinForms/System.Drawing.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.Utils
{
    public enum DefaultBoolean { True, False, Default }
    public enum HorzAlignment { Default, Near, Center, Far }
    public enum VertAlignment { Default, Top, Center, Bottom }
    public enum WordWrap { Default, Wrap, NoWrap }
    public enum Trimming { Default, None, Character, Word, EllipsisCharacter, EllipsisWord, EllipsisPath }
    public enum FormatType { None, Numeric, DateTime, Custom }

    public class FormatInfo
    {
        public FormatType FormatType { get; set; }
        public string FormatString { get; set; } = "";
        public IFormatProvider Format { get; set; }
        public virtual string GetDisplayText(object val)
        {
            if (val == null || val is DBNull) return "";
            if (FormatType != FormatType.None && !string.IsNullOrEmpty(FormatString) && val is IFormattable f)
                return FormatString.Contains("{") ? string.Format(FormatString, val) : f.ToString(FormatString, Format);
            return val.ToString();
        }
    }

    public class AppearanceOptions
    {
        public bool UseBackColor { get; set; }
        public bool UseForeColor { get; set; }
        public bool UseFont { get; set; }
        public bool UseTextOptions { get; set; }
        public bool UseBorderColor { get; set; }
        public bool UseImage { get; set; }
    }

    public class TextOptions
    {
        public HorzAlignment HAlignment { get; set; }
        public VertAlignment VAlignment { get; set; }
        public WordWrap WordWrap { get; set; }
        public Trimming Trimming { get; set; }
        public StringFormat GetStringFormat()
        {
            var sf = new StringFormat();
            sf.Alignment = HAlignment == HorzAlignment.Center ? StringAlignment.Center : HAlignment == HorzAlignment.Far ? StringAlignment.Far : StringAlignment.Near;
            sf.LineAlignment = VAlignment == VertAlignment.Top ? StringAlignment.Near : VAlignment == VertAlignment.Bottom ? StringAlignment.Far : StringAlignment.Center;
            if (WordWrap != WordWrap.Wrap) sf.FormatFlags |= StringFormatFlags.NoWrap;
            if (Trimming == Trimming.EllipsisCharacter) sf.Trimming = StringTrimming.EllipsisCharacter;
            return sf;
        }
    }

    /// <summary>Colours, font and text layout of one element; Changed tells the owner to re-apply them.</summary>
    public class AppearanceObject
    {
        Color backColor = Color.Empty, backColor2 = Color.Empty, foreColor = Color.Empty, borderColor = Color.Empty;
        Font font;
        public event EventHandler Changed;
        public AppearanceObject() { }
        public AppearanceObject(string name) { Name = name; }
        public string Name { get; set; }
        public AppearanceOptions Options { get; } = new AppearanceOptions();
        public TextOptions TextOptions { get; } = new TextOptions();
        public Color BackColor { get => backColor; set { backColor = value; Options.UseBackColor = true; OnChanged(); } }
        public Color BackColor2 { get => backColor2; set { backColor2 = value; OnChanged(); } }
        public Color ForeColor { get => foreColor; set { foreColor = value; Options.UseForeColor = true; OnChanged(); } }
        public Color BorderColor { get => borderColor; set { borderColor = value; Options.UseBorderColor = true; OnChanged(); } }
        public Font Font { get => font ?? Control.DefaultFont; set { font = value; Options.UseFont = value != null; OnChanged(); } }
        public System.Drawing.Drawing2D.LinearGradientMode GradientMode { get; set; }
        public Image Image { get; set; }
        public StringFormat GetStringFormat() => TextOptions.GetStringFormat();
        public void Reset() { backColor = backColor2 = foreColor = borderColor = Color.Empty; font = null; OnChanged(); }
        /// <summary>
        /// Only the four colours, the font, three Use flags and three text options are copied here.
        /// UseBorderColor, UseTextOptions, UseImage, Trimming, GradientMode and Image keep their
        /// old values, whereas the DevExpress Assign copies every appearance setting.
        /// </summary>
        public void Assign(AppearanceObject a)
        {
            if (a == null) return;
            backColor = a.backColor; backColor2 = a.backColor2; foreColor = a.foreColor; borderColor = a.borderColor; font = a.font;
            Options.UseBackColor = a.Options.UseBackColor; Options.UseForeColor = a.Options.UseForeColor; Options.UseFont = a.Options.UseFont;
            TextOptions.HAlignment = a.TextOptions.HAlignment; TextOptions.VAlignment = a.TextOptions.VAlignment; TextOptions.WordWrap = a.TextOptions.WordWrap;
            OnChanged();
        }
        public void FillRectangle(Drawing.GraphicsCache cache, Rectangle r)
        {
            using (var b = new SolidBrush(backColor.IsEmpty ? SystemColors.Window : backColor)) cache.Graphics.FillRectangle(b, r);
        }
        public void DrawString(Drawing.GraphicsCache cache, string s, Rectangle r)
        {
            using (var b = new SolidBrush(foreColor.IsEmpty ? SystemColors.WindowText : foreColor))
            using (var sf = GetStringFormat()) cache.Graphics.DrawString(s, Font, b, r, sf);
        }
        protected void OnChanged() => Changed?.Invoke(this, EventArgs.Empty);
        /// <summary>Puts the set colours and font on a WinForms control.</summary>
        public void ApplyTo(Control c)
        {
            if (c == null) return;
            if (Options.UseBackColor && !backColor.IsEmpty)
                try { c.BackColor = backColor; } catch (ArgumentException) { c.BackColor = SystemColors.Window; }
            if (Options.UseForeColor && !foreColor.IsEmpty) c.ForeColor = foreColor;
            if (Options.UseFont && font != null) c.Font = font;
        }
    }

    public class SerializableAppearanceObject : AppearanceObject { }
    public class AppearanceDefault : AppearanceObject
    {
        public AppearanceDefault() { }
        public AppearanceDefault(Color foreColor, Color backColor) { ForeColor = foreColor; BackColor = backColor; }
    }

    /// <summary>A list of images addressed by index (an ImageList-like store).</summary>
    public class ImageCollection : Component, ISupportInitialize
    {
        public ImageCollection() { }
        public ImageCollection(IContainer container) { container?.Add(this); }
        public Size ImageSize { get; set; } = new Size(16, 16);
        public Color TransparentColor { get; set; } = Color.Transparent;
        public ImageCollectionImages Images { get; } = new ImageCollectionImages();
        public ImageCollectionStreamer ImageStream
        {
            get => new ImageCollectionStreamer(this);
            set { if (value != null) foreach (var i in value.Cut(ImageSize)) Images.Add(i); }
        }
        public void AddImage(Image image) => Images.Add(image);
        public void BeginInit() { }
        public void EndInit() { }
        public void AddImage(Image image, string key) => Images.Add(image, key);
        /// <summary>An ImageList with the same pictures, for controls that take one.</summary>
        public ImageList ToImageList()
        {
            var il = new ImageList { ImageSize = ImageSize, ColorDepth = ColorDepth.Depth32Bit };
            foreach (var i in Images) il.Images.Add(i);
            return il;
        }
    }

    public class ImageCollectionImages : List<Image>
    {
        readonly List<string> keys = new List<string>();
        public new void Add(Image image) { base.Add(image); keys.Add(""); }
        public void Add(Image image, string key) { base.Add(image); keys.Add(key ?? ""); }
        public void AddImage(Image image) => Add(image);
        public Image this[string key] { get { int i = keys.IndexOf(key); return i < 0 ? null : this[i]; } }
        public new Image this[int index] { get => index >= 0 && index < Count ? base[index] : null; set => base[index] = value; }
        public new void Clear() { base.Clear(); keys.Clear(); }
        public new void RemoveAt(int index) { base.RemoveAt(index); keys.RemoveAt(index); }
        public int IndexOf(string key) => keys.IndexOf(key);
    }

    /// <summary>Serialized images of an ImageCollection (designer resource): whole images, or a strip
    /// that the collection cuts by its ImageSize.</summary>
    [Serializable]
    public class ImageCollectionStreamer : System.Runtime.Serialization.ISerializable
    {
        public List<Image> Images { get; } = new List<Image>();
        internal List<Image> Strips { get; } = new List<Image>();
        public ImageCollectionStreamer(ImageCollection owner) { if (owner != null) Images.AddRange(owner.Images); }
        protected ImageCollectionStreamer(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            foreach (var e in info)
            {
                if (e.Value is Image img) Strips.Add(img);
                else if (e.Value is byte[] data && data.Length > 0)
                    try { Strips.Add(new Bitmap(new System.IO.MemoryStream(data))); } catch (ArgumentException) { }
            }
        }
        public void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            for (int i = 0; i < Images.Count; i++)
                using (var ms = new System.IO.MemoryStream()) { Images[i].Save(ms, System.Drawing.Imaging.ImageFormat.Png); info.AddValue("Image" + i, ms.ToArray()); }
        }
        /// <summary>The images, strips cut into pieces of the given size.</summary>
        internal IEnumerable<Image> Cut(Size size)
        {
            foreach (var i in Images) yield return i;
            foreach (Bitmap strip in Strips)
            {
                int w = size.Width > 0 && size.Width <= strip.Width ? size.Width : strip.Height;
                if (w <= 0) continue;
                int h = Math.Min(strip.Height, size.Height > 0 ? size.Height : strip.Height);
                for (int x = 0; x + w <= strip.Width; x += w) yield return strip.Clone(new Rectangle(x, 0, w, h), strip.PixelFormat);
            }
        }
    }

    /// <summary>Tool tips for controls, on a WinForms ToolTip.</summary>
    public class ToolTipController : Component
    {
        readonly ToolTip tip = new ToolTip();
        public ToolTipController() { }
        public ToolTipController(IContainer container) { container?.Add(this); }
        public static ToolTipController DefaultController { get; } = new ToolTipController();
        public int InitialDelay { get => tip.InitialDelay; set => tip.InitialDelay = value; }
        public int AutoPopDelay { get => tip.AutoPopDelay; set => tip.AutoPopDelay = value; }
        public int ReshowDelay { get => tip.ReshowDelay; set => tip.ReshowDelay = value; }
        public bool Active { get => tip.Active; set => tip.Active = value; }
        /// <summary>
        /// ShowBeak, Rounded and Appearance are only stored and never reach the WinForms ToolTip,
        /// whereas in DevExpress they change how the hint is drawn.
        /// </summary>
        public bool ShowBeak { get; set; }
        public bool Rounded { get; set; }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public string GetToolTip(Control c) => tip.GetToolTip(c);
        public void SetToolTip(Control c, string text) => tip.SetToolTip(c, text);
        public void ShowHint(string text) { ShowHint(text, Cursor.Position); }
        public void ShowHint(string text, Point screenPoint)
        {
            var f = Form.ActiveForm;
            if (f == null) return;
            tip.Show(text, f, f.PointToClient(screenPoint), tip.AutoPopDelay > 0 ? tip.AutoPopDelay : 5000);
        }
        public void ShowHint(string text, string title) { tip.ToolTipTitle = title; ShowHint(text); }
        public void HideHint() { var f = Form.ActiveForm; if (f != null) tip.Hide(f); }
        protected override void Dispose(bool disposing) { if (disposing) tip.Dispose(); base.Dispose(disposing); }
    }

    public class DXMouseEventArgs : MouseEventArgs
    {
        public DXMouseEventArgs(MouseButtons buttons, int clicks, int x, int y, int delta) : base(buttons, clicks, x, y, delta) { }
        public bool Handled { get; set; }
        public static DXMouseEventArgs GetMouseArgs(MouseEventArgs e) => e as DXMouseEventArgs ?? new DXMouseEventArgs(e.Button, e.Clicks, e.X, e.Y, e.Delta);
    }

    public class KeyShortcut
    {
        public KeyShortcut() { }
        public KeyShortcut(Keys key) { Key = key; }
        public Keys Key { get; }
        public static KeyShortcut Empty { get; } = new KeyShortcut();
        public bool IsExist => Key != Keys.None;
        public override string ToString() => Key == Keys.None ? "" : Key.ToString().Replace(", ", "+");
    }

    /// <summary>A small form that shows a caption while work runs.</summary>
    public class WaitDialogForm : Form
    {
        readonly Label label = new Label { Dock = DockStyle.Fill, TextAlign = ContentAlignment.MiddleCenter };
        public WaitDialogForm() : this("Loading Data. Please Wait.", "") { }
        public WaitDialogForm(string caption) : this(caption, "") { }
        public WaitDialogForm(string caption, string title) : this(caption, title, new Size(260, 50)) { }
        public WaitDialogForm(string caption, string title, Size size) : this(caption, title, size, null) { }
        public WaitDialogForm(string caption, string title, Size size, Form parent)
        {
            FormBorderStyle = FormBorderStyle.FixedToolWindow;
            StartPosition = FormStartPosition.CenterScreen;
            ShowInTaskbar = false;
            TopMost = true;
            ControlBox = false;
            ClientSize = size;
            Text = title ?? "";
            Controls.Add(label);
            Caption = caption;
            Show();
            Refresh();
        }
        public string Caption { get => label.Text; set { label.Text = value ?? ""; label.Refresh(); } }
        public void SetCaption(string caption) { Caption = caption; Application.DoEvents(); }
        public string GetCaption() => Caption;
        // Mono's Form ignores a close while another form that is modal is active (under a window manager,
        // the dialog that showed the wait); the wait closes whenever the program closes it.
        protected override void WndProc(ref Message m) { if (m.Msg == 0x10) Dispose(); else base.WndProc(ref m); }
    }
}

namespace DevExpress.Utils.Drawing
{
    public enum ObjectState { Normal = 0, Hot = 1, Pressed = 2, Disabled = 4, Selected = 8 }

    /// <summary>Wraps the Graphics of a paint call.</summary>
    public class GraphicsCache : IDisposable
    {
        public GraphicsCache(Graphics g) { Graphics = g; }
        public GraphicsCache(PaintEventArgs e) { Graphics = e.Graphics; PaintArgs = e; }
        public Graphics Graphics { get; }
        public PaintEventArgs PaintArgs { get; }
        /// <summary>
        /// Each call makes a new brush or pen, unlike the DevExpress GraphicsCache, which hands out
        /// brushes and pens it keeps and frees them when it is disposed. The Dispose below does
        /// nothing.
        /// </summary>
        public Brush GetSolidBrush(Color c) => new SolidBrush(c);
        public Pen GetPen(Color c) => new Pen(c);
        public void FillRectangle(Brush b, Rectangle r) => Graphics.FillRectangle(b, r);
        public void FillRectangle(Color c, Rectangle r) { using (var b = new SolidBrush(c)) Graphics.FillRectangle(b, r); }
        public void DrawRectangle(Pen p, Rectangle r) => Graphics.DrawRectangle(p, r);
        public void DrawString(string s, Font f, Brush b, Rectangle r, StringFormat sf) => Graphics.DrawString(s, f, b, r, sf);
        public void Dispose() { }
    }
}

namespace DevExpress.Utils.Menu { public class DXPopupMenu : ContextMenuStrip { } }
namespace DevExpress.Utils.Frames { public class NotePanel : Panel { } }
namespace DevExpress.Utils.Paint { public class XPaint { } }
namespace DevExpress.Utils.Controls { public interface IXtraResizableControl { } }
