' Asks the user to confirm quitting Valgen processing and, only on Yes, runs the two quit
' routines; any exception is reported in a message box.
Option Strict Off
Option Explicit On

Partial Public Class Form3x
    Inherits Form


    Public Sub Quit_Valgen()

        Try

            Dim Rspns As MsgBoxResult
            Rspns = MsgBox("Do you wish to Quit Valgen Processing?", MsgBoxStyle.YesNo, "Quit Valgen")
            ' Answering No skips both calls; on Yes, Cmd_Quit runs before Process_Quit_Commands.
            If Rspns = MsgBoxResult.Yes Then
                Cmd_Quit()
                Process_Quit_Commands()
            End If

        Catch excp As Exception
            MsgBox("Quit_Valgen rtn failed: " & excp.ToString)
        End Try

    End Sub

End Class
