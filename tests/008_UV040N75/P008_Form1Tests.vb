''' <summary>The record viewer started as start.sh starts it, on a fresh copy of the sample data.</summary>
Public Class P008_Form1Tests
    ''' <summary>
    ''' Each call copies fresh sample data, then clears the My.Forms default instance so that
    ''' reading Form1 again builds a new form on that data; otherwise the form closed by an earlier
    ''' test would be handed back.
    ''' </summary>
    Private Shared Function Start() As UV040N75.Form1
        SampleData.NewWorkFolder()
        UV040N75.My.MyProject.Forms.Form1 = Nothing
        Dim f = UV040N75.My.MyProject.Forms.Form1
        f.Show()
        Return f
    End Function

    ''' <summary>
    ''' The Leave handler is called before the button's Click handler, the same order a user
    ''' produces by typing, tabbing out and clicking, so the lookup runs on whatever state leaving
    ''' the field sets.
    ''' </summary>
    Private Shared Sub GetEqual(f As UV040N75.Form1, parcelId As String)
        f.txt_parcel_id.Text = parcelId
        Ui.CallOn(f, "txt_parcel_id_Leave")
        Ui.CallOn(f, "Button_Get_Equal_Click")
    End Sub

    ''' <summary>
    ''' Item numbers are 1-based, matching the "002, " prefix the list shows, so Line(f, 2) reads
    ''' Items(1).
    ''' </summary>
    Private Shared Function Line(f As UV040N75.Form1, item As Integer) As String
        Return CStr(f.ListBox1.Items(item - 1))
    End Function

    ' The window also fills from the sample data.
    <Fact>
    Public Sub GetEqual_On_A_Parcel_Id_Shows_Its_Base_Card()
        Ui.Run(Sub()
                   Ui.Messages.Clear()
                   Dim f = Start()
                   ' The label can carry trailing padding, so only its trimmed text is compared.
                   Assert.Equal("Parcel Id", f.lbl_parcel_id.Text.TrimEnd())
                   GetEqual(f, "02-010-0005")
                   Assert.Equal("Database Records(12)", f.lbl_max_records.Text)
                   Assert.Equal("002, Parcel Id            =02-010-0005", Line(f, 2))
                   Assert.Equal("004, Owner Name           =EVANS SUSAN", Line(f, 4))
                   Assert.Equal("006, Nbhd Group           =2(Hillcrest)", Line(f, 6))
                   Assert.Equal("007, Assessed Value       =400,000", Line(f, 7))
                   Assert.Empty(Ui.Messages)
                   f.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub First_Next_Previous_Last_Walk_The_Parcel_Id_Order()
        Ui.Run(Sub()
                   Dim f = Start()
                   Dim seen As New List(Of String)
                   For Each button In {"Button_Get_First_Click", "Button_Get_Next_Click", "Button_Get_Next_Click", "Button_Get_Previous_Click", "Button_Get_Last_Click"}
                       Ui.CallOn(f, button)
                       ' Each line is a 5-character "002, " prefix plus a 21-character label,
                       ' which puts "=" at index 26, so Substring(27) keeps just the parcel id of
                       ' each record reached.
                       seen.Add(Line(f, 2).Substring(27))
                   Next
                   ' Next moves forward twice from the first id, Previous returns to the second
                   ' id, and Last jumps to the highest id, so the key order is tested in both
                   ' directions.
                   Assert.Equal({"01-001-0001", "01-001-0002", "01-002-0001", "01-001-0002", "03-021-0002"}, seen)
                   f.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub An_Unknown_Parcel_Id_Shows_Record_Not_Found()
        Ui.Run(Sub()
                   Dim f = Start()
                   GetEqual(f, "09-999-9999")
                   ' The list must hold exactly this one message and no record lines.
                   Assert.Equal({"Record Not Found"}, f.ListBox1.Items.Cast(Of String)())
                   f.Close()
               End Sub)
    End Sub

    ' Another card of the record in the chosen series; its series factor has format number 0
    ' ("no format") and shows its plain value.
    <Fact>
    Public Sub Another_Card_Shows_The_Chosen_Series()
        Ui.Run(Sub()
                   Ui.Messages.Clear()
                   Dim f = Start()
                   ' The series number is set before the lookup, and the card-2 radio button is
                   ' checked before its click handler runs, because calling the handler directly
                   ' does not change Checked.
                   f.num_series_card.Value = 2
                   GetEqual(f, "01-002-0001")
                   f.rb_card2.Checked = True
                   Ui.CallOn(f, "rb_card2_Click")
                   Assert.Equal("003, Series               =2", Line(f, 3))
                   Assert.Equal("006, Frontage             =90", Line(f, 6))
                   Assert.Empty(Ui.Messages)
                   f.Close()
               End Sub)
    End Sub

    ' With the range 2 to 2, page 1's lines are laid out but not drawn: the rows below the last
    ' line of page 2 stay blank.
    <Fact>
    Public Sub A_Page_Range_Draws_Only_The_Chosen_Pages()
        Ui.Run(Sub()
                   Dim f = Start()
                   GetEqual(f, "02-010-0005")
                   f.rb_card9.Checked = True
                   Ui.CallOn(f, "rb_card9_Click")
                   Dim font As New Font("Courier New", 7)
                   Using bmp As New Bitmap(850, 400), g = Graphics.FromImage(bmp)
                       g.Clear(Color.White)
                       Dim h = font.GetHeight(g)
                       ' 20 lines a page: the 15 VALU items leave the foot of page 2 blank.
                       Dim e As New PrintPageEventArgs(g, New Rectangle(10, 50, 800, CInt(Math.Floor(20.5 * h))), New Rectangle(0, 0, 850, 1100), Nothing)
                       ' Print_Detail is invoked directly rather than through a print job, so its
                       ' private font and page counter are set by reflection first.
                       GetType(UV040N75.Form1).GetField("printFont", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(f, font)
                       GetType(UV040N75.Form1).GetField("print_page_count", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(f, 1)
                       f.PrintDialog1.PrinterSettings.FromPage = 2
                       f.PrintDialog1.PrinterSettings.ToPage = 2
                       Ui.CallOn(f, "Print_Detail", Nothing, e)
                       Dim dark = 0
                       ' The band from 13.2 to 16.8 line heights below the top margin, x 10 to
                       ' 400, is scanned, and any pixel under half brightness counts as drawn ink.
                       For y = CInt(50 + 13.2 * h) To CInt(50 + 16.8 * h)
                           For x = 10 To 400
                               If bmp.GetPixel(x, y).GetBrightness() < 0.5 Then dark += 1
                           Next
                       Next
                       Assert.Equal(0, dark)
                       ' The counter was set to 1 above and is expected to reach 3 after this
                       ' single call.
                       Assert.Equal(3, CInt(Ui.FieldOf(f, "print_page_count")))
                   End Using
                   f.Close()
               End Sub)
    End Sub

    ' Preview, Print, and a preview after Mono's print dialog has wrapped the document's controller
    ' (its OK does so): each goes where it was asked. BeginPrint stops every job before a page.
    <Fact>
    Public Sub Preview_Print_And_Preview_Again_In_One_Session()
        Ui.Run(Sub()
                   Dim f = Start()
                   Ui.CallOn(f, "Button_Get_First_Click")
                   Dim jobs = ""
                   ' Each job appends "v" for a preview controller or "p" otherwise, then is
                   ' cancelled, so nothing is rendered or sent to a printer.
                   AddHandler f.PrintDocument1.BeginPrint, Sub(s, e)
                                                               jobs &= If(f.PrintDocument1.PrintController.IsPreview, "v", "p")
                                                               e.Cancel = True
                                                           End Sub
                   Ui.CallOn(f, "Button_Print_MouseDown", Nothing, New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0))
                   Ui.CallOn(f, "Button_Print_Click")
                   ' This wraps the current controller the same way the dialog's OK does, before
                   ' the second preview.
                   f.PrintDocument1.PrintController = New PrintControllerWithStatusDialog(f.PrintDocument1.PrintController)
                   Ui.CallOn(f, "Button_Print_MouseDown", Nothing, New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0))
                   ' The pattern requires one or more previews, then exactly one print job, then
                   ' previews again.
                   Assert.Matches("^v+pv+$", jobs)
                   f.Close()
               End Sub)
    End Sub
End Class
