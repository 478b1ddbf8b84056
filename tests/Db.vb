Imports Npgsql

''' <summary>
''' The tests' own rows in the page's database; each run marks its rows with Token.
''' </summary>
Public Module Db
    Public ReadOnly Token As String = "Z" & Guid.NewGuid().ToString("N").Substring(0, 7).ToUpperInvariant()
    Private ReadOnly ConnectionString As String = If(Environment.GetEnvironmentVariable("BLOODBANK_DB"), "Host=localhost;Database=bloodbank;Username=bloodbank;Password=bloodbank")

    ''' <summary>Runs sql with values as @p0, @p1, ...; returns the first column of the first row.</summary>
    Public Function Execute(ByVal sql As String, ByVal ParamArray values As Object()) As Object
        Using connection As New NpgsqlConnection(ConnectionString)
            connection.Open()
            Using command As New NpgsqlCommand(sql, connection)
                For i As Integer = 0 To values.Length - 1
                    command.Parameters.AddWithValue("p" & i, values(i))
                Next
                Return command.ExecuteScalar()
            End Using
        End Using
    End Function
End Module
