' Fills Form5's search and factor display controls from state held on Form1 and Form2. The
' card-type dropdowns for five search slots are rebuilt from Form1's nine card names. Each
' dropdown's selection is restored from Form2's stored card type for that slot, which also decides
' whether the slot's item-number dropdown is shown. The text-field routines copy each slot's
' factor name, type label, format description and format places into text boxes and a numeric
' control. The type label comes from the table that Populate_Factor_Types fills, and the format
' description comes from Form1's format tables. Every routine traps its own exceptions and reports
' them in a message box instead of passing them to the caller.
Partial Public Class Form5
    Inherits System.Windows.Forms.Form

#Region "populate 3 pieces for search dropdown"

    ''' <summary>
    ''' Rebuilds one of the five search card-type dropdowns, chosen by which_one (1 to 5); any other
    ''' value matches no branch and nothing happens. The chosen dropdown ends up with exactly nine
    ''' entries, "1 " to "9 " followed by Form1.nc_card_name(0) to (8), so an entry's position is
    ''' always its card type minus one.
    ''' </summary>
    Public Sub Populate_cb_srch_card_type(which_one)

        Try
            If which_one = 1 Then
                cb_srch_card_type1.BeginUpdate()
                ' Clearing first keeps repeated calls from stacking a second set of nine entries
                ' onto the list.
                cb_srch_card_type1.Items.Clear()
                cb_srch_card_type1.EndUpdate()
                cb_srch_card_type1.BeginUpdate()
                cb_srch_card_type1.Items.Add("1 " & Form1.nc_card_name(0))
                cb_srch_card_type1.Items.Add("2 " & Form1.nc_card_name(1))
                cb_srch_card_type1.Items.Add("3 " & Form1.nc_card_name(2))
                cb_srch_card_type1.Items.Add("4 " & Form1.nc_card_name(3))
                cb_srch_card_type1.Items.Add("5 " & Form1.nc_card_name(4))
                cb_srch_card_type1.Items.Add("6 " & Form1.nc_card_name(5))
                cb_srch_card_type1.Items.Add("7 " & Form1.nc_card_name(6))
                cb_srch_card_type1.Items.Add("8 " & Form1.nc_card_name(7))
                cb_srch_card_type1.Items.Add("9 " & Form1.nc_card_name(8))
                cb_srch_card_type1.EndUpdate()
                ' Only card types 1 to 9 map to an entry; for example a stored 3 selects index 2,
                ' which shows "3 " plus nc_card_name(2), and makes the item-number dropdown
                ' visible. A stored 0 or anything above 9 leaves nothing selected and hides the
                ' item-number dropdown, since there is no card type to choose an item from.
                If Form2.ud_card_type1 > 0 And Form2.ud_card_type1 < 10 Then
                    ' With a length of 0 this only places the caret in the text portion; the entry
                    ' itself is chosen by the SelectedIndex assignment that follows.
                    cb_srch_card_type1.Select(Form2.ud_card_type1, 0)
                    cb_srch_card_type1.SelectedIndex = Form2.ud_card_type1 - 1
                    cb_srch_item_nr1.Visible = True
                Else
                    cb_srch_card_type1.SelectedIndex = -1
                    cb_srch_item_nr1.Visible = False
                End If

            End If

            ' Same steps as slot 1, using cb_srch_card_type2, Form2.ud_card_type2 and
            ' cb_srch_item_nr2.
            If which_one = 2 Then
                cb_srch_card_type2.BeginUpdate()
                cb_srch_card_type2.Items.Clear()
                cb_srch_card_type2.EndUpdate()
                cb_srch_card_type2.BeginUpdate()
                cb_srch_card_type2.Items.Add("1 " & Form1.nc_card_name(0))
                cb_srch_card_type2.Items.Add("2 " & Form1.nc_card_name(1))
                cb_srch_card_type2.Items.Add("3 " & Form1.nc_card_name(2))
                cb_srch_card_type2.Items.Add("4 " & Form1.nc_card_name(3))
                cb_srch_card_type2.Items.Add("5 " & Form1.nc_card_name(4))
                cb_srch_card_type2.Items.Add("6 " & Form1.nc_card_name(5))
                cb_srch_card_type2.Items.Add("7 " & Form1.nc_card_name(6))
                cb_srch_card_type2.Items.Add("8 " & Form1.nc_card_name(7))
                cb_srch_card_type2.Items.Add("9 " & Form1.nc_card_name(8))
                cb_srch_card_type2.EndUpdate()
                If Form2.ud_card_type2 > 0 And Form2.ud_card_type2 < 10 Then
                    cb_srch_card_type2.Select(Form2.ud_card_type2, 0)
                    cb_srch_card_type2.SelectedIndex = Form2.ud_card_type2 - 1
                    cb_srch_item_nr2.Visible = True
                Else
                    cb_srch_card_type2.SelectedIndex = -1
                    cb_srch_item_nr2.Visible = False
                End If
            End If

            ' Same steps for slot 3 and its own Form2 card type.
            If which_one = 3 Then
                cb_srch_card_type3.BeginUpdate()
                cb_srch_card_type3.Items.Clear()
                cb_srch_card_type3.EndUpdate()
                cb_srch_card_type3.BeginUpdate()
                cb_srch_card_type3.Items.Add("1 " & Form1.nc_card_name(0))
                cb_srch_card_type3.Items.Add("2 " & Form1.nc_card_name(1))
                cb_srch_card_type3.Items.Add("3 " & Form1.nc_card_name(2))
                cb_srch_card_type3.Items.Add("4 " & Form1.nc_card_name(3))
                cb_srch_card_type3.Items.Add("5 " & Form1.nc_card_name(4))
                cb_srch_card_type3.Items.Add("6 " & Form1.nc_card_name(5))
                cb_srch_card_type3.Items.Add("7 " & Form1.nc_card_name(6))
                cb_srch_card_type3.Items.Add("8 " & Form1.nc_card_name(7))
                cb_srch_card_type3.Items.Add("9 " & Form1.nc_card_name(8))
                cb_srch_card_type3.EndUpdate()
                If Form2.ud_card_type3 > 0 And Form2.ud_card_type3 < 10 Then
                    cb_srch_card_type3.Select(Form2.ud_card_type3, 0)
                    cb_srch_card_type3.SelectedIndex = Form2.ud_card_type3 - 1
                    cb_srch_item_nr3.Visible = True
                Else
                    cb_srch_card_type3.SelectedIndex = -1
                    cb_srch_item_nr3.Visible = False
                End If
            End If

            ' Same steps for slot 4 and its own Form2 card type.
            If which_one = 4 Then
                cb_srch_card_type4.BeginUpdate()
                cb_srch_card_type4.Items.Clear()
                cb_srch_card_type4.EndUpdate()
                cb_srch_card_type4.BeginUpdate()
                cb_srch_card_type4.Items.Add("1 " & Form1.nc_card_name(0))
                cb_srch_card_type4.Items.Add("2 " & Form1.nc_card_name(1))
                cb_srch_card_type4.Items.Add("3 " & Form1.nc_card_name(2))
                cb_srch_card_type4.Items.Add("4 " & Form1.nc_card_name(3))
                cb_srch_card_type4.Items.Add("5 " & Form1.nc_card_name(4))
                cb_srch_card_type4.Items.Add("6 " & Form1.nc_card_name(5))
                cb_srch_card_type4.Items.Add("7 " & Form1.nc_card_name(6))
                cb_srch_card_type4.Items.Add("8 " & Form1.nc_card_name(7))
                cb_srch_card_type4.Items.Add("9 " & Form1.nc_card_name(8))
                cb_srch_card_type4.EndUpdate()
                If Form2.ud_card_type4 > 0 And Form2.ud_card_type4 < 10 Then
                    cb_srch_card_type4.Select(Form2.ud_card_type4, 0)
                    cb_srch_card_type4.SelectedIndex = Form2.ud_card_type4 - 1
                    cb_srch_item_nr4.Visible = True
                Else
                    cb_srch_card_type4.SelectedIndex = -1
                    cb_srch_item_nr4.Visible = False
                End If
            End If

            ' Same steps for slot 5 and its own Form2 card type.
            If which_one = 5 Then
                cb_srch_card_type5.BeginUpdate()
                cb_srch_card_type5.Items.Clear()
                cb_srch_card_type5.EndUpdate()
                cb_srch_card_type5.BeginUpdate()
                cb_srch_card_type5.Items.Add("1 " & Form1.nc_card_name(0))
                cb_srch_card_type5.Items.Add("2 " & Form1.nc_card_name(1))
                cb_srch_card_type5.Items.Add("3 " & Form1.nc_card_name(2))
                cb_srch_card_type5.Items.Add("4 " & Form1.nc_card_name(3))
                cb_srch_card_type5.Items.Add("5 " & Form1.nc_card_name(4))
                cb_srch_card_type5.Items.Add("6 " & Form1.nc_card_name(5))
                cb_srch_card_type5.Items.Add("7 " & Form1.nc_card_name(6))
                cb_srch_card_type5.Items.Add("8 " & Form1.nc_card_name(7))
                cb_srch_card_type5.Items.Add("9 " & Form1.nc_card_name(8))
                cb_srch_card_type5.EndUpdate()
                If Form2.ud_card_type5 > 0 And Form2.ud_card_type5 < 10 Then
                    cb_srch_card_type5.Select(Form2.ud_card_type5, 0)
                    cb_srch_card_type5.SelectedIndex = Form2.ud_card_type5 - 1
                    cb_srch_item_nr5.Visible = True
                Else
                    cb_srch_card_type5.SelectedIndex = -1
                    cb_srch_item_nr5.Visible = False
                End If
            End If

        Catch ex As Exception
            ' which_one is joined directly to the exception text with no separator, so the slot
            ' number runs straight into the exception description.
            MsgBox("Populate_cb_srch_card_type rtn failed: " & which_one & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Refreshes all five factor slots in order 1 to 5. Each Populate_txt_fieldsN catches its own
    ''' errors, so a failure in one slot shows a message and the remaining slots are still filled.
    ''' </summary>
    Public Sub Populate_txt_fields()

        Try
            Populate_txt_fields1()
            Populate_txt_fields2()
            Populate_txt_fields3()
            Populate_txt_fields4()
            Populate_txt_fields5()

        Catch ex As Exception
            MsgBox("Populate_txt_fields rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Shows slot 1's factor settings from Form2. Form2.ud_factor_types must already hold the
    ''' labels from Populate_Factor_Types, because the type text is looked up there by
    ''' ud_factor_type1, which must lie between 0 and 9.
    ''' </summary>
    Public Sub Populate_txt_fields1()

        Try

            txt_factor_name1.Text = Form2.ud_factor_name1
            txt_factor_type1.Text = Form2.ud_factor_types(Form2.ud_factor_type1)
            ' With no card type (0) the format box is left untouched, so it keeps whatever text it
            ' showed before.
            If Form2.ud_card_type1 <> 0 Then
                Dim temp_text As String
                ' A set card type needs ud_item_nr1 of at least 1; an item number of 0 gives index
                ' -1, the exception is caught, and the rest of this routine, including the
                ' format-places update, is skipped. An nf_type of 1 makes the format code read as
                ' a justification choice instead of an entry in nr_format.
                If Form1.nf_type(Form2.ud_card_type1 - 1, Form2.ud_item_nr1 - 1) = 1 Then
                    If Form2.ud_factor_format1 = 0 Then
                        temp_text = "   Left Justified"
                    Else
                        temp_text = "   Right Justified"
                    End If
                Else
                    If Form2.ud_factor_format1 = 0 Then
                        ' Format 0 on a non-justified item shows as a single space, meaning no
                        ' format chosen.
                        temp_text = " "
                    Else
                        ' The code is right-aligned in two characters and joined to its
                        ' description; format 3 gives " 3-" followed by Form1.nr_format(3), and
                        ' format 12 gives "12-" followed by nr_format(12).
                        temp_text = RSet(Format(Form2.ud_factor_format1, "##"), 2) & "-" & Form1.nr_format(Form2.ud_factor_format1)
                    End If
                End If
                txt_factor_format1.Text = temp_text
            End If
            ' A stored zero is treated as one and written back to Form2, so later reads of
            ' ud_format_places1 also see 1. The value must lie within num_format_places1's Minimum
            ' and Maximum, or setting Value throws and the catch below reports it.
            If Form2.ud_format_places1 = 0 Then Form2.ud_format_places1 = 1
            num_format_places1.Value = Form2.ud_format_places1

        Catch ex As Exception
            MsgBox("Populate_txt_fields1 rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Same as Populate_txt_fields1 for slot 2, reading Form2's slot-2 fields and writing the
    ''' slot-2 controls; the same limits on the type index and item number apply.
    ''' </summary>
    Public Sub Populate_txt_fields2()

        Try

            txt_factor_name2.Text = Form2.ud_factor_name2
            txt_factor_type2.Text = Form2.ud_factor_types(Form2.ud_factor_type2)
            If Form2.ud_card_type2 <> 0 Then
                Dim temp_text As String
                If Form1.nf_type(Form2.ud_card_type2 - 1, Form2.ud_item_nr2 - 1) = 1 Then
                    If Form2.ud_factor_format2 = 0 Then
                        temp_text = "   Left Justified"
                    Else
                        temp_text = "   Right Justified"
                    End If
                Else
                    If Form2.ud_factor_format2 = 0 Then
                        temp_text = " "
                    Else
                        temp_text = RSet(Format(Form2.ud_factor_format2, "##"), 2) & "-" & Form1.nr_format(Form2.ud_factor_format2)
                    End If
                End If
                txt_factor_format2.Text = temp_text
            End If
            ' Zero is written back to Form2 as 1 here as well.
            If Form2.ud_format_places2 = 0 Then Form2.ud_format_places2 = 1
            num_format_places2.Value = Form2.ud_format_places2

        Catch ex As Exception
            MsgBox("Populate_txt_fields2 rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Same as Populate_txt_fields1 for slot 3, with the same limits on the type index and item
    ''' number.
    ''' </summary>
    Public Sub Populate_txt_fields3()

        Try

            txt_factor_name3.Text = Form2.ud_factor_name3
            txt_factor_type3.Text = Form2.ud_factor_types(Form2.ud_factor_type3)
            If Form2.ud_card_type3 <> 0 Then
                Dim temp_text As String
                If Form1.nf_type(Form2.ud_card_type3 - 1, Form2.ud_item_nr3 - 1) = 1 Then
                    If Form2.ud_factor_format3 = 0 Then
                        temp_text = "   Left Justified"
                    Else
                        temp_text = "   Right Justified"
                    End If
                Else
                    If Form2.ud_factor_format3 = 0 Then
                        temp_text = " "
                    Else
                        temp_text = RSet(Format(Form2.ud_factor_format3, "##"), 2) & "-" & Form1.nr_format(Form2.ud_factor_format3)
                    End If
                End If
                txt_factor_format3.Text = temp_text
            End If
            ' Zero is written back to Form2 as 1 here as well.
            If Form2.ud_format_places3 = 0 Then Form2.ud_format_places3 = 1
            num_format_places3.Value = Form2.ud_format_places3

        Catch ex As Exception
            MsgBox("Populate_txt_fields3 rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Same as Populate_txt_fields1 for slot 4, with the same limits on the type index and item
    ''' number.
    ''' </summary>
    Public Sub Populate_txt_fields4()

        Try

            txt_factor_name4.Text = Form2.ud_factor_name4
            txt_factor_type4.Text = Form2.ud_factor_types(Form2.ud_factor_type4)
            If Form2.ud_card_type4 <> 0 Then
                Dim temp_text As String
                If Form1.nf_type(Form2.ud_card_type4 - 1, Form2.ud_item_nr4 - 1) = 1 Then
                    If Form2.ud_factor_format4 = 0 Then
                        temp_text = "   Left Justified"
                    Else
                        temp_text = "   Right Justified"
                    End If
                Else
                    If Form2.ud_factor_format4 = 0 Then
                        temp_text = " "
                    Else
                        temp_text = RSet(Format(Form2.ud_factor_format4, "##"), 2) & "-" & Form1.nr_format(Form2.ud_factor_format4)
                    End If
                End If
                txt_factor_format4.Text = temp_text
            End If
            ' Zero is written back to Form2 as 1 here as well.
            If Form2.ud_format_places4 = 0 Then Form2.ud_format_places4 = 1
            num_format_places4.Value = Form2.ud_format_places4

        Catch ex As Exception
            MsgBox("Populate_txt_fields4 rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Same as Populate_txt_fields1 for slot 5, with the same limits on the type index and item
    ''' number.
    ''' </summary>
    Public Sub Populate_txt_fields5()

        Try

            txt_factor_name5.Text = Form2.ud_factor_name5
            txt_factor_type5.Text = Form2.ud_factor_types(Form2.ud_factor_type5)
            If Form2.ud_card_type5 <> 0 Then
                Dim temp_text As String
                If Form1.nf_type(Form2.ud_card_type5 - 1, Form2.ud_item_nr5 - 1) = 1 Then
                    If Form2.ud_factor_format5 = 0 Then
                        temp_text = "   Left Justified"
                    Else
                        temp_text = "   Right Justified"
                    End If
                Else
                    If Form2.ud_factor_format5 = 0 Then
                        temp_text = " "
                    Else
                        temp_text = RSet(Format(Form2.ud_factor_format5, "##"), 2) & "-" & Form1.nr_format(Form2.ud_factor_format5)
                    End If
                End If
                txt_factor_format5.Text = temp_text
            End If
            ' Zero is written back to Form2 as 1 here as well.
            If Form2.ud_format_places5 = 0 Then Form2.ud_format_places5 = 1
            num_format_places5.Value = Form2.ud_format_places5

        Catch ex As Exception
            MsgBox("Populate_txt_fields5 rtn failed: " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Fills the label table that the Populate_txt_fieldsN routines read, mapping factor type codes
    ''' 0 to 9 to three-letter labels, so a stored type of 2 displays as "Int".
    ''' Form2.ud_factor_types must have room for index 9, or the assignment fails and the message
    ''' below is shown; calling this again rewrites the same ten values.
    ''' </summary>
    Public Sub Populate_Factor_Types()
        Try

            Form2.ud_factor_types(0) = "Sys"
            Form2.ud_factor_types(1) = "Str"
            Form2.ud_factor_types(2) = "Int"
            Form2.ud_factor_types(3) = "Sng"
            Form2.ud_factor_types(4) = "Dbl"
            Form2.ud_factor_types(5) = "Cat"
            Form2.ud_factor_types(6) = "Usr"
            Form2.ud_factor_types(7) = "Byt"
            Form2.ud_factor_types(8) = "Aut"
            Form2.ud_factor_types(9) = "Lng"

        Catch ex As Exception
            MsgBox("Populate_Factor_Types rtn failed: " & ex.ToString)
        End Try
    End Sub
#End Region

End Class
