' Writes the text held in update_live_data_text into the record buffer LBuf for the current card
' and factor, and wires five buttons to other routines of the form. Update_Live_LData reads the
' field's type, start position and size from Form1's tables at index pair (which_card - 1,
' which_factor - 1), converts the text to match that type and overwrites that slice of the buffer
' in place. Each routine here reports an exception in a message box instead of letting it
' propagate.
Partial Public Class Form11


    Public Sub Update_Live_LData()

        Try

            ' In VB, comparing a String to Nothing with = is also true for an empty string, so an
            ' empty buffer is skipped as well as an unset one.
            If LBuf(which_card) = Nothing Then
                Exit Sub
            End If

            Dim int_data, single_data, double_data, logical_data As String

            ' The field tables are zero-based, hence the -1, while LBuf is indexed by which_card
            ' directly.
            Select Case Form1.nf_type(which_card - 1, which_factor - 1)

                Case 1 ' character
                    update_live_data_text = RTrim(update_live_data_text)
                    update_live_data_text = Form1.rtn.Pad_With_Nulls(update_live_data_text, Form1.nf_size(which_card - 1, which_factor - 1))
                    ' The Mid statement replaces characters in place from the 1-based position,
                    ' never changing the buffer length; with position 5 and size 4, characters 5
                    ' to 8 are overwritten.
                    Mid(LBuf(which_card), Form1.nf_pos(which_card - 1, which_factor - 1), Form1.nf_size(which_card - 1, which_factor - 1)) = update_live_data_text

                Case 2 ' short
                    ' CType throws on text that is not a valid number or is out of range, so the
                    ' Catch runs and the buffer is left unchanged.
                    int_data = Form1.rtn.Convert_Integer_to_String(CType(update_live_data_text, Short))
                    Mid(LBuf(which_card), Form1.nf_pos(which_card - 1, which_factor - 1), Form1.nf_size(which_card - 1, which_factor - 1)) = int_data

                Case 3 ' single
                    single_data = Form1.rtn.Convert_Single_to_String(CType(update_live_data_text, Single))
                    Mid(LBuf(which_card), Form1.nf_pos(which_card - 1, which_factor - 1), Form1.nf_size(which_card - 1, which_factor - 1)) = single_data

                Case 4 ' double

                    double_data = Form1.rtn.Convert_Double_to_String(CType(update_live_data_text, Double))
                    Dim db_temp As String = Mid(LBuf(1), 4, 6)
                    Mid(LBuf(which_card), Form1.nf_pos(which_card - 1, which_factor - 1), Form1.nf_size(which_card - 1, which_factor - 1)) = double_data

                Case 5, 7 ' byte, unsigned byte
                    ' Writes a single character whose code is the byte value; a value above 255
                    ' fails the conversion.
                    Mid(LBuf(which_card), Form1.nf_pos(which_card - 1, which_factor - 1), Form1.nf_size(which_card - 1, which_factor - 1)) = Chr(CType(update_live_data_text, Byte))

                Case 9 ' true integer
                    logical_data = Form1.rtn.Convert_True_Integer_to_String(CType(update_live_data_text, Integer))
                    Mid(LBuf(which_card), Form1.nf_pos(which_card - 1, which_factor - 1), Form1.nf_size(which_card - 1, which_factor - 1)) = logical_data

            End Select

        Catch Excep As Exception
            MsgBox("Update_Live_LData rtn failed: " & Excep.ToString)
        End Try

    End Sub

	Private Sub Button_Do1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Do1.Click
		
		Try
			' As in every button handler here, a failure is shown in a message box instead of
			' escaping the click event.
			Update_Last_PPN()
		Catch Excep As Exception
			MsgBox("Button_Do1_Click rtn failed: " & Excep.ToString)
		End Try		
		
	End Sub
	
	
	Private Sub Button_Do2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Do2.Click
		
		Try
			Update_Sub_Card_Counts()
		Catch Excep As Exception
			MsgBox("Button_Do2_Click rtn failed: " & Excep.ToString)
		End Try		
		
	End Sub
	
	
	Private Sub Button_Do3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Do3.Click

		Try
			Create_Missing_Cards()
		Catch Excep As Exception
			MsgBox("Button_Do3_Click rtn failed: " & Excep.ToString)
		End Try
		
	End Sub
	
	
	 Private Sub Button_Do4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Do4.Click

		Try
			Delete_Ghost_Records()
		Catch Excep As Exception
			MsgBox("Button_Do4_Click rtn failed: " & Excep.ToString)
		End Try
		
	End Sub
	
	Private Sub Button_Do5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Do5.Click

		Try
			ODBC_Keys()
		Catch Excep As Exception
			MsgBox("Button_Do5_Click rtn failed: " & Excep.ToString)
		End Try
		
	End Sub
	
End Class
