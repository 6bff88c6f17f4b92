Partial Class Form5
    Inherits System.Windows.Forms.Form

End Class
