// Stand-in for DevExpress.XtraReports.UI (XtraReport, bands, XRLabel and data bindings): a plain
// report renderer. CreateDocument runs the bands over the rows of DataSource (group headers when a
// group field's value changes) and lays the labels out onto the PrintingSystem's pages; ShowPreview
// shows them; ExportToXls writes each printed band's label texts as a row.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Drawing.Printing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.XtraPrinting;

namespace DevExpress.XtraReports.UI
{
    public enum XRColumnSortOrder { None, Ascending, Descending }

    public class GroupField
    {
        public GroupField() { }
        public GroupField(string fieldName) { FieldName = fieldName; }
        public GroupField(string fieldName, XRColumnSortOrder sortOrder) { FieldName = fieldName; SortOrder = sortOrder; }
        public string FieldName { get; set; } = "";
        public XRColumnSortOrder SortOrder { get; set; } = XRColumnSortOrder.Ascending;
    }

    public class XRBinding
    {
        public XRBinding(string propertyName, object dataSource, string dataMember) { PropertyName = propertyName; DataSource = dataSource; DataMember = dataMember; }
        public string PropertyName { get; }
        public object DataSource { get; }
        public string DataMember { get; }
        public string FormatString { get; set; }
    }

    public class XRBindingCollection : List<XRBinding>
    {
        public XRBinding Add(string propertyName, object dataSource, string dataMember)
        {
            var b = new XRBinding(propertyName, dataSource, dataMember);
            Add(b);
            return b;
        }
        public XRBinding Add(string propertyName, object dataSource, string dataMember, string formatString)
        {
            var b = Add(propertyName, dataSource, dataMember);
            b.FormatString = formatString;
            return b;
        }
    }

    public class XRControl : Component
    {
        public string Name { get; set; }
        public string Text { get; set; } = "";
        public object Tag { get; set; }
        public bool Visible { get; set; } = true;
        public Font Font { get; set; }
        public Color ForeColor { get; set; } = Color.Black;
        public Color BackColor { get; set; } = Color.Transparent;
        public Color BorderColor { get; set; } = Color.Black;
        public DevExpress.XtraPrinting.BorderSide Borders { get; set; }
        public int BorderWidth { get; set; } = 1;
        public TextAlignment TextAlignment { get; set; } = TextAlignment.TopLeft;
        public bool CanGrow { get; set; } = true;
        public bool CanShrink { get; set; }
        public bool WordWrap { get; set; } = true;
        public XRBindingCollection DataBindings { get; } = new XRBindingCollection();
        public Point Location { get => Point.Round(LocationF); set => LocationF = value; }
        public PointF LocationF { get; set; }
        public Size Size { get => Size.Round(SizeF); set => SizeF = value; }
        public SizeF SizeF { get; set; } = new SizeF(100, 23);
        public RectangleF BoundsF => new RectangleF(LocationF, SizeF);
        public int Left { get => Location.X; set => LocationF = new PointF(value, LocationF.Y); }
        public int Top { get => Location.Y; set => LocationF = new PointF(LocationF.X, value); }
        public int Width { get => Size.Width; set => SizeF = new SizeF(value, SizeF.Height); }
        public int Height { get => Size.Height; set => SizeF = new SizeF(SizeF.Width, value); }

        /// <summary>The text this control prints for the current row.</summary>
        internal virtual string TextFor(DataRow row)
        {
            // Only a binding to the Text property is read. In XtraReports other properties, such
            // as ForeColor or Tag, can be bound too, but in this stub a binding of any other
            // property name changes nothing.
            var b = DataBindings.FirstOrDefault(x => x.PropertyName == "Text");
            if (b == null) return Text;
            object v = XtraReport.Value(b, row);
            if (v == null || v is DBNull) return "";
            return string.IsNullOrEmpty(b.FormatString) ? Convert.ToString(v) : string.Format(b.FormatString, v);
        }

        internal virtual void Print(BrickGraphics g, DataRow row, float y, Font defaultFont, List<string> cells)
        {
            if (!Visible) return;
            string text = TextFor(row);
            cells.Add(text);
            var alignment = TextAlignment.ToString();
            var brick = new TextBrick
            {
                Text = text, Font = Font ?? defaultFont, ForeColor = ForeColor, BackColor = BackColor,
                Alignment = alignment.EndsWith("Center") ? StringAlignment.Center : alignment.EndsWith("Right") ? StringAlignment.Far : StringAlignment.Near,
            };
            // Each label is drawn at its own fixed SizeF. In this stub CanGrow, CanShrink,
            // WordWrap and Borders are never read, unlike XtraReports, where a CanGrow label grows
            // to fit its text and Borders draws the chosen borders.
            g.DrawBrick(brick, new RectangleF(LocationF.X, y + LocationF.Y, SizeF.Width, SizeF.Height));
        }
    }

