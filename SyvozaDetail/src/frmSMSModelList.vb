' Dialog for choosing an SMS model and describing a send batch. The ShowDialog overload receives a
' code, resets the controls and loads every model from the database into _modelList, then binds a
' filtered view to the list box. The inactive checkbox refilters that cached list without querying
' again. Adding or editing a model opens an edit form and reloads from the database only when it
' returns OK. The Send button builds BatchInfo from the chosen model, the batch name and an
' optional deferred date.
Imports Syvoza.Detail.EFidel
Imports Syvoza.slConnect.defs
Imports Syvoza.slTools

Public Class frmSMSModelList

#Region "Champs"

    Private _BatchInfo As SMSBatch

    ''' <summary>
    ''' In-memory copy of all model rows, so filtering and content lookup read this list instead of
    ''' the database.
    ''' </summary>
    Private _modelList As New List(Of SMSModele)

    ''' <summary>
    ''' Kept from ShowDialog; while empty, Send stays disabled and the no-account label stays
    ''' visible.
    ''' </summary>
    Private _SMSCode As String

#End Region
#Region "Proprietes"
    Public Property BatchInfo() As SMSBatch
        Get
            Return _BatchInfo
        End Get
        Set(ByVal value As SMSBatch)
            _BatchInfo = value
        End Set
    End Property
#End Region


#Region "Methodes publiques"


    Public Overloads Function ShowDialog(ByVal SMSCode As String) As DialogResult

        _SMSCode = SMSCode

        If Not String.IsNullOrEmpty(_SMSCode) Then
            lblNoAccount.Visible = False
        End If

        pnlDelaySend.Enabled = False
        dtpDate.Value = Now.Date
        dtpTime.Value = Now
        ' Set before ReloadModelList binds the data source, so the ListItem members drive both the
        ' display and SelectedValue.
        lstSMSModel.DisplayMember = "Value"
        lstSMSModel.ValueMember = "ID"
        tbBatchName.Text = Now.ToString

        ReloadModelList()

        Return MyBase.ShowDialog
    End Function

#End Region

#Region "Methodes privées"

    Private Sub ReloadModelList()

        Using dc As New dcRechFidelDataContext(gDBConfigMgr.cxString)
            _modelList = dc.SMSModele.ToList
        End Using

        FilterModelList()
        RefreshBt()
    End Sub

    Private Sub FilterModelList()

        ' Checked shows all models; unchecked drops those whose inactif flag is set.
        If chkDisplayInactive.Checked Then

            lstSMSModel.DataSource = (From x In _modelList
                Select New ListItem(x.nom, x.id)).ToList
        Else

            lstSMSModel.DataSource = (From x In _modelList
                Where Not x.inactif
                Select New ListItem(x.nom, x.id)).ToList
        End If

        RefreshContent()
    End Sub

    Private Sub RefreshBt()
        btSend.Enabled = lstSMSModel.Items.Count > 0 And Not String.IsNullOrEmpty(_SMSCode)

    End Sub

    Private Sub SendSMS()

        If String.IsNullOrEmpty(tbBatchName.Text) Then
            SyvozaMessage.Show("Vous devez entrer un nom pour l'envoi", "Envoi de SMS")
            ' Clears the dialog result so the form stays open and the user can type a name.
            Me.DialogResult = Windows.Forms.DialogResult.None
            Exit Sub
        End If

        'Tester si l'envoi est différé ("programmé")
        Dim datDateEmail As DateTime = Nothing

        If chkDelaySend.Checked Then

            ' Combines the picker's date with the hour and minute of the time picker, and drops
            ' seconds: a chosen time of 14:35 gives that day plus 14 hours and 35 minutes.
            datDateEmail = New DateTime(dtpDate.Value.Ticks).AddHours(dtpTime.Value.Hour).AddMinutes(dtpTime.Value.Minute)

            'Idiot-proofing...
            'Si l'date fournie est < à la date jour, on met Nothing (FUCK DAT!)
            If datDateEmail < Now.Date Then
                datDateEmail = Nothing
            End If
        End If

        ' dateEnvoi stays Nothing when the send is not deferred or the date was rejected.
        BatchInfo = New SMSBatch With {
            .idModele = CInt(lstSMSModel.SelectedValue),
            .dateCreation = Now,
            .nom = tbBatchName.Text,
            .dateEnvoi = datDateEmail
            }

    End Sub


    Private Sub RefreshContent()

        If lstSMSModel.SelectedIndex < 0 Then
            txtSMSContent.Text = ""
            btEditSMSModel.Enabled = False
        Else
            ' Finds the full model by the selected id to show its contenu.
            Dim model As SMSModele = (From x In _modelList Where x.id = CInt(lstSMSModel.SelectedValue)).FirstOrDefault

            txtSMSContent.Text = model.contenu
            btEditSMSModel.Enabled = True
        End If

    End Sub

#End Region

#Region "Evenements"

    Private Sub btSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSend.Click
        SendSMS()

    End Sub

    Private Sub chkDelaySend_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkDelaySend.CheckedChanged
        pnlDelaySend.Enabled = chkDelaySend.Checked

    End Sub

    Private Sub chkDisplayInactive_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkDisplayInactive.CheckedChanged
        FilterModelList()
        RefreshBt()

    End Sub

    Private Sub btEditSMSModel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btEditSMSModel.Click
    
        Using frm As New frmSMSModelEdit()

            If frm.ShowDialog(CInt(lstSMSModel.SelectedValue)) = Windows.Forms.DialogResult.OK Then
                ReloadModelList()
            End If
        End Using
    End Sub

    Private Sub btAddSMSModel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btAddSMSModel.Click

        Using frm As New frmSMSModelEdit()

            ' Passes -1 instead of a selected id.
            If frm.ShowDialog(-1) = Windows.Forms.DialogResult.OK Then
                ReloadModelList()
            End If
        End Using
    End Sub

    Private Sub lstSMSModel_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstSMSModel.SelectedIndexChanged
        RefreshContent()
    End Sub

#End Region


End Class
