// Stand-in for ComponentOne FlexGrid (C1.Win.C1FlexGrid.C1FlexGrid): layout, painting, mouse and keyboard, editing and printing of the grid.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using BorderStyleEnum = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum;

namespace C1.Win.C1FlexGrid
{
    public partial class C1FlexGrid
    {
        readonly VScrollBar _vs = new VScrollBar();
        readonly HScrollBar _hs = new HScrollBar();
        TextBox _ed;
        int _edRow = -1, _edCol = -1, _row = -1, _col = -1, _resizeCol = -1, _resizeX, _resizeW;
        // Visible rows (columns) in display order, their offsets, how many do not scroll, and extents.
        int[] _vr = new int[0], _vy = new int[0], _vc = new int[0], _vx = new int[0];
        int _nfr, _nfc, _fixH, _fixW, _totH, _totW, _viewW, _viewH;
        ScrollBars _scrollBars = ScrollBars.Both;
        BorderStyleEnum _border = BorderStyleEnum.FixedSingle;
        Font _bold, _boldOf;

        void InitView()
        {
            _vs.Visible = _hs.Visible = false;
            _vs.ValueChanged += (s, e) => Invalidate();
            _hs.ValueChanged += (s, e) => Invalidate();
            Controls.Add(_vs);
            Controls.Add(_hs);
        }

        public BorderStyleEnum BorderStyle { get => _border; set { _border = value; Changed(true); } }
        public ScrollBars ScrollBars { get => _scrollBars; set { _scrollBars = value; Changed(true); } }
        /// <summary>
        /// This stub reads SelectionMode only to decide whether the whole cursor row or just the
        /// cursor cell is highlighted. Mouse drags and shifted arrow keys never extend a selection
        /// here, while C1FlexGrid uses this mode to let the user select ranges of cells.
        /// </summary>
        public SelectionModeEnum SelectionMode { get; set; }
        public HighLightEnum HighLight { get; set; } = HighLightEnum.Always;
        public FocusRectEnum FocusRect { get; set; } = FocusRectEnum.Light;
        public KeyActionEnum KeyActionEnter { get; set; } = KeyActionEnum.MoveDown;
        public ShowSortPositionEnum ShowSortPosition { get; set; } = ShowSortPositionEnum.Top;

        // The cursor cell.
        public int Row
        {
            get { if (_row < Rows.Fixed || _row >= Rows.Count) _row = Rows.Count > Rows.Fixed ? Math.Max(Rows.Fixed, Math.Min(_row, Rows.Count - 1)) : -1; return _row; }
            set => Select(value, Col);
        }
        public int Col
        {
            get { if (_col < Cols.Fixed || _col >= Cols.Count) _col = Cols.Count > Cols.Fixed ? Math.Max(Cols.Fixed, Math.Min(_col, Cols.Count - 1)) : -1; return _col; }
            set => Select(Row, value);
        }
        public int MouseRow { get; private set; } = -1;
        public int MouseCol { get; private set; } = -1;

        public void Select(int row, int col)
        {
            CommitEdit(false);
            _row = row;
            _col = col;
            EnsureVisible(row, col);
            Invalidate();
        }

        int B => _border == BorderStyleEnum.None ? 0 : _border == BorderStyleEnum.FixedSingle ? 1 : 2;
        int SY => _vs.Visible ? _vs.Value : 0;
        int SX => _hs.Visible ? _hs.Value : 0;
        int RowTop(int k) => B + (k < _nfr ? _vy[k] : _vy[k] - SY);
        int RowH(int k) => (k + 1 < _vy.Length ? _vy[k + 1] : _totH) - _vy[k];
        int ColLeft(int j) => B + (j < _nfc ? _vx[j] : _vx[j] - SX);
        int ColW(int j) => (j + 1 < _vx.Length ? _vx[j + 1] : _totW) - _vx[j];

        #region Layout
        internal void EnsureLayout()
        {
            if (!_dirty) return;
            _dirty = false;
            Rows.Renumber();
            Cols.Renumber();
            ComputeTree();
            Build(Rows.L.Select(r => r.Visible && !r.Hidden ? r.Height : 0), Rows.Fixed + Rows.Frozen, out _vr, out _vy, out _nfr, out _fixH, out _totH);
            Build(Cols.L.Select(c => c.Visible ? c.Width : 0), Cols.Fixed + Cols.Frozen, out _vc, out _vx, out _nfc, out _fixW, out _totW);
            UpdateScroll();
        }

