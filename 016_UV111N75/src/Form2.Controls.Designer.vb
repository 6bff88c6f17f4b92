Partial Class Form2
    Inherits System.Windows.Forms.Form

    Friend WithEvents txt_range_high As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txt_heading1 As System.Windows.Forms.TextBox
    Friend WithEvents txt_heading2 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Button_Info As System.Windows.Forms.Button
    Friend WithEvents cbo_srch_item_nr1 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_card_type1 As System.Windows.Forms.ComboBox
    Friend WithEvents num_qd_x As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents num_qd_y As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Button_Add As System.Windows.Forms.Button
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Button_Drop As System.Windows.Forms.Button
End Class
