' Print-menu routines for the form: a shared page header plus the print button handlers. Each
' button stores a one-letter code in which_to_print ("d", "s", "c" or "f") and then calls
' Process_Print_Button, so the code is set before that call runs. BeginPrint rewinds every card,
' item, segment, level and page counter at the start of each print run. Print_Top_Header draws on
' the Graphics object handed in, tracking the vertical position through its ByRef count and yPos
' arguments.
#Region " Option Statements "

Option Explicit On 

#End Region

#Region " Imports "

Imports System.Drawing.Printing

#End Region

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


#Region " Print Rtns "

    Public Sub Print_Top_Header(ByRef e As Object, ByRef yPos As Object, ByRef count As Object, ByRef leftMargin As Object, ByRef topMargin As Object, ByRef blackPen As Object)

        Try

            line = Space(30) & "X Y Z   U N I V E R S   S Y S T E M (c) 1986-" & rtn.end_copyright_year & Space(8) & "Ver " & rtn.z_rpt_version
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            ' Rows are drawn only when what_page_to_print sets do_i_print_this_page. The count
            ' still advances either way, so rows on skipped pages keep their spacing.
            Call what_page_to_print()
            If do_i_print_this_page = True Then                                           'only print it if == true
                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 1

            line = DateString & Space(41) & univers_user_name & Space(42) & TimeString
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            Call what_page_to_print()
            If do_i_print_this_page = True Then                                           'only print it if == true
                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 1

            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            Call what_page_to_print()
            If do_i_print_this_page = True Then                                           'only print it if == true
                ' The rule runs 775 units to the right of the left margin.
                e.Graphics.DrawLine(blackPen, leftMargin, yPos, leftMargin + 775, yPos)
            End If
            count = count + 1

        Catch ex As Exception
            ' Errors are shown in a message box and not rethrown, so the caller continues with
            ' count advanced only by the rows already done.
            MsgBox("Print_Top_Header rtn failed: " & ex.ToString)
        End Try

    End Sub


    ''' <summary>
    ''' Each print run, the preview's own Print button included, starts at the first card, segment
    ''' and page.
    ''' </summary>
    Private Sub PrintDocument1_BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs) Handles PrintDocument1.BeginPrint
        print_nf_card = 0
        print_nf_item = 0
        print_nl_segment = 0
        print_nl_level = 0
        print_page_count = 1
        what_page_am_i_on = 1
    End Sub

    Private Sub Button_Print_Detail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Print_Detail.Click

        Try

            which_to_print = "d"

            ' Only the card and item cursors are rewound here, before the detail print starts.
            print_nf_card = 0
            print_nf_item = 0

            Call Process_Print_Button()

        Catch ex As Exception
            MsgBox("Button_Print_Detail_Click rtn failed: " & ex.ToString)
        End Try

    End Sub


    Private Sub Button_Print_Summary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Print_Summary.Click

        Try

            ' Unlike the detail and categorical buttons, no cursors are reset here before the
            ' call.
            which_to_print = "s"

            Call Process_Print_Button()

        Catch ex As Exception
            MsgBox("Button_Print_Summary_Click rtn failed: " & ex.ToString)
        End Try

    End Sub


    Private Sub Button_Print_Categoricals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Print_Categoricals.Click

        Try

            which_to_print = "c"

            ' Only the segment and level cursors are rewound here for the categorical print.
            print_nl_segment = 0
            print_nl_level = 0

            Call Process_Print_Button()

        Catch ex As Exception
            MsgBox("Button_Print_Categoricals_Click rtn failed: " & ex.ToString)
        End Try

    End Sub


    Private Sub Button_Print_Formats_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Print_Formats.Click

        Try

            which_to_print = "f"

            Call Process_Print_Button()

        Catch ex As Exception
            MsgBox("Button_Print_Formats_Click rtn failed: " & ex.ToString)
        End Try

    End Sub


    Private Sub Button_Print_Exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Print_Exit.Click

        Try

            ' Leaves the print menu by handing control to Enable_For_Maintenance.
            Call Enable_For_Maintenance()

        Catch ex As Exception
            MsgBox("Button_Print_Exit_Click rtn failed: " & ex.ToString)
        End Try

    End Sub

#End Region

#Region " Print Vars "

#End Region

End Class
