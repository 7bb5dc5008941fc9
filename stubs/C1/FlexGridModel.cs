// Stand-in for ComponentOne FlexGrid (C1.Win.C1FlexGrid): rows, columns, styles, ranges, nodes, tree and the enums the callers use.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;

namespace C1.Win.C1FlexGrid.Util.BaseControls
{
    public enum BorderStyleEnum { None, FixedSingle, Fixed3D }
}

namespace C1.Win.C1FlexGrid
{
    public enum AllowSortingEnum { None, Free, SingleColumn }
    public enum AllowDraggingEnum { None, Columns, Rows, Both }
    public enum AllowResizingEnum { None, Columns, Rows, Both }
    public enum HighLightEnum { Never, Always, WithFocus }
    public enum KeyActionEnum { None, MoveDown, MoveAcross }
    public enum SelectionModeEnum { Default, Cell, Row }
    public enum ShowSortPositionEnum { None, Top, Bottom }
    public enum FocusRectEnum { None, Light }
    /// <summary>
    /// Only four alignments exist in this stub; C1FlexGrid's enum also has the top and bottom forms
    /// of each, such as LeftTop and GeneralBottom.
    /// </summary>
    public enum TextAlignEnum { LeftCenter, CenterCenter, RightCenter, GeneralCenter }
    [Flags] public enum TreeStyleFlags { None = 0, Lines = 1, Symbols = 2, ButtonBar = 4, Leaf = 8, CompleteLeaf = 15, LightLines = 16, SymbolsLeaf = 32 }
    public enum SubtotalPositionEnum { AboveData, BelowData }
    public enum AggregateEnum { None, Clear, Sum, Count, Average, Max, Min }
    [Flags] public enum SortFlags { None = 0, Ascending = 1, Descending = 2 }
    public enum CheckEnum { None, Checked, Unchecked }
    [Flags] public enum ClearFlags { Content = 1, Style = 2, All = 3 }

    public delegate void RowColEventHandler(object sender, RowColEventArgs e);
    public delegate void ValidateEditEventHandler(object sender, ValidateEditEventArgs e);

    public class RowColEventArgs : EventArgs
    {
        public RowColEventArgs(int row, int col) { Row = row; Col = col; }
        public int Row { get; }
        public int Col { get; }
        public bool Cancel { get; set; }
    }

    public class ValidateEditEventArgs : RowColEventArgs
    {
        public ValidateEditEventArgs(int row, int col, CheckEnum checkbox) : base(row, col) { Checkbox = checkbox; }
        public CheckEnum Checkbox { get; }
    }

    // A set of display attributes; an unset attribute is inherited (cell, row, column, then the grid's built-in style).
    public class CellStyle
    {
        internal readonly C1FlexGrid G;
        internal Font F;
        internal Color Fore = Color.Empty, Back = Color.Empty;
        internal TextAlignEnum? Align;
        internal CellStyle(C1FlexGrid g, string name) { G = g; Name = name; }
        public string Name { get; }
        public Font Font { get => F ?? G?.Font ?? System.Windows.Forms.Control.DefaultFont; set { F = value; G?.Changed(); } }
        public Color ForeColor { get => Fore; set { Fore = value; G?.Changed(); } }
        public Color BackColor { get => Back; set { Back = value; G?.Changed(); } }
        public TextAlignEnum TextAlign { get => Align ?? TextAlignEnum.GeneralCenter; set { Align = value; G?.Changed(); } }
    }

    public class CellStyleCollection
    {
        readonly C1FlexGrid G;
        readonly Dictionary<string, CellStyle> _d = new Dictionary<string, CellStyle>(StringComparer.OrdinalIgnoreCase);
        internal CellStyleCollection(C1FlexGrid g) { G = g; }
        public CellStyle Add(string name) => _d.TryGetValue(name, out var s) ? s : _d[name] = new CellStyle(G, name);
        public CellStyle this[string name] => _d.TryGetValue(name, out var s) ? s : null;
        public CellStyle Normal => Add("Normal");
        public CellStyle Fixed => Add("Fixed");
        public CellStyle Highlight => Add("Highlight");
    }

    public abstract class RowCol
    {
        internal readonly C1FlexGrid G;
        internal int Idx;
        internal CellStyle St;
        bool _visible = true, _edit = true, _merge;
        internal RowCol(C1FlexGrid g) { G = g; }
        public abstract int Index { get; }
        // Never null: a style is created on first use.
        public CellStyle Style { get => St ?? (St = new CellStyle(G, null)); set { St = value; G.Changed(); } }
        public bool Visible { get => _visible; set { _visible = value; G.Changed(true); } }
        public bool AllowEditing { get => _edit; set => _edit = value; }
        public bool AllowMerging { get => _merge; set { _merge = value; G.Changed(); } }
        public TextAlignEnum TextAlign { get => Style.TextAlign; set => Style.TextAlign = value; }
    }

