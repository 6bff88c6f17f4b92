Partial Public Class Form2a
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A search line may use card type 0 (no search) or one of the card types ticked for the table.
    ''' </summary>
    Public Function validate_lb_srch_card_type(ByVal card As String) As Boolean
        ' Box n stands for card type n, at index n - 1.
        Dim ct() As CheckBox = {cb_ct1, cb_ct2, cb_ct3, cb_ct4, cb_ct5, cb_ct6, cb_ct7, cb_ct8, cb_ct9}
        ' Only the exact text "0" passes as no search. Any other text must give 1..9 with its box
        ' ticked, so "4" fails when cb_ct4 is clear.
        If card = "0" Then Return True
        If Val(card) >= 1 And Val(card) <= 9 Then
            If ct(Val(card) - 1).Checked Then Return True
        End If
        MsgBox("Card type " & card & " is not one of this table's card types")
        Return False
    End Function

    ''' <summary>
    ''' Fills search line which_one's item list with the chosen card type's factor names and selects
    ''' the stored item (as 014_UV050N75 Form2 does for its combo boxes); card type 0 hides the line.
    ''' </summary>
    Public Sub Populate_lb_srch_item_nr(ByVal which_one As Object)
        Dim card_type() As ListBox = {lb_srch_card_type1, lb_srch_card_type2, lb_srch_card_type3, lb_srch_card_type4, lb_srch_card_type5}
        Dim item_nr() As ListBox = {lb_srch_item_nr1, lb_srch_item_nr2, lb_srch_item_nr3, lb_srch_item_nr4, lb_srch_item_nr5}
        Dim condition() As ListBox = {lb_srch_condition1, lb_srch_condition2, lb_srch_condition3, lb_srch_condition4, lb_srch_condition5}
        Dim relation() As ListBox = {lb_srch_relation1, lb_srch_relation2, lb_srch_relation3, lb_srch_relation4, lb_srch_relation5}
        Dim srch_string() As TextBox = {txt_srch_string1, txt_srch_string2, txt_srch_string3, txt_srch_string4, txt_srch_string5}
        Dim line() As ListBox = {lb_srch_line1, lb_srch_line2, lb_srch_line3, lb_srch_line4, lb_srch_line5}
        Dim i As Integer, card As Integer, loopcntr As Integer
        Try
            ' which_one is 1-based, and values outside 1..5 return without touching any control.
            If which_one < 1 Or which_one > 5 Then Exit Sub
            i = which_one - 1
            ' Cleared first so a change of card type never leaves the previous card's factors in
            ' the list.
            item_nr(i).Items.Clear()
            ' The card type is the first character of the selected item, so "3 ..." gives 3 and
            ' the item "0" hides the line.
            card = Val(Mid(card_type(i).SelectedItem, 1, 1))
            If card <> 0 Then
                item_nr(i).Visible = True
                condition(i).Visible = True
                srch_string(i).Visible = True
                line(i).Visible = True
                ' Adds one item per factor of the card, numbered from 1. Format with "##0" does
                ' not pad, so factor 5 reads "5 " followed by its name.
                For loopcntr = 1 To Form1.nc_max_card_factors(card - 1)
                    item_nr(i).Items.Add(Format(loopcntr, "##0") & " " & Form1.nf_name(card - 1, loopcntr - 1))
                Next loopcntr
                ' The stored item is selected only when the record's card type is nonzero and the
                ' item lies in 1..factor count, so item 4 selects index 3.
                Form1.selfil_srch_card_type(i) = Asc(Mid(temp_selfil_line, i * 33 + 136, 1))
                Form1.selfil_srch_item_nr(i) = Asc(Mid(temp_selfil_line, i * 33 + 137, 1))
                If Form1.selfil_srch_card_type(i) > 0 And Form1.selfil_srch_item_nr(i) > 0 And _
                    Form1.selfil_srch_item_nr(i) <= Form1.nc_max_card_factors(card - 1) Then
                    item_nr(i).SelectedIndex = Form1.selfil_srch_item_nr(i) - 1
                End If
            Else
                item_nr(i).Visible = False
                condition(i).Visible = False
                relation(i).Visible = False
                srch_string(i).Visible = False
                line(i).Visible = False
            End If
        Catch ex As Exception
            ' The message includes which search line failed, along with the exception.
            MsgBox("Populate_lb_srch_item_nr rtn failed: " & which_one & ex.ToString)
        End Try
    End Sub

End Class
