Imports System.Web.Configuration
Imports Npgsql

Namespace Cylaza.Sysatro.CAS.Core
    ''' <summary>
    ''' Runs SQL against the database of the connection string "CAS" in Web.config.
    ''' </summary>
    Friend Module Database
        ''' <summary>
        ''' Returns the rows of the query; values(i) is passed as the parameter @p{i}.
        ''' </summary>
        Function Query(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
            Dim table As New DataTable
            Using con As New NpgsqlConnection(WebConfigurationManager.ConnectionStrings("CAS").ConnectionString),
                  cmd As New NpgsqlCommand(sql, con)
                For i As Integer = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("p" & i, values(i))
                Next
                con.Open()
                Using reader As NpgsqlDataReader = cmd.ExecuteReader()
                    table.Load(reader)
                End Using
            End Using
            Return table
        End Function
    End Module
End Namespace
