' Lays out one printed page of line detail. The page has a title and column headings, then up to
' five factor rows taken from Form2's ud_* fields, then the static set. After that comes either a
' note that no static index exists or a block of selfil search settings, and last a footer rule
' with an index description and page number. Each row drawn here follows the same steps: its y is
' computed from a running row counter, what_page_to_print sets the shared flag
' do_i_print_this_page, the row is drawn only when that flag is True, and then the counter moves
' on. The text in line, the page counters and the print flag are class-level fields shared with
' the routines called here. Form2.Populate_Factor_Types and Form2.Populate_Selfil_Info run before
' the Form2 values that follow them are read. The PrintDialog1 page range decides whether the
' whole layout runs again with positions reset.
Option Explicit On
Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' Because e is typed Object, HasMorePages, MarginBounds and Graphics are resolved late-bound
    ''' at run time, so e must be a print-page event argument that carries those members. Any
    ''' exception raised inside is caught and shown in a message box rather than passed to the
    ''' caller. Such exceptions include an array index out of range, an empty ListBox2 or no
    ''' selection in ListBox1.
    ''' </summary>
    Public Sub Print_Detail(ByRef sender As Object, ByRef e As Object)
        Try
            '-------------------------------------------------------------------------------------------------------------------------------------------------------
            Dim next_line_pos As Single = 0
            ' Top y of the current row, recomputed before each draw as starting_point plus row
            ' number times line height. For example, row 4 at a height of 16 gives 50 + 64 = 114.
            Dim line_y_position As Single = 0
            ' Row counter for the page. Drawn rows advance it by 1, 2 or 3, and the larger steps
            ' leave blank rows between sections.
            Dim line_nr_sf As Integer = 0
            ' Used as the left x of every string and as the left end of every 775-unit rule, and
            ' restored to 10 before each repeated pass.
            Dim line_position As Single = 10                            'first line position of text
            ' Vertical offset added to every row's y, so row 0 sits 50 units below the top of the
            ' Graphics.
            Dim starting_point As Single = 50
            ' The Using block disposes the pen on every way out of it, including the Exit Try and
            ' Exit Sub statements inside the loop.
            Using blackPen As Pen = New Pen(Color.Black, 1) '11/22/2015
            ' Hold the type text and the 20-column format text for the factor slot being printed.
            ' Each slot reassigns both before they are used.
            Dim processed_ctypes As String
            Dim next_field_format As String

            '---------------------
            Do

                ' This method only ever assigns False here. The print job therefore ends after
                ' this call unless a routine that receives e changes the value.
                e.HasMorePages = False

                ' Example: a margin height of 1000 with a line height of 16.5 gives about 60.6
                ' rows.
                next_line_pos = e.MarginBounds.Height / printFont.GetHeight(e.Graphics)
                ' The title row below is placed from whatever value line_nr_sf holds once this
                ' header routine returns.
                Print_Top_Header_Detail(e, line_y_position, line_nr_sf, line_position, starting_point, blackPen)
                ' line is a class-level field, not a local, so each row overwrites it just before
                ' drawing.
                line = Space(1) + "Line Detail"
                '-----------------------------------------------------
                line_y_position = starting_point + (line_nr_sf * printFont.GetHeight(e.Graphics))
                ' This must run before each draw because it sets do_i_print_this_page, the flag
                ' tested next. The row counter advances whether or not anything is drawn, so the
                ' layout does not depend on which pages are output.
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, line_position, line_y_position, New StringFormat)
                End If
                line_nr_sf = line_nr_sf + 1

                '=======================================================================================================================
                line_y_position = starting_point + (line_nr_sf * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page = True Then
                    ' Draws a horizontal rule 775 units long at this row's y, starting at the
                    ' text's left edge.
                    e.Graphics.DrawLine(blackPen, line_position, line_y_position, line_position + 775, line_y_position)
                End If
                line_nr_sf = line_nr_sf + 1


                ' Column headings. Their spacing places them over the fixed-width fields built for
                ' each factor row below.
                line = Space(4) + "Index" + Space(2) + "Card" + Space(2) + "Item" + Space(3) + "Factor Name" + Space(15) + "Type" + Space(5) + "Format" + Space(18) + "Length"
                '-----------------------------------------------------
                line_y_position = starting_point + (line_nr_sf * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, line_position, line_y_position, New StringFormat)
                End If
                line_nr_sf = line_nr_sf + 1

                '=======================================================================================================================
                Form2.Populate_Factor_Types()
                ' The flag is reset on every pass. No later line in this method sets it True, so
                ' the loop ends through the exits after the footer unless a called routine sets
                ' it.
                finished_detail = False

                ' A slot whose card type is 0 takes no rows. Card type and item
                ' number are 1-based, while nf_type is indexed from 0. A value outside its bounds
                ' throws and ends in the Catch.
                If Form2.ud_card_type1 <> 0 Then

                    ' The stored type number indexes ud_factor_types directly. This read happens
                    ' after Populate_Factor_Types has run.
                    processed_ctypes = Form2.ud_factor_types(Form2.ud_factor_type1)
                    ' For example, card type 2 with item 5 reads nf_type(1, 4). An entry of 1
                    ' yields a justification label, and any other value yields a numeric format
                    ' label.
                    If nf_type(Form2.ud_card_type1 - 1, Form2.ud_item_nr1 - 1) = 1 Then
                        If Form2.ud_factor_format1 = 0 Then
                            ' LSet pads the label to 20 characters, the same width as the numeric
                            ' format text built below, so the Length column that follows stays in
                            ' place.
                            next_field_format = LSet("   Left Justified", 20)
                        Else
                            next_field_format = LSet("   Right Justified", 20)
                        End If
                    Else
                        If Form2.ud_factor_format1 = 0 Then
                            ' Format 0 on a non-justified item prints one space instead of a
                            ' 20-character field.
                            next_field_format = " "
                        Else
                            ' Builds 2 + 1 + 17 = 20 characters. Format 3, for example, gives "
                            ' 3-" followed by nr_format(3) padded or cut by LSet to exactly 17
                            ' characters.
                            next_field_format = RSet(Format(Form2.ud_factor_format1, "##"), 2) & "-" & LSet(nr_format(Form2.ud_factor_format1), 17)
                        End If
                    End If

                    ' Only this first slot prints the entry index, as three digits from Form2.ud
                    ' (7 becomes "007"). Slots 2 to 5 put Space(8) in its place, so all five rows
                    ' have 13 columns before the card type. If slot 1 is empty, no index is
                    ' printed.
                    line = Space(5) & Format(Form2.ud, "000") & Space(5) & Form2.ud_card_type1 & Space(4) & RSet(Form2.ud_item_nr1, 3) & Space(3) &
                     Form2.ud_factor_name1 & Space(6) & processed_ctypes & Space(6) & next_field_format & Space(6) & RSet(Form2.ud_format_places1, 2)
                    '-----------------------------------------------------
                    line_y_position = starting_point + (line_nr_sf * printFont.GetHeight(e.Graphics))
                    what_page_to_print()
                    If do_i_print_this_page = True Then
                        e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, line_position, line_y_position, New StringFormat)
                    End If
                    ' Advancing by 2 leaves a blank row after each factor row.
                    line_nr_sf = line_nr_sf + 2

                    '=======================================================================================================================

                End If

                ' Slots 2 to 5 repeat slot 1's steps using their own numbered fields. Each slot is
                ' skipped on its own when its card type is 0, so an empty middle slot leaves no
                ' gap on the page.
                If Form2.ud_card_type2 <> 0 Then

                    ' Slot 2's type text is looked up the same way, from its own factor type
                    ' number.
                    processed_ctypes = Form2.ud_factor_types(Form2.ud_factor_type2)
                    If nf_type(Form2.ud_card_type2 - 1, Form2.ud_item_nr2 - 1) = 1 Then
                        If Form2.ud_factor_format2 = 0 Then
                            next_field_format = LSet("   Left Justified", 20)
                        Else
                            next_field_format = LSet("   Right Justified", 20)
                        End If
                    Else
                        If Form2.ud_factor_format2 = 0 Then
                            next_field_format = " "
                        Else
                            next_field_format = RSet(Format(Form2.ud_factor_format2, "##"), 2) & "-" & LSet(nr_format(Form2.ud_factor_format2), 17)
                        End If
                    End If

                    ' The 13 leading spaces stand where slot 1 printed the index, keeping the card
                    ' type column aligned.
                    line = Space(8) & Space(5) & Form2.ud_card_type2 & Space(4) & RSet(Form2.ud_item_nr2, 3) & Space(3) &
                     Form2.ud_factor_name2 & Space(6) & processed_ctypes & Space(6) & next_field_format & Space(6) & RSet(Form2.ud_format_places2, 2)
                    '-----------------------------------------------------
                    line_y_position = starting_point + (line_nr_sf * printFont.GetHeight(e.Graphics))
                    what_page_to_print()
                    If do_i_print_this_page = True Then
                        e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, line_position, line_y_position, New StringFormat)
                    End If
                    line_nr_sf = line_nr_sf + 2

                    '=======================================================================================================================

                End If

                If Form2.ud_card_type3 <> 0 Then

                    processed_ctypes = Form2.ud_factor_types(Form2.ud_factor_type3)
                    If nf_type(Form2.ud_card_type3 - 1, Form2.ud_item_nr3 - 1) = 1 Then
                        If Form2.ud_factor_format3 = 0 Then
                            next_field_format = LSet("   Left Justified", 20)
                        Else
                            next_field_format = LSet("   Right Justified", 20)
                        End If
                    Else
                        If Form2.ud_factor_format3 = 0 Then
                            next_field_format = " "
                        Else
                            next_field_format = RSet(Format(Form2.ud_factor_format3, "##"), 2) & "-" & LSet(nr_format(Form2.ud_factor_format3), 17)
                        End If
                    End If

                    line = Space(8) & Space(5) & Form2.ud_card_type3 & Space(4) & RSet(Form2.ud_item_nr3, 3) & Space(3) &
                     Form2.ud_factor_name3 & Space(6) & processed_ctypes & Space(6) & next_field_format & Space(6) & RSet(Form2.ud_format_places3, 2)
                    '-----------------------------------------------------
                    line_y_position = starting_point + (line_nr_sf * printFont.GetHeight(e.Graphics))
                    what_page_to_print()
                    If do_i_print_this_page = True Then
                        e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, line_position, line_y_position, New StringFormat)
                    End If
                    line_nr_sf = line_nr_sf + 2

                    '=======================================================================================================================

                End If
                If Form2.ud_card_type4 <> 0 Then


                    processed_ctypes = Form2.ud_factor_types(Form2.ud_factor_type4)
                    If nf_type(Form2.ud_card_type4 - 1, Form2.ud_item_nr4 - 1) = 1 Then
                        If Form2.ud_factor_format4 = 0 Then
                            next_field_format = LSet("   Left Justified", 20)
                        Else
                            next_field_format = LSet("   Right Justified", 20)
                        End If
                    Else
                        If Form2.ud_factor_format4 = 0 Then
                            next_field_format = " "
                        Else
                            next_field_format = RSet(Format(Form2.ud_factor_format4, "##"), 2) & "-" & LSet(nr_format(Form2.ud_factor_format4), 17)
                        End If
                    End If

                    line = Space(8) & Space(5) & Form2.ud_card_type4 & Space(4) & RSet(Form2.ud_item_nr4, 3) & Space(3) &
                     Form2.ud_factor_name4 & Space(6) & processed_ctypes & Space(6) & next_field_format & Space(6) & RSet(Form2.ud_format_places4, 2)
                    '-----------------------------------------------------
                    line_y_position = starting_point + (line_nr_sf * printFont.GetHeight(e.Graphics))
                    what_page_to_print()
                    If do_i_print_this_page = True Then
                        e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, line_position, line_y_position, New StringFormat)
                    End If
                    line_nr_sf = line_nr_sf + 2

                    '=======================================================================================================================

                End If
                If Form2.ud_card_type5 <> 0 Then

                    processed_ctypes = Form2.ud_factor_types(Form2.ud_factor_type5)
                    If nf_type(Form2.ud_card_type5 - 1, Form2.ud_item_nr5 - 1) = 1 Then
                        If Form2.ud_factor_format5 = 0 Then
                            next_field_format = LSet("   Left Justified", 20)
                        Else
                            next_field_format = LSet("   Right Justified", 20)
                        End If
                    Else
                        If Form2.ud_factor_format5 = 0 Then
                            next_field_format = " "
                        Else
                            next_field_format = RSet(Format(Form2.ud_factor_format5, "##"), 2) & "-" & LSet(nr_format(Form2.ud_factor_format5), 17)
                        End If
                    End If

                    line = Space(8) & Space(5) & Form2.ud_card_type5 & Space(4) & RSet(Form2.ud_item_nr5, 3) & Space(3) &
                     Form2.ud_factor_name5 & Space(6) & processed_ctypes & Space(6) & next_field_format & Space(6) & RSet(Form2.ud_format_places5, 2)
                    '-----------------------------------------------------
                    line_y_position = starting_point + (line_nr_sf * printFont.GetHeight(e.Graphics))
                    what_page_to_print()
                    If do_i_print_this_page = True Then
                        e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, line_position, line_y_position, New StringFormat)
                    End If
                    ' The fifth slot advances by 3, leaving two blank rows before the static set
                    ' line. Without a fifth slot, the previous slot's step of 2 applies instead.
                    line_nr_sf = line_nr_sf + 3

                    '=======================================================================================================================

                End If
                '=======================================================================================================================
                line = Space(4) & "Static Set: " & RSet(Form2.ud_static_set, 3)
                '-----------------------------------------------------
                line_y_position = starting_point + (line_nr_sf * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, line_position, line_y_position, New StringFormat)
                End If
                ' Two blank rows separate the static set from the index section that follows.
                line_nr_sf = line_nr_sf + 3

                '=======================================================================================================================
                If Form2.ud_sf_high_value = StrDup(30, Chr(0)) Or Form2.ud_sf_high_value = vbNullString Then
                    ' This branch is taken when ud_sf_high_value is 30 NUL characters or has no
                    ' content. VB's = operator treats Nothing and an empty string as equal, so
                    ' both forms match vbNullString.
                    line = "Static Index not yet Generated"
                    '-----------------------------------------------------
                    line_y_position = starting_point + (line_nr_sf * printFont.GetHeight(e.Graphics))
                    what_page_to_print()
                    If do_i_print_this_page = True Then
                        e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, line_position, line_y_position, New StringFormat)
                    End If
                    line_nr_sf = line_nr_sf + 2
                Else
                    '--------------------
                    Dim ctype_string As String
                    '-----------------------------------------------------
                    line = "Selfil used for Generated"
                    ' The other branch prints a selfil section: a title, a rule, then label and
                    ' value rows. Each label is padded to 30 columns after a 20-space indent, so
                    ' every value starts at column 51.
                    line_y_position = starting_point + (line_nr_sf * printFont.GetHeight(e.Graphics))
                    what_page_to_print()
                    If do_i_print_this_page = True Then
                        e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, line_position, line_y_position, New StringFormat)
                    End If
                    line_nr_sf = line_nr_sf + 1

                    '-----------------------------------------------------
                    line_y_position = starting_point + (line_nr_sf * printFont.GetHeight(e.Graphics))
                    what_page_to_print()
                    If do_i_print_this_page = True Then
                        e.Graphics.DrawLine(blackPen, line_position, line_y_position, line_position + 775, line_y_position)
                    End If
                    line_nr_sf = line_nr_sf + 1
                    '-----------------------------------------------------
                    Form2.Populate_Selfil_Info()

                    ' These four text box values are read from Form2's controls after
                    ' Populate_Selfil_Info has been called on the line above.
                    line = Space(20) & LSet("Key number used:", 30) & Form2.txt_selfil_access_key.Text
                    '-----------------------------------------------------
                    line_y_position = starting_point + (line_nr_sf * printFont.GetHeight(e.Graphics))
                    what_page_to_print()
                    If do_i_print_this_page = True Then
                        e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, line_position, line_y_position, New StringFormat)
                    End If
                    line_nr_sf = line_nr_sf + 1

                    '-----------------------------------------------------
                    line = Space(20) & LSet("Search started with:", 30) & Form2.txt_selfil_low_value.Text
                    '-----------------------------------------------------
                    line_y_position = starting_point + (line_nr_sf * printFont.GetHeight(e.Graphics))
                    what_page_to_print()
                    If do_i_print_this_page = True Then
                        e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, line_position, line_y_position, New StringFormat)
                    End If
                    line_nr_sf = line_nr_sf + 1

                    '-----------------------------------------------------
                    line = Space(20) & LSet("Search ended with:", 30) & Form2.txt_selfil_high_value.Text
                    '-----------------------------------------------------
                    line_y_position = starting_point + (line_nr_sf * printFont.GetHeight(e.Graphics))
                    what_page_to_print()
                    If do_i_print_this_page = True Then
                        e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, line_position, line_y_position, New StringFormat)
                    End If
                    line_nr_sf = line_nr_sf + 1

                    '-----------------------------------------------------
                    line = Space(20) & LSet("or after Find number:", 30) & Form2.txt_selfil_nr_of_finds.Text
                    '-----------------------------------------------------
                    line_y_position = starting_point + (line_nr_sf * printFont.GetHeight(e.Graphics))
                    what_page_to_print()
                    If do_i_print_this_page = True Then
                        e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, line_position, line_y_position, New StringFormat)
                    End If
                    line_nr_sf = line_nr_sf + 1

                    '-----------------------------------------------------
                    ctype_string = ""
                    ' Card types are listed in slot order only while each one is positive, and the
                    ' first slot of 0 or less ends the list. For example, 3, 7, 0, 5 prints "3,
                    ' 7", and a first slot of 0 prints an empty value.
                    If Form2.ud_sf_card_type1 > 0 Then
                        ctype_string = CStr(Form2.ud_sf_card_type1)
                        If Form2.ud_sf_card_type2 > 0 Then
                            ctype_string = ctype_string & ", " & CStr(Form2.ud_sf_card_type2)
                            If Form2.ud_sf_card_type3 > 0 Then
                                ctype_string = ctype_string & ", " & CStr(Form2.ud_sf_card_type3)
                                If Form2.ud_sf_card_type4 > 0 Then
                                    ctype_string = ctype_string & ", " & CStr(Form2.ud_sf_card_type4)
                                    If Form2.ud_sf_card_type5 > 0 Then
                                        ctype_string = ctype_string & ", " & CStr(Form2.ud_sf_card_type5)
                                    End If
                                End If
                            End If
                        End If
                    End If
                    line = Space(20) & LSet("Processed card types:", 30) & ctype_string
                    '-----------------------------------------------------
                    line_y_position = starting_point + (line_nr_sf * printFont.GetHeight(e.Graphics))
                    what_page_to_print()
                    If do_i_print_this_page = True Then
                        e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, line_position, line_y_position, New StringFormat)
                    End If
                    line_nr_sf = line_nr_sf + 1

                    '-----------------------------------------------------
                    If Form2.ud_sf_card_nr = 0 Then
                        ' A card number of 0 prints "All". Any other stored value prints the
                        ' literal "1".
                        line = Space(20) & LSet("          card numbers:", 30) & "All"
                    Else
                        line = Space(20) & LSet("          card numbers:", 30) & "1"
                    End If
                    line_y_position = starting_point + (line_nr_sf * printFont.GetHeight(e.Graphics))
                    what_page_to_print()
                    If do_i_print_this_page = True Then
                        e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, line_position, line_y_position, New StringFormat)
                    End If
                    line_nr_sf = line_nr_sf + 1

                    '-----------------------------------------------------
                    Form2.ListBox2.SelectedIndex = 0
                    ' Setting SelectedIndex to 0 throws when ListBox2 has no items, and that lands
                    ' in the Catch. It also changes the visible selection on Form2 and can raise
                    ' the list box's selection-changed event.
                    line = Space(20) & LSet("Search conditions:", 30) & Form2.ListBox2.SelectedItem.ToString()
                    line_y_position = starting_point + (line_nr_sf * printFont.GetHeight(e.Graphics))
                    what_page_to_print()
                    If do_i_print_this_page = True Then
                        e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, line_position, line_y_position, New StringFormat)
                    End If
                    line_nr_sf = line_nr_sf + 1

                    ' Each further condition prints only while Count differs from the number
                    ' already printed. At most five conditions appear, and items after the fifth
                    ' are not printed.
                    If Form2.ListBox2.Items.Count <> 1 Then
                        '------------------------------------------
                        Form2.ListBox2.SelectedIndex = 1
                        line = Space(20) & LSet("Search conditions:", 30) & Form2.ListBox2.SelectedItem.ToString()
                        line_y_position = starting_point + (line_nr_sf * printFont.GetHeight(e.Graphics))
                        what_page_to_print()
                        If do_i_print_this_page = True Then
                            e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, line_position, line_y_position, New StringFormat)
                        End If
                        line_nr_sf = line_nr_sf + 1

                        ' A third condition exists only when the list holds more than two items.
                        If Form2.ListBox2.Items.Count <> 2 Then
                            '----------------------------------------
                            Form2.ListBox2.SelectedIndex = 2
                            line = Space(20) & LSet("Search conditions:", 30) & Form2.ListBox2.SelectedItem.ToString()
                            line_y_position = starting_point + (line_nr_sf * printFont.GetHeight(e.Graphics))
                            what_page_to_print()
                            If do_i_print_this_page = True Then
                                e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, line_position, line_y_position, New StringFormat)
                            End If
                            line_nr_sf = line_nr_sf + 1

                            If Form2.ListBox2.Items.Count <> 3 Then
                                '---------------------------------------------------
                                Form2.ListBox2.SelectedIndex = 3
                                line = Space(20) & LSet("Search conditions:", 30) & Form2.ListBox2.SelectedItem.ToString()
                                line_y_position = starting_point + (line_nr_sf * printFont.GetHeight(e.Graphics))
                                what_page_to_print()
                                If do_i_print_this_page = True Then
                                    e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, line_position, line_y_position, New StringFormat)
                                End If
                                line_nr_sf = line_nr_sf + 1

                                If Form2.ListBox2.Items.Count <> 4 Then
                                    '---------------------------------------------------------
                                    Form2.ListBox2.SelectedIndex = 4
                                    line = Space(20) & LSet("Search conditions:", 30) & Form2.ListBox2.SelectedItem.ToString()
                                    line_y_position = starting_point + (line_nr_sf * printFont.GetHeight(e.Graphics))
                                    what_page_to_print()
                                    If do_i_print_this_page = True Then
                                        e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, line_position, line_y_position, New StringFormat)
                                    End If
                                    line_nr_sf = line_nr_sf + 1


                                End If
                            End If
                        End If
                    End If

                End If

                ' Cleared again before the footer. The footer rows are placed from next_line_pos,
                ' not from line_nr_sf.
                e.HasMorePages = False
                ' The footer rule and text sit 3 and 2 rows short of the rows the margins hold,
                ' whatever row the body reached. With 60.5 rows the rule is on row 58.
                line_nr_sf = CInt(Math.Ceiling(next_line_pos - 3))
                '-----------------------------------------------------
                line_y_position = starting_point + (line_nr_sf * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page = True Then
                    ' Rule above the footer text, drawn 775 units wide like the rules in the body.
                    e.Graphics.DrawLine(blackPen, line_position, line_y_position, line_position + 775, line_y_position)
                End If
                line_nr_sf = line_nr_sf + 1
                '--------------------------------------------------------------------------

                '------------------------------
                ul = Mid(ListBox1.SelectedItem.ToString, 2, 3)
                ' ul is characters 2 to 4 of ListBox1's selected text and is also the key into
                ' univers_index_line. The description is cut to 39 characters and padded back to
                ' 39, so "Page" falls in the same column on every page. The page number has at
                ' least one digit and is padded to 3. With no ListBox1 selection, SelectedItem is
                ' Nothing and the call ends in the Catch.
                line = Space(2) & Format(ul, "000") & " " & LSet(rtn.WipeOut(Mid(univers_index_line(ul), 1, 39)), 39) & Space(75) & "Page " & LSet(Format(print_page_count, "##0"), 3)
                '-----------------------------------------------------
                line_y_position = starting_point + (line_nr_sf * printFont.GetHeight(e.Graphics))
                what_page_to_print()
                If do_i_print_this_page = True Then
                    e.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, line_position, line_y_position, New StringFormat)
                End If

                '=======================================================================================================================

                what_page_am_i_on = what_page_am_i_on + 1
                ' Both counters rise once per pass, so the next pass prints a footer number one
                ' higher.
                print_page_count = print_page_count + 1

                ' With a page range set (FromPage not 0), the job stops once print_page_count
                ' passes ToPage. For example, with a range of 3 to 4, a count of 5 stops here.
                ' With no range set, one pass is drawn and the method leaves.
                If PrintDialog1.PrinterSettings.FromPage <> 0 Then
                    If PrintDialog1.PrinterSettings.ToPage < print_page_count Then
                        e.HasMorePages = False
                        ' Exit Try also leaves the Using block, so the pen is disposed and
                        ' execution continues at End Sub.
                        Exit Try
                    End If
                Else
                    Exit Try
                End If

                ' Once what_page_am_i_on passes FromPage, the method returns. Otherwise the loop
                ' lays out another pass on the same Graphics with the counters still rising, and
                ' what_page_to_print decides whether that pass draws anything.
                If what_page_am_i_on > PrintDialog1.PrinterSettings.FromPage Then
                    Exit Sub
                End If

                ' Restores the starting values so a repeated pass lays out from the top again.
                ' Without this, rows would continue below the previous footer.
                next_line_pos = 0
                line_y_position = 0
                line_nr_sf = 0
                line_position = 10
                starting_point = 50

                '------------------------------------------------------------------------------------
            Loop Until finished_detail = True
            End Using
            ' Reached only when the loop ends because finished_detail is True after a pass.
            Exit Sub
        Catch ex As Exception
            ' The full exception text, including the stack trace, is shown to the user. Nothing is
            ' rethrown, so the print job continues with whatever e.HasMorePages holds.
            MsgBox("Print_Detail rtn failed: " & ex.ToString)
        End Try
    End Sub
End Class