        static void Build(IEnumerable<int> sizes, int nfix, out int[] idx, out int[] pos, out int nf, out int fixExt, out int total)
        {
            var li = new List<int>();
            var lp = new List<int>();
            int p = 0, i = 0;
            nf = fixExt = 0;
            foreach (var s in sizes)
            {
                if (s > 0)
                {
                    li.Add(i);
                    lp.Add(p);
                    p += s;
                    if (i < nfix) { nf = li.Count; fixExt = p; }
                }
                i++;
            }
            idx = li.ToArray();
            pos = lp.ToArray();
            total = p;
        }

        void UpdateScroll()
        {
            int w = ClientSize.Width - 2 * B, h = ClientSize.Height - 2 * B;
            int sw = SystemInformation.VerticalScrollBarWidth, sh = SystemInformation.HorizontalScrollBarHeight;
            bool allowV = _scrollBars == ScrollBars.Both || _scrollBars == ScrollBars.Vertical;
            bool allowH = _scrollBars == ScrollBars.Both || _scrollBars == ScrollBars.Horizontal;
            bool v = false, hz = false;
            for (int i = 0; i < 2; i++)
            {
                hz = allowH && _totW > w - (v ? sw : 0);
                v = allowV && _totH > h - (hz ? sh : 0);
            }
            _viewW = Math.Max(0, w - (v ? sw : 0));
            _viewH = Math.Max(0, h - (hz ? sh : 0));
            Setup(_vs, v, new Rectangle(B + _viewW, B, sw, _viewH), _totH - _fixH, _viewH - _fixH, Rows.DefaultSize);
            Setup(_hs, hz, new Rectangle(B, B + _viewH, _viewW, sh), _totW - _fixW, _viewW - _fixW, 20);
        }

        static void Setup(ScrollBar sb, bool on, Rectangle rc, int content, int page, int small)
        {
            if (on)
            {
                sb.Bounds = rc;
                sb.Minimum = 0;
                sb.LargeChange = Math.Max(1, page);
                sb.SmallChange = Math.Max(1, small);
                sb.Maximum = Math.Max(0, content - 1);
                int max = Math.Max(0, content - Math.Max(1, page));
                if (sb.Value > max) sb.Value = max;
            }
            else if (sb.Value != 0) sb.Value = 0;
            sb.Visible = on;
        }

        protected override void OnSizeChanged(EventArgs e)
        {
            base.OnSizeChanged(e);
            _dirty = true;
            Invalidate();
        }

        void EnsureVisible(int r, int c)
        {
            EnsureLayout();
            int k = Array.IndexOf(_vr, r), j = Array.IndexOf(_vc, c);
            if (k >= _nfr && _vs.Visible) _vs.Value = ScrollTo(_vs, _vy[k] - _fixH, RowH(k), _viewH - _fixH);
            if (j >= _nfc && _hs.Visible) _hs.Value = ScrollTo(_hs, _vx[j] - _fixW, ColW(j), _viewW - _fixW);
        }

        static int ScrollTo(ScrollBar sb, int start, int size, int page)
        {
            int v = sb.Value;
            if (start < v) v = start;
            else if (start + size > v + page) v = start + size - page;
            return Math.Max(0, Math.Min(v, sb.Maximum - sb.LargeChange + 1));
        }
        #endregion

        #region Painting
        protected override void OnPaint(PaintEventArgs e)
        {
            EnsureLayout();
            var g = e.Graphics;
            g.Clear(BackColor);
            int b = B, fw = Math.Min(_fixW, _viewW), fh = Math.Min(_fixH, _viewH);
            PaintArea(g, _nfr, _vr.Length, _nfc, _vc.Length, new Rectangle(b + fw, b + fh, _viewW - fw, _viewH - fh));
            PaintArea(g, 0, _nfr, _nfc, _vc.Length, new Rectangle(b + fw, b, _viewW - fw, fh));
            PaintArea(g, _nfr, _vr.Length, 0, _nfc, new Rectangle(b, b + fh, fw, _viewH - fh));
            PaintArea(g, 0, _nfr, 0, _nfc, new Rectangle(b, b, fw, fh));
            if (_vs.Visible && _hs.Visible) g.FillRectangle(SystemBrushes.Control, b + _viewW, b + _viewH, _vs.Width, _hs.Height);
            if (_border == BorderStyleEnum.FixedSingle) g.DrawRectangle(SystemPens.ControlDark, 0, 0, Width - 1, Height - 1);
            else if (_border == BorderStyleEnum.Fixed3D) ControlPaint.DrawBorder3D(g, ClientRectangle, Border3DStyle.Sunken);
            base.OnPaint(e);
        }

