' Implements a find-and-replace dialog over the text entries held by Form2. Form2's univers_data
' array is indexed from 1 and ListBox1 rows from 0, so entry n appears at row n - 1. The Find and
' Replace buttons switch modes by enabling or disabling the replace box and the two replace
' buttons. Find-next and replace-one scan in the direction and from the origin set by the checkbox
' and radio buttons, then select the first matching entry, and replace-one also rewrites it.
' Replace-all walks the entries from 1 and rebuilds Form2's list once; every edit sets
' Form2.something_changed and is followed by repopulating the list so rows show the new text.
Option Explicit On

Public Class Form4

    Private Sub Form4_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Opens in find mode with the replace box and replace buttons disabled; focus ends on
            ' the find box because it is focused last.
            Me.SetDesktopLocation(560, 430)
            Me.Button_Find.Focus()
            Me.cmb_replace_with.Enabled = False
            Me.cmb_find_what.Focus()
            Me.Button_Replace_One.Enabled = False
            Me.Button_Replace_All.Enabled = False
            Me.rb_from_current.Checked = True
        Catch ex As Exception
            MsgBox("Form4_Load rtn failed: " + ex.ToString)
        End Try
    End Sub

    Private Sub Button_Find_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Find.Click
        ' The flat style marks the active mode button, and find mode restores the same disabled
        ' replace controls that the load handler sets.
        Me.Button_Find.FlatStyle = FlatStyle.Flat
        Me.Button_Replace.FlatStyle = FlatStyle.Standard
        Me.cmb_replace_with.Enabled = False
        Me.cmb_find_what.Focus()
        Me.Button_Replace_One.Enabled = False
        Me.Button_Replace_All.Enabled = False
    End Sub

    Private Sub Button_Replace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Replace.Click
        ' Replace mode enables the replace box and both replace buttons, keeping focus on the find
        ' box.
        Me.Button_Replace.FlatStyle = FlatStyle.Flat
        Me.Button_Find.FlatStyle = FlatStyle.Standard
        Me.cmb_replace_with.Enabled = True
        Me.cmb_find_what.Focus()
        Me.Button_Replace_One.Enabled = True
        Me.Button_Replace_All.Enabled = True
    End Sub

    Private Sub Button_Find_Next_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Find_Next.Click
        Try
            Dim start_at, end_at, found_at, nLastTable As Integer
            nLastTable = Form2.ListBox1.SelectedIndex
            Dim not_found As Boolean = False
            ' Row i shows entry i + 1, so searching down from the current row starts at entry i +
            ' 2 and searching up starts at entry i, skipping the selected entry. Example: with row
            ' 3 selected, down scans entries 5 through univers_data_max_tables and up scans 3, 2,
            ' 1.
            If Me.rb_from_current.Checked = True Then
                If Me.cb_search_up.Checked = True Then
                    start_at = Form2.ListBox1.SelectedIndex
                    ' With no selection SelectedIndex is -1, so start_at and end_at are both -1
                    ' and the loop body never runs; otherwise the upward scan ends after entry 1.
                    end_at = Math.Min(0, start_at)
                Else
                    start_at = Form2.ListBox1.SelectedIndex + 2
                    ' end_at is one past the last entry so the last entry is scanned; when the
                    ' last row is selected start_at already equals end_at and the result is Not
                    ' Found.
                    end_at = Form2.univers_data_max_tables + 1
                End If

            Else
                If Me.cb_search_up.Checked = True Then
                    ' The other radio button scans the whole list, from the last entry when
                    ' searching up or from entry 1 when searching down.
                    start_at = Form2.univers_data_max_tables
                    end_at = Math.Min(0, start_at)
                Else
                    start_at = 1
                    end_at = Form2.univers_data_max_tables + 1
                End If
            End If

            Dim n As Integer = start_at
            ' The loop ends only when n equals end_at, stepping one entry at a time toward it.
            Do While n <> end_at
                ' Binary comparison matches case exactly while Text comparison ignores case; InStr
                ' gives the 1-based position of the first match or 0, and gives 1 for an empty
                ' search text against a non-empty entry.
                If Me.cb_match_case.Checked = True Then
                    found_at = InStr(Form2.univers_data(n), Me.cmb_find_what.Text, CompareMethod.Binary)
                Else
                    found_at = InStr(Form2.univers_data(n), Me.cmb_find_what.Text, CompareMethod.Text)
                End If
                If found_at <> 0 Then
                    'found
                    Form2.ListBox1.SelectedItem = Nothing
                    Form2.ListBox1.SelectedIndex = n - 1
                    ' The flag is set True on a match, and the check after the loop treats False
                    ' as no match.
                    not_found = True
                    Exit Do
                End If
                If Me.cb_search_up.Checked = True Then
                    n = n - 1
                Else
                    n = n + 1
                End If
            Loop
            If not_found = False Then
                Form2.ListBox1.SelectedItem = nLastTable
                MsgBox("Not Found", MsgBoxStyle.Information, "Search Results")
            End If
        Catch ex As Exception
            MsgBox("Button_Find_Next rtn failed: " + ex.ToString)
        End Try
    End Sub

    Private Sub cb_search_up_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_search_up.CheckedChanged
        Try
            ' The opposite radio button's meaning follows the direction, so its label is swapped
            ' to describe where a full scan begins.
            If Me.cb_search_up.Checked = True Then
                Me.rb_from_top.Text = "From Bottom"
            Else
                Me.rb_from_top.Text = "From Top"
            End If
        Catch ex As Exception
            MsgBox("cb_search_up_CheckedChanged rtn failed: " + ex.ToString)
        End Try
    End Sub

    Private Sub cmb_find_what_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_find_what.Leave
        ' Adds the typed text to the dropdown history on leaving the box, unless FindStringExact,
        ' which ignores case, already finds an item with that text.
        Try
            Dim index As Object
            Dim strCtl As String
            strCtl = Me.cmb_find_what.Text
            index = Me.cmb_find_what.FindStringExact(strCtl)
            If index = -1 Then
                Me.cmb_find_what.Items.Add(Me.cmb_find_what.Text)
            End If
        Catch ex As Exception
            MsgBox("cmb_find_what_Leave rtn failed: " + ex.ToString)
        End Try
    End Sub

    Private Sub cmb_replace_with_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_replace_with.Leave
        ' Keeps a history of replacement texts the same way as the find box.
        Try
            Dim index As Object
            Dim strCtl As String
            strCtl = Me.cmb_replace_with.Text
            index = Me.cmb_replace_with.FindStringExact(strCtl)
            If index = -1 Then
                Me.cmb_replace_with.Items.Add(Me.cmb_replace_with.Text)
            End If
        Catch ex As Exception
            MsgBox("cmb_replace_with_Leave rtn failed: " + ex.ToString)
        End Try
    End Sub

    Private Sub Button_Replace_One_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Replace_One.Click
        Try
            Dim look_for_len, replace_with_len As Integer
            Dim start_at, end_at, found_at, nLastTable As Integer
            Dim firstpart, lastpart, new_line As String
            nLastTable = Form2.ListBox1.SelectedIndex
            Dim not_found As Boolean = False
            ' Unlike find-next, both directions start at the selected entry itself (row i is entry
            ' i + 1), so repeated clicks keep replacing within the same entry until it stops
            ' matching, then move on.
            If Me.rb_from_current.Checked = True Then
                If Me.cb_search_up.Checked = True Then
                    start_at = Form2.ListBox1.SelectedIndex + 1
                    end_at = 0
                Else
                    start_at = Form2.ListBox1.SelectedIndex + 1
                    end_at = Form2.univers_data_max_tables + 1
                End If

            Else
                If Me.cb_search_up.Checked = True Then
                    start_at = Form2.univers_data_max_tables
                    end_at = Math.Min(0, start_at)
                Else
                    start_at = 1
                    end_at = Form2.univers_data_max_tables + 1
                End If
            End If

            Dim n As Integer = start_at
            Do While n <> end_at
                If Me.cb_match_case.Checked = True Then
                    found_at = InStr(Form2.univers_data(n), Me.cmb_find_what.Text, CompareMethod.Binary)
                Else
                    found_at = InStr(Form2.univers_data(n), Me.cmb_find_what.Text, CompareMethod.Text)
                End If
                If found_at <> 0 Then
                    'found
                    Form2.ListBox1.SelectedItem = Nothing
                    Form2.ListBox1.SelectedIndex = n - 1
                    not_found = True
                    ' Only the first occurrence is replaced. Example: entry "ab-x-cd" with search
                    ' "x" gives found_at 4, firstpart "ab-", lastpart from position 5 "-cd", and
                    ' replacement "y" yields "ab-y-cd". Cutting by the search text's length also
                    ' fits case-insensitive matches, whose matched text has the same length.
                    firstpart = Mid(Form2.univers_data(n), 1, found_at - 1)
                    look_for_len = Len(Me.cmb_find_what.Text)
                    replace_with_len = Len(Me.cmb_replace_with.Text)
                    lastpart = Mid(Form2.univers_data(n), found_at + look_for_len)
                    new_line = firstpart + Me.cmb_replace_with.Text + lastpart
                    Form2.univers_data(n) = new_line
                    Form2.something_changed = True
                    ' The list is cleared and rebuilt from univers_data so the row shows the
                    ' edited text; the row index is saved first and restored afterwards because
                    ' clearing the items drops the selection.
                    Dim saved_index As Integer = Form2.ListBox1.SelectedIndex
                    Form2.ListBox1.BeginUpdate()
                    Form2.ListBox1.Items.Clear()
                    Form2.ListBox1.EndUpdate()
                    Form2.Populate_List_Box()
                    Form2.ListBox1.SelectedIndex = saved_index
                    Exit Do
                End If
                If Me.cb_search_up.Checked = True Then
                    n = n - 1
                Else
                    n = n + 1
                End If
            Loop
            If not_found = False Then
                Form2.ListBox1.SelectedItem = nLastTable
                MsgBox("Not Found", MsgBoxStyle.Information, "Search Results")
            End If
        Catch ex As Exception
            MsgBox("Button_Replace_One_Click rtn failed: " + ex.ToString)
        End Try
    End Sub

    Private Sub Button_Replace_All_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Replace_All.Click
        Try
            Dim look_for_len, replace_with_len As Integer
            Dim n, found_at, nLastTable As Integer
            Dim firstpart, lastpart, new_line As String
            nLastTable = Form2.ListBox1.SelectedIndex
            Dim not_found As Boolean = False

            ' Scans from entry 1 while n differs from univers_data_max_tables, so the last entry
            ' scanned is univers_data_max_tables - 1; the direction and origin settings are not
            ' read here.
            n = 1
            Do While n <> Form2.univers_data_max_tables
                If Me.cb_match_case.Checked = True Then
                    found_at = InStr(Form2.univers_data(n), Me.cmb_find_what.Text, CompareMethod.Binary)
                Else
                    found_at = InStr(Form2.univers_data(n), Me.cmb_find_what.Text, CompareMethod.Text)
                End If
                ' Each matching entry gets only its first occurrence replaced per click, using the
                ' same cut as replace-one.
                If found_at <> 0 Then
                    'found
                    Form2.ListBox1.SelectedItem = Nothing
                    Form2.ListBox1.SelectedIndex = n - 1
                    not_found = True
                    firstpart = Mid(Form2.univers_data(n), 1, found_at - 1)
                    look_for_len = Len(Me.cmb_find_what.Text)
                    replace_with_len = Len(Me.cmb_replace_with.Text)
                    lastpart = Mid(Form2.univers_data(n), found_at + look_for_len)
                    new_line = firstpart + Me.cmb_replace_with.Text + lastpart
                    Form2.univers_data(n) = new_line
                    Form2.something_changed = True
                End If
                n = n + 1
            Loop
            If not_found = False Then
                Form2.ListBox1.SelectedItem = nLastTable
                MsgBox("Not Found", MsgBoxStyle.Information, "Search Results")
            Else
                ' The list is rebuilt once after all edits rather than per match, and the row
                ' selected before the click is selected again.
                Form2.ListBox1.BeginUpdate()
                Form2.ListBox1.Items.Clear()
                Form2.ListBox1.EndUpdate()
                Form2.Populate_List_Box()
                Form2.ListBox1.SelectedIndex = nLastTable
            End If
        Catch ex As Exception
            MsgBox("Button_Replace_All_Click rtn failed: " + ex.ToString)
        End Try
    End Sub
End Class
