' Places one entry field at a time on Panel1, pairing a text box with a caption label, and checks
' whether a chosen card type may be searched. Populate_Panel reads the current entry index
' Form2.ud and looks up that entry's position, card type and item number in Form2's arrays. From
' these it derives the caption, the text length limit and whether the box may be edited, and it
' stores the results in form-level fields (box_location, label_location, hold_label_text,
' textbox_size, enable_box, current_field). It then calls Build_Box_And_Labels, which reads those
' same fields to place and configure one of 38 fixed box and label pairs, so those fields must be
' set before that call. Validate_LB_Srch_Card_Type stands apart: it tests Form1.using_card for one
' card type and warns the user when that card type is not in use. Each routine catches its own
' exceptions and reports them in a message box.
Option Strict Off
Option Explicit On
Partial Public Class Form3
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Maps current_field to its own pre-made text box and label, numbered 1 to 38, adds both to
    ''' Panel1 and applies the shared layout fields to them. A current_field outside 1 to 38 matches
    ''' no Case, so nothing is added and no message is shown. Every Case repeats the same steps, so
    ''' a change to one field's setup has to be copied into all 38 to keep them alike.
    ''' </summary>
    Sub Build_Box_And_Labels()
        Try

            ' current_field is read once and Select Case picks a single pair, so each call adds at
            ' most one text box and one label.
            Select Case current_field
                Case 1
                    ' The text box is added before its label, and adding a control to
                    ' Panel1.Controls makes Panel1 its parent, which is what puts it on screen
                    ' inside the panel.
                    Panel1.Controls.Add(Panel1_Textbox1)
                    ' TabIndex equals the field number, so among Panel1's children the Tab key
                    ' walks the boxes in field order, whatever screen positions they were given.
                    Panel1_Textbox1.TabIndex = 1
                    Panel1.Controls.Add(Panel1_Label1)
                    ' hold_label_text holds the item name alone, because Populate_Panel strips the
                    ' leading item number before storing it; the caption shows ACCOUNT rather than
                    ' 12 ACCOUNT.
                    Panel1_Label1.Text = hold_label_text
                    ' Box and label get separate points: the box sits at the entry's stored
                    ' position, while label_location has already been moved left by the caption's
                    ' measured width, so the label ends where the box begins.
                    Panel1_Textbox1.Location = box_location
                    Panel1_Label1.Location = label_location
                    ' MaxLength caps how many characters the user can type; textbox_size is the
                    ' item's own size for items of type 1 and 15 for any other type.
                    Panel1_Textbox1.MaxLength = textbox_size
                    ' enable_box is false for the card type's ppn_2 and series_card items, for
                    ' item 1, and on the first card type for items listed in Form1.nc_keys; those
                    ' boxes still appear with their captions but cannot be edited.
                    If enable_box Then
                        Panel1_Textbox1.Enabled = True
                    Else
                        Panel1_Textbox1.Enabled = False
                    End If
                ' Fields 2 to 38 repeat field 1's steps with their own numbered controls; only the
                ' control pair and the TabIndex value change.
                Case 2
                    Panel1.Controls.Add(Panel1_Textbox2)
                    Panel1_Textbox2.TabIndex = 2
                    Panel1.Controls.Add(Panel1_Label2)
                    Panel1_Label2.Text = hold_label_text
                    Panel1_Textbox2.Location = box_location
                    Panel1_Label2.Location = label_location
                    Panel1_Textbox2.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox2.Enabled = True
                    Else
                        Panel1_Textbox2.Enabled = False
                    End If
                Case 3
                    Panel1.Controls.Add(Panel1_Textbox3)
                    Panel1_Textbox3.TabIndex = 3
                    Panel1.Controls.Add(Panel1_Label3)
                    Panel1_Label3.Text = hold_label_text
                    Panel1_Textbox3.Location = box_location
                    Panel1_Label3.Location = label_location
                    Panel1_Textbox3.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox3.Enabled = True
                    Else
                        Panel1_Textbox3.Enabled = False
                    End If
                Case 4
                    Panel1.Controls.Add(Panel1_Textbox4)
                    Panel1_Textbox4.TabIndex = 4
                    Panel1.Controls.Add(Panel1_Label4)
                    Panel1_Label4.Text = hold_label_text
                    Panel1_Textbox4.Location = box_location
                    Panel1_Label4.Location = label_location
                    Panel1_Textbox4.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox4.Enabled = True
                    Else
                        Panel1_Textbox4.Enabled = False
                    End If
                Case 5
                    Panel1.Controls.Add(Panel1_Textbox5)
                    Panel1_Textbox5.TabIndex = 5
                    Panel1.Controls.Add(Panel1_Label5)
                    Panel1_Label5.Text = hold_label_text
                    Panel1_Textbox5.Location = box_location
                    Panel1_Label5.Location = label_location
                    Panel1_Textbox5.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox5.Enabled = True
                    Else
                        Panel1_Textbox5.Enabled = False
                    End If
                Case 6
                    Panel1.Controls.Add(Panel1_Textbox6)
                    Panel1_Textbox6.TabIndex = 6
                    Panel1.Controls.Add(Panel1_Label6)
                    Panel1_Label6.Text = hold_label_text
                    Panel1_Textbox6.Location = box_location
                    Panel1_Label6.Location = label_location
                    Panel1_Textbox6.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox6.Enabled = True
                    Else
                        Panel1_Textbox6.Enabled = False
                    End If
                Case 7
                    Panel1.Controls.Add(Panel1_Textbox7)
                    Panel1_Textbox7.TabIndex = 7
                    Panel1.Controls.Add(Panel1_Label7)
                    Panel1_Label7.Text = hold_label_text
                    Panel1_Textbox7.Location = box_location
                    Panel1_Label7.Location = label_location
                    Panel1_Textbox7.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox7.Enabled = True
                    Else
                        Panel1_Textbox7.Enabled = False
                    End If
                Case 8
                    Panel1.Controls.Add(Panel1_Textbox8)
                    Panel1_Textbox8.TabIndex = 8
                    Panel1.Controls.Add(Panel1_Label8)
                    Panel1_Label8.Text = hold_label_text
                    Panel1_Textbox8.Location = box_location
                    Panel1_Label8.Location = label_location
                    Panel1_Textbox8.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox8.Enabled = True
                    Else
                        Panel1_Textbox8.Enabled = False
                    End If
                Case 9
                    Panel1.Controls.Add(Panel1_Textbox9)
                    Panel1_Textbox9.TabIndex = 9
                    Panel1.Controls.Add(Panel1_Label9)
                    Panel1_Label9.Text = hold_label_text
                    Panel1_Textbox9.Location = box_location
                    Panel1_Label9.Location = label_location
                    Panel1_Textbox9.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox9.Enabled = True
                    Else
                        Panel1_Textbox9.Enabled = False
                    End If
                Case 10
                    Panel1.Controls.Add(Panel1_Textbox10)
                    Panel1_Textbox10.TabIndex = 10
                    Panel1.Controls.Add(Panel1_Label10)
                    Panel1_Label10.Text = hold_label_text
                    Panel1_Textbox10.Location = box_location
                    Panel1_Label10.Location = label_location
                    Panel1_Textbox10.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox10.Enabled = True
                    Else
                        Panel1_Textbox10.Enabled = False
                    End If
                Case 11
                    Panel1.Controls.Add(Panel1_Textbox11)
                    Panel1_Textbox11.TabIndex = 11
                    Panel1.Controls.Add(Panel1_Label11)
                    Panel1_Label11.Text = hold_label_text
                    Panel1_Textbox11.Location = box_location
                    Panel1_Label11.Location = label_location
                    Panel1_Textbox11.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox11.Enabled = True
                    Else
                        Panel1_Textbox11.Enabled = False
                    End If
                Case 12
                    Panel1.Controls.Add(Panel1_Textbox12)
                    Panel1_Textbox12.TabIndex = 12
                    Panel1.Controls.Add(Panel1_Label12)
                    Panel1_Label12.Text = hold_label_text
                    Panel1_Textbox12.Location = box_location
                    Panel1_Label12.Location = label_location
                    Panel1_Textbox12.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox12.Enabled = True
                    Else
                        Panel1_Textbox12.Enabled = False
                    End If
                Case 13
                    Panel1.Controls.Add(Panel1_Textbox13)
                    Panel1_Textbox13.TabIndex = 13
                    Panel1.Controls.Add(Panel1_Label13)
                    Panel1_Label13.Text = hold_label_text
                    Panel1_Textbox13.Location = box_location
                    Panel1_Label13.Location = label_location
                    Panel1_Textbox13.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox13.Enabled = True
                    Else
                        Panel1_Textbox13.Enabled = False
                    End If
                Case 14
                    Panel1.Controls.Add(Panel1_Textbox14)
                    Panel1_Textbox14.TabIndex = 14
                    Panel1.Controls.Add(Panel1_Label14)
                    Panel1_Label14.Text = hold_label_text
                    Panel1_Textbox14.Location = box_location
                    Panel1_Label14.Location = label_location
                    Panel1_Textbox14.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox14.Enabled = True
                    Else
                        Panel1_Textbox14.Enabled = False
                    End If
                Case 15
                    Panel1.Controls.Add(Panel1_Textbox15)
                    Panel1_Textbox15.TabIndex = 15
                    Panel1.Controls.Add(Panel1_Label15)
                    Panel1_Label15.Text = hold_label_text
                    Panel1_Textbox15.Location = box_location
                    Panel1_Label15.Location = label_location
                    Panel1_Textbox15.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox15.Enabled = True
                    Else
                        Panel1_Textbox15.Enabled = False
                    End If
                Case 16
                    Panel1.Controls.Add(Panel1_Textbox16)
                    Panel1_Textbox16.TabIndex = 16
                    Panel1.Controls.Add(Panel1_Label16)
                    Panel1_Label16.Text = hold_label_text
                    Panel1_Textbox16.Location = box_location
                    Panel1_Label16.Location = label_location
                    Panel1_Textbox16.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox16.Enabled = True
                    Else
                        Panel1_Textbox16.Enabled = False
                    End If
                Case 17
                    Panel1.Controls.Add(Panel1_Textbox17)
                    Panel1_Textbox17.TabIndex = 17
                    Panel1.Controls.Add(Panel1_Label17)
                    Panel1_Label17.Text = hold_label_text
                    Panel1_Textbox17.Location = box_location
                    Panel1_Label17.Location = label_location
                    Panel1_Textbox17.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox17.Enabled = True
                    Else
                        Panel1_Textbox17.Enabled = False
                    End If
                Case 18
                    Panel1.Controls.Add(Panel1_Textbox18)
                    Panel1_Textbox18.TabIndex = 18
                    Panel1.Controls.Add(Panel1_Label18)
                    Panel1_Label18.Text = hold_label_text
                    Panel1_Textbox18.Location = box_location
                    Panel1_Label18.Location = label_location
                    Panel1_Textbox18.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox18.Enabled = True
                    Else
                        Panel1_Textbox18.Enabled = False
                    End If
                Case 19
                    Panel1.Controls.Add(Panel1_Textbox19)
                    Panel1_Textbox19.TabIndex = 19
                    Panel1.Controls.Add(Panel1_Label19)
                    Panel1_Label19.Text = hold_label_text
                    Panel1_Textbox19.Location = box_location
                    Panel1_Label19.Location = label_location
                    Panel1_Textbox19.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox19.Enabled = True
                    Else
                        Panel1_Textbox19.Enabled = False
                    End If
                Case 20
                    Panel1.Controls.Add(Panel1_Textbox20)
                    Panel1_Textbox20.TabIndex = 20
                    Panel1.Controls.Add(Panel1_Label20)
                    Panel1_Label20.Text = hold_label_text
                    Panel1_Textbox20.Location = box_location
                    Panel1_Label20.Location = label_location
                    Panel1_Textbox20.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox20.Enabled = True
                    Else
                        Panel1_Textbox20.Enabled = False
                    End If
                Case 21
                    Panel1.Controls.Add(Panel1_Textbox21)
                    Panel1_Textbox21.TabIndex = 21
                    Panel1.Controls.Add(Panel1_Label21)
                    Panel1_Label21.Text = hold_label_text
                    Panel1_Textbox21.Location = box_location
                    Panel1_Label21.Location = label_location
                    Panel1_Textbox21.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox21.Enabled = True
                    Else
                        Panel1_Textbox21.Enabled = False
                    End If
                Case 22
                    Panel1.Controls.Add(Panel1_Textbox22)
                    Panel1_Textbox22.TabIndex = 22
                    Panel1.Controls.Add(Panel1_Label22)
                    Panel1_Label22.Text = hold_label_text
                    Panel1_Textbox22.Location = box_location
                    Panel1_Label22.Location = label_location
                    Panel1_Textbox22.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox22.Enabled = True
                    Else
                        Panel1_Textbox22.Enabled = False
                    End If
                Case 23
                    Panel1.Controls.Add(Panel1_Textbox23)
                    Panel1_Textbox23.TabIndex = 23
                    Panel1.Controls.Add(Panel1_Label23)
                    Panel1_Label23.Text = hold_label_text
                    Panel1_Textbox23.Location = box_location
                    Panel1_Label23.Location = label_location
                    Panel1_Textbox23.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox23.Enabled = True
                    Else
                        Panel1_Textbox23.Enabled = False
                    End If
                Case 24
                    Panel1.Controls.Add(Panel1_Textbox24)
                    Panel1_Textbox24.TabIndex = 24
                    Panel1.Controls.Add(Panel1_Label24)
                    Panel1_Label24.Text = hold_label_text
                    Panel1_Textbox24.Location = box_location
                    Panel1_Label24.Location = label_location
                    Panel1_Textbox24.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox24.Enabled = True
                    Else
                        Panel1_Textbox24.Enabled = False
                    End If
                Case 25
                    Panel1.Controls.Add(Panel1_Textbox25)
                    Panel1_Textbox25.TabIndex = 25
                    Panel1.Controls.Add(Panel1_Label25)
                    Panel1_Label25.Text = hold_label_text
                    Panel1_Textbox25.Location = box_location
                    Panel1_Label25.Location = label_location
                    Panel1_Textbox25.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox25.Enabled = True
                    Else
                        Panel1_Textbox25.Enabled = False
                    End If
                Case 26
                    Panel1.Controls.Add(Panel1_Textbox26)
                    Panel1_Textbox26.TabIndex = 26
                    Panel1.Controls.Add(Panel1_Label26)
                    Panel1_Label26.Text = hold_label_text
                    Panel1_Textbox26.Location = box_location
                    Panel1_Label26.Location = label_location
                    Panel1_Textbox26.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox26.Enabled = True
                    Else
                        Panel1_Textbox26.Enabled = False
                    End If
                Case 27
                    Panel1.Controls.Add(Panel1_Textbox27)
                    Panel1_Textbox27.TabIndex = 27
                    Panel1.Controls.Add(Panel1_Label27)
                    Panel1_Label27.Text = hold_label_text
                    Panel1_Textbox27.Location = box_location
                    Panel1_Label27.Location = label_location
                    Panel1_Textbox27.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox27.Enabled = True
                    Else
                        Panel1_Textbox27.Enabled = False
                    End If
                Case 28
                    Panel1.Controls.Add(Panel1_Textbox28)
                    Panel1_Textbox28.TabIndex = 28
                    Panel1.Controls.Add(Panel1_Label28)
                    Panel1_Label28.Text = hold_label_text
                    Panel1_Textbox28.Location = box_location
                    Panel1_Label28.Location = label_location
                    Panel1_Textbox28.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox28.Enabled = True
                    Else
                        Panel1_Textbox28.Enabled = False
                    End If
                Case 29
                    Panel1.Controls.Add(Panel1_Textbox29)
                    Panel1_Textbox29.TabIndex = 29
                    Panel1.Controls.Add(Panel1_Label29)
                    Panel1_Label29.Text = hold_label_text
                    Panel1_Textbox29.Location = box_location
                    Panel1_Label29.Location = label_location
                    Panel1_Textbox29.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox29.Enabled = True
                    Else
                        Panel1_Textbox29.Enabled = False
                    End If
                Case 30
                    Panel1.Controls.Add(Panel1_Textbox30)
                    Panel1_Textbox30.TabIndex = 30
                    Panel1.Controls.Add(Panel1_Label30)
                    Panel1_Label30.Text = hold_label_text
                    Panel1_Textbox30.Location = box_location
                    Panel1_Label30.Location = label_location
                    Panel1_Textbox30.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox30.Enabled = True
                    Else
                        Panel1_Textbox30.Enabled = False
                    End If
                Case 31
                    Panel1.Controls.Add(Panel1_Textbox31)
                    Panel1_Textbox31.TabIndex = 31
                    Panel1.Controls.Add(Panel1_Label31)
                    Panel1_Label31.Text = hold_label_text
                    Panel1_Textbox31.Location = box_location
                    Panel1_Label31.Location = label_location
                    Panel1_Textbox31.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox31.Enabled = True
                    Else
                        Panel1_Textbox31.Enabled = False
                    End If
                Case 32
                    Panel1.Controls.Add(Panel1_Textbox32)
                    Panel1_Textbox32.TabIndex = 32
                    Panel1.Controls.Add(Panel1_Label32)
                    Panel1_Label32.Text = hold_label_text
                    Panel1_Textbox32.Location = box_location
                    Panel1_Label32.Location = label_location
                    Panel1_Textbox32.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox32.Enabled = True
                    Else
                        Panel1_Textbox32.Enabled = False
                    End If
                Case 33
                    Panel1.Controls.Add(Panel1_Textbox33)
                    Panel1_Textbox33.TabIndex = 33
                    Panel1.Controls.Add(Panel1_Label33)
                    Panel1_Label33.Text = hold_label_text
                    Panel1_Textbox33.Location = box_location
                    Panel1_Label33.Location = label_location
                    Panel1_Textbox33.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox33.Enabled = True
                    Else
                        Panel1_Textbox33.Enabled = False
                    End If
                Case 34
                    Panel1.Controls.Add(Panel1_Textbox34)
                    Panel1_Textbox34.TabIndex = 34
                    Panel1.Controls.Add(Panel1_Label34)
                    Panel1_Label34.Text = hold_label_text
                    Panel1_Textbox34.Location = box_location
                    Panel1_Label34.Location = label_location
                    Panel1_Textbox34.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox34.Enabled = True
                    Else
                        Panel1_Textbox34.Enabled = False
                    End If
                Case 35
                    Panel1.Controls.Add(Panel1_Textbox35)
                    Panel1_Textbox35.TabIndex = 35
                    Panel1.Controls.Add(Panel1_Label35)
                    Panel1_Label35.Text = hold_label_text
                    Panel1_Textbox35.Location = box_location
                    Panel1_Label35.Location = label_location
                    Panel1_Textbox35.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox35.Enabled = True
                    Else
                        Panel1_Textbox35.Enabled = False
                    End If
                Case 36
                    Panel1.Controls.Add(Panel1_Textbox36)
                    Panel1_Textbox36.TabIndex = 36
                    Panel1.Controls.Add(Panel1_Label36)
                    Panel1_Label36.Text = hold_label_text
                    Panel1_Textbox36.Location = box_location
                    Panel1_Label36.Location = label_location
                    Panel1_Textbox36.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox36.Enabled = True
                    Else
                        Panel1_Textbox36.Enabled = False
                    End If
                Case 37
                    Panel1.Controls.Add(Panel1_Textbox37)
                    Panel1_Textbox37.TabIndex = 37
                    Panel1.Controls.Add(Panel1_Label37)
                    Panel1_Label37.Text = hold_label_text
                    Panel1_Textbox37.Location = box_location
                    Panel1_Label37.Location = label_location
                    Panel1_Textbox37.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox37.Enabled = True
                    Else
                        Panel1_Textbox37.Enabled = False
                    End If
                ' Field 38 is the highest number handled, so a current_field of 39 or more adds no
                ' box and raises no error.
                Case 38
                    Panel1.Controls.Add(Panel1_Textbox38)
                    Panel1_Textbox38.TabIndex = 38
                    Panel1.Controls.Add(Panel1_Label38)
                    Panel1_Label38.Text = hold_label_text
                    Panel1_Textbox38.Location = box_location
                    Panel1_Label38.Location = label_location
                    Panel1_Textbox38.MaxLength = textbox_size
                    If enable_box Then
                        Panel1_Textbox38.Enabled = True
                    Else
                        Panel1_Textbox38.Enabled = False
                    End If
            End Select

        Catch e As Exception
            ' e.ToString includes the exception type, message and stack trace; after the message
            ' the routine returns, and any control added before the failure stays on Panel1.
            MsgBox("Build_Box_And_Labels rtn failed: " & e.ToString)
        End Try
    End Sub

	''' <summary>
	''' Prepares and shows the field for the entry selected by Form2.ud. It computes the screen
	''' point, caption, length limit and editability from Form2's per-entry arrays and Form1's
	''' per-card-type tables, stores them in the shared form fields, and hands off to
	''' Build_Box_And_Labels, which uses Form2.ud itself as the field number. Form2.ud must
	''' therefore be between 1 and 38 for a box to appear.
	''' </summary>
	Sub Populate_Panel()
        Try

            ' The entry's stored X and Y become the starting point for both the label and the box;
            ' only the label's X is changed afterwards.
            current_location.X = Form2.ud_location_x(Form2.ud)
            current_location.Y = Form2.ud_location_y(Form2.ud)
            label_location.X = current_location.X
            label_location.Y = current_location.Y
            box_location.X = current_location.X
            box_location.Y = current_location.Y
            ' The raw text is the item number formatted with ##0 (digits only, no padding, so 7
            ' gives 7 and 123 gives 123), a space, then the item name with trailing spaces
            ' removed. Form2 counts card types and item numbers from 1 while Form1's name, type
            ' and size tables are indexed from 0, hence the minus 1 on both; card type 2, item 12
            ' reads nf_name(1, 11).
            hold_text = Format(Form2.ud_item_nr(Form2.ud), "##0") & " " & RTrim(Form1.rtn.WipeOut(Form1.nf_name(Form2.ud_card_type(Form2.ud) - 1, Form2.ud_item_nr(Form2.ud) - 1)))
            ' Only items whose nf_type is 1 get their own nf_size as the length limit; any other
            ' type value falls back to a fixed 15 characters.
            If Form1.nf_type(Form2.ud_card_type(Form2.ud) - 1, Form2.ud_item_nr(Form2.ud) - 1) = 1 Then
                textbox_size = Form1.nf_size(Form2.ud_card_type(Form2.ud) - 1, Form2.ud_item_nr(Form2.ud) - 1)
            Else
                textbox_size = 15
            End If
            ' card_index is zero-based to match the per-card-type tables, while item_number stays
            ' one-based because the values in ppn_2, series_card and nc_keys are compared directly
            ' with it.
            Dim card_index As Integer
            card_index = Form2.ud_card_type(Form2.ud) - 1
            Dim item_number As Integer
            item_number = Form2.ud_item_nr(Form2.ud)
            ' The box starts enabled and each test below can only turn it off; once one test
            ' matches, the ElseIf chain skips the rest, which changes nothing because every branch
            ' sets the same value.
            enable_box = True
            ' ppn_2 and series_card each hold one item number per card type, and that item on that
            ' card type is locked.
            If ppn_2(card_index) = item_number Then
                enable_box = False
            ElseIf series_card(card_index) = item_number Then
                enable_box = False
            ElseIf item_number = 1 Then
                enable_box = False
            ElseIf card_index = 0 Then
                Dim key_index As Integer
                For key_index = 0 To 7
                    If item_number = Form1.nc_keys(key_index) Then
                        enable_box = False
                        Exit For
                    End If
                Next key_index
            End If
            ' InStr is 1-based and returns 0 when no space is found. The first space is the
            ' separator added above, since ##0 produces no spaces, so start_pos lands on the first
            ' character of the name; for 12 ACCOUNT the space is at 3, so start_pos becomes 4.
            start_pos = InStr(hold_text, " ")
            If start_pos > 0 Then
                start_pos = start_pos + 1
            Else
                start_pos = 1
            End If
            ' lbl_test_size serves as a measuring label: its Width, read right after its Text is
            ' set to the caption, is subtracted from the label's X so the label ends at the box's
            ' X; a box at X 200 and a measured width of 60 put the label at X 140.
            lbl_test_size.Text = Mid(hold_text, start_pos)
            label_location.X = label_location.X - lbl_test_size.Width
            ' The same trimmed text is stored for Build_Box_And_Labels to put on the real label;
            ' both Mid calls use the same start_pos, so the measured caption and the shown caption
            ' match.
            hold_label_text = Mid(hold_text, start_pos)
            ' Form2.ud doubles as the field number that chooses which of the 38 pairs
            ' Build_Box_And_Labels fills; the call must come last, after every shared field above
            ' has been set.
            current_field = Form2.ud
            Call Build_Box_And_Labels()
        Catch e As Exception
            ' An exception raised before the final call skips Build_Box_And_Labels, so no box is
            ' shown for this entry; errors inside that routine are caught and reported by its own
            ' handler.
            MsgBox("Populate_Panel rtn failed: " & e.ToString)
        End Try
    End Sub
	
	''' <summary>
	''' Returns True when Form1.using_card marks which_card as in use and False otherwise, boxed in
	''' an Object. When the result is False it first shows a warning that a matching card type has
	''' to be selected. which_card is declared without a type, so under Option Strict Off it is an
	''' Object.
	''' </summary>
	Function Validate_LB_Srch_Card_Type(ByVal which_card) As Object
        Try


            Dim valid_to_go_on As Boolean
            valid_to_go_on = True
            ' The empty Then branch means a card type in use leaves valid_to_go_on at its initial
            ' True.
            If Form1.using_card(which_card) Then
            Else
                valid_to_go_on = False
                ' The message box is modal, so the function does not return its False result until
                ' the user closes the warning.
                MsgBox("You cannot select a Card Type if you have not selected" & vbCr & "a corresponding Card Type in the Selfil you are using.", MsgBoxStyle.Exclamation, "Card Type Error")
            End If
            Validate_LB_Srch_Card_Type = valid_to_go_on
        Catch e As Exception
            MsgBox("Validate_LB_Srch_Card_Type rtn failed: " & e.ToString)
            ' On an exception the result is Nothing rather than False, so callers have to allow
            ' for Nothing; converted to Boolean, Nothing reads as False.
            Validate_LB_Srch_Card_Type = Nothing
        End Try
    End Function
End Class
