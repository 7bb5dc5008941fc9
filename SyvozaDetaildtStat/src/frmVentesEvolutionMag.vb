''' <summary>
''' Builds the form's controls, then sets typeElem to "Magasin".
''' </summary>
Public Class frmVentesEvolutionMag

    Public Sub New()
        InitializeComponent()
        typeElem = "Magasin"
    End Sub
End Class
