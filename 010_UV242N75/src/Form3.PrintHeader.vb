Partial Public Class Form3
    Inherits System.Windows.Forms.Form

    Sub what_page_to_print()
        ' if number of pages in report is more than a page, make sure that the "from page" and "to pages" are 
        ' inclusive in the printing specs.  if not, report won't print.

        Try
            ' Reset on every call so a skip from an earlier line does not carry over.
            do_i_print_this_page = True   '  initialize do_i_print_this_page to true so will print this page
            ' A FromPage of 0 means no range was chosen, so every page prints. Otherwise the range
            ' is inclusive at both ends.
            If PrintDialog1.PrinterSettings.FromPage = 0 Then

                'new logic 20150821 cr 1422   also UV242N33, UV242N35, UV242N60, UV242N75, UV242N77
            ElseIf PrintDialog1.PrinterSettings.FromPage <= what_page_am_i_on AndAlso PrintDialog1.PrinterSettings.ToPage >= what_page_am_i_on Then
            Else
                do_i_print_this_page = False  ' have a "from page" and a "to page" only want to print selected page
            End If
        Catch ex As Exception
            MsgBox("what_page_to_print rtn failed: {0} " & ex.ToString & " ABORTING")
        End Try
    End Sub

    ''' <summary>
    ''' Parameters are ByRef so the caller sees the advanced count and last yPos. The printFont
    ''' field must already be set.
    ''' </summary>
    Public Sub Print_Top_Header_Detail(ByRef e, ByRef yPos, ByRef count, ByRef leftMargin, ByRef topMargin, ByRef blackPen)
        Try
            ' Device 4 uses the wider layout throughout: 140 columns and a 1375 rule, against 100
            ' and 775.
            If Form4.ud_parm_output_device = 4 Then
                line = Strings.Space(45) & "X Y Z   U N I V E R S   S Y S T E M (c) 1986-" & Form1.rtn.end_copyright_year & Strings.Space(8) & "Ver " & Form1.rtn.z_rpt_version
            Else
                line = Strings.Space(20) & "X Y Z   U N I V E R S   S Y S T E M (c) 1986-" & Form1.rtn.end_copyright_year & Strings.Space(8) & "Ver " & Form1.rtn.z_rpt_version
            End If
            ' Each line's Y is topMargin plus count line heights. For example, a margin of 100,
            ' count 2 and a height of 15 give 130.
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New System.Drawing.StringFormat)
            End If
            ' Count advances even when the page is skipped, so every page keeps the same line
            ' positions.
            count = count + 1

            Dim name_to_print As String
            name_to_print = RTrim(Form1.rtn.z_user_name) & "  COMPARABLE SALES ANALYSIS REPORT"
            Dim page_column As Integer
            If Form4.ud_parm_output_device = 4 Then
                ' Integer conversion rounds half to even. A 41-character name gives 99 / 2 = 49.5,
                ' which becomes 50 spaces. A name longer than the width gives a negative count,
                ' and Space then throws.
                page_column = (140 - Len(name_to_print)) / 2 'center page header line   
            Else
                page_column = (100 - Len(name_to_print)) / 2
            End If
            line = DateString() & Strings.Space(page_column) & name_to_print & Strings.Space(page_column) & TimeString()
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, leftMargin, yPos, New System.Drawing.StringFormat)
            End If
            count = count + 1


            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page = True Then


                If Form4.ud_parm_output_device = 4 Then
                    e.Graphics.DrawLine(blackPen, leftMargin, yPos, leftMargin + 1375, yPos)
                Else
                    e.Graphics.DrawLine(blackPen, leftMargin, yPos, leftMargin + 775, yPos)
                End If

            End If
            count = count + 1
        Catch ex As Exception
            MsgBox("Print_Top_Header_Detail rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub Button_Pause_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button_Pause.MouseDown
        'add  20150801 - added this and set a bool up so that when i press on the pause button,
        'and the report is preview I will not print any pages it is the only way that you can control this option.

        Try
            If e.Button = Windows.Forms.MouseButtons.Right Then
                ' Set before Process_Button_Pause runs. Only the right button marks a preview.
                doing_preview = True
                Call Process_Button_Pause()
            End If

        Catch ex As Exception
            MsgBox("Button_Pause_MouseDown rtn failed: " & ex.ToString)
        End Try
    End Sub


End Class
