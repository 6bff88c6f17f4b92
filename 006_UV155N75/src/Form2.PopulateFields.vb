' Fills the five numbered search rows of Form2 from shared ud_ settings and from the card tables
' kept on Form1. For each row, one method lists the nine card types, another lists the items of
' the chosen card type, and a third shows the factor name, type code, format text and number of
' places. Card types and item numbers are held 1-based and have one subtracted to index Form1's
' arrays and the combobox lists. Populate_Factor_Types has to fill ud_factor_types before the text
' fields are filled, because each row looks up its type code there. Every method catches its own
' exceptions and reports them in a message box instead of passing them on.
Partial Public Class Form2

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' which_one picks row 1 to 5, and any other value leaves every combobox untouched. The chosen
    ''' row's card-type list is rebuilt from scratch and then reselected from that row's
    ''' ud_card_type value.
    ''' </summary>
    Public Sub Populate_cb_srch_card_type(ByVal which_one)
        '   Purpose:   populate the cb_card_type and settings from Section 3 and cb_part_card_type from Part section
        '              Use Form1.nc_card_name array for the text - the array index is one less than combobox entry
        '   Called By: Addcard (several places)  Form1.New, Form2.Populate_txt_format_place, cb_card_type index changed
        '      Calls:  Nothing 
        '   Modifies:  cb_srch_card_type[]
        '   Uses:      nc_card_name[]

        Try
            ' Row 1 uses cb_srch_card_type1, ud_card_type1 and cb_srch_item_nr1, and the four
            ' later blocks repeat these steps with their own numbered controls.
            If which_one = 1 Then
                cb_srch_card_type1.BeginUpdate()
                ' Clearing first keeps repeated calls from stacking a second set of nine entries
                ' under the first, and it also drops any current selection.
                cb_srch_card_type1.Items.Clear()
                cb_srch_card_type1.EndUpdate()
                cb_srch_card_type1.BeginUpdate()
                ' Each entry is its 1-based number followed by the name, so "1 " pairs with
                ' nc_card_name(0). If the name array has fewer than nine elements the Add throws,
                ' and the Catch below reports it with the list left partly filled.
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
                ' Only 1 to 9 matches an entry, and 0 or any other value is treated as no card
                ' type chosen.
                If ud_card_type1 > 0 And ud_card_type1 < 10 Then
                    cb_srch_card_type1.Select(ud_card_type1, 0)
                    ' For example, ud_card_type1 = 4 selects index 3, the entry starting "4 ".
                    ' Setting SelectedIndex raises the combobox's SelectedIndexChanged event, so
                    ' any handler wired to it runs during this call.
                    cb_srch_card_type1.SelectedIndex() = ud_card_type1 - 1
                    ' The item-number box is shown only when a valid card type is selected,
                    ' because its items depend on that card type.
                    cb_srch_item_nr1.Visible = True
                Else
                    ' An index of -1 leaves the box with no selection, and hiding the item box
                    ' keeps an item list for an earlier card type out of view.
                    cb_srch_card_type1.SelectedIndex() = -1
                    cb_srch_item_nr1.Visible = False
                End If
            End If

            ' Row 2, the same steps driven by ud_card_type2 and the row 2 comboboxes.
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
                If ud_card_type2 > 0 And ud_card_type2 < 10 Then
                    cb_srch_card_type2.Select(ud_card_type2, 0)
                    cb_srch_card_type2.SelectedIndex() = ud_card_type2 - 1
                    cb_srch_item_nr2.Visible = True
                Else
                    cb_srch_card_type2.SelectedIndex() = -1
                    cb_srch_item_nr2.Visible = False
                End If
            End If

            ' Row 3, the same steps driven by ud_card_type3.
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
                If ud_card_type3 > 0 And ud_card_type3 < 10 Then
                    cb_srch_card_type3.Select(ud_card_type3, 0)
                    cb_srch_card_type3.SelectedIndex() = ud_card_type3 - 1
                    cb_srch_item_nr3.Visible = True
                Else
                    cb_srch_card_type3.SelectedIndex() = -1
                    cb_srch_item_nr3.Visible = False
                End If
            End If

            ' Row 4, the same steps driven by ud_card_type4.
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
                If ud_card_type4 > 0 And ud_card_type4 < 10 Then
                    cb_srch_card_type4.Select(ud_card_type4, 0)
                    cb_srch_card_type4.SelectedIndex() = ud_card_type4 - 1
                    cb_srch_item_nr4.Visible = True
                Else
                    cb_srch_card_type4.SelectedIndex() = -1
                    cb_srch_item_nr4.Visible = False
                End If
            End If

            ' Row 5, the same steps driven by ud_card_type5.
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
                If ud_card_type5 > 0 And ud_card_type5 < 10 Then
                    cb_srch_card_type5.Select(ud_card_type5, 0)
                    cb_srch_card_type5.SelectedIndex() = ud_card_type5 - 1
                    cb_srch_item_nr5.Visible = True
                Else
                    cb_srch_card_type5.SelectedIndex() = -1
                    cb_srch_item_nr5.Visible = False
                End If
            End If

        Catch e As Exception
            ' The row number is joined straight onto the exception text with no separator between
            ' them.
            MsgBox("Populate_cb_srch_card_type rtn failed: " & which_one & e.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Fills all five rows in order 1 to 5 by calling the per-row routines.
    ''' </summary>
    Public Sub Populate_txt_fields()
        'purpose:   to popuate the various fields on the form
        '  Called by:   Form2_Load()
        '       Calls:  Nothing
        ' Modifies:  
        '       Uses: ud binary variables
        '             srch_factor_name() 

        Try
            ' Each row routine has its own Try, so a failure in one row is reported there and the
            ' later rows are still filled.
            Populate_txt_fields1()
            Populate_txt_fields2()
            Populate_txt_fields3()
            Populate_txt_fields4()
            Populate_txt_fields5()

        Catch e As Exception
            MsgBox("Populate_txt_fields rtn failed: " & e.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Shows row 1's factor name, its type code, a format description that depends on the item's
    ''' field type, and the number of format places.
    ''' </summary>
    Public Sub Populate_txt_fields1()
        'purpose:   to popuate the various fields on the form
        '  Called by:   Form2_Load()
        '       Calls:  Nothing
        ' Modifies:  
        '       Uses: ud binary variables
        '             srch_factor_name() 

        Try
            txt_factor_name1.Text = ud_factor_name1
            ' ud_factor_type1 is used directly as the index into the names set by
            ' Populate_Factor_Types, so 4 shows "Dbl". The value must lie in 0 to 9 to find a
            ' name.
            txt_factor_type1.Text = ud_factor_types(ud_factor_type1)
            ' With card type 0 there is no card and item to look up, so the format text box keeps
            ' whatever it already held.
            If ud_card_type1 <> 0 Then
                Dim x As String
                ' nf_type is indexed by card type minus one and item number minus one. A value of
                ' 1 selects the justification wording, and any other value selects the numbered
                ' format list. An item number of 0 gives index -1, which throws, and the Catch
                ' reports it without setting the places below.
                If Form1.nf_type(ud_card_type1 - 1, ud_item_nr1 - 1) = 1 Then
                    ' For field type 1 the format value only picks a side: 0 means left, and any
                    ' other value means right.
                    If ud_factor_format1 = 0 Then
                        x = "   Left Justified"
                    Else
                        x = "   Right Justified"
                    End If
                Else
                    ' A zero format shows a single space, so the box looks blank instead of
                    ' showing an empty entry.
                    If ud_factor_format1 = 0 Then
                        x = " "
                    Else
                        ' For format 3, Format gives "3", RSet pads it to " 3", and the text
                        ' becomes " 3-" followed by nr_format(3). Two-digit formats fill the
                        ' width, so numbers 1 to 99 line up.
                        x = RSet(Format(ud_factor_format1, "##"), 2) & "-" & Form1.nr_format(ud_factor_format1)
                    End If
                End If
                txt_factor_format1.Text = x
            End If
            ' The default of 1 is written back into the shared variable as well as the control, so
            ' later readers of ud_format_places1 also see 1.
            If ud_format_places1 = 0 Then   ' set default
                ud_format_places1 = 1
            End If
            ' A NumericUpDown throws ArgumentOutOfRangeException when the value is outside its
            ' Minimum to Maximum range, and the Catch below then reports it.
            num_format_places1.Value = ud_format_places1
        Catch e As Exception
            MsgBox("Populate_txt_fields1 rtn failed: " & e.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Row 2, the same lookups as row 1 using the ud_ variables ending in 2.
    ''' </summary>
    Public Sub Populate_txt_fields2()
        'purpose:   to popuate the various fields on the form
        '  Called by:   Form2_Load()
        '       Calls:  Nothing
        ' Modifies:  
        '       Uses: ud binary variables
        '             srch_factor_name() 

        Try
            txt_factor_name2.Text = ud_factor_name2
            txt_factor_type2.Text = ud_factor_types(ud_factor_type2)
            ' A zero card type skips the format lookup for this row.
            If ud_card_type2 <> 0 Then
                Dim x As String
                ' Card type and item number are both shifted down by one for the nf_type lookup.
                If Form1.nf_type(ud_card_type2 - 1, ud_item_nr2 - 1) = 1 Then
                    If ud_factor_format2 = 0 Then
                        x = "   Left Justified"
                    Else
                        x = "   Right Justified"
                    End If
                Else
                    If ud_factor_format2 = 0 Then
                        x = " "
                    Else
                        ' The number is right-aligned in two characters and followed by a dash and
                        ' that format's name from nr_format.
                        x = RSet(Format(ud_factor_format2, "##"), 2) & "-" & Form1.nr_format(ud_factor_format2)
                    End If
                End If
                txt_factor_format2.Text = x
            End If
            ' A zero places value becomes 1, both here and in the shared setting.
            If ud_format_places2 = 0 Then   ' set default
                ud_format_places2 = 1
            End If
            num_format_places2.Value = ud_format_places2
        Catch e As Exception
            MsgBox("Populate_txt_fields2 rtn failed: " & e.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Row 3, the same lookups as row 1 using the ud_ variables ending in 3.
    ''' </summary>
    Public Sub Populate_txt_fields3()
        'purpose:   to popuate the various fields on the form
        '  Called by:   Form2_Load()
        '       Calls:  Nothing
        ' Modifies:  
        '       Uses: ud binary variables
        '             srch_factor_name() 

        Try
            txt_factor_name3.Text = ud_factor_name3
            txt_factor_type3.Text = ud_factor_types(ud_factor_type3)
            If ud_card_type3 <> 0 Then
                Dim x As String
                ' Field type 1 gets justification wording, and every other type gets the numbered
                ' format text.
                If Form1.nf_type(ud_card_type3 - 1, ud_item_nr3 - 1) = 1 Then
                    If ud_factor_format3 = 0 Then
                        x = "   Left Justified"
                    Else
                        x = "   Right Justified"
                    End If
                Else
                    If ud_factor_format3 = 0 Then
                        x = " "
                    Else
                        x = RSet(Format(ud_factor_format3, "##"), 2) & "-" & Form1.nr_format(ud_factor_format3)
                    End If
                End If
                txt_factor_format3.Text = x
            End If
            If ud_format_places3 = 0 Then   ' set default
                ud_format_places3 = 1
            End If
            num_format_places3.Value = ud_format_places3
        Catch e As Exception
            MsgBox("Populate_txt_fields3 rtn failed: " & e.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Row 4, the same lookups as row 1 using the ud_ variables ending in 4.
    ''' </summary>
    Public Sub Populate_txt_fields4()
        'purpose:   to popuate the various fields on the form
        '  Called by:   Form2_Load()
        '       Calls:  Nothing
        ' Modifies:  
        '       Uses: ud binary variables
        '             srch_factor_name() 

        Try
            txt_factor_name4.Text = ud_factor_name4
            txt_factor_type4.Text = ud_factor_types(ud_factor_type4)
            If ud_card_type4 <> 0 Then
                Dim x As String
                ' Field type 1 gets justification wording, and every other type gets the numbered
                ' format text.
                If Form1.nf_type(ud_card_type4 - 1, ud_item_nr4 - 1) = 1 Then
                    If ud_factor_format4 = 0 Then
                        x = "   Left Justified"
                    Else
                        x = "   Right Justified"
                    End If
                Else
                    If ud_factor_format4 = 0 Then
                        x = " "
                    Else
                        x = RSet(Format(ud_factor_format4, "##"), 2) & "-" & Form1.nr_format(ud_factor_format4)
                    End If
                End If
                txt_factor_format4.Text = x
            End If
            If ud_format_places4 = 0 Then   ' set default
                ud_format_places4 = 1
            End If
            num_format_places4.Value = ud_format_places4
        Catch e As Exception
            MsgBox("Populate_txt_fields4 rtn failed: " & e.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Row 5, the same lookups as row 1 using the ud_ variables ending in 5.
    ''' </summary>
    Public Sub Populate_txt_fields5()
        'purpose:   to popuate the various fields on the form
        '  Called by:   Form2_Load()
        '       Calls:  Nothing
        ' Modifies:  
        '       Uses: ud binary variables
        '             srch_factor_name() 

        Try
            txt_factor_name5.Text = ud_factor_name5
            txt_factor_type5.Text = ud_factor_types(ud_factor_type5)
            If ud_card_type5 <> 0 Then
                Dim x As String
                ' Field type 1 gets justification wording, and every other type gets the numbered
                ' format text.
                If Form1.nf_type(ud_card_type5 - 1, ud_item_nr5 - 1) = 1 Then
                    If ud_factor_format5 = 0 Then
                        x = "   Left Justified"
                    Else
                        x = "   Right Justified"
                    End If
                Else
                    If ud_factor_format5 = 0 Then
                        x = " "
                    Else
                        x = RSet(Format(ud_factor_format5, "##"), 2) & "-" & Form1.nr_format(ud_factor_format5)
                    End If
                End If
                txt_factor_format5.Text = x
            End If
            If ud_format_places5 = 0 Then   ' set default
                ud_format_places5 = 1
            End If
            num_format_places5.Value = ud_format_places5
        Catch e As Exception
            MsgBox("Populate_txt_fields5 rtn failed: " & e.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Fills indexes 0 to 9 with the three-letter codes that the text-field routines show for each
    ''' factor type. The array needs at least ten slots, or the last assignment throws and is
    ''' reported.
    ''' </summary>
    Public Sub Populate_Factor_Types()
        '   Purpose:   populate the ud_factor_types array
        '   Called By: Form2.New()
        '      Calls:  Nothing 
        '   Modifies:  ud_factor_types()
        '   Uses:      Nothing

        Try
            ud_factor_types(0) = "Sys"
            ud_factor_types(1) = "Str"
            ud_factor_types(2) = "Int"
            ud_factor_types(3) = "Sng"
            ud_factor_types(4) = "Dbl"
            ud_factor_types(5) = "Cat"
            ud_factor_types(6) = "Usr"
            ud_factor_types(7) = "Byt"
            ud_factor_types(8) = "Aut"
            ud_factor_types(9) = "Lng"
        Catch e As Exception
            MsgBox("Populate_Factor_Types rtn failed: " & e.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' which_card is used as the using_card index exactly as passed, without the minus-one shift
    ''' the combobox code applies. The function returns True when that card is in use, and otherwise
    ''' warns and returns False.
    ''' </summary>
    Public Function validate_cb_srch_card_type(ByVal which_card)
        'purpose:   Check if selected card type is present in selfile
        '   Called by: Form2.cb_srch_card_type1_SelectIndexChanged, cb_srch_card_type1_SelectIndexChanged
        '      Calls:  Nothing
        '      Uses;   using_card()
        '   Modifies:  Nothing

        Try
            Dim msg As String
            Dim srch_result As Boolean
            srch_result = True
            ' Only an explicit False fails the check, and every other result leaves srch_result at
            ' True.
            If Form1.using_card(which_card) = False Then
                ' Chr(13) starts the second line of the warning.
                msg = "You cannot select a Card Type if you have not selected" & _
                Chr(13) & "a corresponding Card Type in the Selfil you are using."
                srch_result = False
                MsgBox(msg, MsgBoxStyle.Exclamation, "Card Type Error")
            End If
            Return (srch_result)
        Catch e As Exception
            MsgBox("validate_cb_srch_card_type rtn failed: " & e.ToString)
            ' The function has no declared return type, so Nothing is returned as an object, and a
            ' caller that reads it as a Boolean gets False.
            Return (Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds one row's item-number list for the card type stored in that row's ud_card_type, and
    ''' then reselects the stored item number. which_one outside 1 to 5 changes nothing.
    ''' </summary>
    Public Sub Populate_cb_srch_item_nr(ByVal which_one)
        'purpose:   set up the item nr combobox for the selected form card
        '   Called by: Form2.Form2_Load, cb_srch_card_type.SelectedIndex()
        '      Calls:  Nothing
        '   Modifies:  cb_srch_item_nr.items()
        '       Uses:  nf_name() 

        Try
            Dim max_i As Integer
            Dim i As Integer

            If which_one = 1 Then
                ' The box is shown first and hidden again below when the card type is out of
                ' range.
                cb_srch_item_nr1.Visible = True
                cb_srch_item_nr1.BeginUpdate()
                ' Clearing removes the items of any card type chosen earlier, and also drops the
                ' selection.
                cb_srch_item_nr1.Items.Clear()
                cb_srch_item_nr1.EndUpdate()
                If ud_card_type1 > 0 And ud_card_type1 < 10 Then
                    cb_srch_item_nr1.BeginUpdate()
                    ' The item count for the card comes from nc_max_card_factors, and a count of 0
                    ' or less leaves the list empty.
                    max_i = Form1.nc_max_card_factors(ud_card_type1 - 1)
                    For i = 1 To max_i
                        ' Entry i shows the number i unpadded, then the name in nf_name column
                        ' i-1, so i = 1 gives "1 " followed by nf_name(card - 1, 0).
                        cb_srch_item_nr1.Items.Add(Format(i, "##0") & " " & Form1.nf_name(ud_card_type1 - 1, i - 1))
                    Next i
                    cb_srch_item_nr1.EndUpdate()

                    ' The item is reselected only when ud_item_nr1 lies in 1 to the card's count.
                    ' For example, item 3 of 5 selects index 2, and an item number of 0 or above
                    ' the count leaves nothing selected.
                    If ud_card_type1 > 0 And ud_item_nr1 <= Form1.nc_max_card_factors(ud_card_type1 - 1) _
                    And ud_item_nr1 > 0 Then
                        cb_srch_item_nr1.SelectedIndex() = ud_item_nr1 - 1
                    End If
                Else
                    cb_srch_item_nr1.Visible = False
                End If
            End If

            ' Row 2, the same rebuild driven by ud_card_type2 and ud_item_nr2.
            If which_one = 2 Then
                cb_srch_item_nr2.Visible = True
                cb_srch_item_nr2.BeginUpdate()
                cb_srch_item_nr2.Items.Clear()
                cb_srch_item_nr2.EndUpdate()
                If ud_card_type2 > 0 And ud_card_type2 < 10 Then
                    cb_srch_item_nr2.BeginUpdate()
                    max_i = Form1.nc_max_card_factors(ud_card_type2 - 1)
                    For i = 1 To max_i
                        cb_srch_item_nr2.Items.Add(Format(i, "##0") & " " & Form1.nf_name(ud_card_type2 - 1, i - 1))
                    Next i
                    cb_srch_item_nr2.EndUpdate()

                    ' Reselects only when the stored item number still exists for this card type.
                    If ud_card_type2 > 0 And ud_item_nr2 <= Form1.nc_max_card_factors(ud_card_type2 - 1) _
                    And ud_item_nr2 > 0 Then
                        cb_srch_item_nr2.SelectedIndex() = ud_item_nr2 - 1
                    End If
                Else
                    cb_srch_item_nr2.Visible = False
                End If
            End If

            ' Row 3, the same rebuild driven by ud_card_type3 and ud_item_nr3.
            If which_one = 3 Then
                cb_srch_item_nr3.Visible = True
                cb_srch_item_nr3.BeginUpdate()
                cb_srch_item_nr3.Items.Clear()
                cb_srch_item_nr3.EndUpdate()
                If ud_card_type3 > 0 And ud_card_type3 < 10 Then
                    cb_srch_item_nr3.BeginUpdate()
                    max_i = Form1.nc_max_card_factors(ud_card_type3 - 1)
                    For i = 1 To max_i
                        cb_srch_item_nr3.Items.Add(Format(i, "##0") & " " & Form1.nf_name(ud_card_type3 - 1, i - 1))
                    Next i
                    cb_srch_item_nr3.EndUpdate()

                    If ud_card_type3 > 0 And ud_item_nr3 <= Form1.nc_max_card_factors(ud_card_type3 - 1) _
                    And ud_item_nr3 > 0 Then
                        cb_srch_item_nr3.SelectedIndex() = ud_item_nr3 - 1
                    End If
                Else
                    cb_srch_item_nr3.Visible = False
                End If
            End If

            ' Row 4, the same rebuild driven by ud_card_type4 and ud_item_nr4.
            If which_one = 4 Then
                cb_srch_item_nr4.Visible = True
                cb_srch_item_nr4.BeginUpdate()
                cb_srch_item_nr4.Items.Clear()
                cb_srch_item_nr4.EndUpdate()
                If ud_card_type4 > 0 And ud_card_type4 < 10 Then
                    cb_srch_item_nr4.BeginUpdate()
                    max_i = Form1.nc_max_card_factors(ud_card_type4 - 1)
                    For i = 1 To max_i
                        cb_srch_item_nr4.Items.Add(Format(i, "##0") & " " & Form1.nf_name(ud_card_type4 - 1, i - 1))
                    Next i
                    cb_srch_item_nr4.EndUpdate()

                    If ud_card_type4 > 0 And ud_item_nr4 <= Form1.nc_max_card_factors(ud_card_type4 - 1) _
                    And ud_item_nr4 > 0 Then
                        cb_srch_item_nr4.SelectedIndex() = ud_item_nr4 - 1
                    End If
                Else
                    cb_srch_item_nr4.Visible = False
                End If
            End If

            ' Row 5, the same rebuild driven by ud_card_type5 and ud_item_nr5.
            If which_one = 5 Then
                cb_srch_item_nr5.Visible = True
                cb_srch_item_nr5.BeginUpdate()
                cb_srch_item_nr5.Items.Clear()
                cb_srch_item_nr5.EndUpdate()
                If ud_card_type5 > 0 And ud_card_type5 < 10 Then
                    cb_srch_item_nr5.BeginUpdate()
                    max_i = Form1.nc_max_card_factors(ud_card_type5 - 1)
                    For i = 1 To max_i
                        cb_srch_item_nr5.Items.Add(Format(i, "##0") & " " & Form1.nf_name(ud_card_type5 - 1, i - 1))
                    Next i
                    cb_srch_item_nr5.EndUpdate()

                    If ud_card_type5 > 0 And ud_item_nr5 <= Form1.nc_max_card_factors(ud_card_type5 - 1) _
                    And ud_item_nr5 > 0 Then
                        cb_srch_item_nr5.SelectedIndex() = ud_item_nr5 - 1
                    End If
                Else
                    ' An out-of-range card type hides the emptied list for row 5.
                    cb_srch_item_nr5.Visible = False
                End If
            End If

        Catch e As Exception
            ' As in the card-type routine, the row number runs straight into the exception text.
            MsgBox("Populate_cb_srch_item_nr rtn failed: " & which_one & e.ToString)
        End Try
    End Sub

End Class
