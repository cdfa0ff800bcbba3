Namespace GridUtilities
''' <summary>
''' 設定ファイル（App.config の appSettings）の値
''' </summary>
Friend NotInheritable Class AppConfig
    '// 接続文字列
    Friend Shared ReadOnly ConnectionString As String = Configuration.ConfigurationManager.AppSettings("ConnectionString")
    '// 契約先を読むテーブル
    Friend Shared ReadOnly StoreCode As String = Configuration.ConfigurationManager.AppSettings("StoreCode")
    '// 有無を確かめる操作履歴テーブル
    Friend Shared ReadOnly ProcessId As String = Configuration.ConfigurationManager.AppSettings("ProcessId")
    '// 操作履歴テーブル
    Friend Shared ReadOnly EditLogTable As String = Configuration.ConfigurationManager.AppSettings("EditLogTable")
End Class
End Namespace
