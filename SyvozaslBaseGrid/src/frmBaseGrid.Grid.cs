using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using C1.Win.C1FlexGrid;
using Syvoza.slCommun;

namespace Syvoza.slBaseGrid;

// La grille : colonnes décrites par ColList, lignes de données, totaux (ligne de total général,
// noeuds de sous-totaux par niveau, colonnes de moyenne), zoom et infobulles.
public partial class frmBaseGrid
{
    private readonly List<int[]> _averageCols = new List<int[]>();
    // La description de chaque colonne construite, qui la suit quand elle est déplacée.
    private readonly Dictionary<Column, cGridColDesc> _colDesc = new Dictionary<Column, cGridColDesc>();
    private Row _totalRow;
    private int _fixedRows = 1, _frozenCols;
    private bool _allowEdit;
    private AllowSortingEnum _allowSorting = AllowSortingEnum.Free;
    private int _mouseRow = -1, _mouseCol = -1;

    #region Paramètres de la grille

    /// <summary>Description des colonnes, une par colonne de la grille et dans son ordre.</summary>
    protected List<cGridColDesc> ColList { get; set; } = new List<cGridColDesc>();

    /// <summary>Lignes d'en-tête : les titres des colonnes vont sur la dernière.</summary>
    protected int fixedRows
    {
        get => _fixedRows;
        set
        {
            _fixedRows = Math.Max(1, value);
            fgResult.Rows.Fixed = _fixedRows;
        }
    }

    /// <summary>Colonnes qui restent en vue au défilement horizontal.</summary>
    protected int frozenCols
    {
        get => _frozenCols;
        set
        {
            _frozenCols = Math.Max(0, value);
            fgResult.Cols.Frozen = _frozenCols;
        }
    }

    protected bool fgAllowEdit
    {
        get => _allowEdit;
        set
        {
            _allowEdit = value;
            fgResult.AllowEditing = value;
        }
    }

    protected AllowSortingEnum fgAllowSorting
    {
        get => _allowSorting;
        set
        {
            _allowSorting = value;
            fgResult.AllowSorting = value;
        }
    }

    /// <summary>Les commandes Développer / Réduire de l'arborescence sont offertes.</summary>
    protected bool fgAllowGrouping
    {
        get => _cmdExpand.Visible;
        set => _cmdExpand.Visible = _cmdCollapse.Visible = value;
    }

    /// <summary>Le calcul des totaux ajoute une ligne de total général.</summary>
    protected bool hasTotalRow { get; set; } = true;

    /// <summary>Les lignes sont groupées en noeuds : un double-clic sur un noeud le plie ou le déplie.</summary>
    protected bool isTreeMode { get; set; }

    /// <summary>Colonnes (bornes comprises) du tri des lignes après le remplissage ; -1 : pas de tri.</summary>
    protected int firstSortCol { get; set; } = -1;
    protected int lastSortCol { get; set; } = -1;

    /// <summary>Colonne du rang et colonne de l'id du modèle, que les écrans désignent ; la base les garde pour eux.</summary>
    protected int rankCol { get; set; } = -1;
    protected int modelCol { get; set; } = -1;

    /// <summary>Colonne des cases à cocher de sélection (CheckedRows), -1 sans elle.</summary>
    protected int selectionCol { get; private set; } = -1;

    #endregion

    #region Lignes de données

    /// <summary>Nombre de lignes rendu par FillGrid à la dernière recherche.</summary>
    protected int dataRows { get; private set; }

    /// <summary>Index de la ligne de total général, -1 s'il n'y en a pas.</summary>
    protected int TotalRow
    {
        get
        {
            if (_totalRow == null)
            {
                return -1;
            }
            int i = _totalRow.Index;
            if (i < fgResult.Rows.Count && fgResult.Rows[i] == _totalRow)
            {
                return i;
            }
            _totalRow = null;
            return -1;
        }
    }

    /// <summary>Première ligne de données (après les en-têtes et le total placé au-dessus).</summary>
    protected int firstDataRow => fgResult.Rows.Fixed + (TotalRow == fgResult.Rows.Fixed ? 1 : 0);

    /// <summary>Dernière ligne de données (avant le total placé au-dessous).</summary>
    protected int lastDataRow
    {
        get
        {
            int last = fgResult.Rows.Count - 1;
            return TotalRow == last && last >= fgResult.Rows.Fixed ? last - 1 : last;
        }
    }

    #endregion

    #region Colonnes

