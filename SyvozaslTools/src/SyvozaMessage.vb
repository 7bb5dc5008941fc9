''' <summary>Boutons des boîtes de message de Syvoza (valeurs de MessageBoxButtons).</summary>
Public Enum SyvozaMessageBoxButtons
    OK = 0
    cOK = 0
    smbOK = 0
    YesNoCancel = 3
    YesNo = 4
End Enum

''' <summary>
''' Boîtes de message de Syvoza (frmMessageBox). Les textes donnés avant le titre forment
''' chacun une ligne du message ; le titre est toujours le dernier texte.
''' </summary>
Public NotInheritable Class SyvozaMessage

    Private Sub New()
    End Sub

    Public Shared Function Show(ByVal text As String, ByVal caption As String,
                                Optional ByVal buttons As SyvozaMessageBoxButtons = SyvozaMessageBoxButtons.OK,
                                Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.None) As DialogResult
        Using frm As New frmMessageBox
            Return frm.ShowDialog(text, caption, buttons, icon)
        End Using
    End Function

    Public Shared Function Show(ByVal text1 As String, ByVal text2 As String, ByVal caption As String,
                                Optional ByVal buttons As SyvozaMessageBoxButtons = SyvozaMessageBoxButtons.OK,
                                Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.None) As DialogResult
        Return Show(text1 & vbCrLf & text2, caption, buttons, icon)
    End Function

    Public Shared Function Show(ByVal text1 As String, ByVal text2 As String, ByVal text3 As String, ByVal caption As String,
                                Optional ByVal buttons As SyvozaMessageBoxButtons = SyvozaMessageBoxButtons.OK,
                                Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.None) As DialogResult
        Return Show(text1 & vbCrLf & text2 & vbCrLf & text3, caption, buttons, icon)
    End Function

End Class
