''' <summary>
''' The database stand-in that run.sh starts, reached through the tool's own connection string.
''' </summary>
Module TestDb
    Friend ReadOnly ConnectionString As String = Configuration.ConfigurationManager.AppSettings("ConnectionString")

    Friend Function Scalar(sql As String, ParamArray values As Object()) As Object
        Using cn As New SqlClient.SqlConnection(ConnectionString)
            cn.Open()
            Dim cm As SqlClient.SqlCommand = cn.CreateCommand()
            cm.CommandText = sql
            For i As Integer = 0 To values.Length - 1
                cm.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Return cm.ExecuteScalar()
        End Using
    End Function
End Module
