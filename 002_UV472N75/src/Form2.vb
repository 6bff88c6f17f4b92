' A progress window placed at a fixed screen point when loaded. It closes as soon as it loses
' focus, or when activated while its progress bar still reads zero.
Option Strict Off
Option Explicit On 

Imports System.Drawing.Printing
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    Private Sub Form2_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        If Me.ProgressBar1.Value = 0 Then Me.Close()

    End Sub

    Private Sub Form2_Deactivate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate

        Me.Close()

    End Sub

    Private Sub Form2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.SetDesktopLocation(425, 480)

    End Sub

End Class
