Imports System.Data.SqlClient
Imports System.Text
Imports System.Text.RegularExpressions
Imports GridUtilities

Namespace ALTALIO7quavozoReconcileTool
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

    Private ReadOnly _captionText As String = StringLiterals.LiteralAt7524Len10()

    ''' <summary>
    ''' Caption for the error dialogs shown when a database step fails in InitializeScreen,
    ''' HandleUniqueNoChanged and SaveSettlement.
    ''' </summary>
    Private ReadOnly _errorTitle As String = StringLiterals.LiteralAt7418Len6()

    Private ReadOnly _warningTitle As String = StringLiterals.LiteralAt7418Len6()

    Private ReadOnly _infoTitle As String = StringLiterals.LiteralAt7418Len4()

    ''' <summary>
    ''' 精算データテーブル
    ''' </summary>
    Private ReadOnly _settlementTable As New DataTable

    ''' <summary>
    ''' 精算詳細データテーブル
    ''' </summary>
    Private ReadOnly _detailTable As New DataTable

    ''' <summary>
    ''' 担当者
    ''' </summary>
    Private ReadOnly _editorName As String

    ''' <summary>
    ''' 履歴画面のインスタンス
    ''' </summary>
    ''' <remarks></remarks>
    Private _historyForm As FormHistory = Nothing

    Private _components As System.ComponentModel.IContainer

    Friend WithEvents pnl_btns As System.Windows.Forms.Panel

    ''' <summary>
    ''' 「追加」ボタンの文字
    ''' </summary>
    Private ReadOnly Property MSG_BTN_ADD() As String
        Get
            ' ResetControls gives this text to btn_confirm, so it is the label whenever no saved
            ' settlement has been loaded for the current slip.
            Return StringLiterals.LiteralAt8562Len52()
        End Get
    End Property

    ''' <summary>
    ''' 「修正」ボタンの文字
    ''' </summary>
    Private ReadOnly Property MSG_BTN_EDIT() As String
        Get
            ' HandleUniqueNoChanged puts this text on btn_confirm in place of MSG_BTN_ADD when the
            ' slip already has a row in selfreg_settlement.
            Return StringLiterals.LiteralAt8026Len52()
        End Get
    End Property

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="editor"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal editor As String)

        ' この呼び出しはデザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        _editorName = editor

        ' The editor name is stored before Load runs, and HandleLoad copies it into lbl_editor;
        ' BuildEditLogSql also writes it into every edit-log entry.
        GridHelper.RemoveCloseMenuItem(Me)

    End Sub

    ''' <summary>
    ''' フォームの読み込み時の処理を行います。
    ''' </summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">イベントの追加情報</param>
    ''' <remarks></remarks>
    Private Sub HandleLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The form carries on only when the registry value equals the first compared literal. A
        ' second known value and any other value each get their own message, a failed read gets a
        ' third, and every one of these paths closes the form before InitializeScreen can reach
        ' the database.
        Try
            ' The third argument is the fallback handed to GridHelper along with the two literal
            ' keys.
            Dim setting As String = GridHelper.ReadRegistrySetting(StringLiterals.LiteralAt7284Len14(), StringLiterals.LiteralAt7140Len8(), "")
            If setting <> StringLiterals.LiteralAt340Len2() Then
                If setting = StringLiterals.LiteralAt348Len2() Then
                    MessageBox.Show(StringLiterals.LiteralAt6918Len52(), StringLiterals.LiteralAt1864Len10(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    MessageBox.Show(StringLiterals.LiteralAt6044Len44(), StringLiterals.LiteralAt1864Len10(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
                ' Close does not end this handler, so the Return that follows is what keeps
                ' InitializeScreen and the label setup from running on a form that is closing.
                Me.Close()
                Return
            End If

        Catch ex As Exception
            ' The exception text is appended to a fixed prefix so the user sees why the registry
            ' check failed.
            MessageBox.Show(StringLiterals.LiteralAt4434Len62() & ex.Message, StringLiterals.LiteralAt1864Len10(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.Close()
            Return
        End Try

        ' Runs only once the registry gate has passed: it clears the screen and, if needed,
        ' creates the edit-log table.
        InitializeScreen()

        'ログインの担当者を表示
        Me.lbl_editor.Text = _editorName

        ' InitializeScreen already cleared the selection; with index -1, UpdatePaymentTypeState
        ' takes its Else branch, which hides the settlement box and disables whichever add or edit
        ' button is visible.
        Me.cbbx_payment_type.SelectedIndex = -1

    End Sub

    ''' <summary>
    ''' 画面の初期設定を行います。操作履歴テーブルがなければ作成します。
    ''' </summary>
    Private Sub InitializeScreen()

        ' Clears both tables and every input before any database work, so the screen starts in add
        ' mode with every action button disabled.
        ResetControls()

        ' The edit-log table is created only when RecordQuery.QueryCount returns zero; any other
        ' count skips creation. A failed creation is reported, but the form stays open.
        If RecordQuery.QueryCount() = 0 Then
            Try
                ' Using closes the connection even when CreateEditLogTable throws, and the catch
                ' below shows the message under _errorTitle.
                Using cn As New SqlConnection(AppConfig.ConnectionString)
                    cn.Open()
                    CreateEditLogTable(cn.CreateCommand())
                End Using
            Catch ex As Exception
                MessageBox.Show(ex.Message, _errorTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' 操作履歴テーブルを作成します。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateEditLogTable(ByVal oSqlCommand As SqlCommand)

        ' The statement is built from fixed fragments, one per AppendLine, with
        ' AppConfig.EditLogTable appended to the first fragment. It runs on the command passed in,
        ' so the caller owns the open connection.
        Try
            '変数宣言
            Dim sbSQL As New StringBuilder

            'SQLの作成
            sbSQL.AppendLine(StringLiterals.LiteralAt7622Len26() & AppConfig.EditLogTable)
            sbSQL.AppendLine(StringLiterals.LiteralAt20Len4())
            sbSQL.AppendLine(StringLiterals.LiteralAt7298Len120())
            sbSQL.AppendLine(StringLiterals.LiteralAt1130Len50())
            sbSQL.AppendLine(StringLiterals.LiteralAt5452Len72())
            sbSQL.AppendLine(StringLiterals.LiteralAt4312Len72())
            sbSQL.AppendLine(StringLiterals.LiteralAt4012Len72())
            sbSQL.AppendLine(StringLiterals.LiteralAt3342Len70())
            sbSQL.AppendLine(StringLiterals.LiteralAt2128Len54())
            sbSQL.AppendLine(StringLiterals.LiteralAt1620Len74())
            sbSQL.AppendLine(StringLiterals.LiteralAt748Len88())
            sbSQL.AppendLine(StringLiterals.LiteralAt9858Len92())
            sbSQL.AppendLine(StringLiterals.LiteralAt8614Len88())
            sbSQL.AppendLine(StringLiterals.LiteralAt7710Len92())
            sbSQL.AppendLine(StringLiterals.LiteralAt6698Len92())
            sbSQL.AppendLine(StringLiterals.LiteralAt320Len4())

            'SQLの設定
            oSqlCommand.CommandText = sbSQL.ToString()
            'クエリの実行
            oSqlCommand.ExecuteNonQuery()

        Catch ex As Exception
            ' Wraps the failure in a plain Exception that carries only the message, which
            ' InitializeScreen then displays.
            Throw New Exception(ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' フォームの読み込み後の処理を行います。
    ''' </summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">イベントの追加情報</param>
    ''' <remarks></remarks>
    Private Sub HandleShown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        ' Pending window messages are processed before the focus call, so the form is handled on
        ' screen before tbx_unique_no takes the caret.
        Application.DoEvents()

        tbx_unique_no.Focus()

    End Sub

    ''' <summary>
    ''' 閉じるボタンクリック時処理
    ''' </summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">イベントの追加情報</param>
    ''' <remarks></remarks>
    Private Sub ConfirmClose(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_close.Click

        ' Button2 (No) is the default, so pressing Enter on the prompt leaves the form open; only
        ' an explicit Yes closes it.
        If MessageBox.Show(StringLiterals.LiteralAt5744Len60(), StringLiterals.LiteralAt1180Len4(), MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            '終了（はい）を選択した場合、画面を閉じる
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' 入力項目を初期化します。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ResetControls()

        ' DataTable.Clear removes rows but keeps any columns an earlier Load created, so the next
        ' Load fills the same schema again.
        _settlementTable.Clear()
        _detailTable.Clear()

        lbl_sales_id.Text = ""
        lbl_karte_no.Text = ""
        lbl_cust_name.Text = ""
        lbl_pet_name.Text = ""
        lbl_sales_date.Text = ""
        tbx_create_datetime.Text = ""
        lbl_selefreg_amount.Text = ""

        ' The payment/settlement group stays hidden until HandleConfirmClick shows it.
        gbx_pay_settle_type.Visible = False

        cbbx_payment_type.SelectedIndex = -1
        ' An empty Tag marks that no saved payment type exists. In edit mode HandleUniqueNoChanged
        ' stores the original values in both Tags, and HandleEditClick reads them to build the
        ' log's before text.
        cbbx_payment_type.Tag = ""

        tbx_settlement_type.Text = ""
        tbx_settlement_type.Tag = ""

        ' Add mode is the default: the add button is visible but disabled until a payment type is
        ' chosen, and the edit button is hidden.
        btn_pay_off_dta_add.Visible = True
        btn_pay_off_dta_add.Enabled = False

        btn_pay_off_dta_edit.Visible = False
        btn_pay_off_dta_edit.Enabled = False

        btn_confirm.Text = MSG_BTN_ADD
        btn_confirm.Visible = True
        ' btn_confirm stays disabled until HandleUniqueNoChanged finds a slip.
        btn_confirm.Enabled = False
    End Sub

#Region "仮伝票No入力時"

    ''' <summary>
    ''' 16桁の仮伝票Noでセルフレジ伝票と保存済みの精算を読み込みます。
    ''' </summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">イベントの追加情報</param>
    Private Sub HandleUniqueNoChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbx_unique_no.TextChanged

        ' Every keystroke or paste resets the screen first, so a partly edited number never leaves
        ' an earlier slip's data on screen.
        ResetControls()
        ' Only a text exactly 16 characters long is looked up; with 15 or 17 characters the method
        ' returns, leaving the screen in its cleared state.
        If tbx_unique_no.Text.Length <> 16 Then
            Return
        End If

        ' Both queries share one connection and one command object inside the Using block.
        Try
            Using cn As New SqlConnection(AppConfig.ConnectionString)
                cn.Open()
                Dim cm As SqlCommand = cn.CreateCommand()
                ' Joins the self-register slip to its sale through sales_id, with the slip number
                ' passed as a parameter rather than spliced into the text.
                cm.CommandText = "SELECT r.selfreg_id, r.selfreg_伝票番号, r.selfreg_作成日時, r.selfreg_金額, s.sales_id, s.sales_売上年月日, s.sales_カルテ番号, s.sales_顧客姓名, s.sales_ペット名" &
                                 " FROM selfreg r INNER JOIN sales s ON s.sales_id = r.sales_id WHERE r.selfreg_伝票番号 = @unique_no"
                cm.Parameters.AddWithValue("@unique_no", tbx_unique_no.Text)
                ' The table was emptied by ResetControls just above. If several slips share the
                ' number, only Rows(0) is used from here on.
                _settlementTable.Load(cm.ExecuteReader())
                ' No matching slip: the Return inside Using closes the connection and leaves the
                ' cleared screen with btn_confirm disabled.
                If _settlementTable.Rows.Count = 0 Then
                    Return
                End If

                ' The same command is reused, so the earlier @unique_no parameter is cleared
                ' before the first slip's selfreg_id is bound.
                cm.CommandText = "SELECT selfreg_支払種別, selfreg_決済種別 FROM selfreg_settlement WHERE selfreg_id = @selfreg_id"
                cm.Parameters.Clear()
                cm.Parameters.AddWithValue("@selfreg_id", _settlementTable.Rows(0)("selfreg_id"))
                ' The detail row count decides the mode: zero rows means add mode, and one or more
                ' means edit mode.
                _detailTable.Load(cm.ExecuteReader())
            End Using
        Catch ex As Exception
            ' Resets again so values read before the failure are not left in the tables or labels.
            ResetControls()
            MessageBox.Show(ex.Message, _errorTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End Try

        Dim row As DataRow = _settlementTable.Rows(0)
        lbl_sales_id.Text = CStr(row("sales_id"))
        lbl_karte_no.Text = CStr(row("sales_カルテ番号"))
        lbl_cust_name.Text = CStr(row("sales_顧客姓名"))
        lbl_pet_name.Text = CStr(row("sales_ペット名"))
        lbl_sales_date.Text = CStr(row("sales_売上年月日"))
        tbx_create_datetime.Text = CStr(row("selfreg_作成日時"))
        ' The amount is shown with thousands separators; for example 1234567 becomes "1,234,567".
        lbl_selefreg_amount.Text = CLng(row("selfreg_金額")).ToString("#,0")

        '保存済みの精算があれば修正モード（Tagに修正前の値を保持）
        If _detailTable.Rows.Count > 0 Then
            btn_confirm.Text = MSG_BTN_EDIT
            btn_pay_off_dta_add.Visible = False
            btn_pay_off_dta_edit.Visible = True
            ' Stored payment types 1 to 4 map to combo indexes 0 to 3; for example, stored 3
            ' selects index 2. Setting the index first matters: its change handler empties
            ' tbx_settlement_type when the combo is visible, and the next lines then restore the
            ' saved text.
            cbbx_payment_type.SelectedIndex = CInt(_detailTable.Rows(0)("selfreg_支払種別")) - 1
            ' The Tags keep the values as they were before any edit, so HandleEditClick can log
            ' them as the before text even after the user changes the controls.
            cbbx_payment_type.Tag = CStr(_detailTable.Rows(0)("selfreg_支払種別"))
            tbx_settlement_type.Text = CStr(_detailTable.Rows(0)("selfreg_決済種別"))
            tbx_settlement_type.Tag = tbx_settlement_type.Text
        End If

        ' Reached only when a slip row was found, so the settlement group can be opened only for a
        ' loaded slip.
        btn_confirm.Enabled = True

    End Sub

#End Region

#Region "エンターキー押下時"

    ''' <summary>
    ''' KeyDownイベント（仮伝票No）
    ''' </summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">イベントの追加情報</param>
    ''' <remarks></remarks>
    Private Sub HandleUniqueNoKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbx_unique_no.KeyDown

        Dim ctl As TextBox = CType(sender, TextBox)

        Try

            Select Case e.KeyCode

                Case Keys.Enter

                    ' Enter is marked as handled; focus moves on only when the number is exactly
                    ' 16 characters long, otherwise the caret stays in the box.
                    e.Handled = True
                    If ctl.Text.Length = 16 Then
                        cbbx_payment_type.Focus()
                    End If

            End Select

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' KeyDownイベント（支払種別）
    ''' </summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">イベントの追加情報</param>
    ''' <remarks></remarks>
    Private Sub HandlePaymentTypeKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbbx_payment_type.KeyDown

        Try

            Select Case e.KeyCode
                Case Keys.Enter

                    e.Handled = True
                    ' Indexes 1 to 3 (stored types 2 to 4) need a settlement type, so focus goes
                    ' to that box. Cash (0) or no selection (-1) jumps to whichever of the add or
                    ' edit buttons is currently visible.
                    Select Case cbbx_payment_type.SelectedIndex
                        ' 支払種別に「その他(1)」「クレジットカード(2)」「小切手(3)」が選択された場合
                        Case 1, 2, 3
                            tbx_settlement_type.Focus()   '決済種別にフォーカス
                        Case Else
                            'フォーカスを追加ボタンへ
                            If btn_pay_off_dta_add.Visible Then
                                btn_pay_off_dta_add.Focus()
                            Else
                                btn_pay_off_dta_edit.Focus()
                            End If
                    End Select

            End Select

        Catch ex As Exception
        End Try

    End Sub

#End Region

#Region "支払種別変更時"
    ''' <summary>
    ''' Changeイベント（支払種別）
    ''' </summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">イベントの追加情報</param>
    ''' <remarks></remarks>
    Private Sub UpdatePaymentTypeState(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbbx_payment_type.SelectedIndexChanged

        Try

            ' Switches between the settlement text box and its disabled placeholder according to
            ' the chosen payment type, and enables or disables only the action button that is
            ' visible in the current mode.
            Select Case cbbx_payment_type.SelectedIndex

                Case 0   '''''現金（0）

                    '決済種別（選択不可）を表示
                    tbx_settlement_type_disable.Visible = True
                    ' Raises the placeholder in the z-order so it is the settlement control the
                    ' user sees while cash is selected.
                    tbx_settlement_type_disable.BringToFront()

                    '決済種別を非表示
                    tbx_settlement_type.Visible = False

                    If btn_pay_off_dta_add.Visible Then
                        btn_pay_off_dta_add.Enabled = True
                    End If

                    If btn_pay_off_dta_edit.Visible Then
                        btn_pay_off_dta_edit.Enabled = True
                    End If

                Case 1, 2, 3   '''''その他（1）、クレジットカード（2）、小切手（3）

                    '決済種別を表示
                    tbx_settlement_type.Visible = True
                    tbx_settlement_type.BringToFront()
                    tbx_settlement_type_disable.Visible = False

                    ' When the combo is visible, the settlement text is emptied and focused. If
                    ' that changes the text, UpdateConfirmState runs and disables the visible
                    ' action button until something is typed. The two branches below act only
                    ' while the combo is hidden.
                    If cbbx_payment_type.Visible Then
                        tbx_settlement_type.Text = ""   '決済種別を空にする
                        tbx_settlement_type.Focus()

                    ElseIf tbx_settlement_type.Text <> "" Then
                        '追加ボタンと修正ボタンを使用可能に設定
                        If btn_pay_off_dta_add.Visible Then
                            btn_pay_off_dta_add.Enabled = True
                        End If

                        If btn_pay_off_dta_edit.Visible Then
                            btn_pay_off_dta_edit.Enabled = True
                        End If
                    Else
                        '追加ボタンと修正ボタンを非活性にする
                        If btn_pay_off_dta_add.Visible Then
                            btn_pay_off_dta_add.Enabled = False
                        End If

                        If btn_pay_off_dta_edit.Visible Then
                            btn_pay_off_dta_edit.Enabled = False
                        End If
                        tbx_settlement_type.Focus()
                    End If

                ' Also covers -1 (nothing selected), which ResetControls and HandleLoad set.
                Case Else

                    '決済種別（選択不可）を表示
                    tbx_settlement_type_disable.Visible = True
                    tbx_settlement_type_disable.BringToFront()

                    '決済種別を非表示
                    tbx_settlement_type.Visible = False

                    If btn_pay_off_dta_add.Visible Then
                        btn_pay_off_dta_add.Enabled = False
                    End If
                    If btn_pay_off_dta_edit.Visible Then
                        btn_pay_off_dta_edit.Enabled = False
                    End If

            End Select

        Catch ex As Exception
        End Try

    End Sub

#End Region

#Region "決済種別が記入された時"

    ''' <summary>
    ''' Changeイベント（決済種別）
    ''' </summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">イベントの追加情報</param>
    ''' <remarks></remarks>
    Private Sub UpdateConfirmState(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbx_settlement_type.TextChanged

        ' Keeps the visible action button in step with the typed settlement type. For example, at
        ' index 2 with empty text the button is disabled, and typing one character enables it;
        ' cash enables it whatever the text.
        Try

            ' 支払種別の選択状況により表示状態を変更する
            Select Case cbbx_payment_type.SelectedIndex

                Case 0   ' 現金（0）

                    ' 追加ボタンを活性化する
                    If Me.btn_pay_off_dta_add.Visible Then
                        Me.btn_pay_off_dta_add.Enabled = True
                    End If

                    ' 修正ボタンを活性化する
                    If Me.btn_pay_off_dta_edit.Visible Then
                        Me.btn_pay_off_dta_edit.Enabled = True
                    End If

                Case 1, 2, 3   ' その他（1）、クレジットカード（2）、小切手（3）

                    If tbx_settlement_type.Text <> "" Then
                        ' 追加ボタンを活性化する
                        If Me.btn_pay_off_dta_add.Visible Then
                            Me.btn_pay_off_dta_add.Enabled = True
                        End If

                        ' 修正ボタンを活性化する
                        If Me.btn_pay_off_dta_edit.Visible Then
                            Me.btn_pay_off_dta_edit.Enabled = True
                        End If
                    Else
                        ' 追加ボタンを非活性にする
                        If Me.btn_pay_off_dta_add.Visible Then
                            Me.btn_pay_off_dta_add.Enabled = False
                        End If

                        ' 修正ボタンを非活性にする
                        If Me.btn_pay_off_dta_edit.Visible Then
                            Me.btn_pay_off_dta_edit.Enabled = False
                        End If
                    End If

                Case Else

                    ' 追加ボタンを非活性にする
                    If Me.btn_pay_off_dta_add.Visible Then
                        Me.btn_pay_off_dta_add.Enabled = False
                    End If

                    ' 修正ボタンを非活性にする
                    If Me.btn_pay_off_dta_edit.Visible Then
                        Me.btn_pay_off_dta_edit.Enabled = False
                    End If

            End Select

        Catch ex As Exception
        End Try

    End Sub


#End Region

#Region "支払精算ボタンをクリックした時、"

    ''' <summary>
    ''' ボタンをクリックした時、支払精算グループを表示する
    ''' </summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">イベントの追加情報</param>
    ''' <remarks></remarks>
    Private Sub HandleConfirmClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_confirm.Click

        ' Swaps btn_confirm for the payment group and parks focus on btn_dummy rather than on any
        ' of the group's buttons.
        gbx_pay_settle_type.BringToFront()
        gbx_pay_settle_type.Visible = True
        btn_confirm.Visible = False
        btn_dummy.Focus()

    End Sub
#End Region

#Region "精算確認"

    ''' <summary>
    ''' 操作履歴を書き込むSQLを作成します
    ''' </summary>
    ''' <param name="selfreg_id">セルフレジID</param>
    ''' <param name="slip_no">伝票番号</param>
    ''' <param name="edit_datetime">日時</param>
    ''' <param name="operation">操作</param>
    ''' <param name="before">変更前</param>
    ''' <param name="after">変更後</param>
    ''' <remarks></remarks>
    Private Function BuildEditLogSql(ByVal selfreg_id As Integer, ByVal slip_no As String, ByVal edit_datetime As String, ByVal operation As String _
                                      , ByVal before As String, ByVal after As String) As String
        ' Builds the edit-log statement from fixed fragments, the slip values currently on the
        ' labels, and the arguments. sales_id and selfreg_id are appended as numbers, and each
        ' other value sits between the same pair of literal fragments.
        Dim sbSQL As New StringBuilder
        Try
            ' CInt fails on an empty label, so this must run only while a slip loaded by
            ' HandleUniqueNoChanged is still on screen.
            Dim sales_id As Integer = CInt(Me.lbl_sales_id.Text)        '販売ID
            Dim sales_date As String = Me.lbl_sales_date.Text           '売上日付
            Dim cust_name As String = Me.lbl_cust_name.Text             '顧客名
            Dim karte_no As String = Me.lbl_karte_no.Text               'カルテNo
            Dim pet_name As String = Me.lbl_pet_name.Text               'ペット名

            sbSQL.AppendLine(StringLiterals.LiteralAt8946Len24() & AppConfig.EditLogTable)
            sbSQL.AppendLine(StringLiterals.LiteralAt8188Len24())
            sbSQL.AppendLine(StringLiterals.LiteralAt5452Len30())
            sbSQL.AppendLine(StringLiterals.LiteralAt4312Len30())
            sbSQL.AppendLine(StringLiterals.LiteralAt186Len28())
            sbSQL.AppendLine(StringLiterals.LiteralAt3342Len28())
            sbSQL.AppendLine(StringLiterals.LiteralAt2128Len28())
            sbSQL.AppendLine(StringLiterals.LiteralAt1620Len32())
            sbSQL.AppendLine(StringLiterals.LiteralAt748Len46())
            sbSQL.AppendLine(StringLiterals.LiteralAt5524Len50())
            sbSQL.AppendLine(StringLiterals.LiteralAt4808Len46())
            sbSQL.AppendLine(StringLiterals.LiteralAt7710Len48())
            sbSQL.AppendLine(StringLiterals.LiteralAt3964Len48())
            sbSQL.AppendLine(StringLiterals.LiteralAt2768Len20())
            sbSQL.AppendLine(sales_id.ToString())
            sbSQL.AppendLine(StringLiterals.LiteralAt8992Len6() & sales_date & StringLiterals.LiteralAt64Len2())
            sbSQL.AppendLine(StringLiterals.LiteralAt8992Len6() & karte_no & StringLiterals.LiteralAt64Len2())
            sbSQL.AppendLine(StringLiterals.LiteralAt8992Len6() & cust_name & StringLiterals.LiteralAt64Len2())
            sbSQL.AppendLine(StringLiterals.LiteralAt8992Len6() & pet_name & StringLiterals.LiteralAt64Len2())
            sbSQL.AppendLine(StringLiterals.LiteralAt186Len4() & selfreg_id.ToString())
            sbSQL.AppendLine(StringLiterals.LiteralAt8992Len6() & slip_no & StringLiterals.LiteralAt64Len2())
            sbSQL.AppendLine(StringLiterals.LiteralAt8992Len6() & edit_datetime & StringLiterals.LiteralAt64Len2())
            sbSQL.AppendLine(StringLiterals.LiteralAt8992Len6() & _editorName & StringLiterals.LiteralAt64Len2())
            sbSQL.AppendLine(StringLiterals.LiteralAt8992Len6() & operation & StringLiterals.LiteralAt64Len2())
            sbSQL.AppendLine(StringLiterals.LiteralAt8992Len6() & before & StringLiterals.LiteralAt64Len2())
            sbSQL.AppendLine(StringLiterals.LiteralAt8992Len6() & after & StringLiterals.LiteralAt64Len2())
            sbSQL.AppendLine(StringLiterals.LiteralAt320Len4())

        Catch ex As Exception
            Throw ex
        End Try
        Return sbSQL.ToString()
    End Function

    ''' <summary>
    ''' 追加ボタン：伝票の精算を登録します。
    ''' </summary>
    Private Sub HandleAddClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_pay_off_dta_add.Click
        ' Adding has no previous state, so the before text is empty, and the button's own caption
        ' is logged as the operation.
        SaveSettlement("INSERT INTO selfreg_settlement (selfreg_id, selfreg_支払種別, selfreg_決済種別) VALUES (@selfreg_id, @payment_type, @settlement_type)",
                       btn_pay_off_dta_add.Text, "")
    End Sub

    ''' <summary>
    ''' 修正ボタン：伝票の精算を修正します。
    ''' </summary>
    Private Sub HandleEditClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_pay_off_dta_edit.Click
        ' The before text comes from the Tags saved at load time. For example, Tag "2" with
        ' settlement Tag "X" gives GetPaymentTypeLabel(2) & " X". The edit button is visible only
        ' in edit mode, where both Tags were set.
        SaveSettlement("UPDATE selfreg_settlement SET selfreg_支払種別 = @payment_type, selfreg_決済種別 = @settlement_type WHERE selfreg_id = @selfreg_id",
                       btn_pay_off_dta_edit.Text, GetPaymentTypeLabel(CInt(cbbx_payment_type.Tag)) & " " & CStr(tbx_settlement_type.Tag))
    End Sub

    ''' <summary>
    ''' 精算を保存し、同じ接続で操作履歴を書き込んでから画面をクリアします。
    ''' </summary>
    ''' <param name="sql">精算を保存するSQL</param>
    ''' <param name="operation">操作</param>
    ''' <param name="before">変更前</param>
    Private Sub SaveSettlement(ByVal sql As String, ByVal operation As String, ByVal before As String)

        ' Expects the slip row loaded by HandleUniqueNoChanged; its selfreg_id keys both the
        ' settlement row and the log entry.
        Dim row As DataRow = _settlementTable.Rows(0)
        ' Converts the combo index back to the stored code (index 2 becomes 3). For code 1 the
        ' settlement type is forced to empty whatever the text box holds.
        Dim payment_type As Integer = cbbx_payment_type.SelectedIndex + 1
        '現金（1）は決済種別なし
        Dim settlement_type As String = If(payment_type = 1, "", tbx_settlement_type.Text)

        ' The settlement save and the log write run one after another on the same command. If
        ' either fails, the message is shown and the screen is kept rather than cleared.
        Try
            Using cn As New SqlConnection(AppConfig.ConnectionString)
                cn.Open()
                Dim cm As SqlCommand = cn.CreateCommand()
                cm.CommandText = sql
                cm.Parameters.AddWithValue("@selfreg_id", row("selfreg_id"))
                cm.Parameters.AddWithValue("@payment_type", payment_type)
                cm.Parameters.AddWithValue("@settlement_type", settlement_type)
                cm.ExecuteNonQuery()

                cm.Parameters.Clear()
                ' The timestamp uses the yyyy/MM/dd HH:mm:ss pattern. The after text joins the
                ' payment label, a space, and the settlement type, so a cash entry ends with the
                ' label followed by a single space.
                cm.CommandText = BuildEditLogSql(CInt(row("selfreg_id")), CStr(row("selfreg_伝票番号")), Now.ToString("yyyy/MM/dd HH:mm:ss"),
                                               operation, before, GetPaymentTypeLabel(payment_type) & " " & settlement_type)
                cm.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            MessageBox.Show(ex.Message, _errorTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End Try

        '次の伝票のために画面をクリア
        tbx_unique_no.Text = ""
        ' Emptying tbx_unique_no just above raises HandleUniqueNoChanged, which calls
        ' ResetControls, so the form returns to add mode ready for the next slip.
        tbx_unique_no.Focus()

    End Sub

    ''' <summary>
    ''' 支払種別を取得します。
    ''' </summary>
    ''' <param name="payment_type"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetPaymentTypeLabel(ByVal payment_type As Integer) As String

        ' Codes outside 1 to 4, such as 0, fall through the Select and return the empty string.
        Dim payment_type_string As String = ""

        Try
            Select Case payment_type
                Case 1  '支払種別
                    payment_type_string = StringLiterals.LiteralAt3568Len4()
                Case 2
                    payment_type_string = StringLiterals.LiteralAt3438Len10()
                Case 3
                    payment_type_string = StringLiterals.LiteralAt3416Len10()
                Case 4
                    payment_type_string = StringLiterals.LiteralAt4216Len8()
            End Select
        Catch ex As Exception
        End Try

        Return payment_type_string

    End Function

#End Region

#Region "履歴ボタンを押下した"
    ''' <summary>
    ''' 履歴ボタンを押下した
    ''' </summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">イベントの追加情報</param>
    ''' <remarks></remarks>
    Private Sub HandleHistoryClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_history.Click

        'フォームが生成されていない場合、フォームオブジェクトを新たに生成する
        If _historyForm Is Nothing Then

            'フォームオブジェクトの生成
            _historyForm = New FormHistory

            'イベントハンドラ追加
            AddHandler _historyForm.FormClosed, Sub(obj As Object, ev As System.EventArgs)
                                                    '閉じた場合
                                                    '生成したフォームを破棄
                                                    _historyForm.Dispose()
                                                    ' Clearing the field after disposal makes the next
                                                    ' click create a fresh history form instead of
                                                    ' touching a disposed one.
                                                    _historyForm = Nothing
                                                End Sub

            ' A newly created form is only shown; the Return skips the restore, activate and
            ' Reload steps, which are for an instance that is already open.
            _historyForm.Show()
            Return

        End If

        'フォームが最小化されている場合、元に戻す
        If _historyForm.WindowState = FormWindowState.Minimized Then
            ' A minimized window is restored first, so bringing it forward actually makes it
            ' visible.
            _historyForm.WindowState = FormWindowState.Normal
        End If

        'フォームを最前面へ移動
        _historyForm.BringToFront()

        'フォームを活性化
        _historyForm.Activate()

        ' An already open history form is refreshed each time the button is pressed again.
        _historyForm.Reload()

    End Sub

#End Region

#Region "コピーした仮伝票Noをペーストするラベルを押下した"
    ''' <summary>
    ''' コピーした仮伝票Noをペーストするラベルを押下した
    ''' </summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">イベントの追加情報</param>
    ''' <remarks></remarks>
    Private Sub HandlePasteMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lbl_paste.MouseClick

        ' Only clipboard text that matches the pattern is copied into tbx_unique_no, which in turn
        ' triggers the lookup in HandleUniqueNoChanged. Non-matching text and non-text data share
        ' one message, an empty clipboard gets another, and any exception is ignored.
        Try

            'クリップボードの中身を記憶する
            Dim iData As IDataObject = Clipboard.GetDataObject()

            '何かデータがあれば、
            If iData IsNot Nothing Then

                'IDataObjectの中にテキストデータがあるか調べる
                If iData.GetDataPresent(DataFormats.Text) Then

                    'クリップボードから文字列を取得する
                    Dim data As String = Clipboard.GetText()

                    '文字列の形式を確認する
                    If Regex.IsMatch(data, StringLiterals.LiteralAt2854Len18()) Then

                        'テキストボックスにデータを張り付ける
                        tbx_unique_no.Text = data

                    Else

                        ' Shown for text that does not match the pattern; tbx_unique_no is left
                        ' unchanged.
                        MessageBox.Show(StringLiterals.LiteralAt2620Len52(), StringLiterals.LiteralAt2764Len4(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                Else
                    'テキストデータではない場合

                    MessageBox.Show(StringLiterals.LiteralAt2620Len52(), StringLiterals.LiteralAt2764Len4(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Else

                '何もデータがない場合

                MessageBox.Show(StringLiterals.LiteralAt1818Len46(), StringLiterals.LiteralAt2764Len4(), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
        End Try

    End Sub

#End Region

    Private Sub HandlePasteClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl_paste.Click
    End Sub

    Private Sub HandleBlankEvent(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
