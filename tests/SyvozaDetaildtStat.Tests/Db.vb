Imports System.Data.SqlClient
Imports Syvoza.Detail.dtStat

''' <summary>
''' The tests' connection: 004's setting (DetailConnectionString1, read by dcStatsDataContext's
''' constructor without argument) unless SYVOZA_TEST_CX names another database. Rows are written
''' through the SQL Server stand-in with parameters; each test makes its own stores.
''' </summary>
Friend Module Db
    Friend ReadOnly Property Cx As String
        Get
            Dim env = Environment.GetEnvironmentVariable("SYVOZA_TEST_CX")
            If Not String.IsNullOrEmpty(env) Then Return env
            Using dc As New dcStatsDataContext()
                Return dc.Connection.ConnectionString
            End Using
        End Get
    End Property

    ''' <summary>Runs one statement; @p0, @p1... take the values; returns the first column of the first row.</summary>
    Friend Function Exec(sql As String, ParamArray values() As Object) As Object
        Using cn As New SqlConnection(Cx), cmd As New SqlCommand(sql, cn)
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, If(values(i), DBNull.Value))
            Next
            cn.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>A new FournMag (type 1 supplier, 2 store, 3 client) with a unique name; returns its id.</summary>
    Friend Function NewFournMag(type As Integer, nom As String) As Integer
        Return CInt(Exec("INSERT INTO dbo.FournMag (type, raison_sociale) VALUES (@p0, @p1); SELECT CAST(SCOPE_IDENTITY() AS int)",
                         type, Left(nom & " " & Guid.NewGuid().ToString("N"), 32)))
    End Function
End Module
