' The tool's jobs behind its start-up check (whose hidden strings can't pass here): the tests
' create the forms themselves and click through the program's own handlers.
Public Class ToolTests
    ''' <summary>
    ''' A known slip: its 16 digits fill the main screen, while its first 15 alone leave the confirm
    ''' button off.
    ''' </summary>
    Private Const SlipNo As String = "2026120100000001"

    Public Sub New()
        ' Every test starts with no saved settlement, so the slip opens in add mode and an edit
        ' can be counted as one row.
        TestDb.Scalar("DELETE FROM selfreg_settlement")
    End Sub

    ' Runs an action and answers each modal dialog that it opens; returns the dialogs' type names.
    Friend Shared Function Answering(action As Action, Optional answer As DialogResult = DialogResult.OK) As List(Of String)
        Dim answered As New List(Of String)
        ' A Windows Forms timer ticks through the message loop that a modal dialog runs, so its
        ' handler fires while action is still blocked inside ShowDialog; disposing it after action
        ' returns stops any further answers.
        Using timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick, Sub()
                                       ' The forms are copied first because setting DialogResult
                                       ' closes a dialog and changes OpenForms in the middle of
                                       ' the loop.
                                       For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                           ' Setting DialogResult on a modal form ends its
                                           ' ShowDialog call with that answer.
                                           If f.Modal Then answered.Add(f.GetType().Name) : f.DialogResult = answer
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
        Return answered
    End Function

    ' Clicks a button through its handlers and answers the message boxes it opens; returns how many.
    Private Shared Function Click(button As Button, Optional answer As DialogResult = DialogResult.OK) As Integer
        ' OnClick is protected, so it is invoked through reflection; the call dispatches to the
        ' button's own override, which raises its Click handlers as a real click would.
        Return Answering(Sub() GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(button, {EventArgs.Empty}), answer).Count
    End Function

    ''' <summary>
    ''' Main runs the whole start-up; answering its one error box lets it return, so the test can
    ''' check that no other dialog came up.
    ''' </summary>
    <Fact>
    Public Sub StartEndsAtTheStartUpCheckBeforeTheLogin()
        ' the check's hidden registry value can't pass here: one error box, and no login
        Assert.Equal({"MessageBoxForm"}, Answering(AddressOf Program.Main))
    End Sub

    <Fact>
    Public Sub LoginAcceptsAKnownOperatorOnly()
        Using login As New PasswordForm
            login.tbx_name.Text = "担当者1"
            login.tbx_password.Text = "9999"
            Click(login.btn_ok)
            Assert.NotEqual(DialogResult.OK, login.DialogResult)
            Assert.NotEqual("", login.lbl_message.Text)

            login.tbx_password.Text = "1234"
            Click(login.btn_ok)
            Assert.Equal(DialogResult.OK, login.DialogResult)
            Assert.Equal("担当者1", login.EditorName)
        End Using
    End Sub

    <Fact>
    Public Sub SlipNumberFillsTheScreenInAddMode()
        ' Setting tbx_unique_no.Text raises its change handler, so each lookup below runs without
        ' a click.
        Using main As New FormMain("担当者1")
            main.tbx_unique_no.Text = SlipNo.Substring(0, 15)
            Assert.False(main.btn_confirm.Enabled)
            main.tbx_unique_no.Text = "2026120199999999"
            Assert.Equal("", main.lbl_sales_id.Text)
            Assert.False(main.btn_confirm.Enabled)

            main.tbx_unique_no.Text = SlipNo
            Assert.Equal("1", main.lbl_sales_id.Text)
            Assert.Equal("K0001", main.lbl_karte_no.Text)
            Assert.Equal("顧客 太郎", main.lbl_cust_name.Text)
            Assert.Equal("ポチ", main.lbl_pet_name.Text)
            Assert.Equal("2026/12/01", main.lbl_sales_date.Text)
            Assert.Equal("2026/12/01 10:15:00", main.tbx_create_datetime.Text)
            Assert.Equal("5,500", main.lbl_selefreg_amount.Text)
            ' With no saved settlement yet, add mode leaves the payment type unselected.
            Assert.Equal(-1, main.cbbx_payment_type.SelectedIndex)
            Assert.True(main.btn_confirm.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub AddSavesTheSettlement()
        Using main As New FormMain("担当者1")
            main.tbx_unique_no.Text = SlipNo
            ' The saved payment type is the index plus one: index 2 is stored as 3, and in the
            ' edit test a stored 2 shows as index 1 and index 3 saves as 4.
            main.cbbx_payment_type.SelectedIndex = 2
            main.tbx_settlement_type.Text = "VISA"
            ' the operation log's SQL is hidden, so writing the log fails along its error path
            Assert.Equal(1, Click(main.btn_pay_off_dta_add))
        End Using
        ' ExecuteScalar returns this number column as Long, hence 3L.
        Assert.Equal(3L, TestDb.Scalar("SELECT selfreg_支払種別 FROM selfreg_settlement WHERE selfreg_id = 1"))
        Assert.Equal("VISA", TestDb.Scalar("SELECT selfreg_決済種別 FROM selfreg_settlement WHERE selfreg_id = 1"))
    End Sub

    <Fact>
    Public Sub SavedSettlementOpensInEditModeAndEditChangesIt()
        ' Adds the row for selfreg_id 1 with payment type 2 and その他, with the values given in
        ' column order.
        TestDb.Scalar("INSERT INTO selfreg_settlement VALUES (1, 2, @p0)", "その他")
        Using main As New FormMain("担当者1")
            main.tbx_unique_no.Text = SlipNo
            Assert.Equal(1, main.cbbx_payment_type.SelectedIndex)
            ' The Tags hold the values as loaded, with the payment type kept as its stored text.
            Assert.Equal("2", main.cbbx_payment_type.Tag)
            Assert.Equal("その他", main.tbx_settlement_type.Text)
            Assert.Equal("その他", main.tbx_settlement_type.Tag)
            Assert.True(main.btn_confirm.Enabled)

            main.cbbx_payment_type.SelectedIndex = 3
            main.tbx_settlement_type.Text = "小切手A"
            Click(main.btn_pay_off_dta_edit)
        End Using
        Assert.Equal(4L, TestDb.Scalar("SELECT selfreg_支払種別 FROM selfreg_settlement WHERE selfreg_id = 1"))
        Assert.Equal("小切手A", TestDb.Scalar("SELECT selfreg_決済種別 FROM selfreg_settlement WHERE selfreg_id = 1"))
        ' The edit updates the loaded row instead of adding a new one.
        Assert.Equal(1L, TestDb.Scalar("SELECT COUNT(*) FROM selfreg_settlement"))
    End Sub

    <Fact>
    Public Sub HistoryButtonKeepsOneHistoryScreen()
        Using main As New FormMain("担当者1")
            ' the history query is hidden: its error is shown, and no rows
            Assert.Equal(1, Click(main.btn_history))
            ' Single fails unless exactly one history screen is open.
            Dim history As FormHistory = Application.OpenForms.OfType(Of FormHistory).Single()
            Dim grid As DataGridView = history.DataGridView1
            Assert.Equal({"selfreg_edit_log_id", "sales_id", "sales_売上年月日", "sales_カルテ番号", "sales_顧客姓名", "sales_ペット名", "selfreg_id", "selfreg_伝票番号",
                          "selfreg_edit_log_日時", "selfreg_edit_log_作業者名", "selfreg_edit_log_操作", "selfreg_edit_log_変更前", "selfreg_edit_log_変更後"},
                         grid.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.Name))
            Assert.Equal(42, grid.RowTemplate.Height)
            Assert.Equal(DataGridViewContentAlignment.MiddleCenter, grid.Columns(10).DefaultCellStyle.Alignment)
            Assert.Equal(0, grid.Rows.Count)

            ' a second click reloads the same screen, which clears what it showed
            grid.Rows.Add()
            ' The second click finds the open screen and reloads it rather than opening another.
            Click(main.btn_history)
            Assert.Same(history, Application.OpenForms.OfType(Of FormHistory).Single())
            Assert.Equal(0, grid.Rows.Count)

            history.Close()
            Assert.True(history.IsDisposed)
            ' Once the closed screen is disposed, the next click builds a new one.
            Click(main.btn_history)
            Dim reopened As FormHistory = Application.OpenForms.OfType(Of FormHistory).Single()
            Assert.NotSame(history, reopened)
            ' Closed here so that no history screen stays open into the next test.
            reopened.Close()
        End Using
    End Sub

    <Fact>
    Public Sub CloseButtonAsksFirst()
        Using main As New FormMain("担当者1")
            ' Answering No keeps the main screen; answering Yes closes and disposes it.
            Assert.Equal(1, Click(main.btn_close, DialogResult.No))
            Assert.False(main.IsDisposed)
            Assert.Equal(1, Click(main.btn_close, DialogResult.Yes))
            Assert.True(main.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub PasteLabelLooksUpTheCopiedSlipNumber()
        Using main As New FormMain("担当者1")
            Clipboard.SetText(SlipNo)
            ' the label's text is hidden, so it has no width to click: raise its MouseClick
            GetType(Control).GetMethod("OnMouseClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(main.lbl_paste, {New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
            ' The pasted number goes into the text box, whose change handler then looks the slip
            ' up.
            Assert.Equal(SlipNo, main.tbx_unique_no.Text)
            Assert.Equal("1", main.lbl_sales_id.Text)
        End Using
    End Sub
End Class
