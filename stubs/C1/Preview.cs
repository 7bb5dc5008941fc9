// Stand-in for ComponentOne Preview (C1.C1Preview): a print document (System.Drawing.Printing) made of texts, tables and grids, flowed over pages.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;
using System.Linq;
using C1.Win.C1FlexGrid;

namespace C1.C1Preview
{
    public enum AlignHorzEnum { Left, Center, Right }

    // Unset attributes (null, Color.Empty) are inherited from the row, column, table and document.
    public class Style
    {
        public Font Font { get; set; }
        public Color TextColor { get; set; }
        public Color BackColor { get; set; }
        public AlignHorzEnum? TextAlignHorz { get; set; }
    }

    public abstract class RenderObject
    {
        public Style Style { get; } = new Style();
        // Draws from 'start' into the area; returns where to go on next page, or -1 when done.
        internal abstract int Render(C1PrintDocument doc, Graphics g, RectangleF area, int start, bool pageTop, out float height);
    }

    public class RenderArea
    {
        public List<RenderObject> Children { get; } = new List<RenderObject>();
    }

    public class RenderText : RenderObject
    {
        public RenderText() { }
        public RenderText(string text) { Text = text; }
        public string Text { get; set; } = "";

        internal override int Render(C1PrintDocument doc, Graphics g, RectangleF area, int start, bool pageTop, out float height)
        {
            var f = Style.Font ?? doc.Style.Font;
            height = g.MeasureString(Text, f, (int)area.Width).Height;
            if (height > area.Height && !pageTop) { height = 0; return 0; }
            using (var br = new SolidBrush(Style.TextColor.IsEmpty ? Color.Black : Style.TextColor))
            using (var sf = Doc.Format(Style.TextAlignHorz))
                g.DrawString(Text, f, br, new RectangleF(area.X, area.Y, area.Width, height), sf);
            return -1;
        }
    }

    public class TableCell
    {
        public string Text { get; set; } = "";
        public Style Style { get; } = new Style();
        public int SpanCols { get; set; } = 1;
    }

    public class TableRow { public Style Style { get; } = new Style(); }

    public class TableCol
    {
        public Style Style { get; } = new Style();
        public float Width { get; set; }
    }

    public class TableRowCollection
    {
        internal readonly List<TableRow> L = new List<TableRow>();
        public int Count
        {
            get => L.Count;
            set { while (L.Count < value) L.Add(new TableRow()); if (L.Count > value) L.RemoveRange(Math.Max(0, value), L.Count - Math.Max(0, value)); }
        }
        public TableRow this[int index] { get { if (index >= Count) Count = index + 1; return L[index]; } }
    }

    public class TableColCollection
    {
        internal readonly List<TableCol> L = new List<TableCol>();
        public int Count
        {
            get => L.Count;
            set { while (L.Count < value) L.Add(new TableCol()); if (L.Count > value) L.RemoveRange(Math.Max(0, value), L.Count - Math.Max(0, value)); }
        }
        public TableCol this[int index] { get { if (index >= Count) Count = index + 1; return L[index]; } }
    }

    public class TableCellCollection
    {
        readonly RenderTable T;
        internal readonly Dictionary<(int, int), TableCell> D = new Dictionary<(int, int), TableCell>();
        internal TableCellCollection(RenderTable t) { T = t; }
        // Addressing a cell past the end grows the table.
        public TableCell this[int row, int col]
        {
            get
            {
                if (row >= T.Rows.Count) T.Rows.Count = row + 1;
                if (col >= T.Cols.Count) T.Cols.Count = col + 1;
                if (!D.TryGetValue((row, col), out var c)) D[(row, col)] = c = new TableCell();
                return c;
            }
        }
    }

    public class RenderTable : RenderObject
    {
        public RenderTable() { Cells = new TableCellCollection(this); }
        public TableCellCollection Cells { get; }
        public TableRowCollection Rows { get; } = new TableRowCollection();
        public TableColCollection Cols { get; } = new TableColCollection();

        T Pick<T>(int r, int c, Func<Style, T> get, Func<T, bool> isSet, T fallback)
        {
            Cells.D.TryGetValue((r, c), out var cell);
            foreach (var s in new[] { cell?.Style, Rows.L[r].Style, Cols.L[c].Style, Style })
                if (s != null && isSet(get(s))) return get(s);
            return fallback;
        }

