' Règles de slBase, à travers le remplaçant SQL Server (stubs/SqlServer/start) et la base db/ :
' syvoza a tous les droits, syvoza2 les statistiques et la lecture seule.
Public Class BaseTests

    ''' <summary>Écran d'essai : note s'il s'est chargé, puis se ferme dès qu'il est affiché.</summary>
    Private Class frmEssai
        Inherits frmBaseDlg
        Public Charge As Boolean
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            Charge = True
            MyBase.OnLoad(e)
        End Sub
        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            MyBase.OnShown(e)
            Close()
        End Sub
    End Class

    ''' <summary>Se connecte sous le login donné (paramètre de connexion du programme).</summary>
    Private Shared Sub Connexion(ByVal login As String)
        Dim s = Global.Syvoza.slConnect.My.MySettings.Default
        s("DetailConnectionString") = New SqlConnectionStringBuilder(s.DetailConnectionString) With {.UserID = login, .Password = login}.ConnectionString
    End Sub

    <Fact>
    Public Sub EcranSansLeDroitNeSOuvrePas()
        ' Ferme la boîte de message du refus.
        Using t As New Timer With {.Interval = 200, .Enabled = True}
            AddHandler t.Tick, Sub() Application.OpenForms.OfType(Of frmMessageBox).ToList().ForEach(Sub(f) f.Close())
            Connexion("syvoza2")
            Using frm As New frmEssai With {.RequiredAccess = UserAccess.uAdmin}
                Assert.Equal(DialogResult.Cancel, frm.ShowDialog())
                Assert.False(frm.Charge)
            End Using
            Using frm As New frmEssai With {.RequiredAccess = UserAccess.Statistiques}
                frm.ShowDialog()
                Assert.True(frm.Charge)
            End Using
            Connexion("syvoza")
            Using frm As New frmEssai With {.RequiredAccess = UserAccess.acADMIN}
                frm.ShowDialog()
                Assert.True(frm.Charge)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub OptionEnregistreeRelue()
        Using frm As New frmEssai, chk As New CheckBox With {.Name = "chkEssai"}
            Connexion("syvoza")
            gDialogOptMgr.SetOption(frm, "Pourcent", "0,2")
            gDialogOptMgr.SetOption(frm, "Pourcent", 0.25)
            chk.Checked = True
            gDialogOptMgr.SetOption(frm, chk)
            gDialogOptMgr.SetOption(frm, "depots", New List(Of Integer) From {3, 5})
            chk.Checked = False
            Assert.Equal(0.25, CDbl(gDialogOptMgr.GetOption(frm, "Pourcent", "0")))
            gDialogOptMgr.GetOption(frm, chk, False)
            Assert.True(chk.Checked)
            Assert.Equal({3, 5}, gDialogOptMgr.GetLstOption(frm, "depots"))
            ' Les options sont celles de l'utilisateur connecté.
            Connexion("syvoza2")
            Assert.Equal("1", gDialogOptMgr.GetOption(frm, "Pourcent", "1"))
            Connexion("syvoza")
        End Using
    End Sub

End Class
