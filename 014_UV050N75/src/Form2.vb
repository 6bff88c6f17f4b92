Imports System.ComponentModel
Imports System.IO

Partial Public Class Form2
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Friend WithEvents lb_srch_relation1 As System.Windows.Forms.ListBox
    Friend WithEvents txt_srch_string1 As System.Windows.Forms.TextBox
    Friend WithEvents txt_srch_string2 As System.Windows.Forms.TextBox
    Friend WithEvents lb_srch_relation2 As System.Windows.Forms.ListBox
    Friend WithEvents txt_srch_string3 As System.Windows.Forms.TextBox
    Friend WithEvents lb_srch_relation3 As System.Windows.Forms.ListBox
    Friend WithEvents txt_srch_string4 As System.Windows.Forms.TextBox
    Friend WithEvents lb_srch_relation4 As System.Windows.Forms.ListBox
    Friend WithEvents txt_srch_string5 As System.Windows.Forms.TextBox
    Friend WithEvents lb_srch_relation5 As System.Windows.Forms.ListBox
    Friend WithEvents cbo_srch_card_type1 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_card_type2 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_card_type3 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_card_type4 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_card_type5 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_item_nr1 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_item_nr2 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_item_nr3 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_item_nr4 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_item_nr5 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_condition1 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_condition2 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_condition3 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_condition4 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_condition5 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_line1 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_line2 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_line3 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_line4 As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_srch_line5 As System.Windows.Forms.ComboBox

