Imports Syvoza.slBase.defs
Imports Syvoza.slBase

Public Class frmTotoPrepareCommande

#Region " Properties "

    ''' <summary>
    ''' La recherche ne comporte qu'un seul fournisseur
    ''' </summary>
    Public Property HasOneFourn As Boolean

    ''' <summary>
    ''' La recherche contient une colonne de stock
    ''' </summary>
    Public Property HasDepotsInSearch As Boolean

    ''' <summary>
    ''' Les dépôts trouvés dans la recherche
    ''' </summary>
    Public Property Depots As SortedList(Of Integer, String)

#End Region ' Properties

#Region " Read-only properties "

    ''' <summary>
    ''' Sélectionner pour envoyer un mail au fournisseur
    ''' </summary>
    Public ReadOnly Property SendMailFourn As Boolean
        Get
            Return chkSendMailFourn.Checked
        End Get
    End Property

    ''' <summary>
    ''' Sélectionner pour envoyer un mail au magasin
    ''' </summary>
    Public ReadOnly Property SendMailMag As Boolean
        Get
            Return chkSendMailMag.Checked
        End Get
    End Property

    ''' <summary>
    ''' Le seuil de stock pour laquelle une quantite est prealablement remplie
    ''' </summary>
    Public ReadOnly Property SeuilStock As Decimal
        Get
            Return CDec(Me.tbSeuilStock.Value)
        End Get
    End Property

    ''' <summary>
    ''' Le dépôt sélectionné
    ''' </summary>
    Public ReadOnly Property SelectedIdDepot As Integer
        Get
            ' With a single depot the combo is hidden and never bound, so the key is taken from
            ' Depots; Depots must be set before this is read.
            If Depots.Count = 1 Then
                Return Depots.First.Key
            End If
            ' If the combo was never bound, SelectedValue is Nothing and CInt returns 0.
            Return CInt(cbDepot.SelectedValue)
        End Get
    End Property

    ''' <summary>
    ''' Le bon créé sera un bon fournisseur
    ''' </summary>
    Public ReadOnly Property IsBonFourn As Boolean
        Get
            Return rbFournisseur.Checked
        End Get
    End Property

    ''' <summary>
    ''' Le bon créé sera un bon interne
    ''' </summary>
    Public ReadOnly Property IsBonInterne As Boolean
        Get
            Return rbInterne.Checked
        End Get
    End Property

#End Region ' Read-only properties

#Region " Overrides "

    ''' <summary>
    ''' Présentation de la fenêtre avec préparation des boutons radios
    ''' </summary>
    ''' <returns>Le résultat de la fenêtre</returns>
    Public Overloads Function ShowDialog() As DialogResult
        ' Préparation des boutons radios
        If HasOneFourn Then
            rbFournisseur.Checked = True
            Me.lblFournDisabled.Visible = False
        Else
            ' Its explanatory label stays visible.
            rbFournisseur.Enabled = False
        End If

        tbSeuilStock.Value = 0

        ' Préparation des dépôts (combobox)
        If HasDepotsInSearch Then
            ' The supplier order wins when both types are allowed; if neither is allowed,
            ' IsBonFourn and IsBonInterne both stay False.
            rbInterne.Checked = Not rbFournisseur.Checked
            Me.lblInterneDisabled.Visible = False

            If Depots.Count = 1 Then
                Me.lblDepot.Visible = False
                Me.cbDepot.Visible = False
            Else
                ' Members are set before DataSource so the list binds to Key and Value straight
                ' away; a SortedList gives its pairs by ascending id, so index 0 is the lowest id.
                cbDepot.DisplayMember = "Value"
                cbDepot.ValueMember = "Key"
                cbDepot.DataSource = New BindingSource(Depots, Nothing)
                cbDepot.SelectedIndex = 0
            End If
        Else
            rbInterne.Enabled = False
            cbDepot.Enabled = False
        End If

        Me.ActiveControl = Me.tbSeuilStock
        Me.tbSeuilStock.SelectAll()

        Return MyBase.ShowDialog()
    End Function

    ''' <summary>
    ''' Sauvegarde des options de la fenêtre
    ''' </summary>
    Protected Overrides Sub SaveDialogOptions()
        gDialogOptMgr.SetOption(Me, chkSendMailFourn)
        gDialogOptMgr.SetOption(Me, chkSendMailMag)
        ' The threshold is stored as text in the current culture and read back by CDec, which
        ' parses with that same culture.
        gDialogOptMgr.SetOption(Me, "seuil", tbSeuilStock.Value.ToString)

        MyBase.SaveDialogOptions()
    End Sub

    ''' <summary>
    ''' Charge des options de la fenêtre
    ''' </summary>
    Protected Overrides Sub LoadDialogOptions()
        gDialogOptMgr.GetOption(Me, chkSendMailFourn, False)
        gDialogOptMgr.GetOption(Me, chkSendMailMag, False)
        tbSeuilStock.Value = CDec(gDialogOptMgr.GetOption(Me, "seuil", "0"))

        tbSeuilStock.SelectAll()

        MyBase.LoadDialogOptions()
    End Sub

#End Region ' Overrides

End Class
