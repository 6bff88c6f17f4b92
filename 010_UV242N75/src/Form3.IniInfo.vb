' Get_Ini_Info reads twelve keys from the COMP_9 section of SYSTEM.INI under Form1.exe_path; each
' key gives a 1-based field number. For each key it fills one Comp array with that number and with
' the field's type, size and position, taken from Form1's nf_type, nf_size and nf_pos at first
' index 8. The layout is: element 0 is the field number, 1 is the type, 2 is the size, and 3
' through 7 hold one position per loop pass. Keys are handled strictly in order, and the first
' failure sets ErrCode, calls Process_Error and returns, leaving every later array untouched.
' Option Strict Off lets the Double column index and the looked-up values convert implicitly into
' the arrays.
Option Strict Off
Option Explicit On

Partial Public Class Form3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Run this before anything reads the Comp arrays. A failure with no error code, such as text
    ''' that CInt rejects, goes to the Catch and only shows a message box, so the arrays can be left
    ''' partly filled with ErrCode unchanged.
    ''' </summary>
    Public Sub Get_Ini_Info()
        Dim i As Integer
        Try
Enter_Parcel_Location:
380:        TMP = CStr(Form1.rtn.GetIniFileParm(Form1.exe_path & "SYSTEM.INI", "COMP_9", "PARCEL_ID"))
            ' Msg1 is set before the empty check, so it already names this key whenever
            ' Process_Error is reached for it.
            Msg1 = "PARCEL_ID"

            If TMP = vbNullString Then
                ' 105 marks a key that has no value, and the Return skips every key after this
                ' one.
                ErrCode = 105
                Call Process_Error()
                Return
            End If

            ' For a value such as "12", element 0 holds 12 and every lookup below uses column 12 -
            ' 1 = 11, turning the 1-based field number into a 0-based column.
            CompParcelID(0) = CInt(TMP) '  Zero content = for verify has been done.

            ' These checks are for verifying a good XP_INI_File 
            For i = 1 To 5
                ' Pass 1 records the type, size and first position. Passes 2 to 5 compare type and
                ' size against pass 1 and store further positions at 2 + i, so i = 2 writes
                ' element 4 and i = 5 writes element 7.
                If i = 1 Then
                    CompParcelID(1) = Form1.nf_type(8, CDbl(TMP) - 1)
                    ' The parcel ID field must have type code 1, and any other code stops the load
                    ' with error 109.
                    If CompParcelID(1) <> 1 Then
                        ErrCode = 109 : Call Process_Error() : Return
                    End If
                    ' Size and first position are kept so that passes 2 to 5 have values to
                    ' compare against and to follow.
                    CompParcelID(2) = Form1.nf_size(8, CDbl(TMP) - 1)
                    CompParcelID(3) = Form1.nf_pos(8, CDbl(TMP) - 1)
                Else
                    ' 109 means the type differs from the one recorded in pass 1, and 110 means
                    ' the size differs; either one ends the whole load.
                    If CompParcelID(1) <> Form1.nf_type(8, CDbl(TMP) - 1) Then ErrCode = 109 : Call Process_Error() : Return
                    If CompParcelID(2) <> Form1.nf_size(8, CDbl(TMP) - 1) Then ErrCode = 110 : Call Process_Error() : Return
                    ' Each later pass fills the next slot, so elements 3 through 7 end up holding
                    ' five positions for this field.
                    CompParcelID(2 + i) = Form1.nf_pos(8, CDbl(TMP) - 1)
                End If
            Next i

enter_Property_Loc:
            ' Same steps as PARCEL_ID: read the key, name it in Msg1, stop with 105 if it is
            ' empty, then check the table entry.
            TMP = CStr(Form1.rtn.GetIniFileParm(Form1.exe_path & "SYSTEM.INI", "COMP_9", "PROPERTY_LOCATION"))
            Msg1 = "PROPERTY_LOCATION"

            If TMP = vbNullString Then
                ErrCode = 105
                Call Process_Error()
                Return
            End If

            CompLocation(0) = CInt(TMP) '  Zero content = for verify has been done.

            ' These checks are for verifying a good XP_INI_File
            For i = 1 To 5
                If i = 1 Then
                    CompLocation(1) = Form1.nf_type(8, CDbl(TMP) - 1)
                    ' The location field, like the parcel ID, must carry type code 1.
                    If CompLocation(1) <> 1 Then ErrCode = 109 : Call Process_Error() : Return
                    CompLocation(2) = Form1.nf_size(8, CDbl(TMP) - 1)
                    CompLocation(3) = Form1.nf_pos(8, CDbl(TMP) - 1)
                Else
                    If CompLocation(1) <> Form1.nf_type(8, CDbl(TMP) - 1) Then ErrCode = 109 : Call Process_Error() : Return
                    If CompLocation(2) <> Form1.nf_size(8, CDbl(TMP) - 1) Then ErrCode = 110 : Call Process_Error() : Return
                    CompLocation(2 + i) = Form1.nf_pos(8, CDbl(TMP) - 1)
                End If
            Next i

enter_Sale_Date:
            TMP = CStr(Form1.rtn.GetIniFileParm(Form1.exe_path & "SYSTEM.INI", "COMP_9", "SALE_DATE"))
            Msg1 = "SALE_DATE"

            If TMP = vbNullString Then
                ErrCode = 105
                Call Process_Error()
                Return
            End If

            ' The sale date field number is stored the same way, and its lookups use column CInt
            ' value minus one.
            CompSaleDate(0) = CInt(TMP) '  Zero content = for verify has been done.

            ' These checks are for verifying a good XP_INI_File
            For i = 1 To 5
                If i = 1 Then
                    CompSaleDate(1) = Form1.nf_type(8, CDbl(TMP) - 1)
                    ' The sale date field requires type code 4 and rejects anything else with 109.
                    If CompSaleDate(1) <> 4 Then ErrCode = 109 : Call Process_Error() : Return
                    CompSaleDate(2) = Form1.nf_size(8, CDbl(TMP) - 1)
                    CompSaleDate(3) = Form1.nf_pos(8, CDbl(TMP) - 1)
                Else
                    If CompSaleDate(1) <> Form1.nf_type(8, CDbl(TMP) - 1) Then ErrCode = 109 : Call Process_Error() : Return
                    If CompSaleDate(2) <> Form1.nf_size(8, CDbl(TMP) - 1) Then ErrCode = 110 : Call Process_Error() : Return
                    CompSaleDate(2 + i) = Form1.nf_pos(8, CDbl(TMP) - 1)
                End If
            Next i

enter_Sale_Price:
            TMP = CStr(Form1.rtn.GetIniFileParm(Form1.exe_path & "SYSTEM.INI", "COMP_9", "SALE_PRICE"))
            Msg1 = "SALE_PRICE"

            If TMP = vbNullString Then
                ErrCode = 105
                Call Process_Error()
                Return
            End If

            ' If the price key holds text that is not numeric, CInt throws here and control jumps
            ' to the Catch, skipping the rest of the keys.
            CompSalePrice(0) = CInt(TMP) '  Zero content = for verify has been done.

            ' These checks are for verifying a good XP_INI_File
            For i = 1 To 5
                If i = 1 Then
                    CompSalePrice(1) = Form1.nf_type(8, CDbl(TMP) - 1)
                    ' The sale price accepts either type 3 or type 4, so only a code outside both
                    ' values produces 109.
                    If CompSalePrice(1) <> 3 And CompSalePrice(1) <> 4 Then ErrCode = 109 : Call Process_Error() : Return
                    CompSalePrice(2) = Form1.nf_size(8, CDbl(TMP) - 1)
                    CompSalePrice(3) = Form1.nf_pos(8, CDbl(TMP) - 1)
                Else
                    If CompSalePrice(1) <> Form1.nf_type(8, CDbl(TMP) - 1) Then ErrCode = 109 : Call Process_Error() : Return
                    If CompSalePrice(2) <> Form1.nf_size(8, CDbl(TMP) - 1) Then ErrCode = 110 : Call Process_Error() : Return
                    CompSalePrice(2 + i) = Form1.nf_pos(8, CDbl(TMP) - 1)
                End If
            Next i

Enter_Total_Living_Area:
            TMP = CStr(Form1.rtn.GetIniFileParm(Form1.exe_path & "SYSTEM.INI", "COMP_9", "TOTAL_LIVING_AREA"))
            Msg1 = "TOTAL_LIVING_AREA"

            If TMP = vbNullString Then
                ErrCode = 105
                Call Process_Error()
                Return
            End If

            CompTotalLivingArea(0) = CInt(TMP) '  Zero content = for verify has been done.

            ' These checks are for verifying a good XP_INI_File
            For i = 1 To 5
                If i = 1 Then
                    ' Total living area takes whatever type the table holds; only the size and
                    ' type comparisons in passes 2 to 5 can reject it.
                    CompTotalLivingArea(1) = Form1.nf_type(8, CDbl(TMP) - 1)
                    CompTotalLivingArea(2) = Form1.nf_size(8, CDbl(TMP) - 1)
                    CompTotalLivingArea(3) = Form1.nf_pos(8, CDbl(TMP) - 1)
                Else
                    If CompTotalLivingArea(1) <> Form1.nf_type(8, CDbl(TMP) - 1) Then ErrCode = 109 : Call Process_Error() : Return
                    If CompTotalLivingArea(2) <> Form1.nf_size(8, CDbl(TMP) - 1) Then ErrCode = 110 : Call Process_Error() : Return
                    CompTotalLivingArea(2 + i) = Form1.nf_pos(8, CDbl(TMP) - 1)
                End If
            Next i

Enter_Style:
            TMP = CStr(Form1.rtn.GetIniFileParm(Form1.exe_path & "SYSTEM.INI", "COMP_9", "STYLE"))
            Msg1 = "STYLE"

            If TMP = vbNullString Then
                ErrCode = 105
                Call Process_Error()
                Return
            End If

            CompStyle(0) = CInt(TMP) '  Zero content = for verify has been done.

            ' These checks are for verifying a good XP_INI_File
            For i = 1 To 5
                If i = 1 Then
                    CompStyle(1) = Form1.nf_type(8, CDbl(TMP) - 1)
                    ' The style field must be type code 5.
                    If CompStyle(1) <> 5 Then ErrCode = 109 : Call Process_Error() : Return
                    CompStyle(2) = Form1.nf_size(8, CDbl(TMP) - 1)
                    CompStyle(3) = Form1.nf_pos(8, CDbl(TMP) - 1)
                Else
                    If CompStyle(1) <> Form1.nf_type(8, CDbl(TMP) - 1) Then ErrCode = 109 : Call Process_Error() : Return
                    If CompStyle(2) <> Form1.nf_size(8, CDbl(TMP) - 1) Then ErrCode = 110 : Call Process_Error() : Return
                    CompStyle(2 + i) = Form1.nf_pos(8, CDbl(TMP) - 1)
                End If
            Next i

Enter_Grade:
            TMP = CStr(Form1.rtn.GetIniFileParm(Form1.exe_path & "SYSTEM.INI", "COMP_9", "GRADE"))
            Msg1 = "GRADE"

            If TMP = vbNullString Then
                ErrCode = 105
                Call Process_Error()
                Return
            End If

            CompGrade(0) = CInt(TMP) '  Zero content = for verify has been done.

            ' These checks are for verifying a good XP_INI_File
            For i = 1 To 5
                If i = 1 Then
                    CompGrade(1) = Form1.nf_type(8, CDbl(TMP) - 1)
                    ' The grade field must be type code 1, the same as parcel ID and location.
                    If CompGrade(1) <> 1 Then ErrCode = 109 : Call Process_Error() : Return
                    CompGrade(2) = Form1.nf_size(8, CDbl(TMP) - 1)
                    CompGrade(3) = Form1.nf_pos(8, CDbl(TMP) - 1)
                Else
                    If CompGrade(1) <> Form1.nf_type(8, CDbl(TMP) - 1) Then ErrCode = 109 : Call Process_Error() : Return
                    If CompGrade(2) <> Form1.nf_size(8, CDbl(TMP) - 1) Then ErrCode = 110 : Call Process_Error() : Return
                    CompGrade(2 + i) = Form1.nf_pos(8, CDbl(TMP) - 1)
                End If
            Next i

Enter_Year_Built:
            TMP = CStr(Form1.rtn.GetIniFileParm(Form1.exe_path & "SYSTEM.INI", "COMP_9", "YEAR_BUILT"))
            Msg1 = "YEAR_BUILT"

            If TMP = vbNullString Then
                ErrCode = 105
                Call Process_Error()
                Return
            End If

            CompYearBuilt(0) = CInt(TMP) '  Zero content = for verify has been done.

            ' These checks are for verifying a good XP_INI_File
            For i = 1 To 5
                If i = 1 Then
                    ' Year built, and the bedroom, bath and acre fields after it, have no required
                    ' type code; pass 1 only copies type, size and position.
                    CompYearBuilt(1) = Form1.nf_type(8, CDbl(TMP) - 1)
                    CompYearBuilt(2) = Form1.nf_size(8, CDbl(TMP) - 1)
                    CompYearBuilt(3) = Form1.nf_pos(8, CDbl(TMP) - 1)
                Else
                    If CompYearBuilt(1) <> Form1.nf_type(8, CDbl(TMP) - 1) Then ErrCode = 109 : Call Process_Error() : Return
                    If CompYearBuilt(2) <> Form1.nf_size(8, CDbl(TMP) - 1) Then ErrCode = 110 : Call Process_Error() : Return
                    CompYearBuilt(2 + i) = Form1.nf_pos(8, CDbl(TMP) - 1)
                End If
            Next i

Enter_Bedrooms:
            TMP = CStr(Form1.rtn.GetIniFileParm(Form1.exe_path & "SYSTEM.INI", "COMP_9", "BEDROOMS"))
            Msg1 = "BEDROOMS"

            If TMP = vbNullString Then
                ErrCode = 105
                Call Process_Error()
                Return
            End If

            ' A BEDROOMS value of "0" would give column -1 in the lookups below; any exception
            ' that causes goes to the Catch rather than to Process_Error.
            CompBedrooms(0) = CInt(TMP) '  Zero content = for verify has been done.

            ' These checks are for verifying a good XP_INI_File
            For i = 1 To 5
                If i = 1 Then
                    CompBedrooms(1) = Form1.nf_type(8, CDbl(TMP) - 1)
                    CompBedrooms(2) = Form1.nf_size(8, CDbl(TMP) - 1)
                    CompBedrooms(3) = Form1.nf_pos(8, CDbl(TMP) - 1)
                Else
                    If CompBedrooms(1) <> Form1.nf_type(8, CDbl(TMP) - 1) Then ErrCode = 109 : Call Process_Error() : Return
                    If CompBedrooms(2) <> Form1.nf_size(8, CDbl(TMP) - 1) Then ErrCode = 110 : Call Process_Error() : Return
                    CompBedrooms(2 + i) = Form1.nf_pos(8, CDbl(TMP) - 1)
                End If
            Next i

Enter_Full_Bathrooms:
            TMP = CStr(Form1.rtn.GetIniFileParm(Form1.exe_path & "SYSTEM.INI", "COMP_9", "FULL_BATHS"))
            Msg1 = "FULL_BATHS"

            If TMP = vbNullString Then
                ErrCode = 105
                Call Process_Error()
                Return
            End If

            ' Full baths follow the same unchecked-type pattern, and any failure in passes 2 to 5
            ' still stops with 109 or 110.
            CompFullBaths(0) = CInt(TMP) '  Zero content = for verify has been done.

            ' These checks are for verifying a good XP_INI_File
            For i = 1 To 5
                If i = 1 Then
                    CompFullBaths(1) = Form1.nf_type(8, CDbl(TMP) - 1)
                    CompFullBaths(2) = Form1.nf_size(8, CDbl(TMP) - 1)
                    CompFullBaths(3) = Form1.nf_pos(8, CDbl(TMP) - 1)
                Else
                    If CompFullBaths(1) <> Form1.nf_type(8, CDbl(TMP) - 1) Then ErrCode = 109 : Call Process_Error() : Return
                    If CompFullBaths(2) <> Form1.nf_size(8, CDbl(TMP) - 1) Then ErrCode = 110 : Call Process_Error() : Return
                    CompFullBaths(2 + i) = Form1.nf_pos(8, CDbl(TMP) - 1)
                End If
            Next i

Enter_Total_Acres:
            TMP = CStr(Form1.rtn.GetIniFileParm(Form1.exe_path & "SYSTEM.INI", "COMP_9", "TOTAL_ACRES"))
            Msg1 = "TOTAL_ACRES"

            If TMP = vbNullString Then
                ErrCode = 105
                Call Process_Error()
                Return
            End If

            ' The acreage field number is taken through CInt like the others, so a fractional
            ' entry is rounded before it is stored in element 0 and used as a column.
            CompTotalAcres(0) = CInt(TMP) '  Zero content = for verify has been done.

            ' These checks are for verifying a good XP_INI_File
            For i = 1 To 5
                If i = 1 Then
                    CompTotalAcres(1) = Form1.nf_type(8, CDbl(TMP) - 1)
                    CompTotalAcres(2) = Form1.nf_size(8, CDbl(TMP) - 1)
                    CompTotalAcres(3) = Form1.nf_pos(8, CDbl(TMP) - 1)
                Else
                    If CompTotalAcres(1) <> Form1.nf_type(8, CDbl(TMP) - 1) Then ErrCode = 109 : Call Process_Error() : Return
                    If CompTotalAcres(2) <> Form1.nf_size(8, CDbl(TMP) - 1) Then ErrCode = 110 : Call Process_Error() : Return
                    CompTotalAcres(2 + i) = Form1.nf_pos(8, CDbl(TMP) - 1)
                End If
            Next i

Enter_Half_Bathrooms:
            TMP = CStr(Form1.rtn.GetIniFileParm(Form1.exe_path & "SYSTEM.INI", "COMP_9", "HALF_BATHS"))
            Msg1 = "HALF_BATHS"

            If TMP = vbNullString Then
                ErrCode = 105
                Call Process_Error()
                Return
            End If

            ' Half baths is the last key; reaching its loop end without a return means all twelve
            ' arrays were filled and no coded error was raised.
            CompHalfBaths(0) = CInt(TMP) '  Zero content = for verify has been done.

            ' These checks are for verifying a good XP_INI_File
            For i = 1 To 5
                If i = 1 Then
                    CompHalfBaths(1) = Form1.nf_type(8, CDbl(TMP) - 1)
                    CompHalfBaths(2) = Form1.nf_size(8, CDbl(TMP) - 1)
                    CompHalfBaths(3) = Form1.nf_pos(8, CDbl(TMP) - 1)
                Else
                    If CompHalfBaths(1) <> Form1.nf_type(8, CDbl(TMP) - 1) Then ErrCode = 109 : Call Process_Error() : Return
                    If CompHalfBaths(2) <> Form1.nf_size(8, CDbl(TMP) - 1) Then ErrCode = 110 : Call Process_Error() : Return
                    CompHalfBaths(2 + i) = Form1.nf_pos(8, CDbl(TMP) - 1)
                End If
            Next i

        Catch ex As Exception
            ' This shows the full exception text for any failure that has no error code. Arrays
            ' filled by earlier keys keep their values, and no ErrCode is set on this path.
            MsgBox("Get_Ini_Info rtn failed: " & ex.ToString())
        End Try

    End Sub

End Class
