' Edits the category table held in Form1's nl_name and nl_value arrays, where each row is a
' category and each column one of its levels, and writes that table back to disk. ListBox1 shows
' one summary line per category. Choosing one through Modify, double-click or Add switches to edit
' mode, where ListBox2 lists that row's levels and the two text boxes change the selected level
' when focus leaves them. Insert, Repeat and Delete shift cells within the row, and each edit sets
' something_changed_with_cats, which Save clears and Quit checks. Edits go straight into Form1's
' arrays, and Save rewrites the two level files, a count in the u011 file and the per-category
' files under data_path\cat.
Imports System.IO

Public Class Form4
    ''' <summary>
    ''' Set when a level is inserted, deleted or edited, and cleared only after a save that
    ''' completes; Quit uses it to warn, and ListBox2_Click uses it to decide whether the list must
    ''' be rebuilt to show edits.
    ''' </summary>
    Dim something_changed_with_cats As Boolean

    Private Sub Form4_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Call Populate_List_Box()
            SetDesktopLocation(0, 0)
            ' Selecting row 0 needs at least one category; with an empty table SetSelected throws
            ' and the catch shows the message.
            ListBox1.SetSelected(0, True)
        Catch ex As Exception
            MsgBox("Form4_Load rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub Button_Modify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Modify.Click
        Try
            ' A selected row is required because Populate_List_Box2 reads ListBox1.SelectedIndex
            ' to pick the row to list.
            If ListBox1.SelectedItem = Nothing Then
                MsgBox("You must select an item first")
                Exit Sub
            End If
            Call Show_Edit_Displays()
            Call Populate_List_Box2()
        Catch ex As Exception
            MsgBox("Button_Modify_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub Button_Add_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Add.Click
        Try
            '1: Find the last used row
            Dim empty_row As Integer
            ' Scans down from row 98 and ends with empty_row as the last row whose column 0 is
            ' set, or -1 when no row is used; with rows 0 to 4 used it ends at 4.
            empty_row = 98
            Dim flag As Boolean = False
            While flag = False And empty_row >= 0
                If Form1.nl_name(empty_row, 0) = Nothing Then
                    empty_row = empty_row - 1
                Else
                    flag = True
                End If
            End While
            'Add the dummy entry
            ListBox1.BeginUpdate()
            ' The number shown is empty_row+2, matching the 1-based numbering Populate_List_Box
            ' gives row empty_row+1; with rows 0 to 4 used the new line reads 6.
            ListBox1.Items.Add("  " & RSet(CStr(empty_row + 2), 2) & _
                        Space(4) & "Add" & Space(2))
            ListBox1.EndUpdate()
            'reset the name array
            Form1.nl_name(empty_row + 1, 0) = "Add"
            'Show hidden controls
            Call Show_Edit_Displays()
            ' The placeholder name must already be in column 0 here, because Populate_List_Box2
            ' stops at the first empty column and would otherwise list no level for the new row.
            ListBox1.SelectedIndex = empty_row + 1
            Call Populate_List_Box2()
        Catch ex As Exception
            MsgBox("Process_Insert_Level_Logic rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub Button_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Save.Click
        Try
            '09-02-2011
            If (Form1.rtn.security_is_on) Then
                ' Rights are compared as remainders mod 16, and a lower user remainder cancels
                ' before any file is touched; for example 35 against 20 gives 3 < 4, so the save
                ' is refused.
                If (Form1.rtn.user_rw Mod 16) < (Form1.rtn.sys_par_100(34, 2) Mod 16) Then
                    MsgBox("You have insufficient rights." & Chr(13) & _
                           "Action Cancelled.", MsgBoxStyle.Exclamation, "Security Check")
                    Exit Sub
                End If
            End If
            ' Unload_Level_Names rethrows after its own message, so a failed write lands in the
            ' catch below and skips both the confirmation and the flag reset.
            Call Unload_Level_Names()
            MsgBox("Categorical Data Saved")
            something_changed_with_cats = False
        Catch ex As Exception
            MsgBox("Button_Modify_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub Button_Quit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Quit.Click
        Dim LV As Integer = 1
        Try
            If something_changed_with_cats Then
                Dim i As MsgBoxResult = MsgBox("Something has changed and you didnt do a save.  If you click YES all changes will be lost", MsgBoxStyle.YesNo, "Quit without Saving?")
                If i = MsgBoxResult.No Then
                    MsgBox("Now you can click Save and then Quit")
                    Exit Sub
                Else
                    MsgBox("All changes lost")
                    ' Edits were written straight into Form1's arrays, so discarding them depends
                    ' on this Form1 call running before Form1 is shown again.
                    Call Form1.Process_Level_Names()
                End If
            End If
            Form1.SetDesktopLocation(0, 0)
            Form1.Visible = True
            Form1.Activate()
            Call Form1.Populate_List_Box()

            Me.Visible = False
            Me.Close()

        Catch ex As Exception
            MsgBox("Button_Quit_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    Public Sub Populate_List_Box()
        Dim LVi As Integer
        Dim LVj As Integer
        Dim LVs As String
        Try
            ListBox1.BeginUpdate()
            ListBox1.Items.Clear()
            ListBox1.EndUpdate()
            ListBox1.BeginUpdate()
            For LVi = 0 To 99
                ' Rows are packed from 0, so the first row with an empty column 0 ends the list,
                ' and a ListBox1 index equals its row index.
                If Form1.nl_name(LVi, 0) = Nothing Then Exit For
                LVs = Nothing
                LVj = 0
                Do While LVj < 100
                    ' Joins names with a trailing "/" and trims their padding; names "Male" and
                    ' "Female", each padded to 12, become "Male/Female/".
                    If Form1.nl_name(LVi, LVj) <> Nothing Then
                        LVs = LVs & RTrim(Form1.nl_name(LVi, LVj)) & "/"
                        ' Once the text passes 49 characters it is cut to 50 and the remaining
                        ' levels are skipped, which keeps each summary line bounded.
                        If LVs.Length > 49 Then
                            LVs = Mid(LVs, 1, 50)
                            Exit Do
                        End If
                    Else
                        Exit Do
                    End If
                    LVj = LVj + 1
                Loop
                ListBox1.Items.Add("  " & RSet(CStr(LVi + 1), 2) & _
                            Space(4) & LVs & Space(2))
            Next LVi
            ListBox1.EndUpdate()
        Catch ex As Exception
            MsgBox("Populate_List_Box rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub Button_Insert_Level_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Insert_Level.Click
        Dim LV3 As Integer
        Try
            If ListBox2.SelectedItem = Nothing Then
                MsgBox("You must select a Level Name first")
                Exit Sub
            End If
            ' Enters insert mode: Insert and Delete stay disabled until Done is clicked, and
            ' Repeat inserts further copies.
            Button_Insert_Level.Enabled = False
            Button_Delete_Level.Enabled = False
            Button_Repeat_Level.Enabled = True
            Call Process_Insert_Level_Logic()
        Catch ex As Exception
            MsgBox("Button_Insert_Level_Click rtn failed: " & ex.ToString)
        End Try
    End Sub


    Private Sub Button_Repeat_Level_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Repeat_Level.Click
        Try
            Dim LV As Integer = ListBox2.SelectedIndex
            ' Reassigning the current index keeps the selection where the last insert put it, so
            ' each repeat inserts after the most recent copy.
            ListBox2.SelectedIndex = LV
            Call Process_Insert_Level_Logic()
            txt_level_name.Focus()
        Catch ex As Exception
            MsgBox("Button_Repeat_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    Public Sub Process_Insert_Level_Logic()
        '
        '1: Get selected line
        '
        Dim LV As Integer
        Dim LV3 As Integer
        Try
            ' Inserts a copy of the selected level right after it, by moving cells LV through the
            ' last filled column one column to the right.
            LV = ListBox2.SelectedIndex
            '2: find lowest blank segment
            LV3 = 98
            Dim flag As Boolean = False
            While flag = False
                ' Scans down from column 98 to the last filled column of the selected row; the row
                ' has at least one level because a ListBox2 item is selected.
                If Form1.nl_name(ListBox1.SelectedIndex, LV3) = Nothing Then
                    LV3 = LV3 - 1
                Else
                    flag = True
                End If
            End While
            '3: shift them down
            Dim flag2 As Boolean = False
            While flag2 = False
                If LV3 < LV Then
                    Exit While
                Else
                    ' Copies from the end backwards so that no cell is overwritten before it has
                    ' moved; with levels A,B,C and LV=1, C goes to 3 and B to 2, giving A,B,B,C.
                    Form1.nl_name(ListBox1.SelectedIndex, LV3 + 1) = Form1.nl_name(ListBox1.SelectedIndex, LV3)
                    Form1.nl_value(ListBox1.SelectedIndex, LV3 + 1) = Form1.nl_value(ListBox1.SelectedIndex, LV3)
                    LV3 = LV3 - 1
                End If
            End While

            ListBox2.BeginUpdate()
            ListBox2.Items.Clear()
            ListBox2.EndUpdate()
            Call Populate_List_Box2()
            something_changed_with_cats = True
            ' Selects the new copy at LV+1, so the text boxes edit it rather than the original.
            ListBox2.SelectedIndex = LV + 1
            Button_Repeat_Level.Visible = True
        Catch ex As Exception
            MsgBox("Process_Insert_Level_Logic rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub Button_Delete_Level_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Delete_Level.Click
        Dim LV3 As Integer
        Try
            If ListBox2.SelectedItem = Nothing Then
                MsgBox("You must select a Level Name first")
                Exit Sub
            End If
            '1: prove we know what to do
            Dim i As MsgBoxResult = MsgBox("OK to Delete Level " & ListBox2.SelectedIndex.ToString & "? ", MsgBoxStyle.YesNo, "Delete Confirmation")
            If i = MsgBoxResult.No Then
                MsgBox("Delete Canceled")
                Exit Sub
            End If
            '2: find segment
            Dim LV As Integer = CInt(ListBox2.SelectedIndex.ToString)
            '3: find lowest blank segment
            LV3 = 98
            Dim flag As Boolean = False
            While flag = False
                If Form1.nl_name(ListBox1.SelectedIndex, LV3) = Nothing Then
                    LV3 = LV3 - 1
                Else
                    flag = True
                End If
            End While
            '4: shift them up
            Dim flag2 As Boolean = False
            ' LV4 keeps the deleted position for reselection after LV has walked to the end of the
            ' row.
            Dim LV4 As Integer = LV
            Do While flag2 = False
                If LV = LV3 Then
                    Exit Do
                Else
                    ' Moves each following level one column left; deleting index 1 from A,B,C,D
                    ' gives A,C,D,D before the last column is cleared below.
                    Form1.nl_name(ListBox1.SelectedIndex, LV) = Form1.nl_name(ListBox1.SelectedIndex, LV + 1)
                    Form1.nl_value(ListBox1.SelectedIndex, LV) = Form1.nl_value(ListBox1.SelectedIndex, LV + 1)
                    LV = LV + 1

                End If
            Loop
            ' LV now equals the old last column, whose contents were already copied left, so
            ' clearing it keeps the row's levels contiguous.
            Form1.nl_name(ListBox1.SelectedIndex, LV) = Nothing
            Form1.nl_value(ListBox1.SelectedIndex, LV) = Nothing
            ListBox2.BeginUpdate()
            ListBox2.Items.Clear()
            ListBox2.EndUpdate()
            Call Populate_List_Box2()
            something_changed_with_cats = True
            ' Reselects the level before the removed one; deleting level 0 leaves nothing
            ' selected.
            If LV4 > 0 Then
                ListBox2.SelectedIndex = LV4 - 1
            End If
            txt_level_name.Text = Nothing
            txt_level_value.Value = Nothing

        Catch ex As Exception
            MsgBox("Button_Delete_Level_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub Button_Done_Level_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Done_Level.Click
        Try
            ' Done works in two stages: a disabled Insert button means insert mode is on, so the
            ' first click only leaves it; the next click closes edit mode and rebuilds ListBox1 so
            ' the summaries show the edits.
            If Button_Insert_Level.Enabled = False Then
                Button_Insert_Level.Enabled = True
                Button_Delete_Level.Enabled = True
                Button_Repeat_Level.Enabled = False
                ListBox2.BeginUpdate()
                ListBox2.Items.Clear()
                ListBox2.EndUpdate()
                Call Populate_List_Box2()
            Else
                Call Hide_Edit_Displays()
                Call Populate_List_Box()
            End If
        Catch ex As Exception
            MsgBox("Button_Done_Level_Click rtn failed: " & ex.ToString)
        End Try
    End Sub
    Public Sub Show_Edit_Displays()
        Try
            ' Locks the category list and main buttons while a row is edited, since every level
            ' handler indexes the arrays by ListBox1.SelectedIndex.
            Button_Modify.Enabled = False
            Button_Add.Enabled = False
            Button_Save.Enabled = False
            Button_Quit.Enabled = False
            ListBox1.Enabled = False

            ListBox2.Visible = True
            Label9.Visible = True
            Button_Insert_Level.Visible = True
            Button_Repeat_Level.Visible = True
            ' Repeat becomes usable only after an Insert.
            Button_Repeat_Level.Enabled = False
            Button_Delete_Level.Visible = True
            Button_Done_Level.Visible = True
            txt_level_name.Visible = True
            txt_level_name.Text = Nothing
            txt_level_value.Visible = True
            txt_level_value.Value = Nothing
            Label2.Visible = True
            Label4.Visible = True
            Label6.Visible = True
            Label7.Visible = True
            Label8.Visible = True
        Catch ex As Exception
            MsgBox("Show_Edit_Displays rtn failed: " & ex.ToString)
        End Try
    End Sub
    Public Sub Hide_Edit_Displays()
        Try
            ' Restores what Show_Edit_Displays changed; the edit boxes are hidden, and
            ' Show_Edit_Displays clears them when edit mode opens again.
            Button_Modify.Enabled = True
            Button_Add.Enabled = True
            Button_Save.Enabled = True
            Button_Quit.Enabled = True
            ListBox1.Enabled = True

            ListBox2.Visible = False
            Label9.Visible = False
            Button_Insert_Level.Visible = False
            Button_Repeat_Level.Visible = False
            Button_Delete_Level.Visible = False
            Label2.Visible = False
            Label4.Visible = False
            Label6.Visible = False
            Label7.Visible = False
            Label8.Visible = False
            txt_level_name.Visible = False
            txt_level_value.Visible = False
            Button_Done_Level.Visible = False
        Catch ex As Exception
            MsgBox("Hide_Edit_Displays rtn failed: " & ex.ToString)
        End Try
    End Sub
    Public Sub Populate_List_Box2()
        Dim LV1 As Integer
        Dim LV2 As Integer
        Try
            'get selected row
            LV1 = ListBox1.SelectedIndex
            ListBox2.BeginUpdate()
            ListBox2.Items.Clear()
            ListBox2.EndUpdate()
            ListBox2.BeginUpdate()
            For LV2 = 0 To 99
                If Form1.nl_name(LV1, LV2) = Nothing Then Exit For
                ' Each line holds the index, the name padded or cut to 12 characters, and the
                ' value with thousands separators right-aligned to 6; index 3, "Low" and 1200 give
                ' " " + " 3" + two spaces + the padded name + " " + " 1,200".
                ListBox2.Items.Add(" " & RSet(CStr(LV2), 2) & _
                            Space(2) & LSet(Form1.nl_name(LV1, LV2), 12) & _
                            Space(1) & RSet(Format(Form1.nl_value(LV1, LV2), "##,##0"), 6))
            Next LV2
            ListBox2.EndUpdate()
        Catch ex As Exception
            MsgBox("Populate_List_Box2 rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub ListBox2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox2.Click
        Try
            Dim LV2 As Integer = ListBox2.SelectedIndex
            ' Text box edits are committed on Leave, which fires before this click, so after any
            ' change the list is rebuilt to show the new text and the clicked index is restored.
            If something_changed_with_cats Then
                ListBox2.BeginUpdate()
                ListBox2.Items.Clear()
                ListBox2.EndUpdate()
                Call Populate_List_Box2()
                ListBox2.SelectedIndex = LV2
            End If
            ' Loads the clicked level into the edit boxes, trimming the name's padding.
            txt_level_name.Text = RTrim(Form1.nl_name(ListBox1.SelectedIndex, ListBox2.SelectedIndex))
            txt_level_value.Text = Form1.nl_value(ListBox1.SelectedIndex, ListBox2.SelectedIndex).ToString
        Catch ex As Exception
            MsgBox("ListBox2_Click rtn failed: " & ex.ToString)
        End Try
    End Sub
    Private Sub ListBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.DoubleClick
        Try
            Call Show_Edit_Displays()
            Call Populate_List_Box2()
        Catch ex As Exception
            MsgBox("ListBox1_DoubleClick rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub txt_level_name_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_level_name.Enter
        Try
            ' Blocks editing until a level is picked and returns focus to ListBox2, because Leave
            ' writes into the cell at ListBox2.SelectedIndex.
            If ListBox2.SelectedItem = Nothing Then
                MsgBox("You must select a Level Name first")
                ListBox2.Focus()
                Exit Sub
            End If

        Catch ex As Exception
            MsgBox("txt_level_name_Enter rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub txt_level_name_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_level_name.Leave
        Try
            ' With no level selected there is no cell to write.
            If ListBox2.SelectedIndex = -1 Then Exit Sub
            ' Text that differs from the stored name only in trailing padding changes neither the
            ' array nor the flag.
            If txt_level_name.Text = RTrim(Form1.nl_name(ListBox1.SelectedIndex, ListBox2.SelectedIndex)) Then
                Exit Sub
            End If
            ' Stored unpadded; padding to 12 is applied when lists and files are written.
            Form1.nl_name(ListBox1.SelectedIndex, ListBox2.SelectedIndex) = txt_level_name.Text
            something_changed_with_cats = True

        Catch ex As Exception
            MsgBox("txt_level_name_Leave rtn failed: " & ex.ToString)
        End Try
    End Sub


    Private Sub txt_level_value_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_level_value.Enter
        Try
            If ListBox2.SelectedItem = Nothing Then
                MsgBox("You must select a Level Name first")
                ListBox2.Focus()
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox("txt_level_value_Enter rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub txt_level_value_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_level_value.Leave
        Try
            If ListBox2.SelectedIndex = -1 Then Exit Sub
            ' The stored value is compared as whole-number text, so unchanged input leaves the
            ' array and the flag alone.
            If txt_level_value.Text = RTrim(CStr(CInt(Form1.nl_value(ListBox1.SelectedIndex, ListBox2.SelectedIndex)))) Then
                Exit Sub
            End If
            ' The conversion to Int16 throws on non-numeric text or on values outside -32768 to
            ' 32767, and the catch reports it without storing anything.
            Form1.nl_value(ListBox1.SelectedIndex, ListBox2.SelectedIndex) = CType(txt_level_value.Text, Int16)
            something_changed_with_cats = True
        Catch ex As Exception
            MsgBox("txt_level_value_Leave rtn failed: " & ex.ToString)

        End Try
    End Sub
    Public Sub Unload_Level_Names()
        Try
            Dim LL As Short
            Dim LI As Short
            Dim LF As Short
            Dim LS As String
            Dim LP As Short
            'Create (overwrite) level_names.dat 
            File.Delete(Form1.nl_pathfile)
            ' Delete the old file
            File.Delete(Form1.nv_pathfile)
            ' Delete the old file
            FileOpen(1, Form1.nl_pathfile, OpenMode.Binary)
            ' Open the file.
            FileOpen(2, Form1.nv_pathfile, OpenMode.Binary)
            ' Open the file.
            'set levels header (e. g. UV v7.50.10  Univer 006)
            FilePut(1, Form1.rtn.z_ver)
            ' File 2 starts with a header built from the version and user strings; file 1 starts
            ' with the version alone.
            FilePut(2, Form1.rtn.z_ver & Form1.rtn.z_user & "  Univer")
            ' LP is a running counter that starts at 2 and rises once for each level written to
            ' file 2, and file 1 gets its current value before each category; categories of 3 and
            ' 2 levels give 2, 5, then 7 for the terminator.
            LP = 2
            For LL = 0 To 98
                ' The first empty row ends the table: file 1 gets the final counter and file 2 a
                ' placeholder level of value 0 named "Undefined". When all 99 rows are filled, no
                ' such entry is written.
                If Form1.nl_name(LL, 0) = Nothing Then
                    'set undefined level 0 if no file found.
                    FilePut(1, LP)
                    FilePut(2, CShort(0))
                    FilePut(2, "Undefined   ", -1, False)         'kludge to get name written to t.ms openfile
                    Exit For
                End If
                FilePut(1, LP)
                For LI = 0 To 98
                    If Form1.nl_name(LL, LI) = Nothing Then
                        Exit For
                    Else
                        FilePut(2, Form1.nl_value(LL, LI))
                        'LS is a kludge to get name written to t.ms openfile
                        LS = LSet(Form1.nl_name(LL, LI), 12)
                        ' Padding or cutting each name to 12 characters gives every name in file 2
                        ' the same width.
                        FilePut(2, LS, -1, False)
                        LP = LP + 1
                    End If
                Next LI
            Next LL
            FileClose(1)
            ' Close the file when finished. 
            FileClose(2)
            ' Close the file when finished. 
            'set u011 record so that it at least has 1 record if no cats are defined
            Form1.u011_pathfile = Form1.data_path & Form1.u011_file_id
            ' LL now holds the number of categories, or 99 when the loop ran to the end, and it is
            ' written as a Short at position 65, only when the u011 file already exists.
            If File.Exists(Form1.u011_pathfile) Then
                FileOpen(3, Form1.u011_pathfile, OpenMode.Binary)
                Seek(3, 65)
                FilePut(3, LL)
                FileClose(3)
            End If
            'Delete any existing category files, then start over.
            'First, find out just what has to be deleted.
            Dim dir As New DirectoryInfo(Form1.data_path + "cat")
            Dim fic As FileInfo
            ' Files in the cat folder whose names start with "cat", in any case, are removed
            ' first, so files for categories that no longer exist do not survive.
            For Each fic In dir.GetFiles
                If Mid(fic.Name, 1, 3).ToUpper() = "CAT" Then
                    If File.Exists(Form1.data_path + "cat\" + fic.Name) Then
                        File.Delete(Form1.data_path + "cat\" + fic.Name)
                    End If
                End If
            Next fic
            'write category file
            For LL = 0 To 98
                If Form1.nl_name(LL, 0) = Nothing Then Exit For
                ' Files are numbered from 1 with three digits, so row 0 becomes cat001.dat, and
                ' each line holds one level name padded to 12.
                Dim Writer As New StreamWriter(Form1.data_path + "cat\" + "cat" + Format(LL + 1, "000") + ".dat")
                For LI = 0 To 98
                    If Form1.nl_name(LL, LI) = Nothing Then Exit For
                    Writer.WriteLine(LSet(Form1.nl_name(LL, LI), 12))
                Next LI
                Writer.Close()
            Next LL
            'write text file
            For LL = 0 To 98
                If Form1.nl_name(LL, 0) = Nothing Then Exit For
                ' The .txt file gets exactly the same lines as the .dat file.
                Dim Writer As New StreamWriter(Form1.data_path + "cat\" + "cat" + Format(LL + 1, "000") + ".txt")
                For LI = 0 To 98
                    If Form1.nl_name(LL, LI) = Nothing Then Exit For
                    Writer.WriteLine(LSet(Form1.nl_name(LL, LI), 12))
                Next LI
                Writer.Close()
            Next LL
        Catch ex As Exception
            MsgBox("Unload_Level_Names rtn failed: " & ex.ToString)
            ' Closes any file numbers the failure left open, then rethrows so the caller knows the
            ' save did not complete.
            FileClose(1, 2, 3)
            Throw
        End Try
    End Sub

End Class
