' Runs one scalar SQL query whose text joins the configured process id between two literals, and
' returns the result as an Integer.
Option Strict On
Option Explicit On

Imports System.Data.SqlClient

Namespace GridUtilities
Friend Class RecordQuery
    Friend Shared Function QueryCount() As Integer
        ' Returned unchanged, after the error message, when opening, querying or converting
        ' throws.
        Dim intRet As Integer = 5

        Try
            Using cn As New SqlConnection(AppConfig.ConnectionString)

                ' -----------------------
                ' DB接続オープン
                ' -----------------------
                cn.Open()

                Dim cm As SqlCommand = cn.CreateCommand

                cm.CommandText = StringLiterals.LiteralAt7534Len56() + AppConfig.ProcessId + StringLiterals.LiteralAt322Len2()
                ' An empty result makes ExecuteScalar return Nothing, which CInt turns into 0; a
                ' DBNull result throws and leaves 5.
                intRet = CInt(cm.ExecuteScalar)

            End Using

        Catch ex As Exception
            ' 例外処理通知
            MessageBox.Show(StringLiterals.LiteralAt9298Len44() + ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        Return intRet

    End Function

End Class
End Namespace
