using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Text;
using System.Windows.Forms;
using C1.Win.C1FlexGrid;
using C1.Win.C1Ribbon;
using Syvoza.slBase;
using Syvoza.slCommun;
using Syvoza.slCommun.defs;
using Syvoza.slConnect.defs;
using Syvoza.slTools;

namespace Syvoza.slBaseGrid;

/// <summary>
/// Dialogue de recherche : critères au-dessus de la grille (dont le sélecteur de magasins ou de
/// clients elemSel), bouton Rechercher, « Aucun résultat », menus de colonnes et menus propres à
/// l'écran, export.
/// </summary>
public partial class frmBaseRech : frmBaseGrid
{
    protected Button btSearch;
    protected Label lblNoResult;
    protected ucBaseElemSel elemSel;

    private FilterTableType _elemSelectorType = FilterTableType.Mag;
    private readonly Dictionary<int, RibbonToggleButton> _colMenus = new Dictionary<int, RibbonToggleButton>();
    private readonly Dictionary<int, RibbonButton> _customMenus = new Dictionary<int, RibbonButton>();
    private RibbonSeparator _customSeparator;
    private bool _settingColMenu;

    public frmBaseRech()
    {
        btSearch = new Button();
        lblNoResult = new Label();
        elemSel = new ucBaseElemSel();
        szDialog.SuspendLayout();

        elemSel.Name = "elemSel";
        elemSel.Location = new Point(8, 12);
        elemSel.Size = new Size(360, 24);
        elemSel.TabIndex = 1;
        elemSel.Title = "Magasins :";
        elemSel.SelectionChanged += (s, e) => OnElemChanged();

        btSearch.Name = "btSearch";
        btSearch.Text = "&Rechercher";
        btSearch.Location = new Point(540, 8);
        btSearch.Size = new Size(92, 40);
        btSearch.TabIndex = 2;
        btSearch.Click += (s, e) => ProcessStartSearch();

        lblNoResult.Name = "lblNoResult";
        lblNoResult.Text = "Aucun résultat";
        lblNoResult.ForeColor = Color.Red;
        lblNoResult.Location = new Point(540, 50);
        lblNoResult.Size = new Size(92, 14);
        lblNoResult.TextAlign = ContentAlignment.MiddleCenter;
        lblNoResult.Visible = false;

        gbResult.Location = new Point(8, 68);
        gbResult.Size = new Size(616, 294);
        szDialog.Controls.Add(elemSel);
        szDialog.Controls.Add(btSearch);
        szDialog.Controls.Add(lblNoResult);
        szDialog.ResumeLayout(false);
        AcceptButton = btSearch;
    }

    #region Sélecteur d'éléments

    /// <summary>Ce que choisit elemSel : magasins (gMagSelector) ou clients (gClientSelector).</summary>
    protected FilterTableType ElemSelectorType
    {
        get => _elemSelectorType;
        set
        {
            _elemSelectorType = value;
            bool clients = value == FilterTableType.Clients;
            elemSel.Selector = clients ? CommunDefs.gClientSelector : CommunDefs.gMagSelector;
            elemSel.Title = clients ? "Clients :" : "Magasins :";
        }
    }

    /// <summary>elemSel montre le choix en cours du sélecteur.</summary>
    protected override void InitializeDialog()
    {
        base.InitializeDialog();
        elemSel.InitSelectionMode();
    }

    /// <summary>Le choix d'elemSel a changé : le résultat affiché n'y répond plus.</summary>
    protected virtual void OnElemChanged()
    {
        EnableActionButtons(false);
    }

    #endregion

    #region Recherche

    private protected override void SearchStarting()
    {
        lblNoResult.Visible = false;
    }

    private protected override void SearchDone()
    {
        lblNoResult.Visible = dataRows == 0;
    }

    protected override void EnableActionButtons(bool enable)
    {
        base.EnableActionButtons(enable);
        foreach (RibbonButton b in _customMenus.Values)
        {
            b.Enabled = enable;
        }
    }

    /// <summary>Indicateur que les écrans posent (faux : leur requête n'est pas à garder) ; la base le garde pour eux.</summary>
    protected bool canSaveRequest { get; set; } = true;

    #endregion

    #region Menus

