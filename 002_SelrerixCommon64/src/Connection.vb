''' <summary>
''' データベース接続
''' </summary>
Public Class Connection

    ''' <summary>
    ''' License.SERVER_NAME のSQL Serverに License.LOGIN_USER_NAME で接続する接続文字列を返す
    ''' </summary>
    ''' <param name="database">データベース名</param>
    ''' <param name="password">パスワード</param>
    ''' <returns>接続文字列</returns>
    Public Shared Function GetConnectionString(ByVal database As String, ByVal password As String) As String
        Dim builder As New SqlClient.SqlConnectionStringBuilder()
        builder.DataSource = License.SERVER_NAME
        builder.InitialCatalog = database
        builder.UserID = License.LOGIN_USER_NAME
        builder.Password = password
        Return builder.ConnectionString
    End Function

End Class