        internal override int Render(C1PrintDocument doc, Graphics g, RectangleF area, int start, bool pageTop, out float height)
        {
            height = 0;
            int nc = Cols.Count;
            if (nc == 0 || Rows.Count == 0) return -1;
            Font FontAt(int r, int c) => Pick(r, c, s => s.Font, f => f != null, doc.Style.Font);
            // Columns: the given width, else the widest single-column text; scaled down to the area.
            var w = new float[nc];
            for (int c = 0; c < nc; c++)
                w[c] = Cols.L[c].Width > 0 ? Cols.L[c].Width : Enumerable.Range(0, Rows.Count)
                    .Where(r => Cells.D.TryGetValue((r, c), out var x) && x.SpanCols <= 1)
                    .Select(r => g.MeasureString(Cells.D[(r, c)].Text, FontAt(r, c)).Width + 6).DefaultIfEmpty(20).Max();
            float k = Math.Min(1, area.Width / Math.Max(1, w.Sum()));
            for (int c = 0; c < nc; c++) w[c] *= k;
            int row = start;
            for (; row < Rows.Count; row++)
            {
                float h = 0;
                for (int c = 0; c < nc; c++)
                    if (Cells.D.TryGetValue((row, c), out var x))
                        h = Math.Max(h, g.MeasureString(x.Text, FontAt(row, c), (int)Math.Max(1, SpanWidth(w, c, x.SpanCols) - 4)).Height + 2);
                if (h == 0) h = FontAt(row, 0).GetHeight(g) + 2;
                if (height + h > area.Height && !(pageTop && row == start)) break;
                float x0 = area.X;
                for (int c = 0; c < nc; c++)
                {
                    Cells.D.TryGetValue((row, c), out var cell);
                    int span = Math.Max(1, Math.Min(cell?.SpanCols ?? 1, nc - c));
                    var rc = new RectangleF(x0, area.Y + height, SpanWidth(w, c, span), h);
                    var back = Pick(row, c, s => s.BackColor, col => !col.IsEmpty, Color.Empty);
                    if (!back.IsEmpty) using (var b = new SolidBrush(back)) g.FillRectangle(b, rc);
                    if (cell != null && cell.Text != "")
                        using (var br = new SolidBrush(Pick(row, c, s => s.TextColor, col => !col.IsEmpty, Color.Black)))
                        using (var sf = Doc.Format(Pick<AlignHorzEnum?>(row, c, s => s.TextAlignHorz, a => a.HasValue, null)))
                            g.DrawString(cell.Text, FontAt(row, c), br, new RectangleF(rc.X + 2, rc.Y + 1, rc.Width - 4, rc.Height - 2), sf);
                    x0 += rc.Width;
                    c += span - 1;
                }
                height += h;
            }
            return row >= Rows.Count ? -1 : row;
        }

        static float SpanWidth(float[] w, int c, int span) => w.Skip(c).Take(Math.Max(1, span)).Sum();
    }

    // A C1FlexGrid as printed: visible rows and columns, the fixed rows repeated on each page.
    public class RenderC1Printable : RenderObject
    {
        readonly C1FlexGrid _grid;
        public RenderC1Printable(C1FlexGrid grid) { _grid = grid; }
        internal override int Render(C1PrintDocument doc, Graphics g, RectangleF area, int start, bool pageTop, out float height) =>
            _grid.PrintRows(g, area, start, pageTop, out height);
    }

    internal static class Doc
    {
        internal static StringFormat Format(AlignHorzEnum? a) => new StringFormat
        {
            Alignment = a == AlignHorzEnum.Center ? StringAlignment.Center : a == AlignHorzEnum.Right ? StringAlignment.Far : StringAlignment.Near,
            LineAlignment = StringAlignment.Center,
            Trimming = StringTrimming.EllipsisCharacter
        };
    }

    // Body objects are flowed top to bottom inside the margins; a page number is printed at the foot of each page.
    public class C1PrintDocument : PrintDocument
    {
        /// <summary>
        /// Pages come from PrintDocument's print events, walking the body with these counters;
        /// ComponentOne's C1PrintDocument is not a PrintDocument and lays out its pages in its own
        /// Generate step.
        /// </summary>
        int _obj, _start, _page;
        public RenderArea Body { get; } = new RenderArea();
        public Style Style { get; } = new Style { Font = new Font("Arial", 9f) };

        protected override void OnBeginPrint(PrintEventArgs e)
        {
            _obj = _start = _page = 0;
            base.OnBeginPrint(e);
        }

        protected override void OnPrintPage(PrintPageEventArgs e)
        {
            base.OnPrintPage(e);
            RectangleF area = e.MarginBounds;
            float y = area.Top;
            _page++;
            while (_obj < Body.Children.Count)
            {
                int next = Body.Children[_obj].Render(this, e.Graphics, new RectangleF(area.X, y, area.Width, area.Bottom - y), _start, y == area.Top, out float h);
                y += h;
                if (next >= 0) { _start = next; break; }
                _obj++;
                _start = 0;
                y += 6;
            }
            using (var sf = Doc.Format(AlignHorzEnum.Center))
                e.Graphics.DrawString(_page.ToString(), Style.Font, Brushes.Black, new RectangleF(area.X, area.Bottom + 4, area.Width, Style.Font.GetHeight(e.Graphics) + 4), sf);
            e.HasMorePages = _obj < Body.Children.Count;
        }
    }
}
