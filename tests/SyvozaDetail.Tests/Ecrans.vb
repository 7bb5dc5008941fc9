Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports Syvoza.slTools

''' <summary>
''' Les écrans comme le programme les ouvre : une entrée du menu de la fenêtre principale, puis un
''' minuteur qui agit sur chaque écran modal dès qu'il s'affiche ; les boîtes de message sont notées
''' et fermées. Les lignes s'écrivent par le remplaçant SQL Server, avec des paramètres.
''' </summary>
Friend Module Ecrans
    Friend ReadOnly Messages As New List(Of String)
    Private _erreur As Exception

    Friend Function Exec(sql As String, ParamArray values() As Object) As Object
        Using cn As New SqlConnection(Syvoza.slConnect.My.MySettings.Default.DetailConnectionString), cmd As New SqlCommand(sql, cn)
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            cn.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>Clique l'entrée de menu nommée de la fenêtre principale ; rend la main quand l'écran est fermé.</summary>
    Friend Sub Menu(nom As String)
        Messages.Clear()
        _erreur = Nothing
        Using tm As New Timer With {.Interval = 50, .Enabled = True}, main As New frmMain
            AddHandler tm.Tick, Sub()
                                    For Each m In Application.OpenForms.OfType(Of frmMessageBox)().Where(Function(x) x.Visible).ToList()
                                        Messages.Add(m.Controls.OfType(Of Label)().Last().Text)
                                        m.Close()
                                    Next
                                End Sub
            main.MainMenuStrip.Items.OfType(Of ToolStripMenuItem)().SelectMany(Function(m) m.DropDownItems.OfType(Of ToolStripItem)()).First(Function(i) i.Name = nom).PerformClick()
        End Using
        If _erreur IsNot Nothing Then Throw New Exception(_erreur.ToString())
    End Sub

    ''' <summary>Le prochain écran T affiché va à h, puis est fermé si h l'a laissé ouvert.</summary>
    Friend Sub Quand(Of T As Form)(h As Action(Of T))
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                Dim f = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
                                If f Is Nothing Then Return
                                tm.Dispose()
                                Try
                                    h(f)
                                Catch ex As Exception
                                    If _erreur Is Nothing Then _erreur = ex
                                End Try
                                If f.Visible AndAlso f.DialogResult = DialogResult.None Then f.Close()
                            End Sub
        tm.Start()
    End Sub

    Friend Function Ctl(Of T As Control)(f As Control, name As String) As T
        Return CType(f.Controls.Find(name, True)(0), T)
    End Function

    Friend Sub Clic(f As Control, name As String)
        Ctl(Of Button)(f, name).PerformClick()
    End Sub
End Module
