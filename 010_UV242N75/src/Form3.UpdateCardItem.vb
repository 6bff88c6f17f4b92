' Writes one typed field value into a card's record buffer, Form1.rtn.DBuf, using Form1's
' per-card, per-item tables for field type, start position and size. It also holds the message-box
' routines used when something fails. Any exception in Update_Card_Item_Data is reported and then
' passed to Quit_Valgen, which asks the user before it runs Process_Quit_Commands.
' Display_Error_Msg shows the current command line and offers the same exit through Cancel.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Public Class Form3
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' Card and item numbers start at 1. DBuf is indexed by the card number itself, while the nf_
	''' tables use number minus one, so card 2, item 3 reads nf_type(1, 2). A card whose buffer
	''' compares equal to Nothing is left unchanged.
	''' </summary>
	Public Sub Update_Card_Item_Data(ByVal passed_card_nr As Object, ByVal passed_item_nr As Object, ByVal passed_arg As Object)
        Try
            Dim LocalTemp As Object
            '---------- RG335 Limit ------------------
            If Not Form1.rtn.DBuf(passed_card_nr) = Nothing Then
                If passed_item_nr = "000" Then
                    'dont save the value of this item. the block.***_method function field masks other blocks valid save value
                Else
                    LocalTemp = passed_arg
                    Select Case Form1.nf_type(passed_card_nr - 1, passed_item_nr - 1)
                        Case 1 'alphanumeric type
                            ' The value is trimmed and then null-padded to the full field size. A
                            ' Mid assignment replaces no more characters than the new value holds,
                            ' so a shorter value would otherwise leave the tail of the old one in
                            ' place.
                            passed_arg = VB.RTrim(CStr(passed_arg))
                            passed_arg = Form1.rtn.Pad_With_Nulls(passed_arg, Form1.nf_size(passed_card_nr - 1, passed_item_nr - 1))
                            Mid(Form1.rtn.DBuf(passed_card_nr), Form1.nf_pos(passed_card_nr - 1, passed_item_nr - 1), Form1.nf_size(passed_card_nr - 1, passed_item_nr - 1)) = passed_arg
                        Case 2 'integer
                            ' CShort throws for values outside -32768 to 32767, and the Catch
                            ' below handles that.
                            temp_integer_string = Form1.rtn.Convert_Integer_to_String(CShort(passed_arg))
                            Mid(Form1.rtn.DBuf(passed_card_nr), Form1.nf_pos(passed_card_nr - 1, passed_item_nr - 1), Form1.nf_size(passed_card_nr - 1, passed_item_nr - 1)) = temp_integer_string
                        Case 3 'single
                            temp_single_string = Form1.rtn.Convert_Single_to_String(CSng(passed_arg))
                            Mid(Form1.rtn.DBuf(passed_card_nr), Form1.nf_pos(passed_card_nr - 1, passed_item_nr - 1), Form1.nf_size(passed_card_nr - 1, passed_item_nr - 1)) = temp_single_string
                        Case 4 'double
                            temp_double_string = Form1.rtn.Convert_Double_to_String(CDbl(passed_arg))
                            Dim temp_card_reference_string As String
                            temp_card_reference_string = Mid(Form1.rtn.DBuf(1), 4, 6) 'this is the card and item reference for the received data reals
                            Mid(Form1.rtn.DBuf(passed_card_nr), Form1.nf_pos(passed_card_nr - 1, passed_item_nr - 1), Form1.nf_size(passed_card_nr - 1, passed_item_nr - 1)) = temp_double_string
                        Case 5, 7 'character
                            ' Types 5 and 7 store one character whose code is the argument; CByte
                            ' throws for values outside 0 to 255.
                            Mid(Form1.rtn.DBuf(passed_card_nr), Form1.nf_pos(passed_card_nr - 1, passed_item_nr - 1), Form1.nf_size(passed_card_nr - 1, passed_item_nr - 1)) = Chr(CByte(passed_arg))
                        Case 9 'true integer
                            temp_true_integer_string = Form1.rtn.Convert_True_Integer_to_String(CInt(passed_arg))
                            Mid(Form1.rtn.DBuf(passed_card_nr), Form1.nf_pos(passed_card_nr - 1, passed_item_nr - 1), Form1.nf_size(passed_card_nr - 1, passed_item_nr - 1)) = temp_true_integer_string
                        ' Any other type code writes nothing to the buffer.
                        Case Else 'types have already been validated earlier
                    End Select
                    '----------- RG335 Limit End --------------
                End If
            End If
        Catch exc As Exception
            MsgBox("Update_Card_Item_Data rtn failed: " & exc.ToString())
            Quit_Valgen()
        End Try

	End Sub
	
	Public Sub Display_Error_Msg()
        Dim result As MsgBoxResult
        Dim exc As System.Exception
        Try
            ' RSet right-aligns the sequence number in four columns, so 12 shows as "  12". Each
            ' Chr(13) starts a new line in the message.
            result = MsgBox(disp_error_msg_txt & "  (" & disp_error_msg_variable & ")" & CStr(Chr(13)) & "Current Command Line:" & CStr(Chr(13)) & VB.RSet(Format(current_command_seq_nr, "###0"), 4) & " " & VB.RTrim(current_command_line) & CStr(Chr(13)) & "Clicking Cancel will exit Valgen Emulation", MsgBoxStyle.OkCancel, "Valgen Exception Error")
            ' Cancel runs the quit commands at once, with no second confirmation; OK simply
            ' returns.
            If result = MsgBoxResult.Cancel Then
                Process_Quit_Commands()
            End If
        Catch exc
            MsgBox("Display_Error_Msg rtn failed: " & exc.ToString())
            Quit_Valgen()
        End Try
	End Sub
	
	Public Sub Quit_Valgen()
        Dim result As MsgBoxResult
        Try
            result = MsgBox("Do you wish to Quit Valgen Processing?", MsgBoxStyle.YesNo, "Quit Valgen")
            If result = MsgBoxResult.Yes Then
                Process_Quit_Commands()
            End If
        Catch exc2 As Exception
            ' This handler only reports the error and does not call back into quitting, so a
            ' failure here cannot loop.
            MsgBox("Quit_Valgen rtn failed: " & exc2.ToString())
        End Try

	End Sub
End Class