    /// <summary>
    /// Ajoute au menu des colonnes la bascule du groupe de colonnes tag, enfoncée selon pressed ;
    /// la changer appelle ColMenuPressed.
    /// </summary>
    protected void AddColMenu(string text, int tag, bool pressed)
    {
        if (!_colMenus.TryGetValue(tag, out RibbonToggleButton b))
        {
            b = new RibbonToggleButton();
            b.PressedChanged += (s, e) =>
            {
                if (!_settingColMenu)
                {
                    ColMenuPressed(tag, ((RibbonToggleButton)s).Pressed);
                }
            };
            _colMenus[tag] = b;
            stBarMnuColSel.Items.Add(b);
        }
        b.Text = text;
        b.Visible = true;
        _settingColMenu = true;
        b.Pressed = pressed;
        _settingColMenu = false;
        stBarMnuColSel.Visible = true;
    }

    /// <summary>Le groupe de colonnes tag est montré (isPressed) ou caché.</summary>
    protected virtual void ColMenuPressed(int tag, bool isPressed)
    {
    }

    /// <summary>Montre la commande id du menu de la barre d'état (HandleCustomMenu1, HandleCustomMenu2...).</summary>
    protected void AddCustomMenu(int id, string text, Image image)
    {
        if (!_customMenus.TryGetValue(id, out RibbonButton b))
        {
            if (_customSeparator == null)
            {
                _customSeparator = new RibbonSeparator();
                stBarMenu.Items.Add(_customSeparator);
            }
            b = new RibbonButton();
            b.Click += (s, e) => HandleCustomMenu(id);
            _customMenus[id] = b;
            stBarMenu.Items.Add(b);
        }
        b.Text = text;
        b.SmallImage = image;
        b.Enabled = btPrint.Enabled;
        b.Visible = true;
    }

    protected void HideCustomMenu(int id)
    {
        if (_customMenus.TryGetValue(id, out RibbonButton b))
        {
            b.Visible = false;
        }
    }

    private void HandleCustomMenu(int id)
    {
        if (id == 1)
        {
            HandleCustomMenu1();
        }
        else if (id == 2)
        {
            HandleCustomMenu2();
        }
    }

    protected virtual void HandleCustomMenu1()
    {
    }

    protected virtual void HandleCustomMenu2()
    {
    }

    #endregion

    #region Impression

    /// <summary>
    /// La table d'en-tête ordinaire : les éléments choisis (magasins ou clients) puis, si une plage
    /// est donnée, ses dates.
    /// </summary>
    protected void SetDefaultHeaderTable(ucDateRange dateRange)
    {
        headerTable = cp.PrepareHeaderTable();
        headerTable.Cells[0, 0].Text = (_elemSelectorType == FilterTableType.Clients ? "Clients: " : "Magasins: ") + elemSel.Selector.Title;
        if (dateRange != null)
        {
            headerTable.Cells[1, 0].Text = "Plage de date: " + dateRange.StartDateStr + " au " + dateRange.EndDateStr;
        }
    }

    /// <summary>En-tête ordinaire : les éléments choisis.</summary>
    protected override void PrepareHeaders()
    {
        SetDefaultHeaderTable(null);
    }

    /// <summary>Graphique du résultat (écrans qui en ont un).</summary>
    protected virtual void PrintGraph(string fileName = null)
    {
    }

    /// <summary>Répertoire des images des modèles (option ImageDirectory de dbo.globalOpt).</summary>
    protected string ImageDirectory => Convert.ToString(DbValue("SELECT valeur FROM dbo.globalOpt WHERE cle = @p0", "ImageDirectory")) ?? "";

    #endregion

    #region Droits et saisies

    /// <summary>L'utilisateur a le droit de modifier (UserAccess.acc_write).</summary>
    protected bool UserCanEdit
    {
        get
        {
            object droits = DbValue("SELECT droits FROM dbo.users WHERE id = @p0", Convert.ToInt32(ConnectDefs.gDBConfigMgr.userId));
            return droits != null && (Convert.ToInt32(droits) & (int)UserAccess.acc_write) == (int)UserAccess.acc_write;
        }
    }

    /// <summary>L'utilisateur voit le prix d'achat moyen des caisses : le droit de voir les prix d'achat.</summary>
    protected bool CanViewPAMCaisse()
    {
        return Syvoza.slCommun.Utils.CanViewPA();
    }

