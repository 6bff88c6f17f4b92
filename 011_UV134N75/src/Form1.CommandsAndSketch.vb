' Turns parsed report command lines into text appended to the shared `line` buffer, and draws
' outline sketches on the print page. Each Cmd_ routine reads fixed columns of
' current_command_line and looks up field layout in the nf_pos, nf_size, nf_type and nf_name
' tables. Cmd_Sketch places a frame after the current text and gathers vector text from a data
' card. It then runs Calculate_Scale, a pass that draws nothing and only measures the extent,
' before Parse_Sketch_Vectors walks the same tokens again and draws through Put_E_Graphics. Both
' passes share coord_x/coord_y, sketch_line and the prev_sketch_* fields, so each pass resets them
' first. Any exception shows a message and ends the run through Quit_Valgen.
Option Explicit On

Imports System
Imports Microsoft.Win32

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub Cmd_Addition()
        Try
            ' With no data on the third card there is nothing to look up, so the command adds
            ' nothing to the line.
            If rtn.DBuf(3) = Nothing Then Exit Sub

            Dim addition_item As String, addition_part As Integer

            Dim testx As Integer

            '-- must first come up with addition_item and addition_part

            testx = CInt(Mid$(current_command_line, 12, 2))

            If testx < 1 Or testx > 15 Then
                MsgBox("Invalid Addition Line.  Must be between 1 and 15 inclusive." _
                       & Chr(13) _
                       & "Line # " & rtn.Convert_String_to_Integer(Mid$(current_command_line, 1, 2)).ToString _
                       & ". Addition Data = " & Mid$(current_command_line, 8) _
                       & Chr(13) _
                       & "Line Skipped.")
                Exit Sub
            End If

            ' Column 14 picks which part of the addition item is wanted.
            addition_part = CInt(Mid$(current_command_line, 14, 1))
            addition_item = Mid$(rtn.DBuf(3), nf_pos(2, 86 + testx), nf_size(2, 86 + testx))

            ' Parts 1-4 are successive code slices, each uda_addition_code_lgth long. With a
            ' length of 3, part 3 takes characters 7-9. Parts 5 and 6 are fixed user and
            ' calculation areas.
            Select Case addition_part
                Case 1
                    Find_Addition_Data(Mid$(addition_item, 1, uda_addition_code_lgth))
                Case 2
                    Find_Addition_Data(Mid$(addition_item, 1 + uda_addition_code_lgth, uda_addition_code_lgth))
                Case 3
                    Find_Addition_Data(Mid$(addition_item, 1 + uda_addition_code_lgth * 2, uda_addition_code_lgth))
                Case 4
                    Find_Addition_Data(Mid$(addition_item, 1 + uda_addition_code_lgth * 3, uda_addition_code_lgth))
                Case 5
                    found_addition_info = Mid$(addition_item, uda_user_area_start, uda_user_area_lgth)
                Case 6
                    found_addition_info = Mid$(addition_item, uda_calc_area_start, uda_calc_area_lgth)
                Case Else
                    found_addition_info = "Unknown Part"
            End Select

            ' For parts 1-4, the text appended is whatever found_addition_info holds after
            ' Find_Addition_Data returns.
            line += found_addition_info

        Catch ex As Exception
            ' Any failure here, including a bad number in the command columns, ends the whole run
            ' rather than skipping the line.
            MsgBox("Cmd_Addition rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub

    Public Sub Cmd_Constant()
        Try
            ' Everything from column 8 on is literal text, and trailing blanks are trimmed before
            ' it is appended.
            line += RTrim(rtn.WipeOut(Mid$(current_command_line, 8)))

        Catch ex As Exception
            MsgBox("Cmd_Constant rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try

    End Sub

    Public Sub Cmd_Data()
        Try
            ' Card is in columns 15-16, item in 23-25 and format from column 27. Both numbers are
            ' 1-based, which is why the nf tables are indexed with -1.
            which_card = CInt(Mid$(current_command_line, 15, 2))
            which_item = CInt(Mid$(current_command_line, 23, 3))
            which_format = Mid$(current_command_line, 27)
            which_format = RTrim(rtn.WipeOut(which_format))

            ' Fields of type 1 keep their format unchanged. Type 5 fields keep the literal formats
            ' CN and CV as they are. Every other case goes through Prep_Format.
            If nf_type(which_card - 1, which_item - 1) <> 1 Then 'no chars
                If nf_type(which_card - 1, which_item - 1) = 5 Then 'alpha
                    Select Case which_format
                        Case Is = "CN"
                        Case Is = "CV"
                        Case Else
                            which_format = Prep_Format(which_format)
                    End Select
                Else
                    which_format = Prep_Format(which_format)
                End If
            End If

            ' Print_Data leaves its formatted result in print_data_field, which is read below.
            Print_Data()

            ' An R format with another command on the same row keeps only the rightmost
            ' next_command_col - command_col + 1 characters, so the field cannot run into the next
            ' column. With columns 10 and 18 it keeps 9 characters, and Strings.Right returns a
            ' shorter field whole.
            If Mid$(which_format, 1, 1).ToUpper = "R" Then
                If command_row = next_command_row Then
                    Dim spaces As Integer = next_command_col - command_col + 1
                    line += Strings.Right(print_data_field, spaces)
                Else
                    line += print_data_field
                End If
            Else
                line += print_data_field
            End If

        Catch ex As Exception
            MsgBox("Cmd_Data rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub

    Public Sub Cmd_Eject()
        Try
            ' Only raises the flag; the eject itself is carried out by whatever code reads
            ' processing_eject_command.
            processing_eject_command = True

        Catch ex As Exception
            MsgBox("Cmd_Eject rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub

    Public Sub Cmd_Field_Name()
        Try
            which_card = CInt(Mid$(current_command_line, 15, 2))
            which_item = CInt(Mid$(current_command_line, 23, 3))
            ' Appends the field's name rather than its data, using the same card and item columns
            ' as Cmd_Data.
            line += nf_name(which_card - 1, which_item - 1)

        Catch ex As Exception
            MsgBox("Cmd_Field_Name rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub

    Public Sub Cmd_Addition_Name()
        Try

        Catch ex As Exception
            MsgBox("Cmd_Addition_Name rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub

    Public Sub Cmd_Sketch(ByRef sender As Object, ByRef e As Object)
        Try
            ' The frame starts one character past the current text. The character count is turned
            ' into page units by dividing by characters per inch and multiplying by 100, so 20
            ' characters at 10 cpi gives leftMargin + 210.
            sketch_x = leftMargin + CInt((Len(line) + 1) / ud_opt_cpi * 100)
            ' Vertically, the frame sits on the current print row: count rows of font_height below
            ' topMargin.
            sketch_y = topMargin + count * font_height

            ' Width and height options are scaled by 100 the same way, so 2.5 becomes 250.
            sketch_width = CInt(ud_opt_sketch_width * 100)
            sketch_height = CInt(ud_opt_sketch_height * 100)

            ' The frame is only drawn when what_page_to_print sets do_i_print_this_page. The
            ' vector parsing below still runs either way.
            what_page_to_print()

            If do_i_print_this_page = True Then
                e.Graphics.DrawRectangle(sketch_blackPen, sketch_x, sketch_y, sketch_width, sketch_height)
            End If

            ' Clears the vector buffer and the 100 line slots so nothing carries over from an
            ' earlier sketch.
            sketch_vectors = Nothing
            For i As Integer = 0 To 99
                sketch_lines_x1(i) = 0
                sketch_lines_y1(i) = 0
                sketch_lines_x2(i) = 0
                sketch_lines_y2(i) = 0
            Next

            Dim tmp_text As String

            ' Concatenates ud_opt_sketch_lines consecutive items, starting at ud_opt_sketch_item,
            ' into one vector string. With item 5 and 3 lines, item indexes 4, 5 and 6 are read.
            ' An empty card exits after the frame is drawn, without scaling or drawing.
            For i As Integer = 1 To ud_opt_sketch_lines
                If rtn.DBuf(ud_opt_sketch_card) = Nothing Then Exit Sub

                tmp_text = Mid$(rtn.DBuf(ud_opt_sketch_card), _
                                nf_pos(ud_opt_sketch_card - 1, ud_opt_sketch_item - 1 + i - 1), _
                                nf_size(ud_opt_sketch_card - 1, ud_opt_sketch_item - 1 + i - 1))
                sketch_vectors += RTrim(rtn.WipeOut(tmp_text))
            Next

            ' Must run before the origin math below, because it sets low_x, low_y, coord_width,
            ' coord_height and sketch_scale.
            Calculate_Scale()

            ' The drawing is centred by splitting the unused width equally. With width 300,
            ' coord_width 20 and scale 0.14, the drawing is 280 wide and the margin is 10. When
            ' low_x is -5, the origin moves right by 0.25 * 280 = 70, giving start_x = sketch_x +
            ' 80. With low_x 0 both branches give the same value.
            If low_x = 0 Then
                sketch_margin_adj_x = (sketch_width - coord_width * sketch_scale * 100) / 2
                start_x = sketch_x + sketch_margin_adj_x
            Else
                low_x_ratio = low_x * -1 / coord_width
                sketch_margin_adj_x = (sketch_width - coord_width * sketch_scale * 100) / 2
                start_x = sketch_x + sketch_margin_adj_x + low_x_ratio * (coord_width * sketch_scale) * 100
            End If

            ' Page y grows downward, so the origin starts at the bottom of the frame less the
            ' margin. It then moves up by the fraction of the height that lies below zero.
            If low_y = 0 Then
                sketch_margin_adj_y = (sketch_height - coord_height * sketch_scale * 100) / 2
                start_y = sketch_y + sketch_height - sketch_margin_adj_y
            Else ' low coord is negative
                low_y_ratio = low_y * -1 / coord_height
                sketch_margin_adj_y = (sketch_height - coord_height * sketch_scale * 100) / 2
                start_y = sketch_y + sketch_height - sketch_margin_adj_y - low_y_ratio * (coord_height * sketch_scale) * 100
            End If

            Parse_Sketch_Vectors(sender, e)

        Catch ex As Exception
            MsgBox("Cmd_Sketch rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub

    ''' <summary>
    ''' Dry pass over the vectors that tracks a running coordinate and records its bounds. Nothing
    ''' is drawn; the bounds decide the scale.
    ''' </summary>
    Public Sub Calculate_Scale()
        Try
            prev_sketch_direction = Nothing
            prev_sketch_line = 0

            sketch_line = 0

            Dim end_parsing As Boolean = False
            Dim j As Integer

            Dim prev_point As String
            Dim start_point, end_point As Integer
            start_point = 1
            end_point = Len(sketch_vectors)

            coord_x = 0
            coord_y = 0

            hi_x = 0
            hi_y = 0
            low_x = 0
            low_y = 0

            ' Each token is a letter followed by digits. The inner loop collects characters until
            ' the next one compares above "9". "R10U5" splits into "R10" and "U5". When the loop
            ' runs to the end of the string, j ends at end_point + 1, so start_point passes
            ' end_point.
            While end_parsing = False
                prev_point = Nothing

                For j = start_point To end_point
                    prev_point += Mid$(sketch_vectors, j, 1)
                    If Mid$(sketch_vectors, j + 1, 1) > "9" Then
                        Exit For
                    End If
                Next
                start_point = j + 1

                ' A bare letter carries a length of 0.
                If Len(prev_point) > 1 Then
                    sketch_line = CInt(Mid$(prev_point, 2))
                Else
                    sketch_line = 0
                End If

                ' A resets to the origin. C, H and N do not move the coordinate in this pass.
                ' R/L/U/D move it by the token's number in sketch units, with up as positive y.
                Select Case Mid$(prev_point, 1, 1).ToUpper
                    Case Is = "A"
                        coord_x = 0
                        coord_y = 0
                    Case Is = "C"
                    Case Is = "D"
                        coord_y -= sketch_line
                    Case Is = "H"
                    Case Is = "L"
                        coord_x -= sketch_line
                    Case Is = "N"
                    Case Is = "R"
                        coord_x += sketch_line
                    Case Is = "U"
                        coord_y += sketch_line

                    ' X completes a rectangle whose first side is the previous leg and whose other
                    ' side is X's number. After "U5X10" starting at (0,0), it visits (10,5) and
                    ' then (10,0), and ends at (0,0), where the U leg began. Each corner is
                    ' checked so the rectangle counts toward the bounds.
                    Case Is = "X"
                        Select Case prev_sketch_direction
                            Case "U"
                                coord_x += sketch_line
                                Check_Hi_Lo_Coord()

                                coord_y -= prev_sketch_line
                                Check_Hi_Lo_Coord()

                                coord_x -= sketch_line
                            Case "R"
                                coord_y -= sketch_line
                                Check_Hi_Lo_Coord()

                                coord_x -= prev_sketch_line
                                Check_Hi_Lo_Coord()

                                coord_y += sketch_line
                            Case "D"
                                coord_x -= sketch_line
                                Check_Hi_Lo_Coord()

                                coord_y += prev_sketch_line
                                Check_Hi_Lo_Coord()

                                coord_x += sketch_line
                            Case "L"
                                coord_y += sketch_line
                                Check_Hi_Lo_Coord()

                                coord_x += prev_sketch_line
                                Check_Hi_Lo_Coord()

                                coord_y -= sketch_line
                        End Select
                End Select

                ' Bounds are checked after every token, so each end point of the path is included.
                Check_Hi_Lo_Coord()

                ' The last token ends the loop before the prev_ fields are updated.
                If start_point > end_point Then Exit While

                prev_sketch_line = sketch_line
                prev_sketch_direction = Mid$(prev_point, 1, 1).ToUpper
            End While

            ' Because hi stays at or above 0 and low at or below 0, the extent always includes the
            ' origin. hi_x 15 and low_x -5 give a width of 20.
            coord_width = hi_x + low_x * -1
            coord_height = hi_y + low_y * -1

            ' Each axis gets the scale that fits the frame minus sketch_margin, and the smaller
            ' one is kept so both fit. Width 300, margin 20 and coord_width 20 give 14. Height 200
            ' and coord_height 10 give 18. The scale is then 0.14 after dividing by 100.
            scale_x = (sketch_width - sketch_margin) / coord_width
            scale_y = (sketch_height - sketch_margin) / coord_height

            If scale_x < scale_y Then
                sketch_scale = scale_x / 100
            Else
                sketch_scale = scale_y / 100
            End If

        Catch ex As Exception
            MsgBox("Calculate_Scale rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub

    ''' <summary>
    ''' Widens the recorded bounds to include the current coordinate. Since the bounds start at 0,
    ''' low_x/low_y never rise above 0 and hi_x/hi_y never fall below it.
    ''' </summary>
    Public Sub Check_Hi_Lo_Coord()
        Try
            If coord_x < 0 Then
                If coord_x < low_x Then low_x = coord_x
            End If

            If coord_x > 0 Then
                If coord_x > hi_x Then hi_x = coord_x
            End If

            If coord_y < 0 Then
                If coord_y < low_y Then low_y = coord_y
            End If

            If coord_y > 0 Then
                If coord_y > hi_y Then hi_y = coord_y
            End If

        Catch ex As Exception
            MsgBox("Check_Hi_Lo_Coord rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub

    ''' <summary>
    ''' Drawing pass over the same tokens. Each move sets the end point current_x2/current_y2 from
    ''' current_x1/current_y1 using sketch_scale * 100, then calls Put_E_Graphics with the pen
    ''' currently chosen.
    ''' </summary>
    Public Sub Parse_Sketch_Vectors(ByRef sender As Object, ByRef e As Object)
        Try
            ' Movement starts with the clear pen, so moves before a C token do not leave a visible
            ' line.
            current_pen = sketch_clearPen

            prev_sketch_direction = Nothing
            prev_sketch_line = 0

            sketch_line = 0

            Dim end_parsing As Boolean = False
            Dim j As Integer

            Dim prev_point As String
            Dim skip_adding_graphics As Boolean
            Dim start_point, end_point As Integer
            start_point = 1
            end_point = Len(sketch_vectors)

            ' These bounds stay 0 until a C token seeds them, and A and the final check use that
            ' to decide whether an area name is due.
            graph_hi_x = 0
            graph_low_x = 0
            graph_hi_y = 0
            graph_low_y = 0

            print_no_dimension = False

            While end_parsing = False
                prev_point = Nothing
                skip_adding_graphics = False

                For j = start_point To end_point
                    prev_point += Mid$(sketch_vectors, j, 1)
                    If Mid$(sketch_vectors, j + 1, 1) > "9" Then
                        Exit For
                    End If
                Next
                start_point = j + 1

                If Len(prev_point) > 1 Then
                    sketch_line = CInt(Mid$(prev_point, 2))
                Else
                    sketch_line = 0
                End If

                ' While an angle is being drawn, this counts tokens since the V token for
                ' Check_Angle_Plot.
                If doing_sketch_angle = True Then cycle_sketch_angle += 1

                Select Case Mid$(prev_point, 1, 1).ToUpper
                    Case Is = "A"
                        ' A new area first outputs the name of the previous area if one was
                        ' started. It then returns to the origin with the clear pen and takes its
                        ' name from area_name at the token's number.
                        If graph_hi_x = 0 Then
                        Else
                            Put_E_Graphics_Name(sender, e)
                        End If

                        doing_sketch_angle = False

                        current_x1 = start_x
                        current_y1 = start_y
                        current_x2 = start_x
                        current_y2 = start_y

                        current_pen = sketch_clearPen

                        coord_x = 0
                        coord_y = 0

                        current_area = area_name(sketch_line)

                    ' C switches to the black pen and records the commence point. It resets the
                    ' coordinate so later offsets are measured from that point, which F uses to
                    ' close back to it.
                    Case Is = "C"
                        current_pen = sketch_blackPen
                        skip_adding_graphics = True

                        commence_x = current_x1
                        commence_y = current_y1

                        graph_hi_x = commence_x
                        graph_low_x = commence_x
                        graph_hi_y = commence_y
                        graph_low_y = commence_y

                        coord_x = 0
                        coord_y = 0

                    Case Is = "D"
                        current_x2 = current_x1
                        ' Page y grows downward, so D adds to y while its coordinate goes
                        ' negative.
                        current_y2 = current_y1 + sketch_line * sketch_scale * 100

                        coord_y -= sketch_line

                    ' F closes the shape back to the commence point in two straight legs. The
                    ' first leg crosses the direction of the previous leg and is drawn here; the
                    ' second is drawn by the common call at the end. After a D leg with coord (4,
                    ' -3), it draws 4 left and then 3 up. F does not update coord_x/coord_y.
                    Case Is = "F"
                        If prev_sketch_direction = "U" Or prev_sketch_direction = "D" Then
                            If coord_x > 0 Then ' draw to LEFT
                                sketch_line = coord_x
                                current_x2 = current_x1 - sketch_line * sketch_scale * 100
                                current_y2 = current_y1
                                Put_E_Graphics(sender, e)
                            Else
                                sketch_line = coord_x * -1 ' draw RIGHT
                                current_x2 = current_x1 + sketch_line * sketch_scale * 100
                                current_y2 = current_y1
                                Put_E_Graphics(sender, e)
                            End If

                            If coord_y > 0 Then ' draw to BOTTOM
                                sketch_line = coord_y
                                current_x2 = current_x1
                                current_y2 = current_y1 + sketch_line * sketch_scale * 100
                            Else
                                sketch_line = coord_y * -1 ' draw TOP
                                current_x2 = current_x1
                                current_y2 = current_y1 - sketch_line * sketch_scale * 100
                            End If

                        Else ' drawing horizontal
                            If coord_y > 0 Then ' draw to BOTTOM
                                sketch_line = coord_y
                                current_x2 = current_x1
                                current_y2 = current_y1 + sketch_line * sketch_scale * 100
                                Put_E_Graphics(sender, e)
                            Else ' draw TOP
                                sketch_line = coord_y * -1
                                current_x2 = current_x1
                                current_y2 = current_y1 - sketch_line * sketch_scale * 100
                                Put_E_Graphics(sender, e)
                            End If

                            If coord_x > 0 Then ' draw to LEFT
                                sketch_line = coord_x
                                current_x2 = current_x1 - sketch_line * sketch_scale * 100
                                current_y2 = current_y1
                            Else
                                sketch_line = coord_x * -1 ' draw RIGHT
                                current_x2 = current_x1 + sketch_line * sketch_scale * 100
                                current_y2 = current_y1
                            End If
                        End If

                    ' H and N are ignored here, so they neither draw nor move.
                    Case Is = "H"
                        skip_adding_graphics = True

                    Case Is = "L"
                        current_x2 = current_x1 - sketch_line * sketch_scale * 100
                        current_y2 = current_y1

                        coord_x -= sketch_line

                    Case Is = "N"
                        skip_adding_graphics = True

                    Case Is = "R"
                        current_x2 = current_x1 + sketch_line * sketch_scale * 100
                        current_y2 = current_y1

                        coord_x += sketch_line

                    Case Is = "U"
                        current_x2 = current_x1
                        current_y2 = current_y1 - sketch_line * sketch_scale * 100

                        coord_y += sketch_line

                    Case Is = "V"
                        ' V enters angle mode with the clear pen and remembers the current point
                        ' as the anchor for Check_Angle_Plot.
                        doing_sketch_angle = True
                        current_pen = sketch_clearPen

                        cycle_sketch_angle = 0
                        sketch_angle_x = current_x1
                        sketch_angle_y = current_y1

                    Case Is = "X"
                        ' Draws the same rectangle traced in Calculate_Scale. The corner after the
                        ' first side is saved in corner_x/corner_y. The two later sides are marked
                        ' with print_no_dimension, and the last side is drawn by the common call
                        ' below.
                        Select Case prev_sketch_direction
                            Case "U"
                                current_x2 = current_x1 + sketch_line * sketch_scale * 100
                                current_y2 = current_y1
                                coord_x += sketch_line

                                Put_E_Graphics(sender, e)

                                corner_x = current_x2
                                corner_y = current_y2

                                current_x2 = current_x1
                                current_y2 = current_y1 + prev_sketch_line * sketch_scale * 100
                                coord_y -= prev_sketch_line
                                print_no_dimension = True

                                Put_E_Graphics(sender, e)

                                current_x2 = current_x1 - sketch_line * sketch_scale * 100
                                coord_x -= sketch_line
                                current_y2 = current_y1
                                print_no_dimension = True
                            Case "R"
                                current_x2 = current_x1
                                current_y2 = current_y1 + sketch_line * sketch_scale * 100
                                coord_y -= sketch_line

                                Put_E_Graphics(sender, e)

                                corner_x = current_x2
                                corner_y = current_y2

                                current_x2 = current_x1 - prev_sketch_line * sketch_scale * 100
                                current_y2 = current_y1
                                coord_x -= prev_sketch_line
                                print_no_dimension = True

                                Put_E_Graphics(sender, e)

                                current_x2 = current_x1
                                current_y2 = current_y1 - sketch_line * sketch_scale * 100
                                coord_y += sketch_line
                                print_no_dimension = True
                            Case "D"
                                current_x2 = current_x1 - sketch_line * sketch_scale * 100
                                current_y2 = current_y1
                                coord_x -= sketch_line

                                Put_E_Graphics(sender, e)

                                corner_x = current_x2
                                corner_y = current_y2

                                current_x2 = current_x1
                                current_y2 = current_y1 - prev_sketch_line * sketch_scale * 100
                                coord_y += prev_sketch_line
                                print_no_dimension = True

                                Put_E_Graphics(sender, e)

                                current_x2 = current_x1 + sketch_line * sketch_scale * 100
                                current_y2 = current_y1
                                coord_x += sketch_line
                                print_no_dimension = True
                            Case "L"
                                current_x2 = current_x1
                                current_y2 = current_y1 - sketch_line * sketch_scale * 100
                                coord_y += sketch_line

                                Put_E_Graphics(sender, e)

                                corner_x = current_x2
                                corner_y = current_y2

                                current_x2 = current_x1 + prev_sketch_line * sketch_scale * 100
                                current_y2 = current_y1
                                coord_x += prev_sketch_line
                                print_no_dimension = True

                                Put_E_Graphics(sender, e)

                                current_x2 = current_x1
                                current_y2 = current_y1 + sketch_line * sketch_scale * 100
                                coord_y -= sketch_line
                                print_no_dimension = True
                        End Select
                End Select

                ' C, H and N only set state. Every other token, including unknown letters, draws
                ' to the end point it set, or to the unchanged point.
                If skip_adding_graphics = True Then
                Else
                    Put_E_Graphics(sender, e)
                End If

                ' Runs after the segment is drawn, so the angle logic sees the updated position
                ' and the token count.
                If doing_sketch_angle = True Then Check_Angle_Plot(sender, e)

                ' The last token exits before becoming the previous direction, matching
                ' Calculate_Scale.
                If start_point > end_point Then Exit While

                prev_sketch_line = sketch_line
                prev_sketch_direction = Mid$(prev_point, 1, 1).ToUpper
            End While

            ' Outputs the name of the last area, which no following A token triggers.
            If graph_hi_x > 0 Then
                Put_E_Graphics_Name(sender, e)
            End If

        Catch ex As Exception
            MsgBox("Parse_Sketch_Vectors rtn failed: " & ex.ToString)
            Quit_Valgen()
        End Try
    End Sub

End Class
