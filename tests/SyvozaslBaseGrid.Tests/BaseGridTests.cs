using System.Linq;
using System.Windows.Forms;
using Syvoza.slBaseGrid;
using Xunit;

namespace SyvozaslBaseGrid.Tests;

// Règles de la base qu'aucun écran ne teste : le choix « Conserver la largeur des colonnes » du
// menu de la barre d'état est gardé d'une ouverture à l'autre (options du dialogue, par
// utilisateur, en base : le remplaçant de SQL Server doit tourner).
public class BaseGridTests
{
    private static ToolStripMenuItem KeepWidthItem(Form f)
    {
        var menu = f.Controls.OfType<StatusStrip>().Single().Items.OfType<ToolStripDropDownButton>().First();
        return menu.DropDownItems.OfType<ToolStripMenuItem>().Single(i => i.Text == "Conserver la largeur des colonnes");
    }

    private static bool OpenToggleClose(bool click)
    {
        using (var f = new frmBaseRech())
        {
            f.Show();
            Application.DoEvents();
            ToolStripMenuItem item = KeepWidthItem(f);
            if (click)
            {
                item.PerformClick();
            }
            bool pressed = item.Checked;
            f.Close();
            return pressed;
        }
    }

    [Fact]
    public void KeepColumnWidthChoiceIsKeptBetweenOpenings()
    {
        bool before = OpenToggleClose(false);
        Assert.Equal(!before, OpenToggleClose(true));
        Assert.Equal(!before, OpenToggleClose(false));
        Assert.Equal(before, OpenToggleClose(true));
        Assert.Equal(before, OpenToggleClose(false));
    }
}