    internal class CellInfo
    {
        internal CellStyle Style;
        internal Image Image;
        internal bool Check;
    }

    public class Row : RowCol
    {
        internal object[] V = new object[0];
        internal Dictionary<int, CellInfo> X;
        internal bool IsN, Sub, Collapsed, Hidden;
        internal int Level, Depth;
        int _height = -1;
        internal Row(C1FlexGrid g) : base(g) { }

        public override int Index { get { G.Rows.Renumber(); return Idx; } }
        public object this[int col] { get => G[Index, col]; set => G[Index, col] = value; }
        /// <summary>
        /// Returns the default row size when no height was set; in C1FlexGrid, Height gives -1 for
        /// a row on the default height and HeightDisplay gives the size actually shown.
        /// </summary>
        public int Height { get => _height >= 0 ? _height : G.Rows.DefaultSize; set { _height = value; G.Changed(true); } }
        public int HeightDisplay { get => Height; set => Height = value; }
        public bool IsNode { get => IsN; set { IsN = value; G.Changed(true); } }
        public Node Node => new Node(this);
        public bool IsVisible { get { G.EnsureLayout(); return Visible && !Hidden; } }

        internal object Get(int slot) => slot < V.Length ? V[slot] : null;
        internal void Set(int slot, object v)
        {
            if (slot >= V.Length) Array.Resize(ref V, slot + 1);
            V[slot] = v;
        }
        internal CellInfo Info(int slot, bool create)
        {
            if (X == null) { if (!create) return null; X = new Dictionary<int, CellInfo>(); }
            if (!X.TryGetValue(slot, out var i) && create) X[slot] = i = new CellInfo();
            return i;
        }
    }

    public class Column : RowCol
    {
        internal readonly int Slot;
        int _width = -1;
        string _caption;
        Type _type;
        internal Column(C1FlexGrid g, int slot) : base(g) { Slot = slot; }

        public override int Index { get { G.Cols.Renumber(); return Idx; } }
        public string Name { get; set; } = "";
        // The caption is the text of the first fixed row.
        public string Caption
        {
            get => G.Rows.Fixed > 0 ? Convert.ToString(G.Rows[0].Get(Slot)) : _caption;
            set { if (G.Rows.Fixed > 0) { G.Rows[0].Set(Slot, value); G.Changed(); } else _caption = value; }
        }
        public Type DataType { get => _type; set { _type = value; G.Changed(); } }
        public string Format { get; set; } = "";
        /// <summary>
        /// Returns the default column size when no width was set; in C1FlexGrid, Width gives -1 for
        /// a column on the default width, and the size shown is read from WidthDisplay, which this
        /// stub lacks.
        /// </summary>
        public int Width { get => _width >= 0 ? _width : G.Cols.DefaultSize; set { _width = value; G.Changed(true); } }
        public bool IsVisible => Visible && Width > 0;
        public void Move(int newIndex) => G.Cols.MoveCol(this, newIndex);
    }

    public abstract class RowColCollection
    {
        internal readonly C1FlexGrid G;
        int _size = -1, _fixed = 1, _frozen;
        internal bool Dirty = true;
        internal RowColCollection(C1FlexGrid g) { G = g; }
        protected abstract int NaturalSize { get; }
        public int DefaultSize { get => _size >= 0 ? _size : NaturalSize; set { _size = value; G.Changed(true); } }
        public int Fixed { get => _fixed; set { _fixed = Math.Max(0, value); if (Count < _fixed) Count = _fixed; G.Changed(true); } }
        public int Frozen { get => _frozen; set { _frozen = Math.Max(0, value); G.Changed(true); } }
        public abstract int Count { get; set; }
    }

