Imports System.Configuration
Imports Npgsql

Namespace Cylaza.Sysatro.CAS.Domain
    ''' <summary>
    ''' Opens connections to the PostgreSQL database named by the connection string "CAS" in
    ''' web.config and runs the data layer's SQL. Values go in as parameters @p0, @p1, ... in the
    ''' order given.
    ''' </summary>
    Friend NotInheritable Class DataAccess
        Private Sub New()
        End Sub

        Public Shared Function Connect() As NpgsqlConnection
            Dim connection As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("CAS").ConnectionString)
            connection.Open()
            Return connection
        End Function

        Public Shared Function Command(sql As String, connection As NpgsqlConnection, ParamArray values() As Object) As NpgsqlCommand
            Dim cmd As New NpgsqlCommand(sql, connection)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("p" & i, values(i))
            Next
            Return cmd
        End Function

        Public Shared Function GetTable(sql As String, ParamArray values() As Object) As DataTable
            Dim dt As New DataTable
            Using connection As NpgsqlConnection = Connect(), adapter As New NpgsqlDataAdapter(Command(sql, connection, values))
                adapter.Fill(dt)
            End Using
            Return dt
        End Function
    End Class
End Namespace