#End Region

    ''' <summary>
    ''' Holds the stored selection record that Populate_lb_srch_item_nr reads by character position,
    ''' so it must be filled before that routine runs. Each criterion takes a 33-character block,
    ''' and criterion 1's card type and item number sit at characters 136 and 137.
    ''' </summary>
    Private temp_selfil_line As String

#Region "GUI Subroutines"

    ''' <summary>
    ''' Rebuilds one criterion row on the screen. which_one picks the row, from 1 to 5, and any
    ''' other value leaves the form unchanged. The five blocks below differ only in the control
    ''' suffix and the record offset, so a change to one has to be repeated in all five.
    ''' </summary>
    Public Sub Populate_lb_srch_item_nr(ByVal which_one As Object)
        'This subroutine shows what item numbers have been set up for the corresponding historical data card type selected in both
        'the changes made last edit search field and also the selected file criteria corresponding card type item number field.
        'This routine also sets the item number after reading in whatever item number for that card was selected for the search
        'from disk (database).  On leaving this screen the corresponding card type and item number are selected into the array to 
        'be used for later file searchs.

        Dim loopcntr, real_array_nr As Integer

        ' Any failure in a block goes to the message box below. The row may then be left half
        ' updated, because the fields are already made visible before the record is read.
        Try


            ' Criterion 1 block. Its stored card type and item number are at characters 136 and
            ' 137 of temp_selfil_line.
            If which_one = 1 Then

                ' These fields are shown first and hidden again in the Else branch when no card
                ' type is chosen. The relation list is only ever hidden here, never shown.
                cbo_srch_item_nr1.Visible = True
                cbo_srch_condition1.Visible = True
                txt_srch_string1.Visible = True
                cbo_srch_line1.Visible = True

                cbo_srch_item_nr1.BeginUpdate()
                ' Clearing the list also resets SelectedIndex to -1. So when the stored values
                ' fail the checks below, nothing stays selected from an earlier card type. A
                ' hidden row is also left with an empty list.
                cbo_srch_item_nr1.Items.Clear()
                cbo_srch_item_nr1.EndUpdate()

                ' The first character of the selected card type entry is read as the card type
                ' digit, so only single-digit card types can be told apart. "0" hides the row and
                ' leaves the Form1 selection arrays untouched.
                If Mid(cbo_srch_card_type1.SelectedItem, 1, 1) <> "0" Then

                    cbo_srch_item_nr1.BeginUpdate()

                    ' The card type digit is 1-based and the Form1 arrays are 0-based, hence the
                    ' -1. For example, an entry starting with "3" reads nc_max_card_factors(2).
                    real_array_nr = Form1.nc_max_card_factors(Val(Mid(cbo_srch_card_type1.SelectedItem, 1, 1)) - 1)

                    For loopcntr = 1 To real_array_nr

                        ' "##0" adds no padding, so 7 becomes "7" and 12 becomes "12". Entry k
                        ' lands at index k-1, which the SelectedIndex assignment below relies on.
                        cbo_srch_item_nr1.Items.Add(Format(loopcntr, "##0") & " " & Form1.nf_name(Val(Mid(cbo_srch_card_type1.SelectedItem, 1, 1)) - 1, loopcntr - 1))

                    Next loopcntr

                    cbo_srch_item_nr1.EndUpdate()

                    '************************************************************************************
                    'Read from disk (database) what item number the corresponding card type was set too:
                    '************************************************************************************

                    'NOTE: The item number is stored as: real item number + 1, so the act of disk storage I set the item number 4 as
                    'asc("5"). And for item number #2, I set: asc("3"). Taking asc("3") - 1 = #2 and I take asc("5") - 1 = #4.
                    'This is exactly the same as what was done with the card type, so card type is stored as: real card type + 1, so
                    'the act of storage on disk I store card type #0 as asc("1"). And for card type #1 as asc("2").  Taking
                    'asc("2") - 1 = card type #1 and asc("1") - 1 = card type #0.

                    Form1.selfil_srch_card_type(which_one - 1) = Asc(Mid(temp_selfil_line, ((which_one - 1) * 33) + 136, 1))
                    ' Both values are raw character codes from the record, and no offset is taken
                    ' off before the checks below. The record must reach character 137 +
                    ' 33*(which_one-1), for example 269 for criterion 5. If it is shorter, Mid
                    ' returns an empty string, Asc throws, and the Catch shows its message.
                    Form1.selfil_srch_item_nr(which_one - 1) = Asc(Mid(temp_selfil_line, ((which_one - 1) * 33) + 137, 1))

                    '************************************************************************************

                    'Set corresponding item number here for this cbo_item_nr1 box field itself in the screen after reading the
                    'selected file criteria from disk (database), 

                    If Form1.selfil_srch_card_type(which_one - 1) = Val(Mid(cbo_srch_card_type1.SelectedItem, 1, 1)) And _
                        Form1.selfil_srch_item_nr(which_one - 1) <= Form1.nc_max_card_factors(Val(Mid(cbo_srch_card_type1.SelectedItem, 1, 1)) - 1) And _
                            Form1.selfil_srch_item_nr(which_one - 1) > 0 Then

                        ' The stored code is used directly as the 1-based item number: code 3
                        ' selects index 2, the entry "3 ...". The upper bound is taken from the
                        ' card type now selected in the combo box, which the stored card type
                        ' has to match.
                        cbo_srch_item_nr1.SelectedIndex = Form1.selfil_srch_item_nr(which_one - 1) - 1

                    End If

                Else

                    ' With card type "0" the whole row is hidden, including the relation list.
                    cbo_srch_item_nr1.Visible = False
                    cbo_srch_condition1.Visible = False
                    lb_srch_relation1.Visible = False
                    txt_srch_string1.Visible = False
                    cbo_srch_line1.Visible = False

                End If

            End If

            ' Criterion 2 block, a copy of criterion 1 with suffix 2. Its stored fields are at
            ' characters 169 and 170 (136 + 33, 137 + 33).
            If which_one = 2 Then

                cbo_srch_item_nr2.Visible = True
                cbo_srch_condition2.Visible = True
                txt_srch_string2.Visible = True
                cbo_srch_line2.Visible = True

                cbo_srch_item_nr2.BeginUpdate()
                cbo_srch_item_nr2.Items.Clear()
                cbo_srch_item_nr2.EndUpdate()

                If Mid(cbo_srch_card_type2.SelectedItem, 1, 1) <> "0" Then

                    cbo_srch_item_nr2.BeginUpdate()

                    real_array_nr = Form1.nc_max_card_factors(Val(Mid(cbo_srch_card_type2.SelectedItem, 1, 1)) - 1)

                    For loopcntr = 1 To real_array_nr

                        cbo_srch_item_nr2.Items.Add(Format(loopcntr, "##0") & " " & Form1.nf_name(Val(Mid(cbo_srch_card_type2.SelectedItem, 1, 1)) - 1, loopcntr - 1))

                    Next loopcntr

                    cbo_srch_item_nr2.EndUpdate()

                    '************************************************************************************
                    'Read from disk (database) what item number the corresponding card type was set too:
                    '************************************************************************************

                    'NOTE: The item number is stored as: real item number + 1, so the act of disk storage I set the item number 4 as
                    'asc("5"). And for item number #2, I set: asc("3"). Taking asc("3") - 1 = #2 and I take asc("5") - 1 = #4.
                    'This is exactly the same as what was done with the card type, so card type is stored as: real card type + 1, so
                    'the act of storage on disk I store card type #0 as asc("1"). And for card type #1 as asc("2").  Taking
                    'asc("2") - 1 = card type #1 and asc("1") - 1 = card type #0.

                    Form1.selfil_srch_card_type(which_one - 1) = Asc(Mid(temp_selfil_line, ((which_one - 1) * 33) + 136, 1))
                    Form1.selfil_srch_item_nr(which_one - 1) = Asc(Mid(temp_selfil_line, ((which_one - 1) * 33) + 137, 1))

                    '************************************************************************************

                    'Set corresponding item number here for this cbo_item_nr2 box field itself in the screen after reading the
                    'selected file criteria from disk (database), 

                    If Form1.selfil_srch_card_type(which_one - 1) = Val(Mid(cbo_srch_card_type2.SelectedItem, 1, 1)) And _
                        Form1.selfil_srch_item_nr(which_one - 1) <= Form1.nc_max_card_factors(Val(Mid(cbo_srch_card_type2.SelectedItem, 1, 1)) - 1) And _
                            Form1.selfil_srch_item_nr(which_one - 1) > 0 Then

                        cbo_srch_item_nr2.SelectedIndex = Form1.selfil_srch_item_nr(which_one - 1) - 1

                    End If

                Else

                    cbo_srch_item_nr2.Visible = False
                    cbo_srch_condition2.Visible = False
                    lb_srch_relation2.Visible = False
                    txt_srch_string2.Visible = False
                    cbo_srch_line2.Visible = False

                End If

            End If

            ' Criterion 3 block. Its stored fields are at characters 202 and 203.
            If which_one = 3 Then

                cbo_srch_item_nr3.Visible = True
                cbo_srch_condition3.Visible = True
                txt_srch_string3.Visible = True
                cbo_srch_line3.Visible = True

                cbo_srch_item_nr3.BeginUpdate()
                cbo_srch_item_nr3.Items.Clear()
                cbo_srch_item_nr3.EndUpdate()

                If Mid(cbo_srch_card_type3.SelectedItem, 1, 1) <> "0" Then

                    cbo_srch_item_nr3.BeginUpdate()

                    real_array_nr = Form1.nc_max_card_factors(Val(Mid(cbo_srch_card_type3.SelectedItem, 1, 1)) - 1)

                    For loopcntr = 1 To real_array_nr

                        cbo_srch_item_nr3.Items.Add(Format(loopcntr, "##0") & " " & Form1.nf_name(Val(Mid(cbo_srch_card_type3.SelectedItem, 1, 1)) - 1, loopcntr - 1))

                    Next loopcntr

                    cbo_srch_item_nr3.EndUpdate()

                    '************************************************************************************
                    'Read from disk (database) what item number the corresponding card type was set too:
                    '************************************************************************************

                    'NOTE: The item number is stored as: real item number + 1, so the act of disk storage I set the item number 4 as
                    'asc("5"). And for item number #2, I set: asc("3"). Taking asc("3") - 1 = #2 and I take asc("5") - 1 = #4.
                    'This is exactly the same as what was done with the card type, so card type is stored as: real card type + 1, so
                    'the act of storage on disk I store card type #0 as asc("1"). And for card type #1 as asc("2").  Taking
                    'asc("2") - 1 = card type #1 and asc("1") - 1 = card type #0.

                    Form1.selfil_srch_card_type(which_one - 1) = Asc(Mid(temp_selfil_line, ((which_one - 1) * 33) + 136, 1))
                    Form1.selfil_srch_item_nr(which_one - 1) = Asc(Mid(temp_selfil_line, ((which_one - 1) * 33) + 137, 1))

                    '************************************************************************************

                    'Set corresponding item number here for this cbo_item_nr3 box field itself in the screen after reading the
                    'selected file criteria from disk (database), 

                    If Form1.selfil_srch_card_type(which_one - 1) = Val(Mid(cbo_srch_card_type3.SelectedItem, 1, 1)) And _
                        Form1.selfil_srch_item_nr(which_one - 1) <= Form1.nc_max_card_factors(Val(Mid(cbo_srch_card_type3.SelectedItem, 1, 1)) - 1) And _
                            Form1.selfil_srch_item_nr(which_one - 1) > 0 Then

                        cbo_srch_item_nr3.SelectedIndex = Form1.selfil_srch_item_nr(which_one - 1) - 1

                    End If

                Else

                    cbo_srch_item_nr3.Visible = False
                    cbo_srch_condition3.Visible = False
                    lb_srch_relation3.Visible = False
                    txt_srch_string3.Visible = False
                    cbo_srch_line3.Visible = False

                End If

            End If

            ' Criterion 4 block. Its stored fields are at characters 235 and 236.
            If which_one = 4 Then

                cbo_srch_item_nr4.Visible = True
                cbo_srch_condition4.Visible = True
                txt_srch_string4.Visible = True
                cbo_srch_line4.Visible = True

                cbo_srch_item_nr4.BeginUpdate()
                cbo_srch_item_nr4.Items.Clear()
                cbo_srch_item_nr4.EndUpdate()

                If Mid(cbo_srch_card_type4.SelectedItem, 1, 1) <> "0" Then

                    cbo_srch_item_nr4.BeginUpdate()

                    real_array_nr = Form1.nc_max_card_factors(Val(Mid(cbo_srch_card_type4.SelectedItem, 1, 1)) - 1)

                    For loopcntr = 1 To real_array_nr

                        cbo_srch_item_nr4.Items.Add(Format(loopcntr, "##0") & " " & Form1.nf_name(Val(Mid(cbo_srch_card_type4.SelectedItem, 1, 1)) - 1, loopcntr - 1))

                    Next loopcntr

                    cbo_srch_item_nr4.EndUpdate()

                    '************************************************************************************
                    'Read from disk (database) what item number the corresponding card type was set too:
                    '************************************************************************************

                    'NOTE: The item number is stored as: real item number + 1, so the act of disk storage I set the item number 4 as
                    'asc("5"). And for item number #2, I set: asc("3"). Taking asc("3") - 1 = #2 and I take asc("5") - 1 = #4.
                    'This is exactly the same as what was done with the card type, so card type is stored as: real card type + 1, so
                    'the act of storage on disk I store card type #0 as asc("1"). And for card type #1 as asc("2").  Taking
                    'asc("2") - 1 = card type #1 and asc("1") - 1 = card type #0.

                    Form1.selfil_srch_card_type(which_one - 1) = Asc(Mid(temp_selfil_line, ((which_one - 1) * 33) + 136, 1))
                    Form1.selfil_srch_item_nr(which_one - 1) = Asc(Mid(temp_selfil_line, ((which_one - 1) * 33) + 137, 1))

                    '************************************************************************************

                    'Set corresponding item number here for this cbo_item_nr4 box field itself in the screen after reading the
                    'selected file criteria from disk (database), 

                    If Form1.selfil_srch_card_type(which_one - 1) = Val(Mid(cbo_srch_card_type4.SelectedItem, 1, 1)) And _
                        Form1.selfil_srch_item_nr(which_one - 1) <= Form1.nc_max_card_factors(Val(Mid(cbo_srch_card_type4.SelectedItem, 1, 1)) - 1) And _
                            Form1.selfil_srch_item_nr(which_one - 1) > 0 Then

                        cbo_srch_item_nr4.SelectedIndex = Form1.selfil_srch_item_nr(which_one - 1) - 1

                    End If

                Else

                    cbo_srch_item_nr4.Visible = False
                    cbo_srch_condition4.Visible = False
                    lb_srch_relation4.Visible = False
                    txt_srch_string4.Visible = False
                    cbo_srch_line4.Visible = False

                End If

            End If

            ' Criterion 5 block. Its stored fields are at characters 268 and 269, so the record
            ' must be at least 269 characters long for this row.
            If which_one = 5 Then

                cbo_srch_item_nr5.Visible = True
                cbo_srch_condition5.Visible = True
                txt_srch_string5.Visible = True
                cbo_srch_line5.Visible = True

                cbo_srch_item_nr5.BeginUpdate()
                cbo_srch_item_nr5.Items.Clear()
                cbo_srch_item_nr5.EndUpdate()

                If Mid(cbo_srch_card_type5.SelectedItem, 1, 1) <> "0" Then

                    cbo_srch_item_nr5.BeginUpdate()

                    real_array_nr = Form1.nc_max_card_factors(Val(Mid(cbo_srch_card_type5.SelectedItem, 1, 1)) - 1)

                    For loopcntr = 1 To real_array_nr

                        cbo_srch_item_nr5.Items.Add(Format(loopcntr, "##0") & " " & Form1.nf_name(Val(Mid(cbo_srch_card_type5.SelectedItem, 1, 1)) - 1, loopcntr - 1))

                    Next loopcntr

                    cbo_srch_item_nr5.EndUpdate()

                    '************************************************************************************
                    'Read from disk (database) what item number the corresponding card type was set too:
                    '************************************************************************************

                    'NOTE: The item number is stored as: real item number + 1, so the act of disk storage I set the item number 4 as
                    'asc("5"). And for item number #2, I set: asc("3"). Taking asc("3") - 1 = #2 and I take asc("5") - 1 = #4.
                    'This is exactly the same as what was done with the card type, so card type is stored as: real card type + 1, so
                    'the act of storage on disk I store card type #0 as asc("1"). And for card type #1 as asc("2").  Taking
                    'asc("2") - 1 = card type #1 and asc("1") - 1 = card type #0.

                    Form1.selfil_srch_card_type(which_one - 1) = Asc(Mid(temp_selfil_line, ((which_one - 1) * 33) + 136, 1))
                    Form1.selfil_srch_item_nr(which_one - 1) = Asc(Mid(temp_selfil_line, ((which_one - 1) * 33) + 137, 1))

                    '************************************************************************************

                    'Set corresponding item number here for this cbo_item_nr5 box field itself in the screen after reading the
                    'selected file criteria from disk (database), 

                    If Form1.selfil_srch_card_type(which_one - 1) = Val(Mid(cbo_srch_card_type5.SelectedItem, 1, 1)) And _
                        Form1.selfil_srch_item_nr(which_one - 1) <= Form1.nc_max_card_factors(Val(Mid(cbo_srch_card_type5.SelectedItem, 1, 1)) - 1) And _
                            Form1.selfil_srch_item_nr(which_one - 1) > 0 Then

                        cbo_srch_item_nr5.SelectedIndex = Form1.selfil_srch_item_nr(which_one - 1) - 1

                    End If

                Else

                    cbo_srch_item_nr5.Visible = False
                    cbo_srch_condition5.Visible = False
                    lb_srch_relation5.Visible = False
                    txt_srch_string5.Visible = False
                    cbo_srch_line5.Visible = False

                End If

            End If

        Catch ex As Exception

            ' which_one is joined straight onto the exception text with no separator, for example
            ' "failed: 3System.ArgumentException...".
            MsgBox("Populate_lb_srch_item_nr rtn failed: " & which_one & ex.ToString)

        End Try

    End Sub

#End Region


End Class
