Namespace Cylaza.Mediware.CAS.Domain
    'Runs SQL on the SQLite store of the connection string "RadiologyDb"; values go in as @p0, @p1, ...
    Friend NotInheritable Class DataAccess

        ''' <summary>
        ''' Fill opens and closes the connection itself. On failure the SQL text and message are
        ''' logged, and the same exception is rethrown to the caller.
        ''' </summary>
        Public Shared Function GetTable(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
            Dim _table As New DataTable
            Try
                Using _da As New Mono.Data.Sqlite.SqliteDataAdapter(CreateCommand(sql, values))
                    _da.Fill(_table)
                End Using
            Catch ex As Exception
                Dim _genFun As New GenFunction
                _genFun.AddToLogFile("SQL : " + sql + " , Exception: " + ex.Message, ex, "", "")
                Throw
            End Try
            Return _table
        End Function

        ''' <summary>
        ''' Returns the affected row count. The connection is opened here because ExecuteNonQuery
        ''' needs it open, and Finally closes it on both success and failure.
        ''' </summary>
        Public Shared Function Execute(ByVal sql As String, ByVal ParamArray values() As Object) As Integer
            Dim _cmd As Mono.Data.Sqlite.SqliteCommand = CreateCommand(sql, values)
            Try
                _cmd.Connection.Open()
                Return _cmd.ExecuteNonQuery()
            Catch ex As Exception
                Dim _genFun As New GenFunction
                _genFun.AddToLogFile("SQL : " + sql + " , Exception: " + ex.Message, ex, "", "")
                Throw
            Finally
                _cmd.Connection.Close()
            End Try
        End Function

        Private Shared Function CreateCommand(ByVal sql As String, ByVal values() As Object) As Mono.Data.Sqlite.SqliteCommand
            Dim _con As New Mono.Data.Sqlite.SqliteConnection(System.Configuration.ConfigurationManager.ConnectionStrings("RadiologyDb").ConnectionString)
            Dim _cmd As New Mono.Data.Sqlite.SqliteCommand(sql, _con)
            For i As Integer = 0 To values.Length - 1
                _cmd.Parameters.AddWithValue("@p" & i, If(values(i), DBNull.Value))
            Next
            Return _cmd
        End Function
    End Class
End Namespace
