''' <summary>
''' Outils partagés : dates de début et de fin de période, fichiers, images, exceptions.
''' </summary>
Public NotInheritable Class cTools

    Private Sub New()
    End Sub

#Region "Exception"
    ''' <summary>Erreur fonctionnelle de Syvoza, avec un message destiné à l'utilisateur.</summary>
    <Serializable()>
    Public Class SyvozaException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    ''' <summary>Vrai si le message de l'exception ou de l'une de ses causes contient le texte.</summary>
    Public Shared Function ExceptionContains(ByVal ex As Exception, ByVal text As String) As Boolean
        While ex IsNot Nothing
            If ex.Message.IndexOf(text, StringComparison.OrdinalIgnoreCase) >= 0 Then Return True
            ex = ex.InnerException
        End While
        Return False
    End Function
#End Region

#Region "Dates"
    Public Shared Function FirstDayOfMonth(ByVal theDate As Date) As Date
        Return New Date(theDate.Year, theDate.Month, 1)
    End Function

    Public Shared Function FirstDayOfMonth(ByVal mois As Integer, ByVal annee As Integer) As Date
        Return New Date(annee, mois, 1)
    End Function

    Public Shared Function LastDayOfMonth(ByVal theDate As Date) As Date
        Return LastDayOfMonth(theDate.Month, theDate.Year)
    End Function

    Public Shared Function LastDayOfMonth(ByVal mois As Integer, ByVal annee As Integer) As Date
        Return New Date(annee, mois, Date.DaysInMonth(annee, mois))
    End Function

    Public Shared Function FirstDayOfYear(ByVal annee As Integer) As Date
        Return New Date(annee, 1, 1)
    End Function

    Public Shared Function LastDayOfYear(ByVal annee As Integer) As Date
        Return New Date(annee, 12, 31)
    End Function
#End Region

#Region "Divers"
    ''' <summary>
    ''' Poste de développement : la variable d'environnement SYVOZA_DEV vaut 1.
    ''' </summary>
    Public Shared ReadOnly Property IsDevSyvozaMachine As Boolean
        Get
            Return Environment.GetEnvironmentVariable("SYVOZA_DEV") = "1"
        End Get
    End Property

    ''' <summary>Demande un nom de fichier à enregistrer ; Nothing si l'utilisateur annule.</summary>
    Public Shared Function GetSaveFileName(ByVal filter As String, ByVal title As String) As String
        Using dlg As New SaveFileDialog
            dlg.Filter = filter
            dlg.Title = title
            If dlg.ShowDialog() = DialogResult.OK Then Return dlg.FileName
        End Using
        Return Nothing
    End Function

    ''' <summary>
    ''' Copie de l'image aux dimensions données ; avec keepRatio, l'image garde ses proportions
    ''' et tient dans width x height.
    ''' </summary>
    Public Shared Function ResizeImage(ByVal img As Image, ByVal width As Integer, ByVal height As Integer, ByVal keepRatio As Boolean) As Image
        Dim w As Integer = width, h As Integer = height
        If keepRatio Then
            Dim ratio As Double = Math.Min(width / img.Width, height / img.Height)
            w = Math.Max(1, CInt(img.Width * ratio))
            h = Math.Max(1, CInt(img.Height * ratio))
        End If
        Dim bmp As New Bitmap(w, h)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            g.DrawImage(img, 0, 0, w, h)
        End Using
        Return bmp
    End Function
#End Region

End Class