    /// <summary>Demande un entier (valeur de départ : value) ; Vrai et value changée si l'utilisateur valide.</summary>
    protected bool EnterInteger(string caption, ref int value)
    {
        using (var f = new Form())
        {
            var lbl = new Label { Text = caption, Location = new Point(12, 14), AutoSize = true };
            var num = new NumericUpDown { Location = new Point(12, 36), Width = 200, Minimum = int.MinValue, Maximum = int.MaxValue, Value = value };
            var ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new Point(56, 70) };
            var cancel = new Button { Text = "Annuler", DialogResult = DialogResult.Cancel, Location = new Point(137, 70) };
            f.Text = caption;
            f.FormBorderStyle = FormBorderStyle.FixedDialog;
            f.StartPosition = FormStartPosition.CenterParent;
            f.MinimizeBox = f.MaximizeBox = f.ShowInTaskbar = false;
            f.ClientSize = new Size(224, 104);
            f.Controls.AddRange(new Control[] { lbl, num, ok, cancel });
            f.AcceptButton = ok;
            f.CancelButton = cancel;
            num.Select(0, num.Text.Length);
            if (f.ShowDialog(this) != DialogResult.OK)
            {
                return false;
            }
            value = (int)num.Value;
            return true;
        }
    }

    private static object DbValue(string sql, params object[] values)
    {
        using (var cn = new SqlConnection(ConnectDefs.gDBConfigMgr.cxString))
        using (var cmd = new SqlCommand(sql, cn))
        {
            for (int i = 0; i < values.Length; i++)
            {
                cmd.Parameters.AddWithValue("@p" + i, values[i] ?? DBNull.Value);
            }
            cn.Open();
            object v = cmd.ExecuteScalar();
            return v is DBNull ? null : v;
        }
    }

    #endregion

    #region Export

    /// <summary>
    /// Exporte en PHL (une ligne « code;quantité » par article, pour les étiquettes) les lignes de
    /// données visibles de firstRow à lastRow de la grille : le code de la colonne codeCol, la
    /// quantité (entière) de la colonne qttCol, et le prix de la colonne priceCol si elle est donnée
    /// (sinon -1). Les lignes de quantité nulle sont omises. fileName Nothing : demandé à
    /// l'utilisateur ; append : ajouté au fichier existant ; silent : sans message de fin.
    /// </summary>
    protected void ExportToPHL(C1FlexGrid grid, int firstRow, int lastRow, int codeCol, int qttCol, string fileName, int priceCol, bool append, bool silent)
    {
        if (fileName == null)
        {
            fileName = cTools.GetSaveFileName("Fichier PHL (*.phl)|*.phl|Tous les fichiers (*.*)|*.*", "Exporter en PHL");
            if (fileName == null)
            {
                return;
            }
        }
        var sb = new StringBuilder();
        int n = 0;
        for (int r = Math.Max(firstRow, grid.Rows.Fixed); r <= lastRow && r < grid.Rows.Count; r++)
        {
            Row row = grid.Rows[r];
            if (row.IsNode || !row.Visible || row[codeCol] == null)
            {
                continue;
            }
            decimal qtt = Math.Round(Convert.ToDecimal(row[qttCol] ?? 0, CultureInfo.CurrentCulture));
            if (qtt == 0)
            {
                continue;
            }
            sb.Append(Convert.ToString(row[codeCol], CultureInfo.InvariantCulture)).Append(';').Append(qtt.ToString("0", CultureInfo.InvariantCulture));
            if (priceCol >= 0)
            {
                sb.Append(';').Append(Convert.ToDecimal(row[priceCol] ?? 0, CultureInfo.CurrentCulture).ToString("0.00", CultureInfo.InvariantCulture));
            }
            sb.AppendLine();
            n++;
        }
        if (append)
        {
            File.AppendAllText(fileName, sb.ToString(), Encoding.Default);
        }
        else
        {
            File.WriteAllText(fileName, sb.ToString(), Encoding.Default);
        }
        if (!silent)
        {
            SyvozaMessage.Show(n + " article(s) exporté(s) dans " + fileName, "Export PHL");
        }
    }

    #endregion
}
