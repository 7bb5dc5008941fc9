''' <summary>
''' One store × period line of the fiscal closing: the period's first day, whether it is already
''' closed and whether it can be closed.
''' </summary>
Public Class cClotureInfo
    Public Property idMag As Integer
    Public Property aDate As Date
    Public Property isCloture As Boolean
    Public Property isCloturable As Boolean
End Class
