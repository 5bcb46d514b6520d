Imports System.Configuration
Imports Npgsql

Namespace Cylaza.Mediware.CAS.Core
    'Runs the BLL classes' SQL on the PostgreSQL database that Web.config names; values go in as @p0, @p1, ...
    Friend Module DataAccess
        Friend Function OpenConnection() As NpgsqlConnection
            ' Each call opens a new connection from the "HKConnection" connection string, and the
            ' caller must dispose it. GetTable and the BLL's Using blocks do this.
            Dim con As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("HKConnection").ConnectionString)
            con.Open()
            Return con
        End Function

        Friend Function NewCommand(ByVal con As NpgsqlConnection, ByVal sql As String, ByVal values() As Object) As NpgsqlCommand
            Dim cmd As New NpgsqlCommand(sql, con)
            For i As Integer = 0 To values.Length - 1
                ' Position i becomes parameter "p" & i, so values(0) fills @p0. A Nothing becomes
                ' DBNull.Value, so the SQL sees NULL; this is what lets MoveDuty's "@p0 IS NULL"
                ' match any schedule.
                cmd.Parameters.AddWithValue("p" & i, If(values(i), DBNull.Value))
            Next
            Return cmd
        End Function

        Friend Function GetTable(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
            Dim dt As New DataTable
            Using con As NpgsqlConnection = OpenConnection(), da As New NpgsqlDataAdapter(NewCommand(con, sql, values))
                da.Fill(dt)
            End Using
            Return dt
        End Function
    End Module
End Namespace
