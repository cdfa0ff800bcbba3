Namespace ALTALIO7quavozoReconcileTool
Partial Class FormMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents btn_dummy As Button
    Friend WithEvents cbbx_payment_type As ComboBox
    Friend WithEvents tbx_settlement_type As TextBox
    Friend WithEvents lbl_cust_name As Label
    Friend WithEvents lbl_pet_name As Label
    Friend WithEvents tbx_settlement_type_disable As TextBox
    Friend WithEvents btn_close As Button
    Friend WithEvents Panel2 As Panel
    Friend WithEvents pnl_Release As Panel
    Friend WithEvents tbx_unique_no As TextBox
    Friend WithEvents Label13 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents Label23 As Label
    Friend WithEvents Label21 As Label
    Friend WithEvents Label22 As Label
    Friend WithEvents Label20 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents Label18 As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents lbl_karte_no As Label
    Friend WithEvents lbl_sales_date As Label
    Friend WithEvents tbx_create_datetime As Label
    Friend WithEvents lbl_selefreg_amount As Label
    Friend WithEvents gbx_pay_settle_type As GroupBox
    Friend WithEvents lbl_sales_id As Label
    Friend WithEvents Label25 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label26 As Label
    Friend WithEvents Label27 As Label
    Friend WithEvents buttonPanel As Panel
    Friend WithEvents btn_pay_off_dta_add As Button
    Friend WithEvents btn_pay_off_dta_edit As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents lbl_editor As Label
    Friend WithEvents btn_confirm As Button
    Friend WithEvents btn_history As Button
    Friend WithEvents lbl_paste As Label
    Friend WithEvents Label1 As Label
End Class
End Namespace
