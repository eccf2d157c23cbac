Namespace Cylaza.Sysatro.CAS.Domain

    ''' <summary>Runs SQL on the EMR database (connection string "EMR"), the values as parameters @p0, @p1, ...</summary>
    Friend Module Db
        Public Function Query(sql As String, ParamArray values() As Object) As DataTable
            Using connection As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("EMR").ConnectionString),
                  command As New NpgsqlCommand(sql, connection),
                  adapter As New NpgsqlDataAdapter(command)
                For i As Integer = 0 To values.Length - 1
                    Dim parameter = command.Parameters.AddWithValue("p" & i, If(values(i), ""))
                    ' Text from the request is compared with text and number columns alike: let the server infer its type.
                    If TypeOf parameter.Value Is String Then parameter.NpgsqlDbType = NpgsqlTypes.NpgsqlDbType.Unknown
                Next
                Dim table As New DataTable
                adapter.Fill(table)
                Return table
            End Using
        End Function
    End Module

End Namespace
