' Partial Form2 lets the user lay out up to 38 numbered slots, each with a card type, item number,
' low and high range strings, a screen position, and its own textbox and label. On load it calls
' Form1.Validate_Using_Cards and Load_Table, then runs Populate_Panel for every slot whose card
' type is not 0. Add moves the field selector to the first empty slot, Drop writes the current
' combo box choices into a slot and redraws it, and Quit hands control back to Form1. The handlers
' share the something_changed and doing_populate flags and the ud slot index, none of which are
' declared in this file.
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each per-slot array has indexes 0 to 38, but every loop here uses only 1 to 38. A card type
    ''' of 0 marks a slot as empty: load skips it and Add treats it as free.
    ''' </summary>
    Friend ud_card_type(38) As Byte
    Friend ud_item_nr(38) As Byte
    Friend ud_range_low(38) As String
    Friend ud_range_high(38) As String
    Friend ud_location_x(38) As Integer
    Friend ud_location_y(38) As Integer

    ''' <summary>
    ''' The textbox and label pairs are numbered 1 to 38 to match the slot indexes. From 22 on, the
    ''' labels are private and are not declared WithEvents.
    ''' </summary>
    Friend WithEvents Panel1_Textbox1 As New System.Windows.Forms.TextBox, Panel1_Label1 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox2 As New System.Windows.Forms.TextBox, Panel1_Label2 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox3 As New System.Windows.Forms.TextBox, Panel1_Label3 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox4 As New System.Windows.Forms.TextBox, Panel1_Label4 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox5 As New System.Windows.Forms.TextBox, Panel1_Label5 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox6 As New System.Windows.Forms.TextBox, Panel1_Label6 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox7 As New System.Windows.Forms.TextBox, Panel1_Label7 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox8 As New System.Windows.Forms.TextBox, Panel1_Label8 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox9 As New System.Windows.Forms.TextBox, Panel1_Label9 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox10 As New System.Windows.Forms.TextBox, Panel1_Label10 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox11 As New System.Windows.Forms.TextBox, Panel1_Label11 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox12 As New System.Windows.Forms.TextBox, Panel1_Label12 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox13 As New System.Windows.Forms.TextBox, Panel1_Label13 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox14 As New System.Windows.Forms.TextBox, Panel1_Label14 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox15 As New System.Windows.Forms.TextBox, Panel1_Label15 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox16 As New System.Windows.Forms.TextBox, Panel1_Label16 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox17 As New System.Windows.Forms.TextBox, Panel1_Label17 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox18 As New System.Windows.Forms.TextBox, Panel1_Label18 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox19 As New System.Windows.Forms.TextBox, Panel1_Label19 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox20 As New System.Windows.Forms.TextBox, Panel1_Label20 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox21 As New System.Windows.Forms.TextBox, Panel1_Label21 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox22 As New System.Windows.Forms.TextBox
    Private Panel1_Label22 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox23 As New System.Windows.Forms.TextBox
    Private Panel1_Label23 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox24 As New System.Windows.Forms.TextBox
    Private Panel1_Label24 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox25 As New System.Windows.Forms.TextBox
    Private Panel1_Label25 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox26 As New System.Windows.Forms.TextBox
    Private Panel1_Label26 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox27 As New System.Windows.Forms.TextBox
    Private Panel1_Label27 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox28 As New System.Windows.Forms.TextBox
    Private Panel1_Label28 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox29 As New System.Windows.Forms.TextBox
    Private Panel1_Label29 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox30 As New System.Windows.Forms.TextBox
    Private Panel1_Label30 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox31 As New System.Windows.Forms.TextBox
    Private Panel1_Label31 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox32 As New System.Windows.Forms.TextBox
    Private Panel1_Label32 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox33 As New System.Windows.Forms.TextBox
    Private Panel1_Label33 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox34 As New System.Windows.Forms.TextBox
    Private Panel1_Label34 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox35 As New System.Windows.Forms.TextBox
    Private Panel1_Label35 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox36 As New System.Windows.Forms.TextBox
    Private Panel1_Label36 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox37 As New System.Windows.Forms.TextBox
    Private Panel1_Label37 As New System.Windows.Forms.Label
    Friend WithEvents Panel1_Textbox38 As New System.Windows.Forms.TextBox
    Private Panel1_Label38 As New System.Windows.Forms.Label

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Builds the screen from the loaded slot table, then fills the card type choices and the two
    ''' headings.
    ''' </summary>
    Private Sub Form4_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            Me.SetDesktopLocation(0, 0)
            ' The flag is cleared before any population, so only edits made after load make Quit
            ' ask for confirmation.
            something_changed = False

            ' Both calls run before the loop, so the loop sees whatever they leave in
            ' ud_card_type.
            Form1.Validate_Using_Cards()
            Load_Table()

            doing_populate = True
            ' ud is not declared in this method, and a VB For loop leaves it at 39 when it
            ' finishes.
            For ud = 1 To 38
                If ud_card_type(ud) = 0 Then
                Else
                    Populate_Panel()
                End If
            Next
            ' Dont want to trigger code to try to read the btrieve file.
            num_qd_current_field.Value = 1
            Populate_CBO_Srch_Card_Type(1)
            doing_populate = False
            txt_heading1.text = ud_heading1
            txt_heading2.text = ud_heading2

            ' A NumericUpDown raises ValueChanged only when the value really changes, and it is
            ' already 1 here. Stepping to 38 and back to 1 forces two change events now that
            ' doing_populate is False. A Maximum below 38 would throw, and the Catch would report
            ' it.
            num_qd_current_field.Value = 38
            num_qd_current_field.Value = 1

        Catch ex As Exception
            ' On any failure the form stays open, holding whatever was loaded before the
            ' exception.
            MsgBox("Form4_Load rtn failed: " & ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Returns to Form1, and asks for confirmation first when unsaved changes exist.
    ''' </summary>
    Private Sub Button_Quit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Quit.Click
        Dim ud = 1
        Try
            ' Answering No leaves this form open and untouched. Answering Yes drops the edits,
            ' because nothing is saved on this path.
            If something_changed Then
                Dim rtn As Microsoft.VisualBasic.MsgBoxResult = MsgBox("Something has changed and you didnt do a save.  If you click YES all changes will be lost", MsgBoxStyle.YesNo, "Quit without Saving?")
                If rtn = vbNo Then
                    MsgBox("Now you can click Save and then Quit")
                    Exit Sub
                Else
                    MsgBox("All changes lost")
                End If
            End If
            Form1.SetDesktopLocation(0, 0)
            Form1.Visible = True
            Form1.Activate()

            ' The list is rebuilt before an index is selected in it, so return_ul must be a valid
            ' index in the fresh list. If it is not, the Catch runs before the hide, and this form
            ' stays visible.
            Form1.Populate_List_Box()
            Form1.ListBox1.SelectedIndex = Form1.return_ul
            Me.Visible = False

            Me.Close()

        Catch ex As Exception
            MsgBox("Button_Quit_Click rtn failed: " & ex.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' Moves the field selector to the first empty slot and resets the position spinners to 1. If
    ''' all 38 slots are in use, nothing changes.
    ''' </summary>
    Private Sub Button_Add_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Add.Click
        Dim ud = 1
        Try
            ' With slots 1 to 5 filled and slot 6 empty, num_qd_current_field becomes 6. The local
            ' ud declared above is what this loop counts with.
            For ud = 1 To 38
                If ud_card_type(ud) = 0 Then
                    num_qd_current_field.Value = ud
                    num_qd_x.Value = 1
                    num_qd_y.Value = 1
                    Exit For
                End If
            Next
        Catch ex As Exception
            MsgBox("Button_Add_Click rtn failed: " & ex.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' Stores the chosen card type and item number into the current slot, sets that slot's screen
    ''' position, and redraws the panel.
    ''' </summary>
    Private Sub Button_Drop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Drop.Click
        Try
            something_changed = True

            ' Slots 1 to 19 go in the left column at x 112, and the rest go in the right column at
            ' x 353, in rows 23 pixels apart. For example, ud 3 gives y (3*23)-5 = 64, and ud 20
            ' gives y ((20-19)*23)-5 = 18. The position is indexed by ud, while the type and item
            ' number below are indexed by num_qd_current_field.Value.
            If ud > 0 And ud < 20 Then
                ud_location_x(ud) = 112
                ud_location_y(ud) = (ud * 23) - 5
            Else
                ud_location_x(ud) = 353
                ud_location_y(ud) = ((ud - 19) * 23) - 5
            End If
            ' Only the first character of the selected entry is kept and converted to Byte. A
            ' non-digit there throws, and the Catch reports it.
            ud_card_type(num_qd_current_field.Value) = Mid(cbo_srch_card_type1.SelectedItem, 1, 1)
            ' The item number is the text before the first space, so "12 Name" stores 12. With no
            ' space, the whole entry is kept. A value above 255 cannot fit in a Byte and
            ' throws.
            Dim p As Integer = InStr(cbo_srch_item_nr1.SelectedItem, " ")
            If p > 0 Then
                ud_item_nr(num_qd_current_field.Value) = Mid(cbo_srch_item_nr1.SelectedItem, 1, p - 1)
            Else
                ud_item_nr(num_qd_current_field.Value) = Mid(cbo_srch_item_nr1.SelectedItem, 1)
            End If


            ' The slot is redrawn only after all four values are written, so Populate_Panel sees
            ' the new type, item number and position.
            Populate_Panel()

        Catch ex As Exception
            MsgBox("Button_Drop_Click rtn failed: " & ex.ToString())
        End Try
    End Sub

End Class
