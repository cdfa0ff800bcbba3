' Gates startup on a registry setting and exits unless it equals one expected literal, showing one
' of two warnings otherwise. A failure while reading it shows a warning with the exception message
' and exits. A password dialog then has to return OK, and its editor name is handed to the main
' form, shown modally.
Option Strict On
Option Explicit On

Namespace GridUtilities
Friend Module Program
    <STAThread>
    Sub Main()
        ' セッティング
        Windows.Forms.Application.EnableVisualStyles()
        Windows.Forms.Application.SetCompatibleTextRenderingDefault(False)

        Dim strEditor As String

        Try
            Dim strSetting As String = GridHelper.ReadRegistrySetting(StringLiterals.LiteralAt7284Len14(), StringLiterals.LiteralAt7140Len8(), "")
            If strSetting <> StringLiterals.LiteralAt340Len2() Then
                ' A second literal selects a different warning; both paths end startup.
                If strSetting = StringLiterals.LiteralAt348Len2() Then
                    MessageBox.Show(StringLiterals.LiteralAt6918Len52(), StringLiterals.LiteralAt1864Len10(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    MessageBox.Show(StringLiterals.LiteralAt6044Len44(), StringLiterals.LiteralAt1864Len10(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If

                Return
            End If

        Catch ex As Exception
            ' 例外処理通知
            MessageBox.Show(StringLiterals.LiteralAt4434Len62() + ex.Message, StringLiterals.LiteralAt1864Len10(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End Try

        ' Closing or cancelling the login dialog ends the program before the main form is created.
        Using login As New PasswordForm
            If login.ShowDialog() <> DialogResult.OK Then
                Return
            End If

            ' The name is read before the Using block disposes the dialog, and the main form is
            ' reached only after this assignment.
            strEditor = login.EditorName
        End Using

        Using fm As New ALTALIO7quavozoReconcileTool.FormMain(strEditor)
            fm.ShowDialog()
        End Using
    End Sub
End Module
End Namespace
