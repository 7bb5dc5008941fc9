''' <summary>
''' Options enregistrées des dialogues (dbo.dialogopt), par utilisateur connecté, écran (nom de
''' sa classe) et clé ; les valeurs sont du texte. Une case à cocher est rangée sous son nom.
''' </summary>
Public Class cDialogOptMgr

    Private Function Ecran(ByVal frm As Form) As String
        Return frm.GetType().Name
    End Function

    ''' <summary>Valeur enregistrée, ou defaultValue si la clé ne l'a jamais été.</summary>
    Public Function GetOption(ByVal frm As Form, ByVal key As String, ByVal defaultValue As Object) As Object
        Dim ligne = Lire("SELECT valeur FROM dbo.dialogopt WHERE uid = @p0 AND form = @p1 AND cle = @p2",
                         CInt(gDBConfigMgr.userId), Ecran(frm), key)
        Return If(ligne Is Nothing, defaultValue, ligne(0))
    End Function

    ''' <summary>Remet la case à cocher dans l'état enregistré (defaultValue sinon) et le rend.</summary>
    Public Function GetOption(ByVal frm As Form, ByVal chk As CheckBox, ByVal defaultValue As Boolean) As Boolean
        chk.Checked = CBool(GetOption(frm, chk.Name, defaultValue))
        Return chk.Checked
    End Function

    ''' <summary>Liste d'entiers enregistrée par SetOption (vide si rien n'est enregistré).</summary>
    Public Function GetLstOption(ByVal frm As Form, ByVal key As String) As List(Of Integer)
        Dim lst As New List(Of Integer)
        For Each s As String In CStr(GetOption(frm, key, "")).Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
            lst.Add(CInt(s))
        Next
        Return lst
    End Function

    ''' <summary>Enregistre la valeur (texte ; une liste d'entiers est rangée séparée par des ";").</summary>
    Public Sub SetOption(ByVal frm As Form, ByVal key As String, ByVal value As Object)
        Dim texte As String = If(TypeOf value Is IEnumerable(Of Integer),
                                 String.Join(";", DirectCast(value, IEnumerable(Of Integer))),
                                 Convert.ToString(value))
        Dim uid As Integer = CInt(gDBConfigMgr.userId)
        If Executer("UPDATE dbo.dialogopt SET valeur = @p3 WHERE uid = @p0 AND form = @p1 AND cle = @p2", uid, Ecran(frm), key, texte) = 0 Then
            Executer("INSERT INTO dbo.dialogopt (uid, form, cle, valeur) VALUES (@p0, @p1, @p2, @p3)", uid, Ecran(frm), key, texte)
        End If
    End Sub

    ''' <summary>Enregistre l'état de la case à cocher.</summary>
    Public Sub SetOption(ByVal frm As Form, ByVal chk As CheckBox)
        SetOption(frm, chk.Name, chk.Checked)
    End Sub

End Class

Namespace defs
    Public Module BaseDefs
        ''' <summary>Options enregistrées des dialogues.</summary>
        Public ReadOnly gDialogOptMgr As New cDialogOptMgr
        ''' <summary>Poste de travail du programme.</summary>
        Public ReadOnly MyPoste As New cPoste
    End Module
End Namespace
