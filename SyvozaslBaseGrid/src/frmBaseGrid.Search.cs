using System;
using System.Windows.Forms;
using C1.Win.C1FlexGrid;
using Syvoza.slBase.defs;

namespace Syvoza.slBaseGrid;

// Le cycle de vie du dialogue : chargement (InitializeDialog, options, PostInitializeDialog,
// recherche automatique), recherche (PreProcessSearch, OnStartSearch, FillGrid, PostFillGrid,
// ComputeTotal, PostProcessSearch, EnableActionButtons) et fermeture.
public partial class frmBaseGrid
{
    private DateTime _searchStart, _dbStart;
    private TimeSpan _dbTime;
    private bool _updating;

    #region Etats

    /// <summary>Vrai de la construction à la fin du chargement.</summary>
    protected bool initializingForm { get; private set; } = true;

    /// <summary>Vrai pendant une recherche.</summary>
    protected bool searchingMode { get; private set; }

    /// <summary>La recherche se lance d'elle-même à l'ouverture.</summary>
    protected bool AutoSearch { get; set; }

    /// <summary>Chaque recherche vide la grille avant FillGrid ; sinon seuls les totaux sont ôtés.</summary>
    protected bool clearGridOnFill { get; set; } = true;

    #endregion

    #region Chargement et fermeture

    protected override void OnLoad(EventArgs e)
    {
        if (DesignMode)
        {
            base.OnLoad(e);
            return;
        }
        initializingForm = true;
        InitializeDialog();
        LoadGridOptions();
        base.OnLoad(e);
        LoadDialog();
        AnchorWithoutSizer();
    }

    /// <summary>Prépare le dialogue au chargement : le style de la grille, la grille (PrepareGrid), les boutons d'action (coupés sans recherche).</summary>
    protected virtual void InitializeDialog()
    {
        // Le style d'abord : PrepareGrid ajuste les colonnes aux titres dans la police des en-têtes.
        SetVisualStyle();
        PrepareGrid();
        HideProgressBar();
        // Une fenêtre qui a cherché dans PrepareGrid (les zooms) garde ses boutons et sa barre d'état.
        if (_searchStart == default)
        {
            SetStatusInfo("");
            EnableActionButtons(false);
        }
    }

    /// <summary>Fin du chargement, options relues : PostInitializeDialog.</summary>
    protected virtual void LoadDialog()
    {
        PostInitializeDialog();
        initializingForm = false;
    }

    protected virtual void PostInitializeDialog()
    {
    }

    /// <summary>Style visuel de la grille.</summary>
    protected virtual void SetVisualStyle()
    {
        Syvoza.slCommun.Utils.SetGridVisualStyle(fgResult);
    }

    protected override void OnShown(EventArgs e)
    {
        base.OnShown(e);
        if (AutoSearch && !DesignMode)
        {
            ProcessStartSearch();
        }
    }

    /// <summary>Faux : la fenêtre reste ouverte.</summary>
    protected virtual bool AllowClosingForm()
    {
        return !searchingMode;
    }

    /// <summary>Bouton Fermer.</summary>
    protected virtual void CloseForm()
    {
        Close();
    }

    protected override void OnFormClosing(FormClosingEventArgs e)
    {
        base.OnFormClosing(e);
        if (!e.Cancel && !AllowClosingForm())
        {
            e.Cancel = true;
        }
    }

    protected override void OnFormClosed(FormClosedEventArgs e)
    {
        SaveGridOptions();
        base.OnFormClosed(e);
    }

    // L'état de « Conserver la largeur des colonnes » et ces largeurs, gardés d'une ouverture à
    // l'autre.
    private void LoadGridOptions()
    {
        cmd_keep_col_width.Pressed = Convert.ToBoolean(BaseDefs.gDialogOptMgr.GetOption(this, "KeepColWidth", false));
        if (!cmd_keep_col_width.Pressed)
        {
            return;
        }
        string[] widths = Convert.ToString(BaseDefs.gDialogOptMgr.GetOption(this, "ColWidths", "")).Split(';');
        if (widths.Length != fgResult.Cols.Count)
        {
            fgResult.AutoSizeCols();
            return;
        }
        for (int c = 0; c < widths.Length; c++)
        {
            if (int.TryParse(widths[c], out int w) && w > 0)
            {
                fgResult.Cols[c].Width = w;
            }
        }
    }

    private void SaveGridOptions()
    {
        BaseDefs.gDialogOptMgr.SetOption(this, "KeepColWidth", cmd_keep_col_width.Pressed);
        if (cmd_keep_col_width.Pressed)
        {
            var w = new int[fgResult.Cols.Count];
            for (int c = 0; c < w.Length; c++)
            {
                w[c] = fgResult.Cols[c].Width;
            }
            BaseDefs.gDialogOptMgr.SetOption(this, "ColWidths", string.Join(";", w));
        }
    }

