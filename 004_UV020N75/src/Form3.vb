' Lists the 255 numbered format strings held in Form1.nr_format, lets the user edit one at a time,
' and writes them back to disk. List row i always shows slot i+1. Modify or a double-click puts
' the form into edit mode. Leaving the text box then writes straight into Form1's array and raises
' the unsaved-change flag. Save checks rights and calls Unload_Formats to write a binary file and
' two text copies. Quit warns about unsaved edits, then shows Form1 again.
Option Strict Off
Option Explicit On

Imports System.IO
Public Class Form3

    ''' <summary>
    ''' Set only by txt_style_Leave when text really changes, and cleared only after Unload_Formats
    ''' returns without throwing.
    ''' </summary>
    Dim something_changed_with_formats As Boolean
    ''' <summary>
    ''' Row being edited, kept so Done can reselect it after Populate_List_Box has cleared the list.
    ''' </summary>
    Dim modified_index As Integer

    Private Sub Form3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            Populate_List_Box()
            Me.SetDesktopLocation(0, 0)
            ' Selects row 0, which is slot 1, so Modify has a selection straight away.
            ListBox1.SetSelected(0, True)

        Catch ex As Exception
            MsgBox("Form3_Load rtn failed: " & ex.ToString)
        End Try

    End Sub

    Private Sub Button_Modify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Modify.Click

        Try

            If ListBox1.SelectedItem = Nothing Then
                MsgBox("You must select an item first")
                Exit Sub
            End If
            Show_Edit_Displays()
            ' Row index is zero-based while slots start at 1, so row 0 edits nr_format(1).
            txt_style.Text = RTrim(Form1.nr_format(ListBox1.SelectedIndex + 1))

            modified_index = ListBox1.SelectedIndex

        Catch ex As Exception
            MsgBox("Button_Modify_Click rtn failed: " & ex.ToString)
        End Try


    End Sub

    Private Sub Button_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Save.Click

        Try

            If Form1.rtn.security_is_on Then
                ' Only the low four bits of each value are compared; for example, a user_rw of 35
                ' gives 3 and a requirement of 20 gives 4, so 3 < 4 cancels the save.
                If Form1.rtn.user_rw Mod 16 < Form1.rtn.sys_par_100(34, 2) Mod 16 Then
                    MsgBox("You have insufficient rights." & Chr(13) & _
                  "Action Cancelled.", MsgBoxStyle.Exclamation, "Security Check")
                    Exit Sub
                End If
            End If

            ' Unload_Formats rethrows on failure, so the success message is skipped and the change
            ' flag stays set.
            Unload_Formats()
            MsgBox("Format Data Saved")
            something_changed_with_formats = False

        Catch ex As Exception
            MsgBox("Button_Save_Click rtn failed: " & ex.ToString)
        End Try

    End Sub

    Private Sub Button_Done_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Done.Click

        Try

            Hide_Edit_Displays()
            ' The list is rebuilt so the edited text shows, which also drops the selection that
            ' the next line restores.
            Populate_List_Box()
            ListBox1.SelectedIndex = modified_index

        Catch ex As Exception
            MsgBox("Button_Done_Click rtn failed: " & ex.ToString)
        End Try

    End Sub

    Private Sub Button_Quit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Quit.Click
        Dim response As Integer = 1

        Try

            If something_changed_with_formats Then
                response = MsgBox("Something has changed and you didnt do a save.  " & _
                                  "If you click YES all changes will be lost", _
                                  vbYesNo, _
                                  "Quit without Saving?")

                If response = vbNo Then
                    MsgBox("Now you can click Save and then Quit")
                    Exit Sub
                Else
                    MsgBox("All changes lost")
                    ' Edits already sit in Form1.nr_format, because txt_style_Leave writes there
                    ' directly, so discarding them is handed back to Form1.
                    Form1.Process_Factor_Formats()
                End If
            End If

            Form1.SetDesktopLocation(0, 0)
            Form1.Visible = True
            Form1.Activate()
            ' Refreshes Form1's own list, since its format strings may have changed here.
            Form1.Populate_List_Box()

            Me.Visible = False
            Me.Close()

        Catch ex As Exception
            MsgBox("Button_Quit_Click rtn failed: " & ex.ToString)
        End Try

    End Sub

    Sub Populate_List_Box()

        Try

            'empty the list before you start
            ListBox1.BeginUpdate()
            ListBox1.Items.Clear()
            ListBox1.EndUpdate()
            ListBox1.BeginUpdate()

            ' Every slot is added, empty or not, so a row's index always equals its slot number
            ' minus 1.
            For x As Integer = 1 To 255
                Dim temp_string As String
                ' In VB an empty string also equals Nothing, so both show as a blank.
                If Form1.nr_format(x) = Nothing Then
                    temp_string = " "
                Else
                    temp_string = RTrim(Form1.nr_format(x))
                End If
                ' Slot 7 holding "abc" becomes three spaces, "  7" right-aligned by RSet, nine
                ' spaces, "abc", then two spaces.
                ListBox1.Items.Add("   " & RSet(x, 3) & Space(9) & temp_string & Space(2))
            Next

            ListBox1.EndUpdate()

        Catch ex As Exception
            MsgBox("Populate_List_Box rtn failed: " & ex.ToString)
        End Try

    End Sub

    Sub Show_Edit_Displays()

        Try

            Button_Modify.Enabled = False
            Button_Save.Enabled = False
            Button_Quit.Enabled = False
            ' Locking the list keeps SelectedIndex on the edited row until txt_style_Leave has
            ' used it.
            ListBox1.Enabled = False
            Label2.Visible = True
            txt_style.Visible = True
            Button_Done.Visible = True

        Catch ex As Exception
            MsgBox("Show_Edit_Displays rtn failed: " & ex.ToString)
        End Try

    End Sub

    Sub Hide_Edit_Displays()

        Try

            Button_Modify.Enabled = True
            Button_Save.Enabled = True
            Button_Quit.Enabled = True
            ListBox1.Enabled = True
            Label2.Visible = False
            txt_style.Visible = False
            Button_Done.Visible = False

        Catch ex As Exception
            MsgBox("Hide_Edit_Displays rtn failed: " & ex.ToString)
        End Try

    End Sub

    Private Sub txt_style_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_style.Leave

        'update text field

        Try

            If ListBox1.SelectedIndex = -1 Then Exit Sub
            ' The trimmed stored value is compared, so just visiting the box without typing
            ' doesn't count as a change.
            If txt_style.Text = RTrim(Form1.nr_format(ListBox1.SelectedIndex + 1)) Then Exit Sub

            ' The untrimmed text box contents are stored, and Form1 sees the change at once.
            Form1.nr_format(ListBox1.SelectedIndex + 1) = txt_style.Text
            something_changed_with_formats = True

        Catch ex As Exception
            MsgBox("txt_level_name_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub ListBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.DoubleClick

        Try

            Show_Edit_Displays()
            txt_style.Text = RTrim(Form1.nr_format(ListBox1.SelectedIndex + 1))
            ' Same entry into edit mode as Button_Modify_Click.
            modified_index = ListBox1.SelectedIndex

        Catch ex As Exception
            MsgBox("ListBox1_DoubleClick rtn failed: " & ex.ToString)
        End Try

    End Sub

    Sub Unload_Formats()

        Try

            Dim x As Int16
            Dim last_found As Int16 = 255
            Dim found As Boolean = False

            ' Scans down from slot 255 to the last non-empty slot; if slots 1 to 10 are filled,
            ' last_found ends at 10, and if every slot is empty it ends at 0 and no records are
            ' written.
            While Not found AndAlso last_found > 0
                If Form1.nr_format(last_found) = Nothing Then
                    last_found = last_found - 1
                Else
                    found = True
                End If
            End While

            File.Delete(Form1.nr_pathfile)
            FileOpen(1, Form1.nr_pathfile, OpenMode.Binary)
            ' The header is the Int16 slot count followed by 30 null characters, then one
            ' 32-character record per slot.
            FilePut(1, last_found)
            FilePut(1, StrDup(30, Chr(0)))

            For x = 1 To last_found
                Dim padded_format As String
                If Form1.nr_format(x) = Nothing Then
                    ' An empty slot still takes a full record, so record positions stay matched to
                    ' slot numbers.
                    FilePut(1, StrDup(32, Chr(0)))
                Else
                    padded_format = Form1.rtn.Pad_With_Nulls(RTrim(Form1.nr_format(x)), 32)
                    FilePut(1, padded_format)
                End If
            Next
            FileClose(1)

            If File.Exists(Form1.data_path & "cat\format.dat") Then
                File.Delete(Form1.data_path & "cat\format.dat")
            End If
            If File.Exists(Form1.data_path & "cat\format.txt") Then
                File.Delete(Form1.data_path & "cat\format.txt")
            End If

            Dim sw As StreamWriter = New StreamWriter(Form1.data_path & "cat\format.dat")

            For x = 1 To last_found
                If Form1.nr_format(x) = Nothing Then
                    sw.WriteLine(Space(32))
                Else
                    ' LSet pads with spaces, or truncates, to exactly 32 characters, so each line
                    ' of format.dat has a fixed width.
                    sw.WriteLine(LSet(Form1.nr_format(x), 32))
                End If
            Next
            sw.Close()

            'dat is proper, but can't open...texts to check format, yet keep visible to import
            'just because you can open it in notepad doesnt mean you can import it
            sw = New StreamWriter(Form1.data_path & "cat\format.txt")

            ' format.txt gets the same lines as format.dat.
            For x = 1 To last_found
                If Form1.nr_format(x) = Nothing Then
                    sw.WriteLine(Space(32))
                Else
                    sw.WriteLine(LSet(Form1.nr_format(x), 32))
                End If
            Next
            sw.Close()

        Catch ex As Exception
            MsgBox("Unload_Formats rtn failed: " & ex.ToString)
            ' Releases file number 1 if the failure happened while it was open, so a later save
            ' can open it again.
            FileClose(1)
            Throw
        End Try

    End Sub

End Class