    public class XRLabel : XRControl { }
    public class XRLine : XRControl
    {
        internal override void Print(BrickGraphics g, DataRow row, float y, Font defaultFont, List<string> cells)
        {
            if (Visible) g.DrawBrick(new TextBrick { BackColor = ForeColor }, new RectangleF(LocationF.X, y + LocationF.Y + SizeF.Height / 2, SizeF.Width, 1));
        }
    }
    public class XRPictureBox : XRControl
    {
        public Image Image { get; set; }
        internal override void Print(BrickGraphics g, DataRow row, float y, Font defaultFont, List<string> cells)
        {
            if (Visible && Image != null) g.DrawBrick(new ImageBrick(Image) { BorderColor = Color.Empty }, new RectangleF(LocationF.X, y + LocationF.Y, SizeF.Width, SizeF.Height));
        }
    }
    public enum PageInfo { None, Number, NumberOfTotal, DateTime }
    public class XRPageInfo : XRControl
    {
        public PageInfo PageInfo { get; set; }
        public string Format { get; set; }
        /// <summary>
        /// Only PageInfo.DateTime is filled in. For Number and NumberOfTotal this stub prints Text,
        /// unlike XtraReports, which prints the page number or the page count there. A Format such
        /// as "{0:d}" is cut down to "d" before it goes to DateTime.ToString.
        /// </summary>
        internal override string TextFor(DataRow row) => PageInfo == PageInfo.DateTime ? DateTime.Now.ToString(string.IsNullOrEmpty(Format) ? "g" : Format.Trim('{', '}').Replace("0:", "")) : Text;
    }

    public class XRControlCollection : List<XRControl>
    {
        public new void AddRange(IEnumerable<XRControl> controls) { foreach (var c in controls) Add(c); }
    }

    public class Band : Component
    {
        public string Name { get; set; }
        public float HeightF { get; set; } = 100;
        public int Height { get => (int)HeightF; set => HeightF = value; }
        public bool Visible { get; set; } = true;
        public XRControlCollection Controls { get; } = new XRControlCollection();
        public Padding Padding { get; set; }

        internal float Print(BrickGraphics g, DataRow row, float y, Font font, List<string[]> rows)
        {
            if (!Visible) return y;
            var cells = new List<string>();
            foreach (var c in Controls) c.Print(g, row, y, font, cells);
            if (cells.Count > 0) rows.Add(cells.ToArray());
            return y + HeightF;
        }
    }

    public class DetailBand : Band { }
    public class TopMarginBand : Band { }
    public class BottomMarginBand : Band { }
    public class PageHeaderBand : Band { }
    public class PageFooterBand : Band { }
    public class ReportHeaderBand : Band { }
    public class ReportFooterBand : Band { }
    public class GroupFooterBand : Band { }
    public class GroupHeaderBand : Band
    {
        public List<GroupField> GroupFields { get; } = new List<GroupField>();
    }

    public class BandCollection : List<Band>
    {
        public new void AddRange(IEnumerable<Band> bands) { foreach (var b in bands) Add(b); }
    }

    /// <summary>A report: bands of labels printed over the rows of DataSource.</summary>
    public class XtraReport : Component
    {
        PrintingSystem ps;
        public BandCollection Bands { get; } = new BandCollection();
        public object DataSource { get; set; }
        public string DataMember { get; set; } = "";
        public Margins Margins { get; set; } = new Margins(100, 100, 100, 100);
        public PaperKind PaperKind { get; set; } = PaperKind.Letter;
        public bool Landscape { get; set; }
        public Font Font { get; set; } = new Font("Tahoma", 9.75f);
        public string Version { get; set; }
        public string Name { get; set; }
        public PrintingSystem PrintingSystem => ps ?? (ps = new PrintingSystem());
        /// <summary>Width of the page in hundredths of an inch.</summary>
        public int PageWidth { get => Landscape ? PrintingSystem.PageSettings.PageSize.Height : PrintingSystem.PageSettings.PageSize.Width; set { } }
        /// <summary>
        /// Setting PageWidth or PageHeight does nothing in this stub, while in XtraReports they set
        /// a custom page size. Here both only read the PrintingSystem's page size, swapped when
        /// Landscape is set.
        /// </summary>
        public int PageHeight { get => Landscape ? PrintingSystem.PageSettings.PageSize.Width : PrintingSystem.PageSettings.PageSize.Height; set { } }

