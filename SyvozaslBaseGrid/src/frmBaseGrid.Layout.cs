/*
 * Builds the dialog's controls in code: a sizer holding a group box with the result grid, Print
 * and Close buttons, and a status bar carrying an options menu, an info label, a count label and a
 * hidden progress bar. The menu commands act on the grid: auto-size, expand or collapse the tree,
 * copy it as tab-separated text, or export it as a semicolon-separated file. AnchorWithoutSizer
 * runs at load, after the inheriting form has placed its controls, and anchors the grid and
 * buttons only when the sizer has no layout grid.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Text;
using System.Windows.Forms;
using C1.Win.C1FlexGrid;
using C1.Win.C1Ribbon;
using C1.Win.C1Sizer;

namespace Syvoza.slBaseGrid;

// Les contrôles du dialogue, construits ici (pas de .resx) : le sizer szDialog, le cadre gbResult
// et sa grille fgResult, les boutons Imprimer et Fermer, la barre d'état et son menu.
public partial class frmBaseGrid
{
    #region Contrôles

    /// <summary>
    /// Assign only through fgResult, so that the grid's four event handlers follow whichever grid
    /// is current.
    /// </summary>
    [AccessedThroughProperty("fgResult")]
    private C1FlexGrid _fgResult;

    /// <summary>
    /// La grille des résultats. Propriété virtuelle sur un champ marqué AccessedThroughProperty :
    /// les héritiers VB la voient WithEvents (Handles fgResult.AfterEdit).
    /// </summary>
    protected virtual C1FlexGrid fgResult
    {
        [MethodImpl(MethodImplOptions.Synchronized)]
        get => _fgResult;
        [MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            // Detaching from the old grid first keeps a replaced grid from calling into this form,
            // and keeps the handlers from being attached twice.
            if (_fgResult != null)
            {
                _fgResult.DoubleClick -= fgResult_DoubleClick;
                _fgResult.MouseMove -= fgResult_MouseMove;
                _fgResult.StartEdit -= fgResult_StartEdit;
                _fgResult.ValidateEdit -= fgResult_ValidateEdit;
            }
            _fgResult = value;
            if (_fgResult != null)
            {
                _fgResult.DoubleClick += fgResult_DoubleClick;
                _fgResult.MouseMove += fgResult_MouseMove;
                _fgResult.StartEdit += fgResult_StartEdit;
                _fgResult.ValidateEdit += fgResult_ValidateEdit;
            }
        }
    }

    protected C1Sizer szDialog;
    protected GroupBox gbResult;
    protected Button btPrint;
    protected Button btClose;
    protected C1StatusBar C1StatusBar1;

    /// <summary>Menu de la barre d'état ; ses 9 premières entrées sont celles de la base.</summary>
    protected RibbonMenu stBarMenu;
    /// <summary>Sous-menu des groupes de colonnes (AddColMenu).</summary>
    protected RibbonMenu stBarMnuColSel;
    /// <summary>Enfoncé : les largeurs de colonnes choisies par l'utilisateur sont gardées.</summary>
    protected RibbonToggleButton cmd_keep_col_width;

    /// <summary>
    /// fgAllowGrouping shows or hides _cmdExpand and _cmdCollapse, and EnableActionButtons enables
    /// or disables _cmdCopy and _cmdExport.
    /// </summary>
    private RibbonButton _cmdAutoSize, _cmdExpand, _cmdCollapse, _cmdCopy, _cmdExport;
    private RibbonLabel _stInfo, _stCount;
    private ToolStripProgressBar _stProgress;

    #endregion

    public frmBaseGrid()
    {
        InitializeComponent();
    }

    /// <summary>
    /// Assigning fgResult through its property here is also what attaches the grid's event
    /// handlers.
    /// </summary>
    private void InitializeComponent()
    {
        szDialog = new C1Sizer();
        gbResult = new GroupBox();
        fgResult = new C1FlexGrid();
        btPrint = new Button();
        btClose = new Button();
        C1StatusBar1 = new C1StatusBar();
        ((ISupportInitialize)fgResult).BeginInit();
        ((ISupportInitialize)szDialog).BeginInit();
        ((ISupportInitialize)C1StatusBar1).BeginInit();
        szDialog.SuspendLayout();
        gbResult.SuspendLayout();
        SuspendLayout();

        fgResult.Name = "fgResult";
        fgResult.Dock = DockStyle.Fill;
        fgResult.Cols.Fixed = 0;
        fgResult.Cols.Count = 0;
        fgResult.Rows.Count = 1;
        fgResult.AllowEditing = false;
        fgResult.TabIndex = 0;

        gbResult.Name = "gbResult";
        gbResult.Text = "Résultat";
        gbResult.Location = new Point(8, 8);
        gbResult.Size = new Size(624, 354);
        gbResult.TabIndex = 10;
        gbResult.Controls.Add(fgResult);

        btPrint.Name = "btPrint";
        btPrint.Text = "&Imprimer";
        btPrint.Location = new Point(472, 368);
        btPrint.Size = new Size(78, 24);
        btPrint.TabIndex = 11;
        btPrint.Click += (s, e) => ProcessPrintGrid((ModifierKeys & Keys.Shift) == Keys.Shift);

        btClose.Name = "btClose";
        btClose.Text = "&Fermer";
        btClose.Location = new Point(556, 368);
        btClose.Size = new Size(76, 24);
        btClose.TabIndex = 12;
        btClose.Click += (s, e) => CloseForm();

        szDialog.Name = "szDialog";
        szDialog.Dock = DockStyle.Fill;
        szDialog.AutoSizeMode = AutoSizeEnum.None;
        szDialog.Controls.Add(gbResult);
        szDialog.Controls.Add(btPrint);
        szDialog.Controls.Add(btClose);

        stBarMenu = new RibbonMenu { Text = "Options" };
        stBarMnuColSel = new RibbonMenu { Text = "Colonnes affichées", Visible = false };
        cmd_keep_col_width = new RibbonToggleButton { Text = "Conserver la largeur des colonnes" };
        _cmdAutoSize = new RibbonButton { Text = "Ajuster la largeur des colonnes" };
        _cmdExpand = new RibbonButton { Text = "Développer tout" };
        _cmdCollapse = new RibbonButton { Text = "Réduire tout" };
        _cmdCopy = new RibbonButton { Text = "Copier la grille" };
        _cmdExport = new RibbonButton { Text = "Exporter la grille..." };
        _cmdAutoSize.Click += (s, e) => fgResult.AutoSizeCols();
        _cmdExpand.Click += (s, e) => fgResult.Tree.Show(int.MaxValue);
        _cmdCollapse.Click += (s, e) => fgResult.Tree.Show(0);
        _cmdCopy.Click += (s, e) => Clipboard.SetText(GridText('\t'));
        _cmdExport.Click += (s, e) => ExportGrid();
        foreach (RibbonItem item in new RibbonItem[] { stBarMnuColSel, cmd_keep_col_width, _cmdAutoSize, new RibbonSeparator(),
            _cmdExpand, _cmdCollapse, new RibbonSeparator(), _cmdCopy, _cmdExport })
        {
            stBarMenu.Items.Add(item);
        }

        _stInfo = new RibbonLabel();
        _stCount = new RibbonLabel();
        _stProgress = new ToolStripProgressBar { Visible = false, Minimum = 0, Maximum = 100, Size = new Size(120, 16) };
        C1StatusBar1.Name = "C1StatusBar1";
        C1StatusBar1.Dock = DockStyle.Bottom;
        C1StatusBar1.LeftPaneItems.Add(stBarMenu);
        C1StatusBar1.LeftPaneItems.Add(_stInfo);
        C1StatusBar1.RightPaneItems.Add(_stCount);
        C1StatusBar1.Items.Add(_stProgress);

        ClientSize = new Size(640, 422);
        MinimumSize = new Size(400, 300);
        Controls.Add(szDialog);
        Controls.Add(C1StatusBar1);
        StartPosition = FormStartPosition.CenterScreen;
        // Les écrans traitent leurs touches de fonction (F2, F6...) au niveau du formulaire.
        KeyPreview = true;

        ((ISupportInitialize)fgResult).EndInit();
        ((ISupportInitialize)szDialog).EndInit();
        ((ISupportInitialize)C1StatusBar1).EndInit();
        gbResult.ResumeLayout(true);
        szDialog.ResumeLayout(false);
        ResumeLayout(false);
        PerformLayout();
    }

    /// <summary>
    /// Sans grille de placement (GridDefinition vide ou AutoSizeMode None), le sizer ne replace
    /// rien : la grille suit alors la taille de la fenêtre et les boutons son coin bas droit. Fait
    /// au chargement, quand l'héritier a posé ses contrôles.
    /// </summary>
    private void AnchorWithoutSizer()
    {
        gbResult.PerformLayout();
        // With an auto-size mode and a grid definition, the sizer positions the controls itself,
        // so nothing is anchored.
        if (szDialog.AutoSizeMode != AutoSizeEnum.None && !string.IsNullOrEmpty(szDialog.GridDefinition))
        {
            return;
        }
        // Un héritier qui agrandit la grille sans replacer Fermer (ni Imprimer) : ils passent sous la grille, à droite.
        if (btClose.Bounds.IntersectsWith(gbResult.Bounds))
        {
            // With a sizer 640 wide and Close 76 wide, Close lands at x = 640 - 76 - 8 = 556,
            // which is its default position, just below the grid.
            btClose.Location = new Point(szDialog.ClientSize.Width - btClose.Width - 8, gbResult.Bottom + 4);
            if (btPrint.Bounds.IntersectsWith(gbResult.Bounds) || btPrint.Bounds.IntersectsWith(btClose.Bounds))
            {
                // Print goes 6 px left of Close: 556 - 78 - 6 = 472, again its default position.
                btPrint.Location = new Point(btClose.Left - btPrint.Width - 6, btClose.Top);
            }
        }
        gbResult.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
        btPrint.Anchor = btClose.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
    }

    #region Barre d'état

    /// <summary>Texte de la barre d'état.</summary>
    protected void SetStatusInfo(string text)
    {
        _stInfo.Text = text ?? "";
        // Update repaints the status bar right away, so the text shows even while a long fill
        // keeps the UI thread busy.
        C1StatusBar1.Update();
    }

    /// <summary>Avancement d'un remplissage, de 0 à 1.</summary>
    protected void StepProgressBar(double fraction)
    {
        // The fraction is clamped to 0..1 and scaled to a percentage: 0.456 gives 46, 1.3 gives
        // 100, and NaN gives 0.
        int v = double.IsNaN(fraction) ? 0 : (int)Math.Round(Math.Max(0, Math.Min(1, fraction)) * 100);
        _stProgress.Visible = true;
        // The bar repaints only when the whole percentage changes, not on every call.
        if (_stProgress.Value != v)
        {
            _stProgress.Value = v;
            C1StatusBar1.Update();
        }
    }

    private void HideProgressBar()
    {
        _stProgress.Value = 0;
        _stProgress.Visible = false;
    }

    #endregion

    #region Copie et export de la grille

    // Les lignes et colonnes visibles, en-têtes compris, telles qu'affichées.
    private string GridText(char sep)
    {
        var sb = new StringBuilder();
        var cols = Enumerable.Range(0, fgResult.Cols.Count).Where(c => fgResult.Cols[c].Visible).ToList();
        for (int r = 0; r < fgResult.Rows.Count; r++)
        {
            if (!fgResult.Rows[r].Visible)
            {
                continue;
            }
            // Separators and line breaks become spaces, so each cell stays in its own field and
            // each grid row stays one text line. Header rows are included, and hidden rows are
            // skipped.
            sb.AppendLine(string.Join(sep.ToString(), cols.Select(c => fgResult.GetDataDisplay(r, c).Replace(sep, ' ').Replace("\r\n", " ").Replace('\n', ' '))));
        }
        return sb.ToString();
    }

    private void ExportGrid()
    {
        string file = Syvoza.slTools.cTools.GetSaveFileName("Fichier csv (*.csv)|*.csv", "Exporter la grille");
        // Nothing is written when the dialog returns null.
        if (file != null)
        {
            File.WriteAllText(file, GridText(';'), Encoding.UTF8);
        }
    }

    #endregion
}
