// Stand-in for ComponentOne List (C1.Win.C1List): the C1Combo drop-down list, bound through DataSource, DisplayMember and ValueMember.
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace C1.Win.C1List
{
    public enum LineStyleEnum { None, Single, Raised, Inset }

    public class RowDivider
    {
        public LineStyleEnum Style { get; set; }
        public Color Color { get; set; }
    }

    // SelectedValue, SelectedIndex (-1 without a selection), Text and SelectedValueChanged come from ComboBox;
    // setting a value that is not in the list leaves no selection.
    public class C1Combo : ComboBox, ISupportInitialize
    {
        public C1Combo() { }
        public C1Combo(IContainer container) : this() { container?.Add(this); }

        public char AddItemSeparator { get; set; } = ';';
        public bool AutoCompletion { get; set; }
        public string Caption { get; set; } = "";
        public int CaptionHeight { get; set; }
        public bool CaptionVisible { get; set; }
        public CharacterCasing CharacterCasing { get; set; }
        public int ColumnCaptionHeight { get; set; }
        public int ColumnFooterHeight { get; set; }
        public bool ColumnHeaders { get; set; }
        public int ContentHeight { get; set; }
        public Color DeadAreaBackColor { get; set; }
        public Color EditorBackColor { get => BackColor; set => BackColor = value; }
        public Font EditorFont { get => Font; set => Font = value; }
        public Color EditorForeColor { get => ForeColor; set => ForeColor = value; }
        public int EditorHeight { get; set; }
        public bool ExtendRightColumn { get; set; }
        public List<Image> Images { get; } = new List<Image>();
        // Only the list's entries can be chosen.
        public bool LimitToList
        {
            get => DropDownStyle == ComboBoxStyle.DropDownList;
            set => DropDownStyle = value ? ComboBoxStyle.DropDownList : ComboBoxStyle.DropDown;
        }
        public long MatchEntryTimeout { get; set; }
        public Cursor MouseCursor { get => Cursor; set => Cursor = value; }
        public RowDivider RowDivider { get; } = new RowDivider();
        public Color RowSubDividerColor { get; set; }
        public bool RowTracking { get; set; }
        public bool SuperBack { get; set; }
        public string PropBag { get; set; }

        bool _clearing;

        // -1 clears the selection (the list's current position does not bring it back).
        public override int SelectedIndex
        {
            get => base.SelectedIndex;
            set
            {
                if (_clearing) return;
                // A change of the bound view's rows (a fill) gives no selection to a combo without one.
                if (value >= 0 && base.SelectedIndex < 0 && DataSource is C1.Data.C1DataView v && v.Notifying) return;
                if (value >= 0) { base.SelectedIndex = value; return; }
                _clearing = true;
                try { base.SelectedIndex = -1; } finally { _clearing = false; }
            }
        }

        // A newly bound list starts with no selection.
        protected override void OnDataSourceChanged(System.EventArgs e)
        {
            base.OnDataSourceChanged(e);
            SelectedIndex = -1;
        }

        // Rebuilds the entries from the data source.
        public void RefreshCols() => RefreshItems();

        public void BeginInit() { }
        public void EndInit() { }
    }
}
