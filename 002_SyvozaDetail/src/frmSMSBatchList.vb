Imports Syvoza.slBaseGrid
Imports Syvoza.slCommun
Imports Syvoza.slTools


''' <summary>
''' Search, grid and layout behaviour all come from frmBaseRech.
''' </summary>
Public Class frmSMSBatchList

End Class