        internal static object Value(XRBinding b, DataRow row)
        {
            string member = b.DataMember ?? "";
            string column = member.Contains('.') ? member.Substring(member.LastIndexOf('.') + 1) : member;
            string table = member.Contains('.') ? member.Substring(0, member.LastIndexOf('.')) : null;
            if (row != null && row.Table.Columns.Contains(column) && (table == null || row.Table.TableName == table || !(b.DataSource is DataSet)))
                return row[column];
            DataTable t = b.DataSource as DataTable ?? (b.DataSource is DataSet ds ? (table != null && ds.Tables.Contains(table) ? ds.Tables[table] : ds.Tables.Count > 0 ? ds.Tables[0] : null) : null);
            if (t != null && t.Rows.Count > 0 && t.Columns.Contains(column)) return t.Rows[0][column];
            return null;
        }

        DataTable SourceTable()
        {
            if (DataSource is DataTable t) return t;
            if (DataSource is DataView v) return v.ToTable();
            if (DataSource is DataSet ds) return !string.IsNullOrEmpty(DataMember) && ds.Tables.Contains(DataMember) ? ds.Tables[DataMember] : ds.Tables.Count > 0 ? ds.Tables[0] : null;
            return null;
        }

        public void CreateDocument() => new ReportLink(this).CreateDocument();

        internal void Render(BrickGraphics g)
        {
            var table = SourceTable();
            var headers = Bands.OfType<GroupHeaderBand>().ToList();
            var fields = headers.SelectMany(h => h.GroupFields).Where(f => table != null && table.Columns.Contains(f.FieldName)).ToList();
            List<DataRow> rows = new List<DataRow>();
            if (table != null)
            {
                var view = new DataView(table);
                // A group field whose SortOrder is None still sorts ascending here, because only
                // Descending adds " DESC". XtraReports leaves the rows in source order for such a
                // field.
                if (fields.Count > 0) view.Sort = string.Join(",", fields.Select(f => "[" + f.FieldName + "]" + (f.SortOrder == XRColumnSortOrder.Descending ? " DESC" : "")));
                rows = view.Cast<DataRowView>().Select(r => r.Row).ToList();
            }
            var textRows = PrintingSystem.TextRows;
            float y = 0;
            DataRow first = rows.FirstOrDefault();
            foreach (var b in Bands.OfType<ReportHeaderBand>()) y = b.Print(g, first, y, Font, textRows);
            // The page header bands print once at the top, and the page footer bands once after
            // the report footer. XtraReports prints them on every page instead.
            foreach (var b in Bands.OfType<PageHeaderBand>()) y = b.Print(g, first, y, Font, textRows);
            object[] lastKey = null;
            foreach (var row in rows)
            {
                var key = fields.Select(f => row[f.FieldName]).ToArray();
                if (lastKey == null || !key.SequenceEqual(lastKey))
                {
                    if (lastKey != null) foreach (var b in Bands.OfType<GroupFooterBand>()) y = b.Print(g, row, y, Font, textRows);
                    // Every group header prints again when any group field changes, so nested
                    // groups repeat their outer headers. In XtraReports only the levels whose
                    // fields changed print a new header.
                    foreach (var h in headers) y = h.Print(g, row, y, Font, textRows);
                    lastKey = key;
                }
                foreach (var b in Bands.OfType<DetailBand>()) y = b.Print(g, row, y, Font, textRows);
            }
            if (lastKey != null) foreach (var b in Bands.OfType<GroupFooterBand>()) y = b.Print(g, rows.Last(), y, Font, textRows);
            foreach (var b in Bands.OfType<ReportFooterBand>()) y = b.Print(g, rows.LastOrDefault(), y, Font, textRows);
            foreach (var b in Bands.OfType<PageFooterBand>()) y = b.Print(g, rows.LastOrDefault(), y, Font, textRows);
        }

        public void ShowPreview() { CreateDocument(); PrintingSystem.ShowPreview(); }
        public void ShowPreviewDialog() { CreateDocument(); PrintingSystem.ShowPreviewDialog(); }
        public void ExportToXls(string path) { if (PrintingSystem.Pages.Count == 0) CreateDocument(); PrintingSystem.ExportToXls(path); }

        class ReportLink : LinkBase
        {
            readonly XtraReport report;
            public ReportLink(XtraReport report)
            {
                this.report = report;
                Margins = report.Margins;
                Use(report.PrintingSystem);
            }
            /// <summary>The report lays its bands out in hundredths of an inch; the pages are drawn at 96 dpi.</summary>
            protected override void Render(BrickGraphics g)
            {
                report.Render(g);
                for (int i = 0; i < g.bricks.Count; i++)
                {
                    var r = g.bricks[i].Item2;
                    g.bricks[i] = Tuple.Create(g.bricks[i].Item1, new RectangleF(r.X * .96f, r.Y * .96f, r.Width * .96f, r.Height * .96f));
                }
            }
        }
    }
}
