Namespace ALTALIO7quavozoReconcileTool
Partial Class FormMain
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMain))
        Me.btn_dummy = New System.Windows.Forms.Button()
        Me.cbbx_payment_type = New System.Windows.Forms.ComboBox()
        Me.tbx_settlement_type = New System.Windows.Forms.TextBox()
        Me.lbl_cust_name = New System.Windows.Forms.Label()
        Me.lbl_pet_name = New System.Windows.Forms.Label()
        Me.tbx_settlement_type_disable = New System.Windows.Forms.TextBox()
        Me.btn_close = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.pnl_Release = New System.Windows.Forms.Panel()
        Me.lbl_editor = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.gbx_pay_settle_type = New System.Windows.Forms.GroupBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.btn_pay_off_dta_add = New System.Windows.Forms.Button()
        Me.btn_pay_off_dta_edit = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.lbl_sales_id = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.lbl_selefreg_amount = New System.Windows.Forms.Label()
        Me.tbx_create_datetime = New System.Windows.Forms.Label()
        Me.lbl_sales_date = New System.Windows.Forms.Label()
        Me.lbl_karte_no = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.tbx_unique_no = New System.Windows.Forms.TextBox()
        Me.btn_confirm = New System.Windows.Forms.Button()
        Me.pnl_btns = New System.Windows.Forms.Panel()
        Me.btn_history = New System.Windows.Forms.Button()
        Me.lbl_paste = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pnl_Release.SuspendLayout()
        Me.gbx_pay_settle_type.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.pnl_btns.SuspendLayout()
        Me.SuspendLayout()
        '
        'btn_dummy
        '
        Me.btn_dummy.Location = New System.Drawing.Point(-1, -1)
        Me.btn_dummy.Name = Global.GridUtilities.StringLiterals.DummyButtonName()
        Me.btn_dummy.Size = New System.Drawing.Size(1, 1)
        Me.btn_dummy.TabIndex = 0
        Me.btn_dummy.UseVisualStyleBackColor = True
        '
        'cbbx_payment_type
        '
        Me.cbbx_payment_type.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbbx_payment_type.FormattingEnabled = True
        Me.cbbx_payment_type.Items.AddRange(New Object() {Global.GridUtilities.StringLiterals.LiteralAt3568Len4(), Global.GridUtilities.StringLiterals.LiteralAt3438Len10(), Global.GridUtilities.StringLiterals.LiteralAt3416Len10(), Global.GridUtilities.StringLiterals.LiteralAt4216Len8()})
        Me.cbbx_payment_type.Location = New System.Drawing.Point(130, 25)
        Me.cbbx_payment_type.Name = Global.GridUtilities.StringLiterals.LiteralAt1496Len34()
        Me.cbbx_payment_type.Size = New System.Drawing.Size(121, 23)
        Me.cbbx_payment_type.TabIndex = 8
        '
        'tbx_settlement_type
        '
        Me.tbx_settlement_type.Location = New System.Drawing.Point(129, 55)
        Me.tbx_settlement_type.MaxLength = 40
        Me.tbx_settlement_type.Name = Global.GridUtilities.StringLiterals.LiteralAt984Len38()
        Me.tbx_settlement_type.Size = New System.Drawing.Size(119, 23)
        Me.tbx_settlement_type.TabIndex = 18
        Me.tbx_settlement_type.Text = Global.GridUtilities.StringLiterals.LiteralAt624Len20()
        '
        'lbl_cust_name
        '
        Me.lbl_cust_name.AutoSize = True
        Me.lbl_cust_name.Location = New System.Drawing.Point(130, 66)
        Me.lbl_cust_name.Name = Global.GridUtilities.StringLiterals.LiteralAt420Len26()
        Me.lbl_cust_name.Size = New System.Drawing.Size(91, 15)
        Me.lbl_cust_name.TabIndex = 24
        Me.lbl_cust_name.Text = Global.GridUtilities.StringLiterals.LiteralAt420Len26()
        Me.lbl_cust_name.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_pet_name
        '
        Me.lbl_pet_name.AutoSize = True
        Me.lbl_pet_name.Location = New System.Drawing.Point(130, 88)
        Me.lbl_pet_name.Name = Global.GridUtilities.StringLiterals.LiteralAt468Len24()
        Me.lbl_pet_name.Size = New System.Drawing.Size(86, 15)
        Me.lbl_pet_name.TabIndex = 25
        Me.lbl_pet_name.Text = Global.GridUtilities.StringLiterals.LiteralAt468Len24()
        Me.lbl_pet_name.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbx_settlement_type_disable
        '
        Me.tbx_settlement_type_disable.Enabled = False
        Me.tbx_settlement_type_disable.Location = New System.Drawing.Point(129, 55)
        Me.tbx_settlement_type_disable.Name = Global.GridUtilities.StringLiterals.LiteralAt9776Len54()
        Me.tbx_settlement_type_disable.Size = New System.Drawing.Size(119, 23)
        Me.tbx_settlement_type_disable.TabIndex = 29
        Me.tbx_settlement_type_disable.TabStop = False
        '
        'btn_close
        '
        Me.btn_close.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_close.Location = New System.Drawing.Point(377, 10)
        Me.btn_close.Name = Global.GridUtilities.StringLiterals.LiteralAt7012Len18()
        Me.btn_close.Size = New System.Drawing.Size(75, 25)
        Me.btn_close.TabIndex = 20
        Me.btn_close.Text = Global.GridUtilities.StringLiterals.LiteralAt6692Len6()
        Me.btn_close.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = Global.GridUtilities.StringLiterals.LiteralAt9154Len12()
        Me.Panel2.Size = New System.Drawing.Size(464, 65)
        Me.Panel2.TabIndex = 33
        '
        'pnl_Release
        '
        Me.pnl_Release.Controls.Add(Me.lbl_paste)
        Me.pnl_Release.Controls.Add(Me.lbl_editor)
        Me.pnl_Release.Controls.Add(Me.Label2)
        Me.pnl_Release.Controls.Add(Me.gbx_pay_settle_type)
        Me.pnl_Release.Controls.Add(Me.GroupBox1)
        Me.pnl_Release.Controls.Add(Me.Label13)
        Me.pnl_Release.Controls.Add(Me.tbx_unique_no)
        Me.pnl_Release.Controls.Add(Me.btn_confirm)
        Me.pnl_Release.Location = New System.Drawing.Point(0, 65)
        Me.pnl_Release.Name = Global.GridUtilities.StringLiterals.LiteralAt8970Len22()
        Me.pnl_Release.Size = New System.Drawing.Size(464, 420)
        Me.pnl_Release.TabIndex = 35
        '
        'lbl_editor
        '
        Me.lbl_editor.AutoSize = True
        Me.lbl_editor.Font = New System.Drawing.Font(Global.GridUtilities.StringLiterals.LiteralAt836Len18(), 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_editor.Location = New System.Drawing.Point(90, 22)
        Me.lbl_editor.Name = Global.GridUtilities.StringLiterals.LiteralAt8542Len20()
        Me.lbl_editor.Size = New System.Drawing.Size(67, 17)
        Me.lbl_editor.TabIndex = 38
        Me.lbl_editor.Text = Global.GridUtilities.StringLiterals.LiteralAt8542Len20()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font(Global.GridUtilities.StringLiterals.LiteralAt836Len18(), 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(26, 22)
        Me.Label2.Name = Global.GridUtilities.StringLiterals.LiteralAt1978Len12()
        Me.Label2.Size = New System.Drawing.Size(60, 17)
        Me.Label2.TabIndex = 37
        Me.Label2.Text = Global.GridUtilities.StringLiterals.LiteralAt2924Len8()
        '
        'gbx_pay_settle_type
        '
        Me.gbx_pay_settle_type.Controls.Add(Me.Label27)
        Me.gbx_pay_settle_type.Controls.Add(Me.tbx_settlement_type)
        Me.gbx_pay_settle_type.Controls.Add(Me.Label21)
        Me.gbx_pay_settle_type.Controls.Add(Me.Label22)
        Me.gbx_pay_settle_type.Controls.Add(Me.cbbx_payment_type)
        Me.gbx_pay_settle_type.Controls.Add(Me.tbx_settlement_type_disable)
        Me.gbx_pay_settle_type.Controls.Add(Me.btn_pay_off_dta_add)
        Me.gbx_pay_settle_type.Controls.Add(Me.btn_pay_off_dta_edit)
        Me.gbx_pay_settle_type.Location = New System.Drawing.Point(20, 297)
        Me.gbx_pay_settle_type.Name = Global.GridUtilities.StringLiterals.LiteralAt6834Len38()
        Me.gbx_pay_settle_type.Size = New System.Drawing.Size(424, 96)
        Me.gbx_pay_settle_type.TabIndex = 34
        Me.gbx_pay_settle_type.TabStop = False
        Me.gbx_pay_settle_type.Text = Global.GridUtilities.StringLiterals.LiteralAt5816Len14()
        Me.gbx_pay_settle_type.Visible = False
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font(Global.GridUtilities.StringLiterals.LiteralAt836Len18(), 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label27.Location = New System.Drawing.Point(5, -1)
        Me.Label27.Name = Global.GridUtilities.StringLiterals.LiteralAt7696Len14()
        Me.Label27.Size = New System.Drawing.Size(93, 17)
        Me.Label27.TabIndex = 30
        Me.Label27.Text = Global.GridUtilities.StringLiterals.LiteralAt5816Len14()
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font(Global.GridUtilities.StringLiterals.LiteralAt836Len18(), 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label21.Location = New System.Drawing.Point(57, 58)
        Me.Label21.Name = Global.GridUtilities.StringLiterals.LiteralAt6018Len14()
        Me.Label21.Size = New System.Drawing.Size(60, 17)
        Me.Label21.TabIndex = 27
        Me.Label21.Text = Global.GridUtilities.StringLiterals.LiteralAt548Len8()
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font(Global.GridUtilities.StringLiterals.LiteralAt836Len18(), 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label22.Location = New System.Drawing.Point(57, 28)
        Me.Label22.Name = Global.GridUtilities.StringLiterals.LiteralAt7270Len14()
        Me.Label22.Size = New System.Drawing.Size(60, 17)
        Me.Label22.TabIndex = 26
        Me.Label22.Text = Global.GridUtilities.StringLiterals.LiteralAt1282Len8()
        '
        'btn_pay_off_dta_add
        '
        Me.btn_pay_off_dta_add.AutoSize = True
        Me.btn_pay_off_dta_add.Location = New System.Drawing.Point(286, 25)
        Me.btn_pay_off_dta_add.Name = Global.GridUtilities.StringLiterals.LiteralAt7030Len38()
        Me.btn_pay_off_dta_add.Size = New System.Drawing.Size(114, 51)
        Me.btn_pay_off_dta_add.TabIndex = 19
        Me.btn_pay_off_dta_add.Text = Global.GridUtilities.StringLiterals.LiteralAt6400Len30()
        Me.btn_pay_off_dta_add.UseVisualStyleBackColor = True
        '
        'btn_pay_off_dta_edit
        '
        Me.btn_pay_off_dta_edit.Location = New System.Drawing.Point(286, 25)
        Me.btn_pay_off_dta_edit.Name = Global.GridUtilities.StringLiterals.LiteralAt6088Len40()
        Me.btn_pay_off_dta_edit.Size = New System.Drawing.Size(114, 51)
        Me.btn_pay_off_dta_edit.TabIndex = 22
        Me.btn_pay_off_dta_edit.Text = Global.GridUtilities.StringLiterals.LiteralAt5816Len28()
        Me.btn_pay_off_dta_edit.UseVisualStyleBackColor = True
        Me.btn_pay_off_dta_edit.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label26)
        Me.GroupBox1.Controls.Add(Me.lbl_sales_id)
        Me.GroupBox1.Controls.Add(Me.Label25)
        Me.GroupBox1.Controls.Add(Me.lbl_selefreg_amount)
        Me.GroupBox1.Controls.Add(Me.tbx_create_datetime)
        Me.GroupBox1.Controls.Add(Me.lbl_sales_date)
        Me.GroupBox1.Controls.Add(Me.lbl_pet_name)
        Me.GroupBox1.Controls.Add(Me.lbl_cust_name)
        Me.GroupBox1.Controls.Add(Me.lbl_karte_no)
        Me.GroupBox1.Controls.Add(Me.Label23)
        Me.GroupBox1.Controls.Add(Me.Label20)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.Label18)
        Me.GroupBox1.Controls.Add(Me.Label19)
        Me.GroupBox1.Controls.Add(Me.Label16)
        Me.GroupBox1.Location = New System.Drawing.Point(20, 95)
        Me.GroupBox1.Name = Global.GridUtilities.StringLiterals.LiteralAt5574Len18()
        Me.GroupBox1.Size = New System.Drawing.Size(424, 188)
        Me.GroupBox1.TabIndex = 37
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = Global.GridUtilities.StringLiterals.LiteralAt5234Len8()
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font(Global.GridUtilities.StringLiterals.LiteralAt836Len18(), 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label26.Location = New System.Drawing.Point(5, -1)
        Me.Label26.Name = Global.GridUtilities.StringLiterals.LiteralAt5172Len14()
        Me.Label26.Size = New System.Drawing.Size(60, 17)
        Me.Label26.TabIndex = 37
        Me.Label26.Text = Global.GridUtilities.StringLiterals.LiteralAt5234Len8()
        '
        'lbl_sales_id
        '
        Me.lbl_sales_id.AutoSize = True
        Me.lbl_sales_id.Location = New System.Drawing.Point(130, 22)
        Me.lbl_sales_id.Name = Global.GridUtilities.StringLiterals.LiteralAt4860Len24()
        Me.lbl_sales_id.Size = New System.Drawing.Size(73, 15)
        Me.lbl_sales_id.TabIndex = 36
        Me.lbl_sales_id.Text = Global.GridUtilities.StringLiterals.LiteralAt4860Len24()
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font(Global.GridUtilities.StringLiterals.LiteralAt836Len18(), 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label25.Location = New System.Drawing.Point(69, 21)
        Me.Label25.Name = Global.GridUtilities.StringLiterals.LiteralAt4690Len14()
        Me.Label25.Size = New System.Drawing.Size(51, 17)
        Me.Label25.TabIndex = 35
        Me.Label25.Text = Global.GridUtilities.StringLiterals.LiteralAt5908Len8()
        '
        'lbl_selefreg_amount
        '
        Me.lbl_selefreg_amount.AutoSize = True
        Me.lbl_selefreg_amount.Location = New System.Drawing.Point(130, 154)
        Me.lbl_selefreg_amount.Name = Global.GridUtilities.StringLiterals.LiteralAt4384Len38()
        Me.lbl_selefreg_amount.Size = New System.Drawing.Size(108, 15)
        Me.lbl_selefreg_amount.TabIndex = 33
        Me.lbl_selefreg_amount.Text = Global.GridUtilities.StringLiterals.LiteralAt4184Len32()
        '
        'tbx_create_datetime
        '
        Me.tbx_create_datetime.AutoSize = True
        Me.tbx_create_datetime.Location = New System.Drawing.Point(130, 132)
        Me.tbx_create_datetime.Name = Global.GridUtilities.StringLiterals.LiteralAt8998Len38()
        Me.tbx_create_datetime.Size = New System.Drawing.Size(129, 15)
        Me.tbx_create_datetime.TabIndex = 32
        Me.tbx_create_datetime.Text = Global.GridUtilities.StringLiterals.LiteralAt7418Len38()
        '
        'lbl_sales_date
        '
        Me.lbl_sales_date.AutoSize = True
        Me.lbl_sales_date.Location = New System.Drawing.Point(130, 110)
        Me.lbl_sales_date.Name = Global.GridUtilities.StringLiterals.LiteralAt2826Len28()
        Me.lbl_sales_date.Size = New System.Drawing.Size(89, 15)
        Me.lbl_sales_date.TabIndex = 31
        Me.lbl_sales_date.Text = Global.GridUtilities.StringLiterals.LiteralAt2826Len28()
        '
        'lbl_karte_no
        '
        Me.lbl_karte_no.AutoSize = True
        Me.lbl_karte_no.Location = New System.Drawing.Point(130, 44)
        Me.lbl_karte_no.Name = Global.GridUtilities.StringLiterals.LiteralAt2596Len24()
        Me.lbl_karte_no.Size = New System.Drawing.Size(79, 15)
        Me.lbl_karte_no.TabIndex = 29
        Me.lbl_karte_no.Text = Global.GridUtilities.StringLiterals.LiteralAt2596Len24()
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font(Global.GridUtilities.StringLiterals.LiteralAt836Len18(), 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label23.Location = New System.Drawing.Point(70, 87)
        Me.Label23.Name = Global.GridUtilities.StringLiterals.LiteralAt2098Len14()
        Me.Label23.Size = New System.Drawing.Size(50, 17)
        Me.Label23.TabIndex = 28
        Me.Label23.Text = Global.GridUtilities.StringLiterals.LiteralAt3360Len8()
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font(Global.GridUtilities.StringLiterals.LiteralAt836Len18(), 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label20.Location = New System.Drawing.Point(73, 65)
        Me.Label20.Name = Global.GridUtilities.StringLiterals.LiteralAt1978Len14()
        Me.Label20.Size = New System.Drawing.Size(47, 17)
        Me.Label20.TabIndex = 25
        Me.Label20.Text = Global.GridUtilities.StringLiterals.LiteralAt4854Len6()
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font(Global.GridUtilities.StringLiterals.LiteralAt836Len18(), 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label17.Location = New System.Drawing.Point(73, 109)
        Me.Label17.Name = Global.GridUtilities.StringLiterals.LiteralAt2530Len14()
        Me.Label17.Size = New System.Drawing.Size(47, 17)
        Me.Label17.TabIndex = 24
        Me.Label17.Text = Global.GridUtilities.StringLiterals.LiteralAt5714Len6()
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font(Global.GridUtilities.StringLiterals.LiteralAt836Len18(), 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label18.Location = New System.Drawing.Point(22, 153)
        Me.Label18.Name = Global.GridUtilities.StringLiterals.LiteralAt1694Len14()
        Me.Label18.Size = New System.Drawing.Size(98, 17)
        Me.Label18.TabIndex = 23
        Me.Label18.Text = Global.GridUtilities.StringLiterals.LiteralAt1566Len16()
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font(Global.GridUtilities.StringLiterals.LiteralAt836Len18(), 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label19.Location = New System.Drawing.Point(60, 131)
        Me.Label19.Name = Global.GridUtilities.StringLiterals.LiteralAt6872Len14()
        Me.Label19.Size = New System.Drawing.Size(60, 17)
        Me.Label19.TabIndex = 22
        Me.Label19.Text = Global.GridUtilities.StringLiterals.LiteralAt1112Len8()
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font(Global.GridUtilities.StringLiterals.LiteralAt836Len18(), 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label16.Location = New System.Drawing.Point(54, 43)
        Me.Label16.Name = Global.GridUtilities.StringLiterals.LiteralAt7842Len14()
        Me.Label16.Size = New System.Drawing.Size(66, 17)
        Me.Label16.TabIndex = 17
        Me.Label16.Text = Global.GridUtilities.StringLiterals.LiteralAt4330Len10()
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font(Global.GridUtilities.StringLiterals.LiteralAt836Len18(), 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label13.Location = New System.Drawing.Point(26, 59)
        Me.Label13.Name = Global.GridUtilities.StringLiterals.LiteralAt214Len14()
        Me.Label13.Size = New System.Drawing.Size(60, 17)
        Me.Label13.TabIndex = 16
        Me.Label13.Text = Global.GridUtilities.StringLiterals.LiteralAt1642Len8()
        '
        'tbx_unique_no
        '
        Me.tbx_unique_no.Location = New System.Drawing.Point(87, 56)
        Me.tbx_unique_no.MaxLength = 16
        Me.tbx_unique_no.Name = Global.GridUtilities.StringLiterals.LiteralAt722Len26()
        Me.tbx_unique_no.Size = New System.Drawing.Size(123, 23)
        Me.tbx_unique_no.TabIndex = 15
        '
        'btn_confirm
        '
        Me.btn_confirm.Enabled = False
        Me.btn_confirm.Font = New System.Drawing.Font(Global.GridUtilities.StringLiterals.LiteralAt836Len18(), 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btn_confirm.Location = New System.Drawing.Point(114, 306)
        Me.btn_confirm.Name = Global.GridUtilities.StringLiterals.LiteralAt446Len22()
        Me.btn_confirm.Size = New System.Drawing.Size(233, 82)
        Me.btn_confirm.TabIndex = 38
        Me.btn_confirm.Text = Global.GridUtilities.StringLiterals.LiteralAt8562Len52()
        Me.btn_confirm.UseVisualStyleBackColor = True
        '
        'pnl_btns
        '
        Me.pnl_btns.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnl_btns.BackColor = System.Drawing.SystemColors.Control
        Me.pnl_btns.Controls.Add(Me.btn_history)
        Me.pnl_btns.Controls.Add(Me.btn_close)
        Me.pnl_btns.Location = New System.Drawing.Point(0, 486)
        Me.pnl_btns.Name = Global.GridUtilities.StringLiterals.LiteralAt7148Len16()
        Me.pnl_btns.Size = New System.Drawing.Size(464, 45)
        Me.pnl_btns.TabIndex = 36
        '
        'btn_history
        '
        Me.btn_history.Location = New System.Drawing.Point(14, 10)
        Me.btn_history.Name = Global.GridUtilities.StringLiterals.LiteralAt9132Len22()
        Me.btn_history.Size = New System.Drawing.Size(100, 25)
        Me.btn_history.TabIndex = 21
        Me.btn_history.Text = Global.GridUtilities.StringLiterals.LiteralAt9950Len14()
        Me.btn_history.UseVisualStyleBackColor = True
        '
        'lbl_paste
        '
        Me.lbl_paste.AutoSize = True
        Me.lbl_paste.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lbl_paste.Font = New System.Drawing.Font(Global.GridUtilities.StringLiterals.LiteralAt836Len18(), 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_paste.ForeColor = System.Drawing.Color.SteelBlue
        Me.lbl_paste.Location = New System.Drawing.Point(213, 60)
        Me.lbl_paste.Name = Global.GridUtilities.StringLiterals.LiteralAt9690Len18()
        Me.lbl_paste.Size = New System.Drawing.Size(132, 15)
        Me.lbl_paste.TabIndex = 67
        Me.lbl_paste.Text = Global.GridUtilities.StringLiterals.LiteralAt9398Len32()
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label1.Font = New System.Drawing.Font(Global.GridUtilities.StringLiterals.LiteralAt836Len18(), 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = Global.GridUtilities.StringLiterals.LiteralAt214Len12()
        Me.Label1.Padding = New System.Windows.Forms.Padding(17, 0, 0, 0)
        Me.Label1.Size = New System.Drawing.Size(464, 65)
        Me.Label1.TabIndex = 37
        Me.Label1.Text = Global.GridUtilities.StringLiterals.LiteralAt8812Len36()
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FormMain
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(464, 531)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.pnl_btns)
        Me.Controls.Add(Me.pnl_Release)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.btn_dummy)
        Me.Font = New System.Drawing.Font(Global.GridUtilities.StringLiterals.LiteralAt836Len18(), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject(Global.GridUtilities.StringLiterals.LiteralAt6196Len20()), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = Global.GridUtilities.StringLiterals.LiteralAt7228Len16()
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = Global.GridUtilities.StringLiterals.LiteralAt8812Len36()
        Me.pnl_Release.ResumeLayout(False)
        Me.pnl_Release.PerformLayout()
        Me.gbx_pay_settle_type.ResumeLayout(False)
        Me.gbx_pay_settle_type.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.pnl_btns.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
