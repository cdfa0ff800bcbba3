Namespace GridUtilities
''' <summary>
''' 担当者のログイン画面。登録された担当者のときだけ DialogResult.OK を返す
''' </summary>
Friend Class PasswordForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' tbx_name allows up to 40 characters. Its text is compared with 担当者_名 exactly as typed and is
    ''' then stored in EditorName.
    ''' </summary>
    Friend WithEvents tbx_name As New TextBox With {.Location = New Point(100, 20), .Size = New Size(170, 23), .MaxLength = 40}
    Friend WithEvents tbx_password As New TextBox With {.Location = New Point(100, 55), .Size = New Size(170, 23), .MaxLength = 20, .PasswordChar = "*"c}
    Friend WithEvents btn_ok As New Button With {.Text = "OK", .Location = New Point(114, 120), .Size = New Size(75, 25)}
    ''' <summary>
    ''' Because btn_cancel has DialogResult.Cancel, clicking it closes a dialog shown with
    ''' ShowDialog without any handler. Setting CancelButton below makes Esc do the same.
    ''' </summary>
    Friend WithEvents btn_cancel As New Button With {.Text = "キャンセル", .Location = New Point(195, 120), .Size = New Size(75, 25), .DialogResult = DialogResult.Cancel}
    Friend lbl_message As New Label With {.Location = New Point(20, 90), .Size = New Size(250, 23), .ForeColor = Color.Red}

    ''' <summary>
    ''' ログインした担当者名
    ''' </summary>
    Friend Property EditorName As String = ""

    Public Sub New()
        Text = "ログイン"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(290, 160)
        Controls.AddRange(New Control() {New Label With {.Text = "担当者名", .Location = New Point(20, 23), .AutoSize = True},
                                         New Label With {.Text = "パスワード", .Location = New Point(20, 58), .AutoSize = True},
                                         tbx_name, tbx_password, lbl_message, btn_ok, btn_cancel})
        ' With AcceptButton set, Enter in either text box runs HandleOkClick through btn_ok's
        ' Click event.
        AcceptButton = btn_ok
        CancelButton = btn_cancel

        'パスワードは数字のみ、フォーカス時に全選択
        AddHandler tbx_password.KeyPress, AddressOf GridHelper.FilterNumericKeyPress
        GridHelper.AttachSelectAllHandlers(tbx_password)
    End Sub

    ''' <summary>
    ''' 担当者名とパスワードを担当者マスタと照合します。
    ''' </summary>
    Private Sub HandleOkClick(ByVal sender As Object, ByVal e As EventArgs) Handles btn_ok.Click
        Try
            Using cn As New SqlClient.SqlConnection(AppConfig.ConnectionString)
                cn.Open()
                Dim cm As SqlClient.SqlCommand = cn.CreateCommand()
                ' The name and password are sent as parameters. The login succeeds when one or
                ' more rows match, so duplicate matching rows still count as a single success.
                cm.CommandText = "SELECT COUNT(*) FROM mst_担当者 WHERE 担当者_名 = @name AND 担当者_パスワード = @password"
                cm.Parameters.AddWithValue("@name", tbx_name.Text)
                cm.Parameters.AddWithValue("@password", tbx_password.Text)
                ' A count of 0 keeps the dialog open and puts the cursor back in the password box.
                ' Any count of 1 or more falls through to accept the login.
                If CInt(cm.ExecuteScalar()) = 0 Then
                    lbl_message.Text = "担当者名またはパスワードが違います。"
                    tbx_password.Focus()
                    Return
                End If
            End Using
        Catch ex As Exception
            ' A failure to open the connection or run the query shows the exception text in the
            ' red label. DialogResult stays unset, so the user can try again.
            lbl_message.Text = ex.Message
            Return
        End Try

        ' EditorName is set only after a match. Setting DialogResult to OK closes the modal dialog
        ' and hands that value to the caller.
        EditorName = tbx_name.Text
        DialogResult = DialogResult.OK
    End Sub
End Class
End Namespace