    public class RowCollection : RowColCollection, IEnumerable<Row>
    {
        internal readonly List<Row> L = new List<Row>();
        internal RowCollection(C1FlexGrid g) : base(g) { }
        protected override int NaturalSize => G.Font.Height + 4;
        public Row this[int index] => L[index];
        public override int Count
        {
            get => L.Count;
            set
            {
                if (value < L.Count) L.RemoveRange(Math.Max(0, value), L.Count - Math.Max(0, value));
                while (L.Count < value) L.Add(new Row(G));
                Touch();
            }
        }
        internal void Touch() { Dirty = true; G.Changed(true); }
        internal void Renumber()
        {
            if (!Dirty) return;
            for (int i = 0; i < L.Count; i++) L[i].Idx = i;
            Dirty = false;
        }
        public Row Add() { var r = new Row(G); L.Add(r); Touch(); return r; }
        public Row Insert(int index) { var r = new Row(G); L.Insert(index, r); Touch(); return r; }
        public Node InsertNode(int index, int level)
        {
            var r = Insert(index);
            r.IsN = true;
            r.Level = level;
            return new Node(r);
        }
        public void Remove(int index) { L.RemoveAt(index); Touch(); }
        public IEnumerator<Row> GetEnumerator() => L.ToList().GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class ColumnCollection : RowColCollection, IEnumerable<Column>
    {
        internal readonly List<Column> L = new List<Column>();
        int _slots;
        internal ColumnCollection(C1FlexGrid g) : base(g) { }
        protected override int NaturalSize => 75;
        public Column this[int index] => L[index];
        // By Name, then by Caption (case ignored).
        public Column this[string name] => Find(name) ?? throw new ArgumentException("No column named '" + name + "'.");
        public bool Contains(string name) => Find(name) != null;
        Column Find(string name) =>
            L.FirstOrDefault(c => string.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase))
            ?? L.FirstOrDefault(c => string.Equals(c.Caption, name, StringComparison.OrdinalIgnoreCase));
        public override int Count
        {
            get => L.Count;
            set
            {
                if (value < L.Count) L.RemoveRange(Math.Max(0, value), L.Count - Math.Max(0, value));
                while (L.Count < value) L.Add(new Column(G, _slots++));
                Touch();
            }
        }
        void Touch() { Dirty = true; G.Changed(true); }
        internal void Renumber()
        {
            if (!Dirty) return;
            for (int i = 0; i < L.Count; i++) L[i].Idx = i;
            Dirty = false;
        }
        public Column Add() { var c = new Column(G, _slots++); L.Add(c); Touch(); return c; }
        public void Remove(int index) { L.RemoveAt(index); Touch(); }
        internal void MoveCol(Column c, int newIndex)
        {
            L.Remove(c);
            L.Insert(Math.Max(0, Math.Min(newIndex, L.Count)), c);
            Touch();
        }
        public IEnumerator<Column> GetEnumerator() => L.ToList().GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    // A block of cells; the bounds may be given in any order.
    public class CellRange
    {
        readonly C1FlexGrid G;
        internal CellRange(C1FlexGrid g, int row1, int col1, int row2, int col2) { G = g; r1 = row1; c1 = col1; r2 = row2; c2 = col2; }
        public int r1, c1, r2, c2;
        public int TopRow => Math.Min(r1, r2);
        public int BottomRow => Math.Max(r1, r2);
        public int LeftCol => Math.Min(c1, c2);
        public int RightCol => Math.Max(c1, c2);
        // Reading gives the top-left cell; writing fills every cell of the range.
        public object Data
        {
            get => G[TopRow, LeftCol];
            set
            {
                for (int r = TopRow; r <= BottomRow; r++)
                    for (int c = LeftCol; c <= RightCol; c++) G.SetData(r, c, value, false);
                G.Changed();
            }
        }
        public CellStyle Style
        {
            get => G.Rows[TopRow].Info(G.Cols[LeftCol].Slot, false)?.Style;
            set
            {
                for (int r = TopRow; r <= BottomRow; r++)
                    for (int c = LeftCol; c <= RightCol; c++) G.Rows[r].Info(G.Cols[c].Slot, true).Style = value;
                G.Changed();
            }
        }
    }

    public class Node
    {
        readonly Row _r;
        internal Node(Row r) { _r = r; }
        public Row Row => _r;
        public int Level { get => _r.Level; set { _r.Level = value; _r.G.Changed(true); } }
        public bool Collapsed { get => _r.Collapsed; set { _r.Collapsed = value; _r.G.Changed(true); } }
        // From the node row to its last child row.
        public CellRange GetCellRange() => _r.G.NodeRange(_r);
    }

    public class GridTree
    {
        readonly C1FlexGrid G;
        int _col = -1;
        TreeStyleFlags _style = TreeStyleFlags.CompleteLeaf;
        internal GridTree(C1FlexGrid g) { G = g; }
        public int Column { get => _col; set { _col = value; G.Changed(); } }
        public TreeStyleFlags Style { get => _style; set { _style = value; G.Changed(); } }
        public DashStyle LineStyle { get; set; } = DashStyle.Dot;
        public Color LineColor { get; set; } = Color.Gray;
        public int Indent { get; set; } = 14;
        // Expands the nodes above the level and collapses those at or below it; row indexes do not change.
        public void Show(int level)
        {
            foreach (var r in G.Rows.L) if (r.IsN) r.Collapsed = r.Level >= level;
            G.Changed(true);
        }
    }
}