    /// <summary>
    /// Construit les colonnes d'après ColList : nom et titre (sur la dernière ligne d'en-tête),
    /// type, format, visibilité, édition ; les lignes de données sont vidées.
    /// </summary>
    protected virtual void PrepareGrid()
    {
        var g = fgResult;
        g.BeginUpdate();
        _totalRow = null;
        g.Rows.Count = _fixedRows;
        g.Rows.Fixed = _fixedRows;
        g.Cols.Fixed = 0;
        g.Cols.Count = ColList?.Count ?? 0;
        g.Cols.Frozen = _frozenCols;
        g.AllowEditing = _allowEdit;
        g.AllowSorting = _allowSorting;
        selectionCol = -1;
        _colDesc.Clear();
        for (int c = 0; c < g.Cols.Count; c++)
        {
            cGridColDesc d = ColList[c];
            Column col = g.Cols[c];
            _colDesc[col] = d;
            d.Apply(col);
            col.Name = d.Caption ?? "";
            for (int r = 0; r < _fixedRows; r++)
            {
                g[r, c] = r == _fixedRows - 1 ? d.Caption : null;
            }
            if (d.DataType == typeof(bool) && (selectionCol < 0 || (d.AllowEditing && !ColList[selectionCol].AllowEditing)))
            {
                selectionCol = c;
            }
        }
        g.EndUpdate();
        if (!cmd_keep_col_width.Pressed)
        {
            g.AutoSizeCols();
        }
    }

    /// <summary>
    /// La colonne col de la ligne de total (et des noeuds) vaut le total de la colonne num divisé
    /// par celui de la colonne den (0 si ce dernier est nul).
    /// </summary>
    protected void AddAverageCol(int col, int num, int den)
    {
        _averageCols.RemoveAll(a => a[0] == col);
        _averageCols.Add(new[] { col, num, den });
    }

    /// <summary>
    /// Le taux col de la ligne de total vaut la somme (aggregate) de la colonne num divisée par celle
    /// de la colonne qui la précède, dont les lignes la divisent (ventes / passages).
    /// </summary>
    protected void AddAverageCol(int col, int num, AggregateEnum aggregate)
    {
        AddAverageCol(col, num, num - 1);
    }

    protected void CleanAverageCols()
    {
        _averageCols.Clear();
    }

    /// <summary>Au moins une ligne est cochée dans la colonne de sélection.</summary>
    protected bool HasRowChecked()
    {
        return CheckedRowIndexes().Any();
    }

    #endregion

    #region Totaux

    /// <summary>Recalcule les totaux ; clearGrid ôte d'abord les lignes de total et les noeuds.</summary>
    protected virtual void ComputeTotal(bool clearGrid)
    {
        if (clearGrid)
        {
            ClearTotalRows();
        }
        if (hasTotalRow)
        {
            RefreshTotal();
        }
    }

    protected virtual void ComputeTotal()
    {
        ComputeTotal(false);
    }

    /// <summary>La ligne de total général.</summary>
    protected virtual void RefreshTotal()
    {
        RefreshTotal("Total", -1);
    }

    /// <summary>
    /// groupCol -1 : la ligne de total général (créée au-dessus des données si SubtotalPosition
    /// vaut AboveData, sinon au-dessous), libellée caption. Sinon : un noeud de niveau groupCol par
    /// groupe de lignes (le groupe change quand groupCol ou une colonne à sa gauche change),
    /// libellé caption mis en forme avec la valeur du groupe ({0}). Les colonnes sommées de ColList
    /// y reçoivent la somme des lignes de données visibles qu'elles couvrent, les colonnes de
    /// moyenne le rapport de leurs deux sommes.
    /// </summary>
    protected void RefreshTotal(string caption, int groupCol)
    {
        var g = fgResult;
        if (groupCol < 0)
        {
            var rows = DataRowsBetween(firstDataRow, lastDataRow);
            int t = TotalRow;
            if (t < 0)
            {
                bool above = g.SubtotalPosition == SubtotalPositionEnum.AboveData;
                _totalRow = g.Rows.InsertNode(above ? g.Rows.Fixed : g.Rows.Count, -1).Row;
                t = _totalRow.Index;
            }
            int label = LabelCol();
            if (label >= 0)
            {
                g[t, label] = string.Format(caption ?? "", "");
            }
            FillTotals(t, rows);
            return;
        }
        g.Subtotal(AggregateEnum.None, groupCol, groupCol, groupCol, caption);
        for (int r = g.Rows.Fixed; r < g.Rows.Count; r++)
        {
            Row row = g.Rows[r];
            if (row.IsNode && row != _totalRow && row.Node.Level == groupCol)
            {
                CellRange rg = row.Node.GetCellRange();
                FillTotals(r, DataRowsBetween(rg.TopRow, rg.BottomRow));
            }
        }
    }

    /// <summary>Ôte la ligne de total et les noeuds.</summary>
    protected void ClearTotalRows()
    {
        for (int r = fgResult.Rows.Count - 1; r >= fgResult.Rows.Fixed; r--)
        {
            if (fgResult.Rows[r].IsNode)
            {
                fgResult.Rows.Remove(r);
            }
        }
        _totalRow = null;
    }

    /// <summary>Remontre la ligne de total, même quand un noeud replié ou un filtre l'a cachée.</summary>
    protected void DisplayTotalCorrectly()
    {
        int t = TotalRow;
        if (t >= 0)
        {
            fgResult.Rows[t].Visible = true;
        }
    }