        void PaintArea(Graphics g, int k0, int k1, int j0, int j1, Rectangle clip)
        {
            if (clip.Width <= 0 || clip.Height <= 0 || k0 >= k1 || j0 >= j1) return;
            var state = g.Save();
            g.SetClip(clip);
            int lo = k0, hi = k1;
            while (lo < hi) { int m = (lo + hi) / 2; if (RowTop(m) + RowH(m) <= clip.Top) lo = m + 1; else hi = m; }
            for (int k = lo; k < k1; k++)
            {
                int y = RowTop(k), h = RowH(k);
                if (y >= clip.Bottom) break;
                int r = _vr[k];
                for (int j = j0; j < j1; j++)
                {
                    int x = ColLeft(j), w = ColW(j), t = Span(r, j, j1, ref w);
                    if (x < clip.Right && x + w > clip.Left) DrawCell(g, r, _vc[j], new Rectangle(x, y, w, h), false);
                    j = t;
                }
            }
            g.Restore(state);
        }

        // In a row that allows merging, neighbouring cells with the same text are drawn as one.
        int Span(int r, int j, int j1, ref int w)
        {
            int t = j;
            // Merging here depends only on the row's AllowMerging flag and joins neighbouring
            // cells across columns only. C1FlexGrid also needs the grid's own AllowMerging mode to
            // be set before row or column flags take effect, and it can merge cells down a column
            // as well.
            if (!Rows.L[r].AllowMerging) return t;
            var text = GetDataDisplay(r, _vc[j]);
            if (text == "") return t;
            while (t + 1 < j1 && GetDataDisplay(r, _vc[t + 1]) == text) w += ColW(++t);
            return t;
        }

        IEnumerable<CellStyle> Chain(Row row, Column col, CellInfo ci, bool fx)
        {
            if (ci?.Style != null) yield return ci.Style;
            if (row.St != null) yield return row.St;
            if (col.St != null) yield return col.St;
            if (fx) yield return Styles.Fixed;
            else if (row.IsN) yield return row.Level < 0 ? Styles["GrandTotal"] : Styles["Subtotal" + Math.Min(row.Depth, 5)];
            yield return Styles.Normal;
        }

        internal Font FontOf(int r, int c)
        {
            var row = Rows.L[r];
            var col = Cols.L[c];
            var f = Chain(row, col, row.Info(col.Slot, false), r < Rows.Fixed || c < Cols.Fixed).Select(s => s.F).FirstOrDefault(x => x != null);
            if (f != null) return f;
            if (!row.IsN || r < Rows.Fixed) return Font;
            if (_boldOf != Font) { _bold = new Font(Font, FontStyle.Bold); _boldOf = Font; }
            return _bold;
        }

