Namespace ALTALIO7quavozoReconcileTool
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormHistory
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナによって必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim selfreg_edit_log_変更後_DgvCellStyle As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim selfreg_edit_log_変更前_DgvCellStyle As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.btn_dummy = New System.Windows.Forms.Button()
        Me.pnl_btns = New System.Windows.Forms.Panel()
        Me.btn_close = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.selfreg_edit_log_id = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.sales_id = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.sales_売上年月日 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.sales_カルテ番号 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.sales_顧客姓名 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.sales_ペット名 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.selfreg_id = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.selfreg_伝票番号 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.selfreg_edit_log_日時 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.selfreg_edit_log_作業者名 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.selfreg_edit_log_操作 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.selfreg_edit_log_変更前 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.selfreg_edit_log_変更後 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lbl_title = New System.Windows.Forms.Label()
        Me.pnl_btns.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btn_dummy
        '
        Me.btn_dummy.Location = New System.Drawing.Point(-1, -1)
        Me.btn_dummy.Name = "btn_dummy"
        Me.btn_dummy.Size = New System.Drawing.Size(1, 1)
        Me.btn_dummy.TabIndex = 0
        Me.btn_dummy.UseVisualStyleBackColor = True
        '
        'pnl_btns
        '
        Me.pnl_btns.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnl_btns.BackColor = System.Drawing.SystemColors.Control
        Me.pnl_btns.Controls.Add(Me.btn_close)
        Me.pnl_btns.Location = New System.Drawing.Point(0, 666)
        Me.pnl_btns.Name = "pnl_btns"
        Me.pnl_btns.Size = New System.Drawing.Size(1224, 45)
        Me.pnl_btns.TabIndex = 1
        '
        'btn_close
        '
        Me.btn_close.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_close.Location = New System.Drawing.Point(1137, 10)
        Me.btn_close.Name = "btn_close"
        Me.btn_close.Size = New System.Drawing.Size(75, 25)
        Me.btn_close.TabIndex = 0
        Me.btn_close.Text = "閉じる(&C)"
        Me.btn_close.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeColumns = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.selfreg_edit_log_id, Me.sales_id, Me.sales_売上年月日, Me.sales_カルテ番号, Me.sales_顧客姓名, Me.sales_ペット名, Me.selfreg_id, Me.selfreg_伝票番号, Me.selfreg_edit_log_日時, Me.selfreg_edit_log_作業者名, Me.selfreg_edit_log_操作, Me.selfreg_edit_log_変更前, Me.selfreg_edit_log_変更後})
        Me.DataGridView1.Location = New System.Drawing.Point(33, 61)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.RowTemplate.Height = 21
        Me.DataGridView1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.Size = New System.Drawing.Size(1158, 571)
        Me.DataGridView1.TabIndex = 2
        '
        'selfreg_edit_log_id
        '
        Me.selfreg_edit_log_id.Frozen = True
        Me.selfreg_edit_log_id.HeaderText = "selfreg_edit_log_id"
        Me.selfreg_edit_log_id.Name = "selfreg_edit_log_id"
        Me.selfreg_edit_log_id.ReadOnly = True
        Me.selfreg_edit_log_id.Visible = False
        Me.selfreg_edit_log_id.Width = 72
        '
        'sales_id
        '
        Me.sales_id.HeaderText = "売上ID"
        Me.sales_id.Name = "sales_id"
        Me.sales_id.ReadOnly = True
        Me.sales_id.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.sales_id.Width = 72
        '
        'sales_売上年月日
        '
        Me.sales_売上年月日.HeaderText = "売上年月日"
        Me.sales_売上年月日.Name = "sales_売上年月日"
        Me.sales_売上年月日.ReadOnly = True
        Me.sales_売上年月日.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.sales_売上年月日.Width = 75
        '
        'sales_カルテ番号
        '
        Me.sales_カルテ番号.HeaderText = "カルテ番号"
        Me.sales_カルテ番号.Name = "sales_カルテ番号"
        Me.sales_カルテ番号.ReadOnly = True
        Me.sales_カルテ番号.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.sales_カルテ番号.Width = 80
        '
        'sales_顧客姓名
        '
        Me.sales_顧客姓名.HeaderText = "顧客姓名"
        Me.sales_顧客姓名.Name = "sales_顧客姓名"
        Me.sales_顧客姓名.ReadOnly = True
        '
        'sales_ペット名
        '
        Me.sales_ペット名.HeaderText = "ペット名"
        Me.sales_ペット名.Name = "sales_ペット名"
        Me.sales_ペット名.ReadOnly = True
        '
        'selfreg_id
        '
        Me.selfreg_id.HeaderText = "selfreg_id"
        Me.selfreg_id.Name = "selfreg_id"
        Me.selfreg_id.ReadOnly = True
        Me.selfreg_id.Visible = False
        Me.selfreg_id.Width = 72
        '
        'selfreg_伝票番号
        '
        Me.selfreg_伝票番号.HeaderText = "伝票番号"
        Me.selfreg_伝票番号.Name = "selfreg_伝票番号"
        Me.selfreg_伝票番号.ReadOnly = True
        Me.selfreg_伝票番号.Width = 120
        '
        'selfreg_edit_log_日時
        '
        Me.selfreg_edit_log_日時.HeaderText = "操作日時"
        Me.selfreg_edit_log_日時.Name = "selfreg_edit_log_日時"
        Me.selfreg_edit_log_日時.ReadOnly = True
        Me.selfreg_edit_log_日時.Width = 130
        '
        'selfreg_edit_log_作業者名
        '
        Me.selfreg_edit_log_作業者名.HeaderText = "操作者名"
        Me.selfreg_edit_log_作業者名.Name = "selfreg_edit_log_作業者名"
        Me.selfreg_edit_log_作業者名.ReadOnly = True
        '
        'selfreg_edit_log_操作
        '
        Me.selfreg_edit_log_操作.HeaderText = "操作"
        Me.selfreg_edit_log_操作.Name = "selfreg_edit_log_操作"
        Me.selfreg_edit_log_操作.ReadOnly = True
        Me.selfreg_edit_log_操作.Width = 60
        '
        'selfreg_edit_log_変更前
        '
        selfreg_edit_log_変更前_DgvCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.selfreg_edit_log_変更前.DefaultCellStyle = selfreg_edit_log_変更前_DgvCellStyle
        Me.selfreg_edit_log_変更前.HeaderText = "変更前"
        Me.selfreg_edit_log_変更前.Name = "selfreg_edit_log_変更前"
        Me.selfreg_edit_log_変更前.ReadOnly = True
        Me.selfreg_edit_log_変更前.Width = 150
        '
        'selfreg_edit_log_変更後
        '
        selfreg_edit_log_変更後_DgvCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.selfreg_edit_log_変更後.DefaultCellStyle = selfreg_edit_log_変更後_DgvCellStyle
        Me.selfreg_edit_log_変更後.HeaderText = "変更後"
        Me.selfreg_edit_log_変更後.Name = "selfreg_edit_log_変更後"
        Me.selfreg_edit_log_変更後.ReadOnly = True
        Me.selfreg_edit_log_変更後.Width = 150
        '
        'lbl_title
        '
        Me.lbl_title.AutoSize = True
        Me.lbl_title.Font = New System.Drawing.Font("Meiryo UI", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_title.Location = New System.Drawing.Point(11, 9)
        Me.lbl_title.Name = "lbl_title"
        Me.lbl_title.Size = New System.Drawing.Size(333, 26)
        Me.lbl_title.TabIndex = 75
        Me.lbl_title.Text = "セルフレジ精算 集計相殺額一覧"
        '
        'FormHistory
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1224, 711)
        Me.Controls.Add(Me.lbl_title)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.pnl_btns)
        Me.Controls.Add(Me.btn_dummy)
        Me.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "FormHistory"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "セルフレジ 集計相殺額一覧"
        Me.pnl_btns.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btn_dummy As System.Windows.Forms.Button
    Friend WithEvents pnl_btns As Panel
    Friend WithEvents btn_close As Button
    Friend WithEvents DataGridView1 As DataGridView
    Friend WithEvents lbl_title As Label
    Friend WithEvents selfreg_edit_log_id As DataGridViewTextBoxColumn
    Friend WithEvents sales_id As DataGridViewTextBoxColumn
    Friend WithEvents sales_売上年月日 As DataGridViewTextBoxColumn
    Friend WithEvents sales_カルテ番号 As DataGridViewTextBoxColumn
    Friend WithEvents sales_顧客姓名 As DataGridViewTextBoxColumn
    Friend WithEvents sales_ペット名 As DataGridViewTextBoxColumn
    Friend WithEvents selfreg_id As DataGridViewTextBoxColumn
    Friend WithEvents selfreg_伝票番号 As DataGridViewTextBoxColumn
    Friend WithEvents selfreg_edit_log_日時 As DataGridViewTextBoxColumn
    Friend WithEvents selfreg_edit_log_作業者名 As DataGridViewTextBoxColumn
    Friend WithEvents selfreg_edit_log_操作 As DataGridViewTextBoxColumn
    Friend WithEvents selfreg_edit_log_変更前 As DataGridViewTextBoxColumn
    Friend WithEvents selfreg_edit_log_変更後 As DataGridViewTextBoxColumn
End Class
End Namespace
