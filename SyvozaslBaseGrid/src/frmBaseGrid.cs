/*
 * Lazily walks the result grid's data rows from firstDataRow to lastDataRow inclusive, yielding
 * either outline node rows or rows whose selection cell converts to true, as Row objects or as
 * indexes.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using C1.Win.C1FlexGrid;
using Microsoft.VisualBasic.CompilerServices;
using Syvoza.slBase;

namespace Syvoza.slBaseGrid;

public partial class frmBaseGrid : frmBaseDlg
{
    protected IEnumerable<Row> NodeRows()
    {
        // With zero data rows nothing is yielded and the row bounds are never read.
        if (dataRows == 0)
        {
            yield break;
        }

        // The upper bound is read once, when enumeration starts.
        int last = lastDataRow;
        for (int i = firstDataRow; i <= last; i++)
        {
            if (fgResult.Rows[i].IsNode)
            {
                yield return fgResult.Rows[i];
            }
        }
    }

    private IEnumerable<int> CheckedRowIndexes()
    {
        int last = lastDataRow;
        for (int i = firstDataRow; i <= last; i++)
        {
            // A null cell counts as false; text that is not a boolean throws.
            if (Conversions.ToBoolean(fgResult[i, selectionCol]))
            {
                yield return i;
            }
        }
    }

    protected IEnumerable<Row> CheckedRows()
    {
        int last = lastDataRow;
        for (int i = firstDataRow; i <= last; i++)
        {
            if (Conversions.ToBoolean(fgResult[i, selectionCol]))
            {
                yield return fgResult.Rows[i];
            }
        }
    }
}
