''' <summary>Suivi d'un traitement long : progression, texte, et demande d'arrêt de l'utilisateur.</summary>
Public Interface IProgressCallback
    Sub Begin(ByVal minimum As Integer, ByVal maximum As Integer)
    Sub SetText(ByVal text As String)
    Sub StepTo(ByVal value As Integer)
    Sub [End]()
    ReadOnly Property IsAborting As Boolean
End Interface
