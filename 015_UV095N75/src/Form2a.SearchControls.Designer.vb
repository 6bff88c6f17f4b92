Partial Class Form2a
    Inherits System.Windows.Forms.Form

    Friend WithEvents cb_cn4 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_cn3 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_cn2 As System.Windows.Forms.CheckBox
    Friend WithEvents cb_cn1 As System.Windows.Forms.CheckBox
    Friend WithEvents rb_cn_select As System.Windows.Forms.RadioButton
    Friend WithEvents rb_cn_all As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rb_rw_read_write As System.Windows.Forms.RadioButton
    Friend WithEvents rb_rw_read_only As System.Windows.Forms.RadioButton
    Friend WithEvents lb_srch_card_type1 As System.Windows.Forms.ListBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lb_srch_item_nr1 As System.Windows.Forms.ListBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lb_srch_condition1 As System.Windows.Forms.ListBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lb_srch_relation1 As System.Windows.Forms.ListBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txt_srch_string1 As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lb_srch_line1 As System.Windows.Forms.ListBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents lb_srch_line2 As System.Windows.Forms.ListBox
    Friend WithEvents txt_srch_string2 As System.Windows.Forms.TextBox
    Friend WithEvents lb_srch_relation2 As System.Windows.Forms.ListBox
    Friend WithEvents lb_srch_condition2 As System.Windows.Forms.ListBox
    Friend WithEvents lb_srch_item_nr2 As System.Windows.Forms.ListBox
    Friend WithEvents lb_srch_card_type2 As System.Windows.Forms.ListBox
    Friend WithEvents lb_srch_line3 As System.Windows.Forms.ListBox
    Friend WithEvents txt_srch_string3 As System.Windows.Forms.TextBox
    Friend WithEvents lb_srch_relation3 As System.Windows.Forms.ListBox
    Friend WithEvents lb_srch_condition3 As System.Windows.Forms.ListBox
    Friend WithEvents lb_srch_item_nr3 As System.Windows.Forms.ListBox
    Friend WithEvents lb_srch_card_type3 As System.Windows.Forms.ListBox
    Friend WithEvents lb_srch_line4 As System.Windows.Forms.ListBox
    Friend WithEvents txt_srch_string4 As System.Windows.Forms.TextBox
End Class
