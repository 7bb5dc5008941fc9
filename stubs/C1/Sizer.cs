// Stand-in for ComponentOne Sizer (C1.Win.C1Sizer): a container that lays its children out on the band grid its GridDefinition describes.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;

namespace C1.Win.C1Sizer
{
    public enum AutoSizeEnum { None = 0, asNone = 0, Grid = 1, Width = 2, ControlPreferredClientSize = 3, asVertical = 4 }

    public class C1Sizer : Panel, ISupportInitialize
    {
        string _def;
        AutoSizeEnum _mode;
        bool _init;
        List<(double pct, bool fix)> _rows, _cols;
        readonly Dictionary<Control, int[]> _spans = new Dictionary<Control, int[]>();
        Size _base;

        // "<row bands>\t<column bands>", each band "percent:fixed:flag;". Empty or unreadable: no layout.
        public string GridDefinition
        {
            get => _def;
            set
            {
                _def = value;
                _rows = _cols = null;
                var parts = (value ?? "").Split('\t');
                if (parts.Length >= 2) { _rows = Bands(parts[0]); _cols = Bands(parts[1]); }
                _spans.Clear();
                PerformLayout();
            }
        }

        static List<(double, bool)> Bands(string s)
        {
            var list = new List<(double, bool)>();
            foreach (var b in s.Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
            {
                // Only the first two fields of a band, the percent and the fixed flag, are read
                // and any further field is ignored, so SplitterWidth here only sets the gap around
                // each child and no splitter can be dragged, unlike C1Sizer, whose bands can carry
                // splitters the user moves.
                var f = b.Split(':');
                if (!double.TryParse(f[0], NumberStyles.Float, CultureInfo.InvariantCulture, out double p) || p < 0) return null;
                list.Add((p, f.Length > 1 && string.Equals(f[1].Trim(), "True", StringComparison.OrdinalIgnoreCase)));
            }
            return list.Count > 0 ? list : null;
        }

        // None leaves the children where they are; the other modes keep them on the band grid as the sizer resizes.
        public new AutoSizeEnum AutoSizeMode { get => _mode; set { _mode = value; _spans.Clear(); PerformLayout(); } }
        public int SplitterWidth { get; set; } = 4;

        public void BeginInit() { _init = true; }
        public void EndInit() { _init = false; PerformLayout(); }

        protected override void OnControlRemoved(ControlEventArgs e)
        {
            _spans.Remove(e.Control);
            base.OnControlRemoved(e);
        }

        // Band edges for an extent: fixed bands keep their size at capture time, the others share the rest.
        static int[] Edges(List<(double pct, bool fix)> bands, int extent, int baseExtent)
        {
            double fixedPx = bands.Where(b => b.fix).Sum(b => b.pct * baseExtent / 100);
            double flex = bands.Where(b => !b.fix).Sum(b => b.pct), rest = Math.Max(0, extent - fixedPx);
            var e = new int[bands.Count + 1];
            double pos = 0;
            for (int i = 0; i < bands.Count; i++)
            {
                pos += bands[i].fix ? bands[i].pct * baseExtent / 100 : flex > 0 ? rest * bands[i].pct / flex : 0;
                e[i + 1] = (int)Math.Round(pos);
            }
            e[bands.Count] = extent;
            return e;
        }

        static int Nearest(int[] edges, int v, int from, int to)
        {
            int best = from;
            for (int i = from; i <= to; i++) if (Math.Abs(edges[i] - v) < Math.Abs(edges[best] - v)) best = i;
            return best;
        }

        protected override void OnLayout(LayoutEventArgs levent)
        {
            base.OnLayout(levent);
            var cs = ClientSize;
            if (_init || _mode == AutoSizeEnum.None || _rows == null || _cols == null || cs.Width <= 0 || cs.Height <= 0) return;
            if (_spans.Count == 0) _base = cs;
            var ry = Edges(_rows, cs.Height, _base.Height);
            var cx = Edges(_cols, cs.Width, _base.Width);
            int gap = SplitterWidth / 2;
            foreach (Control c in Controls)
            {
                if (c.Dock != DockStyle.None) continue;
                if (!_spans.TryGetValue(c, out var sp))
                {
                    int r0 = Nearest(ry, c.Top, 0, _rows.Count - 1), c0 = Nearest(cx, c.Left, 0, _cols.Count - 1);
                    _spans[c] = sp = new[] { r0, Nearest(ry, c.Bottom, r0 + 1, _rows.Count) - 1, c0, Nearest(cx, c.Right, c0 + 1, _cols.Count) - 1 };
                }
                var rc = Rectangle.FromLTRB(cx[sp[2]] + gap, ry[sp[0]] + gap, cx[sp[3] + 1] - gap, ry[sp[1] + 1] - gap);
                if (rc.Width > 0 && rc.Height > 0 && c.Bounds != rc) c.Bounds = rc;
            }
        }
    }
}
