' Two string helpers for the form. Prep_Size right-aligns a value to a fixed width. Prep_Format
' turns a display pattern into a zero-filled numeric format with a single dollar sign. Each shows
' any exception in a message box and returns "err".
Imports UniversRtns

Partial Public Class Form5
    Inherits System.Windows.Forms.Form

    Function Prep_Size(ByVal temp_field, ByVal temp_size)

        Dim temp_len As Integer, temp_amt As Integer, temp_str As String

        Try

            temp_len = Len(temp_field)
            If temp_len = temp_size Then Return temp_field
            ' If the value is longer than temp_size, temp_amt is negative, Space throws, and the
            ' caller gets "err". Example: "42" at size 5 becomes "   42".
            temp_amt = temp_size - temp_len
            temp_str = Space(temp_amt) & temp_field
            Return temp_str

        Catch ex As Exception

            MsgBox("Prep_Size rtn failed: " & ex.ToString)
            Return "err"

        End Try

    End Function

    Function Prep_Format(ByVal print_which_format)

        Dim cntr As Integer

        Try

            print_which_format = RTrim(print_which_format)
            If InStr(print_which_format, ".") > 0 Then

                cntr = Len(print_which_format)
                Do
                    If Mid(print_which_format, cntr, 1) = "." Then
                        If cntr > 1 Then
                            Mid(print_which_format, cntr - 1, 2) = "0."
                        End If
                        Exit Do
                    End If
                    Mid(print_which_format, cntr, 1) = "0"
                    cntr = cntr - 1
                Loop

            Else

                ' Without a dot, only the last character becomes "0", so "###" gives "##0". An
                ' empty pattern throws here.
                Mid(print_which_format, Len(print_which_format), 1) = "0"

            End If

            Dim dllim_count As Integer = 0
            ' Keeps the first "$" and turns later ones into "#", so "$$#,##0.00" becomes
            ' "$##,##0.00".
            For cntr = 1 To Len(print_which_format)
                If Mid(print_which_format, cntr, 1) = "$" Then
                    dllim_count = dllim_count + 1
                    If dllim_count > 1 Then
                        Mid(print_which_format, cntr, 1) = "#"
                    End If
                End If
            Next

            Return print_which_format

        Catch ex As Exception

            MsgBox("Prep_Format rtn failed: " & ex.ToString)
            Return "err"

        End Try

    End Function

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click

        Try

        Catch ex As Exception

            MsgBox("Button1_Click rtn failed: " & ex.ToString)

        End Try

    End Sub

End Class
