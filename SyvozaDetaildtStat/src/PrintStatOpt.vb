' Printer options extended with detail, expandMag and compare flags for the stat report.
Imports Syvoza.slCommun
Public Class PrintStatOpt : Inherits cPrinterOpt
    Public printDetail As Boolean
    Public expandMag As Boolean
    Public compare As Boolean = False
End Class
