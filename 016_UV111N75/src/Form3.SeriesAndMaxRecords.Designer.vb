Partial Class Form3
    Inherits System.Windows.Forms.Form

    Friend WithEvents txt_series_card As System.Windows.Forms.TextBox
    Friend WithEvents lbl_max_records As System.Windows.Forms.Label

End Class
