''' <summary>
''' Boîte de message : icône, texte et boutons OK, Oui/Non ou Oui/Non/Annuler, dont les
''' libellés Oui et Non peuvent être changés (YesText, NoText).
''' </summary>
Public Class frmMessageBox
    Inherits Form

    Private ReadOnly picIcon As New PictureBox With {.Size = New Size(32, 32), .Location = New Point(12, 12)}
    ''' <summary>
    ''' MaximumSize with height 0 makes the text wrap at 480 and grow in height. ClientSize is then
    ''' computed from its bounds.
    ''' </summary>
    Private ReadOnly lblText As New Label With {.AutoSize = True, .Location = New Point(56, 14), .MaximumSize = New Size(480, 0)}
    ''' <summary>
    ''' RightToLeft puts the first button added at the right edge.
    ''' </summary>
    Private ReadOnly pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 40,
        .FlowDirection = FlowDirection.RightToLeft, .Padding = New Padding(6)}

    ''' <summary>
    ''' Read only when ShowDialog(text, …) creates the buttons, so they must be set before it.
    ''' </summary>
    Public Property YesText As String = "Oui"
    Public Property NoText As String = "Non"

    Public Sub New()
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MinimizeBox = False
        MaximizeBox = False
        ShowInTaskbar = False
        Controls.Add(picIcon)
        Controls.Add(lblText)
        Controls.Add(pnlButtons)
    End Sub

    Public Overloads Function ShowDialog(ByVal text As String, ByVal caption As String,
                                         ByVal buttons As SyvozaMessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
        Me.Text = caption
        lblText.Text = text
        Select Case icon
            Case MessageBoxIcon.Error : picIcon.Image = SystemIcons.Error.ToBitmap()
            Case MessageBoxIcon.Question : picIcon.Image = SystemIcons.Question.ToBitmap()
            Case MessageBoxIcon.Warning : picIcon.Image = SystemIcons.Warning.ToBitmap()
            Case MessageBoxIcon.Information : picIcon.Image = SystemIcons.Information.ToBitmap()
            ' With no icon, the text moves to the icon's place.
            Case Else : lblText.Left = picIcon.Left : picIcon.Visible = False
        End Select
        ' Les boutons vont de droite à gauche : Annuler, Non, Oui.
        Dim defaut As Button
        Select Case buttons
            Case SyvozaMessageBoxButtons.YesNoCancel
                AddButton("Annuler", DialogResult.Cancel)
                AddButton(NoText, DialogResult.No)
                defaut = AddButton(YesText, DialogResult.Yes)
            Case SyvozaMessageBoxButtons.YesNo
                AddButton(NoText, DialogResult.No)
                defaut = AddButton(YesText, DialogResult.Yes)
            Case Else
                defaut = AddButton("OK", DialogResult.OK)
        End Select
        ' Yes or OK becomes the Enter target and has focus.
        AcceptButton = defaut
        ActiveControl = defaut
        ' Example: label right edge 300 and three buttons give Max(300, 270) + 16 = 316 for the
        ' width.
        ClientSize = New Size(Math.Max(lblText.Right, pnlButtons.Controls.Count * 90) + 16,
                              Math.Max(lblText.Bottom, picIcon.Bottom) + 16 + pnlButtons.Height)
        Return ShowDialog()
    End Function

    Private Function AddButton(ByVal text As String, ByVal result As DialogResult) As Button
        Dim bt As New Button With {.Text = text, .DialogResult = result, .AutoSize = True}
        pnlButtons.Controls.Add(bt)
        ' The first button that is not Yes becomes the Escape target: Annuler, Non or OK,
        ' depending on the buttons.
        If CancelButton Is Nothing AndAlso result <> DialogResult.Yes Then CancelButton = bt
        Return bt
    End Function

End Class
