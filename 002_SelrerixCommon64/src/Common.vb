''' <summary>
''' 共通処理：License.REG_PATH 配下のレジストリ値の読み書き
''' </summary>
Public Class Common

    ''' <summary>
    ''' レジストリ値を取得する
    ''' </summary>
    ''' <param name="section">REG_PATH 配下のキー名</param>
    ''' <param name="name">値の名前</param>
    ''' <param name="defaultValue">値がないときの戻り値</param>
    ''' <returns>値あり=値, 値なし=デフォルト値</returns>
    Public Shared Function GetRegValue(ByVal section As String, ByVal name As String, ByVal defaultValue As String) As String
        Dim regVal As Object = Microsoft.Win32.Registry.GetValue(License.REG_PATH & "\" & section, name, defaultValue)
        ' キー自体がないときは Nothing が返る
        If regVal Is Nothing Then
            Return defaultValue
        End If
        Return regVal.ToString()
    End Function

    ''' <summary>
    ''' レジストリ値を書き込む（キーがなければ作成される）
    ''' </summary>
    ''' <param name="section">REG_PATH 配下のキー名</param>
    ''' <param name="name">値の名前</param>
    ''' <param name="value">値</param>
    Public Shared Sub SetRegValue(ByVal section As String, ByVal name As String, ByVal value As String)
        Microsoft.Win32.Registry.SetValue(License.REG_PATH & "\" & section, name, value)
    End Sub

End Class
