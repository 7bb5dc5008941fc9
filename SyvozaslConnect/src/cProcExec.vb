''' <summary>
''' Exécution d'une procédure stockée (SqlCommand, CommandType.StoredProcedure) sur la base du
''' programme : paramètres nommés sans "@", en entrée ou en sortie, valeur de retour.
''' La connexion reste ouverte jusqu'à Dispose, pour exécuter la procédure plusieurs fois.
''' </summary>
Public Class cProcExec
    Implements IDisposable

    Private ReadOnly _cn As SqlConnection
    Private ReadOnly _cmd As SqlCommand
    Private ReadOnly _retour As SqlParameter

    Public Sub New(ByVal procName As String)
        _cn = New SqlConnection(gDBConfigMgr.cxString)
        _cmd = New SqlCommand(procName, _cn) With {.CommandType = CommandType.StoredProcedure}
        _retour = _cmd.Parameters.Add("@RETURN_VALUE", SqlDbType.Int)
        _retour.Direction = ParameterDirection.ReturnValue
    End Sub

#Region "Paramètres"
    Public Sub AddParam(ByVal name As String, ByVal value As Object, Optional ByVal direction As ParameterDirection = ParameterDirection.Input)
        Dim p As SqlParameter = _cmd.Parameters.AddWithValue("@" & name, If(value, DBNull.Value))
        p.Direction = direction
        ' Un décimal en sortie garde ses décimales (sinon il serait déclaré avec l'échelle de sa valeur initiale).
        If TypeOf value Is Decimal AndAlso direction <> ParameterDirection.Input Then
            p.Precision = 28
            p.Scale = 6
        End If
    End Sub

    Public Sub AddParam(ByVal name As String, ByVal value As Object, ByVal size As Integer, ByVal direction As ParameterDirection)
        AddParam(name, value, direction)
        _cmd.Parameters("@" & name).Size = size
    End Sub

    Public Sub ChangeParamValue(ByVal name As String, ByVal value As Object)
        _cmd.Parameters("@" & name).Value = If(value, DBNull.Value)
    End Sub

    Private Function ParamValue(ByVal name As String) As Object
        Dim v As Object = _cmd.Parameters("@" & name).Value
        Return If(IsDBNull(v), Nothing, v)
    End Function

    Public Function IntParamValue(ByVal name As String) As Integer
        Return CInt(ParamValue(name))
    End Function

    Public Function DblParamValue(ByVal name As String) As Double
        Return CDbl(ParamValue(name))
    End Function

    Public Function DecParamValue(ByVal name As String) As Decimal
        Return CDec(ParamValue(name))
    End Function

    Public Function StrParamValue(ByVal name As String) As String
        Return CStr(ParamValue(name))
    End Function

    ''' <summary>Valeur rendue par RETURN de la procédure.</summary>
    Public ReadOnly Property ReturnValue As Integer
        Get
            Return CInt(If(IsDBNull(_retour.Value), 0, _retour.Value))
        End Get
    End Property
#End Region

#Region "Exécution"
    Private Sub Ouvrir()
        If _cn.State <> ConnectionState.Open Then _cn.Open()
    End Sub

    Public Sub Exec()
        Ouvrir()
        _cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>Lignes rendues par la procédure ; les paramètres de sortie se lisent après la fermeture du lecteur.</summary>
    Public Function ExecReader() As SqlDataReader
        Ouvrir()
        Return _cmd.ExecuteReader()
    End Function
#End Region

    Public Sub Dispose() Implements IDisposable.Dispose
        _cmd.Dispose()
        _cn.Dispose()
    End Sub

End Class
