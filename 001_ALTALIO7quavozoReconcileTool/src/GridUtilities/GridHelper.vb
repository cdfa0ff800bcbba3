Imports System.IO
Imports System.Threading

Namespace GridUtilities
''' <summary>
''' Groups shared helpers for Windows Forms screens: registry reads, keystroke filtering, select-all
''' behaviour for text boxes, a database lookup, grid display tweaks, removing the window close
''' command and opening files. Its only state is the select-all flag and the last grid scroll bar
''' found, both shared by every caller.
''' </summary>
Class GridHelper
    '// Windowsシステム制御
    Private Declare Function GetSystemMenu Lib "USER32.DLL" Alias "GetSystemMenu" (ByVal hWnd As IntPtr, ByVal bRevert As Int32) As IntPtr
    Private Declare Function RemoveMenu Lib "USER32.DLL" Alias "RemoveMenu" (ByVal hMenu As IntPtr, ByVal uPosition As Integer, ByVal uFlags As Integer) As Integer

    '// Windowsレジストリのキー構成
    Private Shared ReadOnly CommonRegistKeyName As String = StringLiterals.LiteralAt1332Len92()
    '// フォーカス取得直後のマウスダウンで全選択するか
    Private Shared s_SelectAllOnMouseDown As Boolean = False
    '// スクロールバー取得
    Private Shared s_VScrollBar As VScrollBar
    '// **********************************************************************************
    '// 機能      : システムのレジストリキーから値を取得する
    '// 戻り値    : 値あり=値, 値なし=デフォルト値
    '// 備考      :
    '// **********************************************************************************
    Friend Shared Function ReadRegistrySetting(section As String, name As String, defaultValue As String) As String
        ' The key path joins CommonRegistKeyName, a separator literal and the section in that
        ' order, so section must name a subkey under that fixed root.
        Dim regVal As Object = Microsoft.Win32.Registry.GetValue(GridHelper.CommonRegistKeyName + StringLiterals.LiteralAt368Len2() + section, name, defaultValue)
        ' Registry.GetValue returns Nothing when the key path itself is missing and the default
        ' only when the value name is absent, so both cases end up returning defaultValue.
        If regVal IsNot Nothing Then
            ' Non-string registry data is converted with ToString, so a DWORD value of 5 comes
            ' back as "5".
            Return regVal.ToString()
        Else
            Return defaultValue
        End If
    End Function
    '// **********************************************************************************
    '// 機能      : キー入力時に呼ばれる。数字入力かチェックする
    '// 戻り値    :
    '// 備考      :
    '// **********************************************************************************
    Friend Shared Sub FilterNumericKeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)
        ' 数字とバックスペース以外、およびEnterが押されたらKey入力を無効化
        If AscW(e.KeyChar) < AscW("0"c) OrElse AscW(e.KeyChar) > AscW("9"c) Then
            ' Backspace is kept so digits can still be deleted.
            If AscW(e.KeyChar) <> System.Windows.Forms.Keys.Back Then
                ' Anything outside '0' to '9' other than Backspace is swallowed: "7" (55) passes,
                ' "a" (97) is blocked, and Backspace (8) passes.
                e.Handled = True
            End If
        End If
        ' Enter (character code 13) is also marked handled, so pressing it never reaches the text
        ' box.
        If AscW(e.KeyChar) = System.Windows.Forms.Keys.[Return] Then
            e.Handled = True
        End If
    End Sub
    '// **********************************************************************************
    '// 機能      : テキスト全文字選択する
    '// 戻り値    :
    '// 備考      :
    '// **********************************************************************************
    Friend Shared Sub AttachSelectAllHandlers(textBox As TextBox)
        ' Both handlers must be attached together, because Enter arms the flag and MouseDown
        ' consumes it.
        AddHandler textBox.Enter, New EventHandler(AddressOf Textbox_Enter)
        AddHandler textBox.MouseDown, New MouseEventHandler(AddressOf Textbox_MouseDown)
    End Sub
    Private Shared Sub Textbox_Enter(sender As Object, e As System.EventArgs)
        ' textbox内の文字全選択
        DirectCast(sender, TextBox).SelectAll()
        ' When focus arrives by a mouse click, that click would drop the selection and place the
        ' caret. The flag lets the following MouseDown select everything again.
        GridHelper.s_SelectAllOnMouseDown = True
    End Sub

    Private Shared Sub Textbox_MouseDown(sender As Object, e As MouseEventArgs)
        If GridHelper.s_SelectAllOnMouseDown Then
            ' Clearing the flag means only the first click after gaining focus reselects, and
            ' later clicks place the caret normally. The flag is shared by every text box wired up
            ' here.
            GridHelper.s_SelectAllOnMouseDown = False
            ' textbox内の文字全選択
            DirectCast(sender, TextBox).SelectAll()
        End If
    End Sub
    '// **********************************************************************************
    '// 機能      : メイン部品の契約先をDBから取得
    '// 戻り値    : 契約先
    '// 備考      :
    '// **********************************************************************************
    Friend Shared Function LoadFirstValueFromDatabase() As String
        ' Stays empty when no row matches, when the column holds DBNull (CStr throws and the Catch
        ' skips the assignment), or when the connection or query fails.
        Dim name = ""
        Try
            Using table As New DataTable
                Using cn As New SqlClient.SqlConnection(AppConfig.ConnectionString)
                    cn.Open()
                    Dim com As SqlClient.SqlCommand = cn.CreateCommand()
                    com.CommandText = StringLiterals.LiteralAt340Len28() + AppConfig.StoreCode + StringLiterals.LiteralAt322Len2()
                    ' The reader is loaded inside the connection's Using block, so the rows are
                    ' read before the connection closes.
                    table.Load(com.ExecuteReader())
                End Using

                If table.Rows.Count >= 1 Then
                    ' Only the first row is read, and any extra rows are ignored.
                    name = CStr(table.Rows(0)(StringLiterals.LiteralAt66Len12()))
                End If
                table.Clear()
            End Using
        Catch ex As Exception
            '// 処理なし
        End Try
        Return name
    End Function
    '// **********************************************************************************
    '// 機能      : DGVのダブルバッファリングを有効にする(描画のちらつき防止)
    '// 戻り値    :
    '// 備考      :
    '// **********************************************************************************
    Friend Shared Sub EnableGridDoubleBuffering(dgv As DataGridView)
        Try
            ' Looks up a non-public instance property of DataGridView by name and sets it to True
            ' on this grid. If GetProperty returns Nothing, the call throws and the Catch leaves
            ' the grid unchanged.
            GetType(DataGridView).GetProperty(StringLiterals.LiteralAt9830Len28(), System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).SetValue(dgv, True, Nothing)
        Catch ex As Exception
            Return
        End Try
    End Sub
    '// **********************************************************************************
    '// 機能      : DGVの縦スクロールバーを常に表示する
    '// 戻り値    :
    '// 備考      :
    '// **********************************************************************************
    Friend Shared Sub ShowGridScrollBars(dgv As DataGridView)
        ' Scans the grid's child controls for its vertical scroll bar. The shared field keeps the
        ' last one found, so each call replaces the bar stored by earlier calls.
        For Each ctrl As Control In dgv.Controls
            If TypeOf ctrl Is VScrollBar Then
                GridHelper.s_VScrollBar = DirectCast(ctrl, VScrollBar)
                AddHandler GridHelper.s_VScrollBar.VisibleChanged,
                    Sub(sender As Object, e As EventArgs)
                        '// 非表示になったタイミングでDGVの右端に配置し直して再表示
                        If Not GridHelper.s_VScrollBar.Visible Then
                            ' Pins the bar to the right edge inside the client area. With a
                            ' 500×300 client and a 17-pixel bar, it goes to (483, 1) and is 298
                            ' pixels tall, leaving one pixel at the top and bottom.
                            GridHelper.s_VScrollBar.Location = New Point(dgv.ClientRectangle.Width - GridHelper.s_VScrollBar.Width, 1)
                            GridHelper.s_VScrollBar.Size = New Size(GridHelper.s_VScrollBar.Width, dgv.ClientRectangle.Height - 2)
                            ' Showing the bar again from inside VisibleChanged raises the event
                            ' once more, but Visible is then True, so the handler does nothing.
                            GridHelper.s_VScrollBar.Show()
                        End If
                    End Sub
                ' Makes the grid show the bar even when no rows overflow. Whenever the grid hides
                ' it, the handler above brings it back.
                GridHelper.s_VScrollBar.Visible = True
            End If
        Next
    End Sub

    '// **********************************************************************************
    '// 機能      : フォームの閉じるメニューを削除する
    '// 戻り値    :
    '// 備考      :
    '// **********************************************************************************
    Friend Shared Sub RemoveCloseMenuItem(ctrl As Control)
        Const MF_BYCOMMAND As Integer = 0
        Const SC_CLOSE As Integer = 61536
        ' SC_CLOSE with MF_BYCOMMAND removes the Close item from the system menu by command ID,
        ' which also disables the title-bar close button. Reading ctrl.Handle creates the window
        ' handle if it does not exist yet.
        RemoveMenu(GetSystemMenu(ctrl.Handle, 0), SC_CLOSE, MF_BYCOMMAND)
    End Sub

    '// **********************************************************************************
    '// 機能      : Windowsプログラムの起動()
    '// 戻り値    :
    '// 備考      :
    '// **********************************************************************************
    Friend Shared Sub OpenFileIfExists(fileName As String)
        Try
            ' A missing file produces a warning message built from the file name instead of an
            ' exception.
            If File.Exists(fileName) Then
                '* ファイルの起動
                Process.Start(fileName)
                ' Pauses the calling thread for 100 ms after the process is started.
                Thread.Sleep(100)
            Else
                MessageBox.Show(fileName + StringLiterals.LiteralAt9430Len82(), StringLiterals.LiteralAt5720Len24(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            ' Any failure from the existence check or Process.Start is reported with the exception
            ' message rather than rethrown.
            MessageBox.Show(StringLiterals.LiteralAt8126Len62() + ex.Message, StringLiterals.LiteralAt3822Len16(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub
End Class
End Namespace
