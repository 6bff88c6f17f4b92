Imports System.Drawing.Printing
Partial Public Class Form4x
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

End Class