    private List<Row> DataRowsBetween(int first, int last)
    {
        var list = new List<Row>();
        for (int r = Math.Max(first, fgResult.Rows.Fixed); r <= last && r < fgResult.Rows.Count; r++)
        {
            Row row = fgResult.Rows[r];
            if (!row.IsNode && row.Visible)
            {
                list.Add(row);
            }
        }
        return list;
    }

    // Le libellé du total va dans la première colonne visible de texte (ou la première visible).
    private int LabelCol()
    {
        int first = -1;
        for (int c = 0; c < fgResult.Cols.Count; c++)
        {
            if (!fgResult.Cols[c].Visible)
            {
                continue;
            }
            if (first < 0)
            {
                first = c;
            }
            Type t = fgResult.Cols[c].DataType;
            if ((t == null || t == typeof(string) || t == typeof(object)) && !IsTotalCol(c))
            {
                return c;
            }
        }
        return first;
    }

    private bool IsTotalCol(int c)
    {
        if (_colDesc.TryGetValue(fgResult.Cols[c], out cGridColDesc d))
        {
            return d.IsTotal;
        }
        return ColList != null && c < ColList.Count && ColList[c].IsTotal;
    }

    private void FillTotals(int target, List<Row> rows)
    {
        var g = fgResult;
        for (int c = 0; c < g.Cols.Count; c++)
        {
            if (IsTotalCol(c))
            {
                g[target, c] = Sum(rows, c);
            }
        }
        foreach (int[] a in _averageCols)
        {
            if (a[0] < g.Cols.Count && a[1] < g.Cols.Count && a[2] < g.Cols.Count)
            {
                double den = Convert.ToDouble(Sum(rows, a[2]));
                g[target, a[0]] = den == 0 ? 0.0 : Convert.ToDouble(Sum(rows, a[1])) / den;
            }
        }
    }

    // Somme exacte (Decimal) quand toutes les valeurs sont entières ou décimales, Double sinon.
    private object Sum(List<Row> rows, int col)
    {
        decimal dec = 0;
        double dbl = 0;
        bool useDouble = false;
        foreach (Row row in rows)
        {
            object v = row[col];
            switch (v)
            {
                case null:
                case DBNull _:
                    break;
                case int _:
                case long _:
                case short _:
                case byte _:
                case decimal _:
                    dec += Convert.ToDecimal(v);
                    break;
                case double _:
                case float _:
                    useDouble = true;
                    dbl += Convert.ToDouble(v);
                    break;
                default:
                    if (double.TryParse(Convert.ToString(v, CultureInfo.CurrentCulture), NumberStyles.Any, CultureInfo.CurrentCulture, out double d))
                    {
                        useDouble = true;
                        dbl += d;
                    }
                    break;
            }
        }
        return useDouble ? (object)(dbl + (double)dec) : dec;
    }

    #endregion

    #region Evénements de la grille

    /// <summary>Double-clic sur la cellule (r, c) : un noeud se plie ou se déplie, une ligne de données est zoomée.</summary>
    protected virtual void DoubleClickGrid(int r, int c)
    {
        if (r < fgResult.Rows.Fixed || r >= fgResult.Rows.Count || r == TotalRow)
        {
            return;
        }
        Row row = fgResult.Rows[r];
        if (row.IsNode)
        {
            if (isTreeMode)
            {
                row.Node.Collapsed = !row.Node.Collapsed;
            }
            return;
        }
        ZoomGrid(row);
    }

    /// <summary>Détail de la ligne double-cliquée.</summary>
    protected virtual void ZoomGrid(Row gridRow)
    {
    }

    /// <summary>La souris entre dans la cellule (row, col) ; l'infobulle de la grille vient d'être effacée.</summary>
    protected virtual void MouseEnterCell(int row, int col)
    {
    }

    /// <summary>Une case à cocher (ou une cellule) va changer ; Faux refuse le changement.</summary>
    protected virtual bool ValidateEdit(int r, int c, CheckEnum cbState)
    {
        return true;
    }

    private void fgResult_DoubleClick(object sender, EventArgs e)
    {
        if (fgResult.MouseRow >= 0 && fgResult.MouseCol >= 0)
        {
            DoubleClickGrid(fgResult.MouseRow, fgResult.MouseCol);
        }
    }

    private void fgResult_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
    {
        int r = fgResult.MouseRow, c = fgResult.MouseCol;
        if (r == _mouseRow && c == _mouseCol)
        {
            return;
        }
        _mouseRow = r;
        _mouseCol = c;
        tTip.SetToolTip(fgResult, "");
        if (r >= 0 && c >= 0)
        {
            MouseEnterCell(r, c);
        }
    }

    // La ligne de total ne se modifie pas.
    private void fgResult_StartEdit(object sender, RowColEventArgs e)
    {
        if (e.Row == TotalRow)
        {
            e.Cancel = true;
        }
    }

    private void fgResult_ValidateEdit(object sender, ValidateEditEventArgs e)
    {
        if (!ValidateEdit(e.Row, e.Col, e.Checkbox))
        {
            e.Cancel = true;
        }
    }

    #endregion
}
