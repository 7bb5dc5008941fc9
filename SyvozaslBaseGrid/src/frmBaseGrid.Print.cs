using System.Windows.Forms;
using C1.C1Preview;
using Syvoza.slBase.defs;
using Syvoza.slCommun;
using Syvoza.slCommun.defs;
using Syvoza.slStVt;
using Syvoza.slTools;

namespace Syvoza.slBaseGrid;

// L'impression de la grille : titre (GetTextReportHeader), tables d'en-tête (PrepareHeaders :
// headerTable, filterTable), la grille, le bas de page (PostPrintGrid), puis le détail
// (PrintDetails) quand l'héritier l'offre ; le tout dans le document cp.
public partial class frmBaseGrid
{
    #region Etats de l'impression

    /// <summary>Le document en cours d'impression, où les héritiers écrivent leurs en-têtes.</summary>
    protected CGridPrinter cp { get; private set; }

    /// <summary>Table d'en-tête (période, magasins...) et table du filtre produit, imprimées sous le titre.</summary>
    protected RenderTable headerTable { get; set; }
    protected RenderTable filterTable { get; set; }

    /// <summary>Options de l'impression du détail : titre, orientation, grilles CTL.</summary>
    protected CPrintOpt printOptions { get; } = new CPrintOpt { orientation = (int)EPrintMode.Paysage };

    /// <summary>Vrai pendant une impression.</summary>
    protected bool printingMode { get; private set; }

    /// <summary>L'impression demandée est celle du détail (PrintDetails).</summary>
    protected bool printingDetail { get; set; }

    /// <summary>L'héritier sait imprimer le détail.</summary>
    protected bool supportPrintingDetail { get; set; }

    /// <summary>Vrai : la grille elle-même n'est pas imprimée.</summary>
    protected bool skipGridPrint { get; set; }

    #endregion

    /// <summary>
    /// Imprime la grille (aperçu si previewMode, ou si le poste le demande) : options
    /// (DisplayPrintOptionDialog), titre, en-têtes (PrepareHeaders), grille (PrepareGridForPrint
    /// puis EndProcessPrintGrid), bas (PostPrintGrid), détail (PrintDetails, suivi dans une fenêtre
    /// d'avancement qui permet d'annuler).
    /// </summary>
    protected void ProcessPrintGrid(bool previewMode)
    {
        if (printingMode || !DisplayPrintOptionDialog())
        {
            return;
        }
        printingMode = true;
        Cursor = Cursors.WaitCursor;
        try
        {
            cp = new CGridPrinter();
            cp.Landscape = printOptions.orientation == (int)EPrintMode.Paysage;
            headerTable = null;
            filterTable = null;
            cp.AddText(GetTextReportHeader(), CGridPrinter.PrintStyleEnum.pseDocTitle);
            PrepareHeaders();
            if (headerTable != null)
            {
                cp.AddElement(headerTable);
            }
            if (filterTable != null)
            {
                cp.AddElement(filterTable);
            }
            cp.NewLine();
            PrepareGridForPrint();
            try
            {
                if (!skipGridPrint)
                {
                    cp.AddGrid(fgResult);
                }
                PostPrintGrid();
                if (printingDetail && supportPrintingDetail)
                {
                    using (var status = new frmStatus())
                    {
                        status.AllowCancel = true;
                        status.AllowClose = false;
                        status.DisplayImage = frmStatus.StatusImageEnum.Printing;
                        status.Show("Impression du détail...");
                        PrintDetails(status);
                        if (status.IsAborting)
                        {
                            return;
                        }
                    }
                }
                cp.Print(previewMode || BaseDefs.MyPoste.DispPrintPrev);
            }
            finally
            {
                EndProcessPrintGrid();
            }
        }
        finally
        {
            Cursor = Cursors.Default;
            printingMode = false;
            cp = null;
        }
    }

    /// <summary>Titre de l'impression.</summary>
    protected virtual string GetTextReportHeader()
    {
        return Text;
    }

    /// <summary>En-têtes de l'impression, écrits dans cp (headerTable, filterTable, textes).</summary>
    protected virtual void PrepareHeaders()
    {
    }

    /// <summary>Mise en forme de la grille avant son impression.</summary>
    protected virtual void PrepareGridForPrint()
    {
    }

    /// <summary>Retour de la grille à l'affichage après son impression.</summary>
    protected virtual void EndProcessPrintGrid()
    {
    }

    /// <summary>Ce qui s'imprime après la grille.</summary>
    protected virtual void PostPrintGrid()
    {
    }

    /// <summary>Options de l'impression ; Faux l'annule.</summary>
    protected virtual bool DisplayPrintOptionDialog()
    {
        return true;
    }

    /// <summary>Impression du détail ; status est le suivi (IProgressCallback) de l'impression.</summary>
    protected virtual void PrintDetails(object status)
    {
    }
}
