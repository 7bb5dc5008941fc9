''' <summary>
''' Builds the form's controls, then sets typeElem to "Client".
''' </summary>
Public Class frmVentesEvolutionClient

    Public Sub New()
        InitializeComponent()
        typeElem = "Client"
    End Sub

End Class
