Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports UV241N75

Public Class P001_Tests
    ''' <summary>A fresh work folder and Form1 loaded as My.Application starts it.</summary>
    Private Shared Function Start() As Form1
        SampleData.NewWorkFolder()
        UV241N75.My.MyProject.Forms.Form2 = Nothing
        UV241N75.My.MyProject.Forms.Form4 = Nothing
        UV241N75.My.MyProject.Forms.Form5 = Nothing
        UV241N75.My.MyProject.Forms.Form1 = Nothing
        Ui.Messages.Clear()
        Ui.Answers.Clear()
        Dim f = UV241N75.My.MyProject.Forms.Form1
        f.Show()
        Return f
    End Function

    Private Shared Sub Enter(box As TextBox, f As Form1, handler As String, text As String)
        box.Text = text
        Ui.CallOn(f, handler, box, New KeyPressEventArgs(ChrW(13)))
    End Sub

    ''' <summary>Adds table nr with a description through the Add button and the two entry boxes.</summary>
    Private Shared Sub AddTable(f As Form1, nr As String, description As String)
        Ui.CallOn(f, "Button_Add_Click")
        Enter(f.txt_add_table_nr, f, "txt_add_table_nr_KeyPress", nr)
        Enter(f.txt_add_table_description, f, "txt_add_table_description_KeyPress", description)
    End Sub

    Private Shared Function Failures() As String
        Return String.Join(vbLf, Ui.Messages.Where(Function(m) m.Contains("failed")))
    End Function

    <Fact>
    Public Sub Load_creates_the_index_locked_by_the_station_and_quit_unlocks_it()
        Ui.Run(Sub()
                   Dim f = Start()
                   Dim index = f.data_path & "U241NX70.USR"
                   Assert.Equal(1, File.ReadAllBytes(index)(0))
                   Assert.Equal(0, f.ListBox1.Items.Count)
                   Ui.CallOn(f, "Button_Quit_Click")
                   Assert.Equal(0, File.ReadAllBytes(index)(0))
                   Assert.Equal("000", File.ReadAllLines(f.data_path & "U000N1")(1))
                   Assert.Equal("", Failures())
               End Sub)
    End Sub

    <Fact>
    Public Sub Add_copy_rename_and_delete_keep_index_and_table_files_in_step()
        Ui.Run(Sub()
                   Dim f = Start()
                   AddTable(f, "5", "Town sales")
                   Assert.True(UV241N75.My.MyProject.Forms.Form2.Visible)
                   Dim table5 = f.data_path & "U241N005.USR"
                   Dim bytes = File.ReadAllBytes(table5)
                   Assert.Equal(5 * 429, bytes.Length)
                   Assert.Equal(4, bytes(4 * 429 + 13))             ' 4 comparables
                   Assert.Equal("  2", Text.Encoding.ASCII.GetString(bytes, 4 * 429 + 23, 3))
                   Ui.CallOn(UV241N75.My.MyProject.Forms.Form2, "Button_Quit_Click")

                   f.ListBox1.SelectedIndex = 0
                   Ui.CallOn(f, "Button_Copy_Click")
                   Enter(f.txt_add_table_nr, f, "txt_add_table_nr_KeyPress", "7")
                   Enter(f.txt_add_table_description, f, "txt_add_table_description_KeyPress", "Copy")
                   Assert.Equal(bytes, File.ReadAllBytes(f.data_path & "U241N007.USR"))

                   ' a number already in use is refused
                   AddTable(f, "7", "Again")
                   Assert.Contains(Ui.Messages, Function(m) m.Contains("Table already exists."))

                   f.ListBox1.SelectedIndex = 1
                   Ui.CallOn(f, "Button_Rename_Click")
                   Enter(f.txt_add_table_description, f, "txt_add_table_description_KeyPress", "Renamed")
                   Assert.StartsWith(" 007      Renamed", f.ListBox1.Items(1).ToString())

                   f.ListBox1.SelectedIndex = 0
                   Ui.Answers.Enqueue(DialogResult.Yes)
                   Ui.CallOn(f, "Button_Delete_Click")
                   Assert.False(File.Exists(table5))
                   Assert.Equal(1, f.ListBox1.Items.Count)

                   ' the index on disk lists what the screen lists
                   f.Unlock_univers_index_Index()
                   Array.Clear(f.univers_index_line, 0, 1000)
                   f.Load_Table()
                   f.Populate_List_Box()
                   Assert.Equal(1, f.ListBox1.Items.Count)
                   Assert.StartsWith(" 007      Renamed", f.ListBox1.Items(0).ToString())
                   Assert.Equal("", Failures())
               End Sub)
    End Sub
End Class
