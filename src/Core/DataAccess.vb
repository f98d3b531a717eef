Namespace Cylaza.Mediware.CAS.Core

    ''' <summary>Runs a query against the database named by the ConnectionString entry of web.config.</summary>
    Friend Module DataAccess

        ''' <summary>
        ''' Each call opens its own connection from the web.config entry and disposes of it before
        ''' returning; values reach the SQL only as named NpgsqlParameter objects, which callers
        ''' build.
        ''' </summary>
        Friend Function GetDataTable(ByVal sql As String, ParamArray parameters() As NpgsqlParameter) As DataTable
            Dim dt As New DataTable
            Using con As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("ConnectionString").ConnectionString)
                Using cmd As New NpgsqlCommand(sql, con)
                    cmd.Parameters.AddRange(parameters)
                    Using da As New NpgsqlDataAdapter(cmd)
                        ' Fill opens the closed connection itself and closes it again after
                        ' reading.
                        da.Fill(dt)
                    End Using
                End Using
            End Using
            Return dt
        End Function

    End Module

End Namespace
