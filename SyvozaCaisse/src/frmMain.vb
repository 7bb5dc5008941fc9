Imports System.Data.SqlClient
Imports Syvoza.slBase.defs
Imports Syvoza.slConnect.defs

''' <summary>Fenêtre principale de la caisse : son menu ouvre les écrans des bons de mairie.</summary>
Public Class frmMain
    Inherits Form

    Private ReadOnly mnuMain As New MenuStrip

    Public Sub New()
        ' The title shows the workstation id and the UserID taken from the connection string. It
        ' relies on modMain calling gDBConfigMgr.Connect before this form is created.
        Text = String.Format("Syvoza Caisse - poste {0} - {1}", MyPoste.PosteId, New SqlConnectionStringBuilder(gDBConfigMgr.cxString).UserID)
        ClientSize = New Size(640, 400)
        StartPosition = FormStartPosition.CenterScreen
        ' Registering the strip as MainMenuStrip makes it the form's main menu for Alt-key
        ' activation.
        MainMenuStrip = mnuMain
        Controls.Add(mnuMain)

        Dim m As New ToolStripMenuItem("&Bons de mairie")
        mnuMain.Items.Add(m)
        m.DropDownItems.Add(New ToolStripMenuItem("&Saisir un bon de mairie...", My.Resources.mairie_32, AddressOf BonMairie_Click) With {.Name = "mnuBonMairie"})
        m.DropDownItems.Add(New ToolStripMenuItem("&Nouvelle mairie ou association...", Nothing, AddressOf Mairie_Click) With {.Name = "mnuMairie"})
    End Sub

    Private Sub BonMairie_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' A form shown with ShowDialog is not disposed when it closes, so Using disposes each
        ' dialog when it returns. Every click builds a fresh one.
        Using frm As New frmBonMairie
            frm.ShowDialog()
        End Using
    End Sub

    Private Sub Mairie_Click(ByVal sender As Object, ByVal e As EventArgs)
        Using frm As New frmMairie
            frm.ShowDialog()
        End Using
    End Sub

End Class