        internal void DrawCell(Graphics g, int r, int c, Rectangle rc, bool print)
        {
            var row = Rows.L[r];
            var col = Cols.L[c];
            var ci = row.Info(col.Slot, false);
            bool fx = r < Rows.Fixed || c < Cols.Fixed;
            var chain = Chain(row, col, ci, fx).ToList();
            Color back = chain.Select(s => s.Back).FirstOrDefault(x => !x.IsEmpty), fore = chain.Select(s => s.Fore).FirstOrDefault(x => !x.IsEmpty);
            if (back.IsEmpty) back = BackColor;
            if (fore.IsEmpty) fore = ForeColor;
            var align = chain.Select(s => s.Align).FirstOrDefault(a => a.HasValue) ?? TextAlignEnum.GeneralCenter;
            if (!print && !fx && HighLight != HighLightEnum.Never && (HighLight == HighLightEnum.Always || Focused)
                && r == Row && (SelectionMode == SelectionModeEnum.Row || c == Col))
            {
                back = Styles.Highlight.Back;
                fore = Styles.Highlight.Fore;
            }
            using (var br = new SolidBrush(back)) g.FillRectangle(br, rc);
            var lp = fx ? SystemPens.ControlDark : print ? Pens.Gray : Pens.LightGray;
            g.DrawLine(lp, rc.Right - 1, rc.Top, rc.Right - 1, rc.Bottom - 1);
            g.DrawLine(lp, rc.Left, rc.Bottom - 1, rc.Right - 1, rc.Bottom - 1);
            var inner = new Rectangle(rc.X + 2, rc.Y + 1, rc.Width - 5, rc.Height - 3);
            if (c == Tree.Column && r >= Rows.Fixed && Tree.Style != TreeStyleFlags.None) inner = DrawTree(g, row, inner);
            if (IsCheck(r, c))
            {
                var box = new Rectangle(inner.X + (inner.Width - 12) / 2, inner.Y + (inner.Height - 12) / 2, 12, 12);
                g.FillRectangle(Brushes.White, box);
                g.DrawRectangle(Pens.DimGray, box);
                if (this[r, c] is bool on && on)
                    using (var p = new Pen(Color.Black, 2))
                        g.DrawLines(p, new[] { new Point(box.X + 2, box.Y + 6), new Point(box.X + 5, box.Y + 9), new Point(box.X + 10, box.Y + 3) });
                return;
            }
            var img = ci?.Image;
            if (img != null)
            {
                int ih = Math.Min(img.Height, inner.Height), iw = img.Width * ih / Math.Max(1, img.Height);
                g.DrawImage(img, inner.X, inner.Y + (inner.Height - ih) / 2, iw, ih);
                inner = new Rectangle(inner.X + iw + 2, inner.Y, Math.Max(0, inner.Width - iw - 2), inner.Height);
            }
            if (!print && c == _sortCol && r == Rows.Fixed - 1 && ShowSortPosition != ShowSortPositionEnum.None && AllowSorting != AllowSortingEnum.None)
            {
                int ax = inner.Right - 7, ay = inner.Y + inner.Height / 2;
                g.FillPolygon(SystemBrushes.ControlDarkDark, _sortDesc
                    ? new[] { new Point(ax - 4, ay - 2), new Point(ax + 4, ay - 2), new Point(ax, ay + 3) }
                    : new[] { new Point(ax - 4, ay + 3), new Point(ax + 4, ay + 3), new Point(ax, ay - 2) });
                inner.Width -= 12;
            }
            var text = GetDataDisplay(r, c);
            if (text.Length == 0 || inner.Width <= 0) return;
            var font = FontOf(r, c);
            using (var sf = new StringFormat())
            using (var br = new SolidBrush(fore))
            {
                sf.Alignment = align == TextAlignEnum.CenterCenter ? StringAlignment.Center
                    : align == TextAlignEnum.RightCenter || (align == TextAlignEnum.GeneralCenter && !fx && Vals.IsNum(this[r, c])) ? StringAlignment.Far
                    : StringAlignment.Near;
                sf.LineAlignment = StringAlignment.Center;
                sf.Trimming = StringTrimming.EllipsisCharacter;
                if (text.IndexOf('\n') < 0 && inner.Height < 2 * font.GetHeight(g)) sf.FormatFlags |= StringFormatFlags.NoWrap;
                g.DrawString(text, font, br, inner, sf);
            }
            if (!print && FocusRect != FocusRectEnum.None && Focused && !fx && r == Row && c == Col) ControlPaint.DrawFocusRectangle(g, rc);
        }

        // Indentation by depth, lines to the parent and the +/- box of node rows.
        Rectangle DrawTree(Graphics g, Row row, Rectangle inner)
        {
            int ind = Tree.Indent, x0 = inner.X + row.Depth * ind, mid = inner.Y + inner.Height / 2;
            var st = Tree.Style;
            if ((st & (TreeStyleFlags.Lines | TreeStyleFlags.LightLines)) != 0 && row.Depth > 0)
                using (var p = new Pen(Tree.LineColor) { DashStyle = Tree.LineStyle })
                {
                    int lx = x0 - ind / 2;
                    g.DrawLine(p, lx, inner.Top - 1, lx, inner.Bottom + 2);
                    g.DrawLine(p, lx, mid, x0 + 1, mid);
                }
            if (row.IsN && (st & (TreeStyleFlags.Symbols | TreeStyleFlags.SymbolsLeaf)) != 0)
            {
                var box = new Rectangle(x0 + 1, mid - 4, 8, 8);
                g.FillRectangle(Brushes.White, box);
                g.DrawRectangle(Pens.Gray, box);
                g.DrawLine(Pens.Black, box.X + 2, mid, box.Right - 2, mid);
                if (row.Collapsed) g.DrawLine(Pens.Black, box.X + 4, box.Y + 2, box.X + 4, box.Bottom - 2);
                x0 += ind;
            }
            return new Rectangle(x0, inner.Y, Math.Max(0, inner.Right - x0), inner.Height);
        }

