Namespace Global.UV020N75

''' <summary>
''' Each test drives the UV020N75 editors for format styles (Form3), categories (Form4) and factors
''' (Form2) and checks what they write back to the NR, NL and NV files.
''' </summary>
Public Class P004_Tests
    ''' <summary>A fresh work folder and a new Form1 loaded as My.Application would start it.</summary>
    Private Shared Function Start() As Form1
        SampleData.NewWorkFolder()
        UV020N75.My.MyProject.Forms.Form2 = Nothing
        UV020N75.My.MyProject.Forms.Form3 = Nothing
        UV020N75.My.MyProject.Forms.Form4 = Nothing
        UV020N75.My.MyProject.Forms.Form1 = Nothing
        Dim f = UV020N75.My.MyProject.Forms.Form1
        f.Show()
        Return f
    End Function

    ''' <summary>
    ''' The lookup covers instance fields of any access declared on the object's runtime type; if
    ''' the name is not found, GetField returns Nothing and SetValue throws.
    ''' </summary>
    Private Shared Sub SetField(target As Object, name As String, value As Object)
        target.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(target, value)
    End Sub

    <Fact>
    Public Sub Save_without_changes_leaves_NR_NL_NV_unchanged()
        Ui.Run(Sub()
                   Dim f = Start()
                   ' Snapshots of all three files are taken before the editors open, so that a
                   ' save with no edits can be checked byte for byte.
                   Dim files = {f.nr_pathfile, f.nl_pathfile, f.nv_pathfile}
                   Dim before = files.Select(Function(p) File.ReadAllBytes(p)).ToList()
                   Ui.CallOn(f, "Button_Format_Click")
                   Ui.CallOn(UV020N75.My.MyProject.Forms.Form3, "Button_Save_Click")
                   Ui.CallOn(UV020N75.My.MyProject.Forms.Form3, "Button_Quit_Click")
                   Ui.CallOn(f, "Button_Cats_Click")
                   Ui.CallOn(UV020N75.My.MyProject.Forms.Form4, "Button_Save_Click")
                   Ui.CallOn(UV020N75.My.MyProject.Forms.Form4, "Button_Quit_Click")
                   For i = 0 To 2
                       Assert.Equal(before(i), File.ReadAllBytes(files(i)))
                   Next
               End Sub)
    End Sub

    <Fact>
    Public Sub Clearing_every_style_saves_an_empty_format_table()
        Ui.Run(Sub()
                   Dim f = Start()
                   Ui.CallOn(f, "Button_Format_Click")
                   Dim s = UV020N75.My.MyProject.Forms.Form3
                   ' What txt_style_Leave stores when every style's text is erased.
                   For i = 1 To 256
                       ' Styles are numbered 1 to 256.
                       f.nr_format(i) = ""
                   Next
                   Ui.Messages.Clear()
                   Ui.CallOn(s, "Button_Save_Click")
                   ' Exactly one message is allowed: the save confirmation, with no warning about
                   ' the empty table.
                   Assert.Equal({"UV020N75 | Format Data Saved"}, Ui.Messages)
                   ' Count 0 and the 30 header nulls, no style records.
                   Assert.Equal(New Byte(31) {}, File.ReadAllBytes(f.nr_pathfile))
                   Ui.CallOn(s, "Button_Quit_Click")
               End Sub)
    End Sub

    <Fact>
    Public Sub Category_with_two_levels_is_added_saved_and_read_back()
        Ui.Run(Sub()
                   Dim f = Start()
                   Ui.CallOn(f, "Button_Cats_Click")
                   Dim c = UV020N75.My.MyProject.Forms.Form4
                   ' With no categories at all the new one goes into row 0.
                   For y = 0 To 98
                       For x = 0 To 98
                           f.nl_name(y, x) = Nothing
                       Next
                   Next
                   ' The list box is refilled so that Add sees the emptied category table.
                   c.Populate_List_Box()
                   Ui.CallOn(c, "Button_Add_Click")
                   Assert.Equal(0, c.ListBox1.SelectedIndex)
                   Assert.True(c.Button_Delete_Level.Visible)
                   c.ListBox2.SelectedIndex = 0
                   c.txt_level_name.Text = "LOW"
                   ' Setting Text does not raise Leave, so each Leave handler is called to store
                   ' the typed name or value.
                   Ui.CallOn(c, "txt_level_name_Leave")
                   c.txt_level_value.Text = "10"
                   Ui.CallOn(c, "txt_level_value_Leave")
                   ' Inserting a level moves the selection on to the next row, index 1.
                   Ui.CallOn(c, "Button_Insert_Level_Click")
                   Assert.Equal(1, c.ListBox2.SelectedIndex)
                   c.txt_level_name.Text = "HIGH"
                   Ui.CallOn(c, "txt_level_name_Leave")
                   c.txt_level_value.Text = "20"
                   Ui.CallOn(c, "txt_level_value_Leave")
                   Ui.CallOn(c, "Button_Done_Level_Click")
                   Ui.CallOn(c, "Button_Done_Level_Click")
                   Ui.CallOn(c, "Button_Save_Click")
                   ' Reloading from the saved files shows that the names come back padded to 12
                   ' characters and the values as Shorts.
                   f.Process_Level_Names()
                   Assert.Equal("LOW         ", f.nl_name(0, 0))
                   Assert.Equal("HIGH        ", f.nl_name(0, 1))
                   Assert.Equal(New Short() {10, 20}, New Short() {f.nl_value(0, 0), f.nl_value(0, 1)})
                   Assert.Null(f.nl_name(0, 2))
                   Assert.Null(f.nl_name(1, 0))
                   ' Category row 0 is saved as cat001.dat, one level name per line.
                   Assert.Equal({"LOW         ", "HIGH        "}, File.ReadAllLines(f.data_path & "cat\cat001.dat"))
                   Ui.CallOn(c, "Button_Quit_Click")
               End Sub)
    End Sub

    <Fact>
    Public Sub Factor_edit_is_saved_and_reloaded()
        Ui.Run(Sub()
                   Dim f = Start()
                   f.ListBox1.SelectedIndex = 1
                   Ui.CallOn(f, "Button_Modify_Click")
                   Dim e = UV020N75.My.MyProject.Forms.Form2
                   ' Modify takes the card from Form1's selection, so nc_index follows
                   ' ListBox1.SelectedIndex.
                   Assert.Equal(1, f.nc_index)
                   Assert.Equal(f.nc_card_name(1) & " Factor Editor", e.Label1.Text)
                   e.ListBox1.SelectedIndex = 0
                   Ui.CallOn(e, "Button_Modify_Click")
                   ' A size that is no number changes nothing.
                   e.txt_size.Text = "x"
                   Ui.CallOn(e, "Button_Done_Click")
                   ' The edit group stays open because the size was not a number.
                   Assert.True(e.GB_Edit.Visible)
                   e.txt_name.Text = "RENAMED FACTOR"
                   ' The original size is put back so that only the name and format change.
                   e.txt_size.Text = CStr(f.nf_size(1, 0))
                   e.txt_format.Text = "3"
                   Ui.CallOn(e, "Button_Done_Click")
                   Ui.CallOn(e, "Button_Save_Click")
                   Ui.CallOn(e, "Button_Quit_Click")
                   ' A second Form1 on the same work folder reads everything from disk, so the
                   ' asserts see only what Save wrote.
                   Dim g = Start2(f.data_path)
                   Assert.Equal("RENAMED FACTOR", RTrim(g.nf_name(1, 0)))
                   Assert.Equal(3, CInt(g.nf_format(1, 0)))
                   ' The second character of the last-modified date holds the day of the month as
                   ' its character code, which must equal today's day.
                   Assert.Equal(CStr(Now.Day), CStr(Asc(Mid(g.nc_last_mod_date(1), 2, 1))))
               End Sub)
    End Sub

    ''' <summary>A second Form1 on the same work folder, as a restart would load it.</summary>
    Private Shared Function Start2(folder As String) As Form1
        UV020N75.My.MyProject.Forms.Form1 = Nothing
        Dim g = UV020N75.My.MyProject.Forms.Form1
        g.Show()
        Return g
    End Function

    ''' <summary>Pages go to a bitmap: PrintDocument.Print raises its events as with a printer.</summary>
    Private Class BitmapController
        Inherits PrintController
        ''' <summary>
        ''' Pages counts OnStartPage calls, one for each page PrintDocument starts.
        ''' </summary>
        Public Pages As Integer
        ''' <summary>
        ''' Every page is drawn onto the same 850 by 1100 bitmap, and each page gets a new Graphics
        ''' for it.
        ''' </summary>
        Private ReadOnly sheet As New Bitmap(850, 1100)
        Public Overrides Function OnStartPage(document As PrintDocument, e As PrintPageEventArgs) As Graphics
            Pages += 1
            Return Graphics.FromImage(sheet)
        End Function
    End Class

    <Fact>
    Public Sub Printing_again_from_the_preview_starts_at_the_first_card()
        Ui.Run(Sub()
                   Dim f = Start()
                   ' which_to_print and printFont are set here, as the print handler expects them
                   ' to be set before Print is called.
                   SetField(f, "which_to_print", "d")
                   SetField(f, "printFont", New Font("Courier New", 7))
                   Dim pages As New List(Of Integer)
                   ' Each pass uses a new controller, so each count covers one Print call; equal
                   ' counts show the second print starts over at the first card rather than
                   ' carrying on from where the first stopped.
                   For pass = 1 To 2
                       Dim sheets As New BitmapController
                       f.PrintDocument1.PrintController = sheets
                       f.PrintDocument1.Print()
                       pages.Add(sheets.Pages)
                   Next
                   Assert.True(pages(0) > 1)
                   Assert.Equal(pages(0), pages(1))
               End Sub)
    End Sub
End Class

End Namespace
