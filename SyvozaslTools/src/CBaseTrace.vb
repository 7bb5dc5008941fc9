''' <summary>
''' Trace des entrées et sorties de fonctions (System.Diagnostics.Trace), indentée selon
''' l'imbrication des appels, avec les temps écoulés quand TraceTimer est vrai.
''' </summary>
Public Class CBaseTrace

    Private Shared _instance As New CBaseTrace
    Private ReadOnly _appels As New Stack(Of KeyValuePair(Of String, Stopwatch))

    ''' <summary>Affiche les temps écoulés depuis l'entrée dans la fonction.</summary>
    Public Property TraceTimer As Boolean

    Public Shared Function GetTracePtr() As CBaseTrace
        Return _instance
    End Function

    ''' <summary>Entrée dans la fonction appelante ; resetTimer remet aussi à zéro les appels en cours.</summary>
    Public Sub TraceFunctionEntry(ByVal resetTimer As Boolean)
        If resetTimer Then _appels.Clear()
        Dim m = New StackFrame(1).GetMethod()
        Dim nom As String = m.DeclaringType.Name & "." & m.Name
        Ecrire("> " & nom)
        _appels.Push(New KeyValuePair(Of String, Stopwatch)(nom, Stopwatch.StartNew()))
    End Sub

    ''' <summary>Sortie de la fonction entrée en dernier, avec son résultat s'il est donné.</summary>
    Public Sub TraceFunctionExit(Optional ByVal result As Object = Nothing)
        If _appels.Count = 0 Then Return
        Dim appel = _appels.Pop()
        Dim texte As String = "< " & appel.Key
        If result IsNot Nothing Then texte &= " = " & result.ToString()
        If TraceTimer Then texte &= " (" & appel.Value.ElapsedMilliseconds & " ms)"
        Ecrire(texte)
    End Sub

    ''' <summary>Étape nommée de la fonction en cours, avec le temps écoulé depuis son entrée.</summary>
    Public Sub TraceTime(ByVal message As String)
        If Not TraceTimer Then Return
        Dim ms As Long = If(_appels.Count > 0, _appels.Peek().Value.ElapsedMilliseconds, 0)
        Ecrire("  " & message & " : " & ms & " ms")
    End Sub

    Private Sub Ecrire(ByVal texte As String)
        Trace.WriteLine(New String(" "c, 2 * _appels.Count) & texte)
    End Sub

End Class