        protected override void OnFontChanged(EventArgs e) { base.OnFontChanged(e); Changed(true); }
        protected override void OnGotFocus(EventArgs e) { base.OnGotFocus(e); Invalidate(); }
        protected override void OnLostFocus(EventArgs e) { base.OnLostFocus(e); Invalidate(); }
        #endregion

        #region Mouse and keyboard
        // Index into the visible rows (columns) under a client coordinate, or -1.
        int Hit(int p, bool rows)
        {
            EnsureLayout();
            var pos = rows ? _vy : _vx;
            int nf = rows ? _nfr : _nfc, fix = rows ? _fixH : _fixW, tot = rows ? _totH : _totW, view = rows ? _viewH : _viewW;
            p -= B;
            if (p < 0 || p >= view) return -1;
            int q = p < fix ? p : p + (rows ? SY : SX);
            if (q >= tot) return -1;
            int lo = p < fix ? 0 : nf, hi = p < fix ? nf : pos.Length;
            if (hi <= lo) return -1;
            int k = Array.BinarySearch(pos, lo, hi - lo, q);
            if (k < 0) k = ~k - 1;
            return k < lo ? -1 : k;
        }

        int ResizeHit(int x, int y)
        {
            // Only column widths can be dragged here, by grabbing a right cell edge inside a fixed
            // row. AllowResizingEnum.Rows is never honoured, and Both acts like Columns.
            // C1FlexGrid also lets the user drag row heights for Rows and Both.
            if (AllowResizing != AllowResizingEnum.Columns && AllowResizing != AllowResizingEnum.Both) return -1;
            int k = Hit(y, true);
            if (k < 0 || _vr[k] >= Rows.Fixed) return -1;
            for (int j = 0; j < _vc.Length; j++) if (Math.Abs(x - (ColLeft(j) + ColW(j))) <= 3) return _vc[j];
            return -1;
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            if (!Focused) Focus();
            CommitEdit(false);
            if (e.Button != MouseButtons.Left) return;
            int rc = ResizeHit(e.X, e.Y);
            if (rc >= 0) { _resizeCol = rc; _resizeX = e.X; _resizeW = Cols.L[rc].Width; Capture = true; return; }
            int k = Hit(e.Y, true), j = Hit(e.X, false);
            if (k < 0 || j < 0) return;
            int r = _vr[k], c = _vc[j];
            if (r < Rows.Fixed)
            {
                if (r == Rows.Fixed - 1 && c >= Cols.Fixed && AllowSorting != AllowSortingEnum.None)
                    Sort(_sortCol == c && !_sortDesc ? SortFlags.Descending : SortFlags.Ascending, c);
                return;
            }
            var row = Rows.L[r];
            if (row.IsN && c == Tree.Column && (Tree.Style & (TreeStyleFlags.Symbols | TreeStyleFlags.SymbolsLeaf)) != 0)
            {
                int x0 = ColLeft(j) + 2 + row.Depth * Tree.Indent;
                if (e.X >= x0 && e.X < x0 + Tree.Indent) { row.Collapsed = !row.Collapsed; Changed(true); return; }
            }
            Select(r, c < Cols.Fixed ? Col : c);
            if (c >= Cols.Fixed && IsCheck(r, c)) ToggleCheck(r, c);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            if (_resizeCol >= 0) { Cols.L[_resizeCol].Width = Math.Max(4, _resizeW + e.X - _resizeX); return; }
            int k = Hit(e.Y, true), j = Hit(e.X, false);
            MouseRow = k < 0 ? -1 : _vr[k];
            MouseCol = j < 0 ? -1 : _vc[j];
            if (ResizeHit(e.X, e.Y) >= 0) Cursor.Current = Cursors.VSplit;
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (_resizeCol >= 0) { _resizeCol = -1; Capture = false; }
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            base.OnMouseLeave(e);
            MouseRow = MouseCol = -1;
        }

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            base.OnMouseWheel(e);
            if (_vs.Visible)
                _vs.Value = Math.Max(0, Math.Min(_vs.Value - e.Delta / 120 * 3 * Rows.DefaultSize, _vs.Maximum - _vs.LargeChange + 1));
        }

