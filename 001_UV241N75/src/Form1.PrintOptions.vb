Partial Public Class Form1

#Region " PRINTING SUB RTNS and FCNS "

#End Region


    ''' <summary>
    ''' Members of e are resolved at run time, so e must be print-page event args exposing Graphics,
    ''' MarginBounds and HasMorePages. Any other object fails into the Catch below.
    ''' </summary>
    Public Sub Print_Options(ByRef sender As Object, ByRef e As Object)
        Try
            Dim sngTotalPrintedHeight As Single = 0.0
            Dim sngTotalTestedHeight As Single = 0.0

            Dim Current_Print_Line As Integer = 0

            Dim x1 As Single = 10
            Dim Y1 As Single = 50
            Dim pen1 As New Pen(Color.Black, 1)

            e.HasMorePages = False

            ' for this rtn , the crossover point from up in header to data is 50


            sngTotalPrintedHeight = e.MarginBounds.Height / printFont.GetHeight(e.Graphics)

            '*************************************   PRINT TOP STUFF  **********************

            Print_Top_Header_Detail(e, sngTotalTestedHeight, Current_Print_Line, x1, Y1, pen1)

            '------------------------------------------------------------------------------------

            line = Space(1)
            ' Row position is the top offset plus rows times font height. For example, with a
            ' 15-unit font, row 2 sits at 50 + 30 = 80.
            sngTotalTestedHeight = Y1 + (Current_Print_Line * printFont.GetHeight(e.Graphics))

            ' The row counter advances even when the page is skipped, so every row keeps the same
            ' position on printed and unprinted pages.
            what_page_to_print()  ' returns do_i_print_this page

            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, x1, sngTotalTestedHeight, New StringFormat())
            End If
            Current_Print_Line += 1

            '----------------------------------------------------------------------------------


            sngTotalTestedHeight = Y1 + (Current_Print_Line * printFont.GetHeight(e.Graphics))

            what_page_to_print()  ' returns do_i_print_this page

            If do_i_print_this_page = True Then
                ' Each rule runs 775 units from x1, ending at 785.
                e.Graphics.DrawLine(pen1, x1, sngTotalTestedHeight, x1 + 775, sngTotalTestedHeight) 'pen, x1,y1,x2,y2
            End If
            Current_Print_Line += 1

            '----------------------------------------------------------------------------------


            '' end of Top Header, record details from other tables
            Form4.Update_UD_Parm_Items_From_Table()

            sngTotalTestedHeight = Y1 + (Current_Print_Line * printFont.GetHeight(e.Graphics))

            what_page_to_print()  ' returns do_i_print_this page

            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, x1, sngTotalTestedHeight, New StringFormat())
            End If
            ' Advancing by two leaves one blank row.
            Current_Print_Line += 2

            '----------------------------------------------------------------------------------

            line = " "


            sngTotalTestedHeight = Y1 + (Current_Print_Line * printFont.GetHeight(e.Graphics))

            what_page_to_print()  ' returns do_i_print_this page

            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, x1, sngTotalTestedHeight, New StringFormat())
            End If
            Current_Print_Line += 1

            '----------------------------------------------------------------------------------

            ''''''''''' print under top . don't print a heading . Will print details for a CreateReport, leaving a space
            ''''''''''' will then print if multiple fields (addresses). Runs out of room on page 1, print . Break Page header, end of records.
            ''''''''''' This will happen before hand with a CreateReport when there are 2 or more addresses for a main Univers File Rec
            ''''''''''' Note this slows down the printing operation, instead of batch printing, you redefine the page, then print.
            ''''''''''' thus the totals.

            '----------------------------------------------------------------------------------

            e.HasMorePages = False
            ' The title row is placed at fixed row 80, whatever was printed above it.
            Current_Print_Line = 80

            sngTotalTestedHeight = Y1 + (Current_Print_Line * printFont.GetHeight(e.Graphics))

            what_page_to_print()  ' returns do_i_print_this page

            If do_i_print_this_page = True Then
                e.Graphics.DrawLine(pen1, x1, sngTotalTestedHeight, x1 + 775, sngTotalTestedHeight) 'pen, x1,y1,x2,y2
            End If
            Current_Print_Line += 1

            '---------------------------------------------------------------------------------- 
            ul = CInt(Mid(ListBox1.SelectedItem.ToString, 2, 3))
            ''''''''''''''''''''''''''''''''''''''' PAGE TOP END '''''''''''''''''''''''''''''''''''''''''''''''''''

            line = Space(2) & Format(ul, "000") & " " & LSet(rtn.WipeOut(Mid$(univers_index_line(ul), 1, 39)), 39) & Space(75) & "Page " & LSet(Format(print_page_count, "##0"), 3)
            'fixed row and page
            '---------------------------------------------------------------------------------------------------

            sngTotalTestedHeight = Y1 + (Current_Print_Line * printFont.GetHeight(e.Graphics))

            what_page_to_print()  ' returns do_i_print_this page

            If do_i_print_this_page = True Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, x1, sngTotalTestedHeight, New StringFormat())
            End If

            ' Both counters rise once per call. The title shows print_page_count from before this
            ' increment.
            what_page_am_i_on += 1  '##################################################

            '----------------------------------------------------------------------------------
            print_page_count += 1

            ' Only one page is printed per PrintPage event.
            e.HasMorePages = False
        Catch ex As Exception
            ' Failures, including an empty selection, are reported but not rethrown.
            MsgBox("Print_Options rtn failed: " & ex.ToString)
        End Try

    End Sub

End Class
