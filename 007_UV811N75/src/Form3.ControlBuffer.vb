' Keeps the import settings in univers_control_data_buffer, a string whose leading characters hold
' one-character codes, and shows them on this form. Populate_Control_Buffer_Area reads the buffer
' into the controls and writes defaults into any position that holds a space. The CheckedChanged
' and ValueChanged handlers then write each user change back into the same position, and
' Unload_Control_Buffer saves the whole string to disk. Setting a control from code fires its
' handler too, so loading the buffer can rewrite other positions along the way. The remaining
' routines list Form2's compiled items, clear a record in a binary file, and hand control back to
' Form1.
Option Strict Off
Imports System.IO

Partial Public Class Form3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' If a print file is open, asks whether to print it before the form closes. No closes the
    ''' writer and deletes the file. Yes closes the writer and runs an external program on the file,
    ''' with Shell waiting for it to exit. Form1 is shown and its list refreshed only after that
    ''' step finishes.
    ''' </summary>
    Public Sub Process_Quit_Button()
        Try
            If print_file_open Then
                print_file_open = False

                Dim ans As MsgBoxResult = MsgBox("You have created a Print file." & _
                                         "  Do you wish to Print it?", _
                                              MsgBoxStyle.YesNo, "Import Exception Report")
                If ans = MsgBoxResult.No Then
                    sw.Close()
                    My.Computer.FileSystem.DeleteFile(print_pathfile)
                Else
                    sw.Close()

                    ' Builds a command line of the form "my_path\exe" /YES
                    ' /VALGEN="print_pathfile", with both paths quoted so spaces in folder names
                    ' survive.
                    Dim univ_wrk As String = ControlChars.Quote & my_path & "\" _
                    & Form1.rtn.universp_exe & ControlChars.Quote _
                    & " /YES /VALGEN=" & ControlChars.Quote _
                    & print_pathfile & ControlChars.Quote
                    Shell(univ_wrk, AppWinStyle.NormalFocus, True)
                End If
                print_file_open = False
            End If

            ' Form1 is moved to the top-left corner, made visible and refreshed before this form
            ' hides and closes, so the user always lands back on the main list.
            Form1.SetDesktopLocation(0, 0)
            Form1.Visible = True
            Form1.Activate()
            Form1.Populate_List_Box()

            Me.Visible = False
            Me.Close()
        Catch ex As Exception
            MsgBox("Process_Quit_Button rtn failed: " & ex.ToString)
            Quit_Import()
        End Try
    End Sub

    ''' <summary>
    ''' Blanks out this form's entry in a binary file whose name joins three Form1.rtn values and
    ''' sits under data_path. Nothing happens if that file does not exist.
    ''' </summary>
    Public Sub Release_Selfil_Entry_In_UV011()

        Try
            u011_file_id = Form1.rtn.sysparfile & Form1.rtn.z_ver & Form1.rtn.z_user
            u011_pathfile = data_path & u011_file_id

            If IO.File.Exists(u011_pathfile) Then
                FileOpen(3, u011_pathfile, OpenMode.Binary)
                ' Seek positions are 1-based, hence the +1. For example, lsn = 2 gives
                ' ((2*50)+50)*4+1 = 601.
                Seek(3, ((lsn * 50) + 50) * 4 + 1)
                For loop1 As Integer = 1 To 8
                    FilePut(3, ControlChars.NullChar)
                Next loop1
                ' Writes 8 null characters, reads 4 bytes only to step past them unchanged, then
                ' writes 108 more nulls.
                Dim x As Byte

                For loop1 As Integer = 1 To 4
                    FileGet(3, x)
                Next loop1
                For loop1 As Integer = 1 To 108
                    FilePut(3, ControlChars.NullChar)
                Next loop1
                FileClose(3)
            End If
        Catch ex As Exception
            MsgBox("Release_Selfil_Entry_In_UV011 rtn failed: " & ex.ToString)
            Quit_Import()
        End Try
    End Sub

    ''' <summary>
    ''' Fills ListBox1 with one display row per compiled Form2 item. Slots from 1 to ud_max_compiled
    ''' that are empty are skipped.
    ''' </summary>
    Public Sub Populate_lb_Import_Data()

        Try
            ListBox1.BeginUpdate()
            With Form2

                ' The loop counter is Form2's own ud field, so Update_ud_Items_From_Table and the
                ' ud_* values it sets all refer to the current slot.
                For .ud = 1 To Form2.ud_max_compiled

                    If Form2.univers_data(.ud) = Nothing Then
                        Continue For
                    Else
                        Form2.Update_ud_Items_From_Table()

                        Dim ud_temp_low_limit, ud_temp_high_limit, ud_temp_default_limit, ud_temp_data_format As String
                        ud_temp_low_limit = Nothing
                        ud_temp_high_limit = Nothing
                        ud_temp_default_limit = Nothing
                        ud_temp_data_format = Nothing

                        ' nf_type, nc_card_name and nf_name are indexed from zero, so 1 is
                        ' subtracted from the card type and item number. A type code not listed
                        ' here leaves the four temp strings as Nothing, and those parts of the row
                        ' come out empty.
                        Select Case Form1.nf_type(Form2.ud_card_type - 1, Form2.ud_item_nr - 1)

                            Case 1 'UPPER CASE ALPHANUMERIC 
                                ' For upper case alphanumeric items, a leading null character is
                                ' shown as "Low Value" and a leading Chr(255) as "High Value". The
                                ' default value is checked for both.
                                If Mid(Form2.ud_low_limit, 1, 1) = vbNullChar Then
                                    ud_temp_low_limit = "Low Value"
                                Else
                                    ud_temp_low_limit = Form2.ud_low_limit
                                End If
                                If Mid(Form2.ud_high_limit, 1, 1) = Chr(255) Then
                                    ud_temp_high_limit = "High Value"
                                Else
                                    ud_temp_high_limit = Form2.ud_high_limit
                                End If
                                If Mid(Form2.ud_default_limit, 1, 1) = vbNullChar Then
                                    ud_temp_default_limit = "Low Value"
                                ElseIf Mid(Form2.ud_default_limit, 1, 1) = Chr(255) Then
                                    ud_temp_default_limit = "High Value"
                                Else
                                    ud_temp_default_limit = Form2.ud_default_limit
                                End If
                                ud_temp_data_format = " "

                            Case 2 'DISPLAY NUMERIC INTEGER 
                                ud_temp_low_limit = Form2.ud_low_limit.ToString
                                ud_temp_high_limit = Form2.ud_high_limit.ToString
                                ud_temp_default_limit = Form2.ud_default_limit.ToString
                                ' Format codes above 127 are labelled packed, all others unpacked,
                                ' followed by the raw code. A code of 130 gives "Pkd .130" and 2
                                ' gives "Unp .2". The decimal, signed and date branches apply the
                                ' same rule.
                                If Form2.ud_data_format > 127 Then
                                    ud_temp_data_format = "Pkd ." & Form2.ud_data_format
                                Else
                                    ud_temp_data_format = "Unp ." & Form2.ud_data_format
                                End If

                            Case 3 'DISPLAY NUMERIC DECIMAL
                                ud_temp_low_limit = Form2.ud_low_limit.ToString
                                ud_temp_high_limit = Form2.ud_high_limit.ToString
                                Dim xxx As String = Form2.ud_default_limit
                                ud_temp_default_limit = Form2.ud_default_limit.ToString
                                If Form2.ud_data_format > 127 Then
                                    ud_temp_data_format = "Pkd ." & Form2.ud_data_format
                                Else
                                    ud_temp_data_format = "Unp ." & Form2.ud_data_format
                                End If

                            Case 4 'DISPLAY SIGN DECIMAL
                                ud_temp_low_limit = Form2.ud_low_limit.ToString
                                ud_temp_high_limit = Form2.ud_high_limit.ToString
                                ud_temp_default_limit = Form2.ud_default_limit.ToString
                                If Form2.ud_data_format > 127 Then
                                    ud_temp_data_format = "Pkd ." & Form2.ud_data_format
                                Else
                                    ud_temp_data_format = "Unp ." & Form2.ud_data_format
                                End If

                            Case 5, 7 'MIXED CASE ALPHANUMERIC  & LOWER CASE ALPHANUMERIC
                                ud_temp_low_limit = Form2.ud_low_limit.ToString
                                ud_temp_high_limit = Form2.ud_high_limit.ToString
                                ud_temp_default_limit = Form2.ud_default_limit.ToString
                                ud_temp_data_format = " "

                            Case 9 'DATE 
                                ud_temp_low_limit = Form2.ud_low_limit.ToString
                                ud_temp_high_limit = Form2.ud_high_limit.ToString
                                If Form2.ud_data_format > 127 Then
                                    ud_temp_data_format = "Pkd ." & Form2.ud_data_format
                                Else
                                    ud_temp_data_format = "Unp ." & Form2.ud_data_format
                                End If
                                ud_temp_default_limit = Form2.ud_default_limit.ToString
                        End Select
                        ' Each row holds the start position padded to three digits (7 becomes
                        ' "007"), the field size padded to two, and the format label cut or padded
                        ' to six characters by LSet ("Pkd .130" becomes "Pkd .1"). Then come the
                        ' card type and name, the item number and name, and low/high/default
                        ' joined by slashes.
                        ListBox1.Items.Add(" " _
                        & Format(Form2.ud_data_starting_pos, "000") & "  " _
                        & Format(Form2.ud_data_field_size, "00") & "  " _
                        & LSet(ud_temp_data_format, 6) & "  " _
                        & Form2.ud_card_type & " " _
                        & Form1.nc_card_name(Form2.ud_card_type - 1) & "   " _
                        & Format(Form2.ud_item_nr, "000") & " " _
                        & Form1.nf_name(Form2.ud_card_type - 1, Form2.ud_item_nr - 1) & " " _
                        & ud_temp_low_limit & "/" _
                        & ud_temp_high_limit & "/" _
                        & ud_temp_default_limit)

                    End If
                Next
            End With
            ListBox1.EndUpdate()
        Catch ex As Exception
            MsgBox("Populate_lb_Import_Data rtn failed: " & ex.ToString)
            Quit_Import()
        End Try
    End Sub

    ''' <summary>
    ''' Loads the buffer into the controls. Buffer layout: position 1 is the CR/LF flag, 2 the
    ''' delimiter code, 3 the custom delimiter character, 4 the text qualifier, 5 the EBCDIC flag, 6
    ''' update or create, 7-8 the source record length, and 51-200 the import path. A position
    ''' holding a space is replaced with its default.
    ''' </summary>
    Public Sub Populate_Control_Buffer_Area()
        Try

            ' Delimiter codes 1 to 6 select tab, semicolon, comma, space, other and none. A blank
            ' or unknown code becomes comma (Chr(3)).
            If Mid(univers_control_data_buffer, 2, 1) = " " Then
                Mid(univers_control_data_buffer, 2, 1) = Chr(3)
                rb_comma.Checked = True
            Else
                Select Case Mid(univers_control_data_buffer, 2, 1)
                    Case Chr(1)
                        rb_tab.Checked = True

                    Case Chr(2)
                        rb_semicolon.Checked = True

                    Case Chr(3)
                        rb_comma.Checked = True

                    Case Chr(4)
                        rb_space.Checked = True

                    Case Chr(5)
                        ' Setting num_other fires num_other_ValueChanged, which writes the same
                        ' character code back to position 3.
                        rb_other.Checked = True
                        num_other.Value = Asc(Mid(univers_control_data_buffer, 3, 1))

                    Case Chr(6)
                        ' Checking None fires its handler, which forces the qualifier to double
                        ' quote and unchecks CR/LF. That in turn writes Chr(2) to position 1.
                        ' Because positions 1 and 4 are read after this, a None buffer always
                        ' loads with no CR/LF and a double quote qualifier, whatever was stored
                        ' there.
                        rb_delimiters_none.Checked = True
                        Me.lbl_source_rcd_lgth.Visible = True
                        Me.num_source_rcd_lgth.Visible = True

                    Case Else
                        rb_comma.Checked = True

                        Mid(univers_control_data_buffer, 2, 1) = Chr(3)
                End Select
            End If

            ' A space or Chr(1) means records end with CR/LF. Any other value leaves the box
            ' unchecked.
            If Mid(univers_control_data_buffer, 1, 1) = " " Then
                Mid(univers_control_data_buffer, 1, 1) = Chr(1)
                cb_cr_lf_present.Checked = True
            ElseIf Mid(univers_control_data_buffer, 1, 1) = Chr(1) Then
                cb_cr_lf_present.Checked = True
            Else
                cb_cr_lf_present.Checked = False
            End If

            If Mid(univers_control_data_buffer, 4, 1) = " " Then
                Mid(univers_control_data_buffer, 4, 1) = Chr(1)
                lb_text_qualifier.SelectedIndex = 0
            Else
                ' Qualifier codes 1, 2 and 3 map to list indexes 0 (none), 1 (single) and 2
                ' (double). Anything else is reset to none.
                Select Case Mid(univers_control_data_buffer, 4, 1)
                    Case Chr(1)
                        lb_text_qualifier.SelectedIndex = 0
                    Case Chr(2)
                        lb_text_qualifier.SelectedIndex = 1 'single 
                    Case Chr(3)
                        lb_text_qualifier.SelectedIndex = 2 'double 
                    Case Else
                        lb_text_qualifier.SelectedIndex = 0
                        Mid(univers_control_data_buffer, 4, 1) = Chr(1)
                End Select
            End If

            ' Only a null character turns EBCDIC conversion off. A space becomes null, and every
            ' other value turns it on.
            If Mid(univers_control_data_buffer, 5, 1) = " " Then
                Mid(univers_control_data_buffer, 5, 1) = vbNullChar
                cb_ebcdic_conversion.Checked = False
            Else
                If Mid(univers_control_data_buffer, 5, 1) = vbNullChar Then
                    cb_ebcdic_conversion.Checked = False
                Else
                    cb_ebcdic_conversion.Checked = True
                End If
            End If

            ' Chr(1) or a space selects updating. Any other value selects creating.
            If Mid(univers_control_data_buffer, 6, 1) = " " Then
                Mid(univers_control_data_buffer, 6, 1) = Chr(1)
                rb_updating.Checked = True
            ElseIf Mid(univers_control_data_buffer, 6, 1) = Chr(1) Then
                rb_updating.Checked = True
            Else
                rb_creating.Checked = True
            End If

            ' A blank record length is stored as the two characters Chr(1) and null and shown as
            ' 1. Otherwise the two characters are converted by
            ' Form1.rtn.Convert_String_to_Integer.
            If Mid(univers_control_data_buffer, 7, 1) = " " Then
                Mid(univers_control_data_buffer, 7, 2) = Chr(1) & vbNullChar
                univers_cdb_source_rcd_lgth = 1
                Me.num_source_rcd_lgth.Value = 1
            Else
                univers_cdb_source_rcd_lgth = Form1.rtn.Convert_String_to_Integer _
                    (Mid(univers_control_data_buffer, 7, 2))
                Me.num_source_rcd_lgth.Value _
                = univers_cdb_source_rcd_lgth
            End If

            txt_import_pathfile.Text = Mid(univers_control_data_buffer, 51, 150)
            ' Sample data is loaded only when the 150-character path field is not all spaces.
            If txt_import_pathfile.Text = Space(150) Then
                Exit Sub
            Else
                Populate_lb_Sample_Data()
            End If
        Catch ex As Exception
            MsgBox("Populate_Control_Buffer_Area rtn failed: " & ex.ToString)
            Quit_Import()
        End Try
    End Sub

    ''' <summary>
    ''' Clears any selection straight away, so the import list only displays rows and cannot be
    ''' picked from.
    ''' </summary>
    Private Sub ListBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.Click

        ListBox1.SelectedItem = Nothing
    End Sub

    Private Sub rb_tab_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rb_tab.CheckedChanged
        Try

            If rb_tab.Checked = False Then Exit Sub
            Mid(univers_control_data_buffer, 2, 1) = Chr(1)
            ' Resetting num_other fires its ValueChanged handler, which writes Chr(0) into
            ' position 3 so that no stale custom delimiter is kept. The semicolon, comma and space
            ' handlers do the same.
            num_other.Value = 0
        Catch ex As Exception
            MsgBox("rb_tab_CheckedChanged rtn failed: " & ex.ToString)
            Quit_Import()
        End Try
    End Sub

    Private Sub rb_semicolon_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rb_semicolon.CheckedChanged
        Try
            If rb_semicolon.Checked = False Then Exit Sub
            Mid(univers_control_data_buffer, 2, 1) = Chr(2)
            num_other.Value = 0
        Catch ex As Exception
            MsgBox("rb_semicolon_CheckedChanged rtn failed: " & ex.ToString)
            Quit_Import()
        End Try
    End Sub

    Private Sub rb_comma_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rb_comma.CheckedChanged
        Try
            ' This handler and several others exit while the buffer is Nothing, since control
            ' changes made before the buffer is loaded would otherwise write into an empty string.
            If univers_control_data_buffer = Nothing Then Exit Sub
            If rb_comma.Checked = False Then Exit Sub
            Mid(univers_control_data_buffer, 2, 1) = Chr(3)
            num_other.Value = 0
        Catch ex As Exception
            MsgBox("rb_comma_CheckedChanged rtn failed: " & ex.ToString)
            Quit_Import()
        End Try
    End Sub

    Private Sub rb_space_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rb_space.CheckedChanged
        Try
            If rb_space.Checked = False Then Exit Sub
            Mid(univers_control_data_buffer, 2, 1) = Chr(4)
            num_other.Value = 0
        Catch ex As Exception
            MsgBox("rb_space_CheckedChanged rtn failed: " & ex.ToString)
            Quit_Import()
        End Try
    End Sub

    Private Sub rb_other_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rb_other.CheckedChanged
        Try
            If rb_other.Checked = False Then Exit Sub
            ' Unlike the other delimiter handlers, this one leaves num_other alone, so its current
            ' value stays as the custom delimiter in position 3.
            Mid(univers_control_data_buffer, 2, 1) = Chr(5)
        Catch ex As Exception
            MsgBox("rb_other_CheckedChanged rtn failed: " & ex.ToString)
            Quit_Import()
        End Try
    End Sub

    Private Sub rb_delimiters_none_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rb_delimiters_none.CheckedChanged
        Try

            If univers_control_data_buffer = Nothing Then Exit Sub

            ' Choosing None stores code 6, sets the double quote qualifier, shows the record
            ' length controls and unchecks CR/LF. Leaving None hides the length controls, rechecks
            ' CR/LF and resets the qualifier to none.
            If rb_delimiters_none.Checked = True Then
                Mid(univers_control_data_buffer, 2, 1) = Chr(6)
                num_other.Value = 0
                lb_text_qualifier.SelectedIndex = 2
                Mid(univers_control_data_buffer, 4, 1) = Chr(3)
                Me.lbl_source_rcd_lgth.Visible = True
                Me.num_source_rcd_lgth.Visible = True
                cb_cr_lf_present.Checked = False

            Else
                Me.lbl_source_rcd_lgth.Visible = False
                Me.num_source_rcd_lgth.Visible = False
                cb_cr_lf_present.Checked = True
                lb_text_qualifier.SelectedIndex = 0
                Mid(univers_control_data_buffer, 4, 1) = Chr(1)
            End If
        Catch ex As Exception
            MsgBox("rb_delimiters_none_CheckedChanged rtn failed: " & ex.ToString)
            Quit_Import()
        End Try
    End Sub

    Private Sub num_other_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles num_other.ValueChanged
        Try
            ' Stores the chosen value as a single character in position 3. Chr needs a character
            ' code, so the value is converted from the control's Decimal.
            Mid(univers_control_data_buffer, 3, 1) = Chr(num_other.Value)

        Catch ex As Exception
            MsgBox("num_other_CheckedChanged rtn failed: " & ex.ToString)
            Quit_Import()
        End Try
    End Sub

    Private Sub lb_text_qualifier_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lb_text_qualifier.SelectedIndexChanged
        Try
            ' Index 2 stores Chr(3) and index 1 stores Chr(2). Any other index, including -1 when
            ' nothing is selected, stores Chr(1).
            If lb_text_qualifier.SelectedIndex = 2 Then 'Double Quote
                Mid(univers_control_data_buffer, 4, 1) = Chr(3)
                Exit Sub
            ElseIf lb_text_qualifier.SelectedIndex = 1 Then  'Single Quote
                Mid(univers_control_data_buffer, 4, 1) = Chr(2)
            Else ' no text_qualifiers
                Mid(univers_control_data_buffer, 4, 1) = Chr(1)
            End If
        Catch ex As Exception
            MsgBox("lb_text_qualifier_SelectedIndexChanged rtn failed: " & ex.ToString)
            Quit_Import()
        End Try
    End Sub

    ''' <summary>
    ''' Records may end without CR/LF only when the delimiter is None, in which case Chr(2) is
    ''' stored. Otherwise the user is warned and the box is rechecked, which runs this handler again
    ''' and stores Chr(1).
    ''' </summary>
    Private Sub cb_end_of_record_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cb_cr_lf_present.CheckedChanged

        Try

            If univers_control_data_buffer = Nothing Then Exit Sub

            If cb_cr_lf_present.Checked = True Then
                Mid(univers_control_data_buffer, 1, 1) = Chr(1)
            Else
                If Me.rb_delimiters_none.Checked = True Then
                    Mid(univers_control_data_buffer, 1, 1) = Chr(2)
                Else
                    MsgBox("You must check 'None' for Delimiters, " & vbCr & _
                        "if you want no Cr/Lf.")
                    cb_cr_lf_present.Checked = True
                End If
            End If
        Catch ex As Exception
            MsgBox("cb_end_of_record_CheckedChanged rtn failed: " & ex.ToString)
            Quit_Import()
        End Try
    End Sub

    ''' <summary>
    ''' Saves the buffer to univers_control_data_pathfile. Any existing file is deleted first,
    ''' because opening in Binary mode does not truncate it, and a shorter buffer would otherwise
    ''' leave old bytes at the end.
    ''' </summary>
    Public Sub Unload_Control_Buffer()

        Try

            If File.Exists(univers_control_data_pathfile) Then
                File.Delete(univers_control_data_pathfile)
            End If

            FileOpen(3, univers_control_data_pathfile, OpenMode.Binary, OpenAccess.Write)
            FilePut(3, univers_control_data_buffer, , False)
            FileClose(3)
        Catch ex As Exception
            MsgBox("Unload_Control_Buffer rtn failed: " & ex.ToString)
            Quit_Import()
        End Try
    End Sub

    ''' <summary>
    ''' Checked stores Chr(1) and unchecked stores a null character. On the next load,
    ''' Populate_Control_Buffer_Area reads any value other than Chr(1) or a space as creating.
    ''' </summary>
    Private Sub rb_updating_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rb_updating.CheckedChanged
        Try

            If univers_control_data_buffer = Nothing Then Exit Sub

            If rb_updating.Checked = True Then
                Mid(univers_control_data_buffer, 6, 1) = Chr(1)
            Else
                Mid(univers_control_data_buffer, 6, 1) = vbNullChar
            End If
        Catch ex As Exception
            MsgBox("rb_updating_CheckedChanged rtn failed: " & ex.ToString)
            Quit_Import()
        End Try
    End Sub

End Class