    #endregion

    #region Recherche

    /// <summary>
    /// Lance la recherche : PreProcessSearch (Faux l'arrête), OnStartSearch (vide la grille),
    /// FillGrid (rend le nombre de lignes, gardé dans dataRows), PostFillGrid, ComputeTotal quand
    /// il y a des lignes, PostProcessSearch, puis les boutons d'action et la barre d'état.
    /// </summary>
    protected void ProcessStartSearch()
    {
        if (searchingMode || !PreProcessSearch())
        {
            return;
        }
        searchingMode = true;
        dataRows = 0;
        bool ok = false;
        _searchStart = DateTime.Now;
        _dbTime = TimeSpan.Zero;
        Cursor = Cursors.WaitCursor;
        try
        {
            OnStartSearch();
            dataRows = FillGrid();
            PostFillGrid();
            if (dataRows > 0)
            {
                ComputeTotal();
            }
            ok = PostProcessSearch();
        }
        finally
        {
            if (_updating)
            {
                _updating = false;
                fgResult.EndUpdate();
            }
            searchingMode = false;
            HideProgressBar();
            Cursor = Cursors.Default;
        }
        if (!cmd_keep_col_width.Pressed)
        {
            fgResult.AutoSizeCols();
        }
        if (dataRows > 0)
        {
            DisplayTotalCorrectly();
            fgResult.Select(firstDataRow, fgResult.Col);
        }
        EnableActionButtons(ok && dataRows > 0);
        SearchDone();
        SetStatusInfo(string.Format("{0} ligne(s) en {1:0.0} s (base : {2:0.0} s)", dataRows,
            (DateTime.Now - _searchStart).TotalSeconds, _dbTime.TotalSeconds));
    }

    /// <summary>Contrôles avant la recherche ; Faux l'annule.</summary>
    protected virtual bool PreProcessSearch()
    {
        return true;
    }

    /// <summary>Début de la recherche : boutons d'action coupés, grille vidée.</summary>
    protected virtual void OnStartSearch()
    {
        EnableActionButtons(false);
        SearchStarting();
        if (!_updating)
        {
            _updating = true;
            fgResult.BeginUpdate();
        }
        if (clearGridOnFill)
        {
            fgResult.Rows.Count = fgResult.Rows.Fixed;
            _totalRow = null;
        }
        else
        {
            ClearTotalRows();
        }
        SetStatusInfo("Recherche en cours...");
    }

    /// <summary>Remplit la grille et rend le nombre de lignes de données.</summary>
    protected virtual int FillGrid()
    {
        return 0;
    }

    /// <summary>Après FillGrid : le tri des lignes sur les colonnes firstSortCol à lastSortCol.</summary>
    protected virtual void PostFillGrid()
    {
        if (firstSortCol >= 0 && lastSortCol >= 0 && lastDataRow > firstDataRow)
        {
            fgResult.Sort(SortFlags.Ascending, fgResult.GetCellRange(firstDataRow, firstSortCol, lastDataRow, lastSortCol));
        }
    }

    /// <summary>Fin de la recherche ; Faux laisse les boutons d'action coupés.</summary>
    protected virtual bool PostProcessSearch()
    {
        return true;
    }

    /// <summary>Les actions sur le résultat (impression, copie, export) ne valent que pour un résultat à jour.</summary>
    protected virtual void EnableActionButtons(bool enable)
    {
        // Imprimer demande une imprimante, ou l'aperçu que le poste impose.
        btPrint.Enabled = enable && (BaseDefs.MyPoste.DispPrintPrev || Syvoza.slCommun.Utils.HasPrinterInstalled());
        _cmdCopy.Enabled = _cmdExport.Enabled = enable;
    }

    // Pour frmBaseRech : début et fin d'une recherche.
    private protected virtual void SearchStarting()
    {
    }

    private protected virtual void SearchDone()
    {
    }

    /// <summary>Début de la lecture en base : sablier et texte d'attente.</summary>
    protected void BeginDatabaseSearch()
    {
        _dbStart = DateTime.Now;
        Cursor.Current = Cursors.WaitCursor;
        SetStatusInfo("Lecture des données...");
    }

    /// <summary>Fin de la lecture en base : son temps est ajouté à celui de la recherche.</summary>
    protected void EndDatabaseSearch()
    {
        _dbTime += DateTime.Now - _dbStart;
        SetStatusInfo("Mise en place des résultats...");
    }

    #endregion
}
