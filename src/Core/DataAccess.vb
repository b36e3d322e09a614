Imports System.Configuration
Imports Npgsql

Namespace Cylaza.Mediware.CAS.Core
    ''' <summary>Opens the hospital database (web.config's "Hospital" connection) and runs SQL whose values go in as @p0, @p1, ...</summary>
    Friend Module DataAccess
        ''' <summary>
        ''' Opens a new connection on each call; the caller owns it and must dispose it, as GetTable
        ''' and IndentBLL do with Using.
        ''' </summary>
        Function OpenConnection() As NpgsqlConnection
            Dim _con As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("Hospital").ConnectionString)
            _con.Open()
            Return _con
        End Function

        Function NewCommand(ByVal con As NpgsqlConnection, ByVal sql As String, ByVal ParamArray values() As Object) As NpgsqlCommand
            Dim _cmd As New NpgsqlCommand(sql, con)
            For i As Integer = 0 To values.Length - 1
                _cmd.Parameters.AddWithValue("p" & i, If(values(i), DBNull.Value))
            Next
            Return _cmd
        End Function

        Function GetTable(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
            Dim _dt As New DataTable
            Using _con = OpenConnection(), _da As New NpgsqlDataAdapter(NewCommand(_con, sql, values))
                _da.Fill(_dt)
            End Using
            Return _dt
        End Function
    End Module
End Namespace