        protected override bool IsInputKey(Keys keyData)
        {
            switch (keyData & Keys.KeyCode)
            {
                case Keys.Up: case Keys.Down: case Keys.Left: case Keys.Right:
                case Keys.PageUp: case Keys.PageDown: case Keys.Home: case Keys.End: case Keys.Enter:
                    return true;
            }
            return base.IsInputKey(keyData);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.Handled) return;
            int page = Math.Max(1, (_viewH - _fixH) / Math.Max(1, Rows.DefaultSize));
            switch (e.KeyCode)
            {
                case Keys.Up: MoveBy(-1, 0); break;
                case Keys.Down: MoveBy(1, 0); break;
                case Keys.Left: MoveBy(0, -1); break;
                case Keys.Right: MoveBy(0, 1); break;
                case Keys.PageUp: MoveBy(-page, 0); break;
                case Keys.PageDown: MoveBy(page, 0); break;
                case Keys.Home: MoveBy(0, -_vc.Length); break;
                case Keys.End: MoveBy(0, _vc.Length); break;
                case Keys.F2: StartEditing(Row, Col, null); break;
                case Keys.Enter: EnterKey(); break;
                case Keys.Space: if (Row >= 0 && Col >= 0 && IsCheck(Row, Col)) ToggleCheck(Row, Col); break;
                default: return;
            }
            e.Handled = true;
        }

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            base.OnKeyPress(e);
            if (e.Handled || char.IsControl(e.KeyChar) || e.KeyChar == ' ' || Row < 0 || Col < 0) return;
            StartEditing(Row, Col, e.KeyChar.ToString());
            e.Handled = true;
        }

        void EnterKey()
        {
            if (KeyActionEnter == KeyActionEnum.MoveDown) MoveBy(1, 0);
            else if (KeyActionEnter == KeyActionEnum.MoveAcross)
            {
                EnsureLayout();
                int j = Array.IndexOf(_vc, Col);
                if (j + 1 < _vc.Length) MoveBy(0, 1);
                else { MoveBy(1, 0); MoveBy(0, -_vc.Length); }
            }
        }

        // Moves the cursor among the visible, non-fixed rows and columns.
        void MoveBy(int dr, int dc)
        {
            EnsureLayout();
            int kmin = Array.FindIndex(_vr, x => x >= Rows.Fixed), jmin = Array.FindIndex(_vc, x => x >= Cols.Fixed);
            if (kmin < 0 || jmin < 0) return;
            int k = Array.IndexOf(_vr, Row), j = Array.IndexOf(_vc, Col);
            k = k < kmin ? kmin : Math.Max(kmin, Math.Min(k + dr, _vr.Length - 1));
            j = j < jmin ? jmin : Math.Max(jmin, Math.Min(j + dc, _vc.Length - 1));
            Select(_vr[k], _vc[j]);
        }
        #endregion

        #region Editing
        bool CanEdit(int r, int c) => AllowEditing && r >= Rows.Fixed && c >= Cols.Fixed && r < Rows.Count && c < Cols.Count
            && Rows.L[r].AllowEditing && Cols.L[c].AllowEditing;

        // StartEdit may cancel; the typed text is converted to the column's type (or the old value's type).
        void StartEditing(int r, int c, string text)
        {
            if (!CanEdit(r, c) || IsCheck(r, c)) return;
            var e = new RowColEventArgs(r, c);
            StartEdit?.Invoke(this, e);
            if (e.Cancel) return;
            EnsureVisible(r, c);
            int k = Array.IndexOf(_vr, r), j = Array.IndexOf(_vc, c);
            if (k < 0 || j < 0) return;
            if (_ed == null)
            {
                _ed = new TextBox { BorderStyle = System.Windows.Forms.BorderStyle.None, Visible = false };
                _ed.KeyDown += (s, a) =>
                {
                    if (a.KeyCode == Keys.Enter) { CommitEdit(false); EnterKey(); }
                    else if (a.KeyCode == Keys.Escape) CommitEdit(true);
                    else if (a.KeyCode == Keys.Up || a.KeyCode == Keys.Down) { CommitEdit(false); MoveBy(a.KeyCode == Keys.Up ? -1 : 1, 0); }
                    else return;
                    a.Handled = a.SuppressKeyPress = true;
                };
                _ed.LostFocus += (s, a) => CommitEdit(false);
                Controls.Add(_ed);
            }
            _edRow = r;
            _edCol = c;
            _ed.Font = FontOf(r, c);
            _ed.Bounds = new Rectangle(ColLeft(j) + 2, RowTop(k) + 2, Math.Max(4, ColW(j) - 4), Math.Max(4, RowH(k) - 4));
            var v = this[r, c];
            _ed.Text = text ?? (v is DateTime d ? (d.TimeOfDay == TimeSpan.Zero ? d.ToShortDateString() : d.ToString(CultureInfo.CurrentCulture))
                : Convert.ToString(v, CultureInfo.CurrentCulture));
            _ed.Visible = true;
            _ed.Focus();
            if (text == null) _ed.SelectAll(); else _ed.SelectionStart = _ed.Text.Length;
        }

        void CommitEdit(bool cancel)
        {
            if (_edRow < 0) return;
            int r = _edRow, c = _edCol;
            _edRow = _edCol = -1;
            var text = _ed.Text;
            bool refocus = _ed.Focused;
            _ed.Visible = false;
            if (refocus) Focus();
            if (cancel || r >= Rows.Count || c >= Cols.Count) return;
            var t = Cols.L[c].DataType ?? this[r, c]?.GetType();
            object v = text;
            if (t != null && t != typeof(string))
            {
                if (text.Trim() == "") v = null;
                else
                {
                    try { v = Convert.ChangeType(text, Nullable.GetUnderlyingType(t) ?? t, CultureInfo.CurrentCulture); }
                    catch (Exception ex) when (ex is FormatException || ex is InvalidCastException || ex is OverflowException) { return; }
                }
            }
            var ve = new ValidateEditEventArgs(r, c, CheckEnum.None);
            ValidateEdit?.Invoke(this, ve);
            if (ve.Cancel) return;
            SetData(r, c, v, true);
            AfterEdit?.Invoke(this, new RowColEventArgs(r, c));
        }

        void ToggleCheck(int r, int c)
        {
            if (!CanEdit(r, c)) return;
            var e = new RowColEventArgs(r, c);
            StartEdit?.Invoke(this, e);
            if (e.Cancel) return;
            bool on = !(this[r, c] is bool b && b);
            var ve = new ValidateEditEventArgs(r, c, on ? CheckEnum.Checked : CheckEnum.Unchecked);
            ValidateEdit?.Invoke(this, ve);
            if (ve.Cancel) return;
            Rows.L[r].Set(Cols.L[c].Slot, on);
            Changed();
            AfterEdit?.Invoke(this, new RowColEventArgs(r, c));
        }
        #endregion

        #region Printing
        // Draws the fixed rows, then the visible rows from 'start' (an index into the displayed rows) that fit
        // in the area, scaled down to its width when wider. Returns the next row to draw, or -1 when done.
        internal int PrintRows(Graphics g, RectangleF area, int start, bool force, out float used)
        {
            EnsureLayout();
            float s = _totW > area.Width ? area.Width / _totW : 1f, avail = area.Height / s;
            int k = Math.Max(start, _nfr), y = _fixH, n = 0;
            used = 0;
            if (!force && k < _vr.Length && _fixH + RowH(k) > avail) return k;
            var st = g.Save();
            g.TranslateTransform(area.X, area.Y);
            g.ScaleTransform(s, s);
            for (int f = 0; f < _nfr; f++) PrintRow(g, f, _vy[f]);
            for (; k < _vr.Length && (y + RowH(k) <= avail || (force && n == 0)); k++, n++) { PrintRow(g, k, y); y += RowH(k); }
            g.Restore(st);
            used = y * s;
            return k >= _vr.Length ? -1 : k;
        }

        void PrintRow(Graphics g, int k, int y)
        {
            int r = _vr[k];
            for (int j = 0; j < _vc.Length; j++)
            {
                int w = ColW(j), x = _vx[j], t = Span(r, j, _vc.Length, ref w);
                DrawCell(g, r, _vc[j], new Rectangle(x, y, w, RowH(k)), true);
                j = t;
            }
        }
        #endregion
    }
}
