' Reads item numbers from the system ini file into form fields, and raises the stored last PPN
' when it is lower than the last PPN actually found in the data. Get_Ini_Values builds the ini
' path from Form1.rtn's executable path and ini file name. It reads CARD_1 items plus the PPN_2
' and SERIES_CARD entries for each card type, and sets start_abort when a required item is
' missing. Update_Last_PPN uses SectionBusy to block a second run while one is in progress. It
' reads the maximum and stored last PPN through Form1.rtn, finds the first and last PPN with
' Get_First and Get_Last, and updates the stored value only when it lags. Progress goes to the
' form labels and to the sw writer, and Form1.rtn.Btrieve_Close(0, 0) runs on both the normal path
' and the error path.
Partial Public Class Form11
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A missing required item shows a message and sets start_abort, but reading goes on, so one
    ''' pass reports every missing item rather than only the first.
    ''' </summary>
    Public Sub Get_Ini_Values()

        '*************************************
        '                                    *
        ' -- Get our Ini Values.             *
        '                                    *
        '*************************************

        Dim path_nm As String
        Dim fx As Integer
        Dim file_nm As String
        Dim full_nm As String

        Try

            ' Reset first so a flag left from an earlier call does not carry over. After this,
            ' only the checks below or the Catch can set it.
            start_abort = False
            path_nm = Form1.rtn.z_exe_path
            ' The backslash is added only when absent, so "C:\App" and "C:\App\" both give
            ' "C:\App\" before the file name.
            If path_nm.EndsWith("\") Then
            Else
                path_nm = path_nm & "\"
            End If

            file_nm = Form1.rtn.system_ini
            full_nm = path_nm & file_nm

            'Get Control Values for Update procedure

            PPNItem = Form1.rtn.GetIniFileParm(full_nm, "CARD_1", "PPN")

            ' PPN is not treated as required: a zero result falls back to item 1 instead of
            ' aborting.
            If PPNItem = 0 Then PPNItem = 1

            MaxSubCardItem = Form1.rtn.GetIniFileParm(full_nm, "CARD_1", "MAX_SUB_CARD")

            If MaxSubCardItem = 0 Then
                MsgBox("MAX SUB CARD item number not found in system initialization file")
                start_abort = True
            End If

            ParcelIDItem = Form1.rtn.GetIniFileParm(full_nm, "CARD_1", "ACCOUNT_NUMBER")

            If ParcelIDItem = 0 Then
                MsgBox("ACCOUNT_NUMBER item number not found in system initialization file")
                start_abort = True
            End If

            RoutingItem = Form1.rtn.GetIniFileParm(full_nm, "CARD_1", "MAP_ROUTE")

            If RoutingItem = 0 Then
                MsgBox("MAP_ROUTE item number not found in system initialization file")
                start_abort = True
            End If

            MapBlockLotItem = Form1.rtn.GetIniFileParm(full_nm, "CARD_1", "MAP_LOT")

            If MapBlockLotItem = 0 Then
                MsgBox("MAP_LOT item number not found in system initialization file")
                start_abort = True
            End If

            SortPropLocItem = Form1.rtn.GetIniFileParm(full_nm, "CARD_1", "SORT_PROPERTY_LOCATION")

            If SortPropLocItem = 0 Then
                MsgBox("SORT_PROPERTY_LOCATION item number not found in system initialization file")
                start_abort = True
            End If

            PropLocItem = Form1.rtn.GetIniFileParm(full_nm, "CARD_1", "PROPERTY_LOCATION")

            If PropLocItem = 0 Then
                MsgBox("PROPERTY_LOCATION item number not found in system initialization file")
                start_abort = True
            End If

            LCIItem = Form1.rtn.GetIniFileParm(full_nm, "CARD_1", "LCI")

            If LCIItem = 0 Then
                MsgBox("LCI item number not found in system initialization file")
                start_abort = True
            End If

            CurrBldgValueItem = Form1.rtn.GetIniFileParm(full_nm, "CARD_1", "CURRENT_BLDG_VALUE")

            ' CURRENT_BLDG_VALUE is optional: zero is kept and no abort is raised.
            If CurrBldgValueItem = 0 Then CurrBldgValueItem = 0

            MaxLandCardItem = Form1.rtn.GetIniFileParm(full_nm, "CARD_1", "MAX_LAND_CARD")

            If MaxLandCardItem = 0 Then
                MsgBox("MAX LAND item number not found in system initialization file")
                start_abort = True
            End If

            MaxResBldgCardItem = Form1.rtn.GetIniFileParm(full_nm, "CARD_1", "MAX_RES_CARD")

            If MaxResBldgCardItem = 0 Then
                MsgBox("MAX RES BLDG item number not found in system initialization file")
                start_abort = True
            End If

            MaxResObyCardItem = Form1.rtn.GetIniFileParm(full_nm, "CARD_1", "MAX_OBY_CARD")

            If MaxResObyCardItem = 0 Then
                MsgBox("MAX RES OBY item number not found in system initialization file")
                start_abort = True
            End If

            MaxComBldgCardItem = Form1.rtn.GetIniFileParm(full_nm, "CARD_1", "MAX_CBLD_CARD")

            If MaxComBldgCardItem = 0 Then
                MsgBox("MAX COM BLDG item number not found in system initialization file")
                start_abort = True
            End If

            MaxComObyCardItem = Form1.rtn.GetIniFileParm(full_nm, "CARD_1", "MAX_COBY_CARD")

            If MaxComObyCardItem = 0 Then
                MsgBox("MAX COM OBY item number not found in system initialization file")
                start_abort = True
            End If

            'Get PPN2Items for each card type
            For fx = 1 To Form1.nc_total_card_types_created
                ' Each card type fx from 1 to Form1.nc_total_card_types_created is read from its
                ' own section "CARD_" & fx, so fx = 3 reads CARD_3. A result equal to Nothing
                ' counts as missing.
                PPN2Item(fx) = Form1.rtn.GetIniFileParm(full_nm, "CARD_" & fx, "PPN_2")
                If PPN2Item(fx) = Nothing Then
                    MsgBox("PPN2 for card " & fx & " item number not found in system initialization file")
                    start_abort = True
                End If
            Next

            'Get SeriesCardItems for each card type
            SeriesCardItem(1) = 0
            ' The loop starts at 2 because card type 1 has its SERIES_CARD item fixed at 0 just
            ' above.
            For fx = 2 To Form1.nc_total_card_types_created
                SeriesCardItem(fx) = Form1.rtn.GetIniFileParm(full_nm, "CARD_" & fx, "SERIES_CARD")
                If SeriesCardItem(fx) = Nothing Then
                    MsgBox("SERIES_CARD for card " & fx & " item number not found in system initialization file")
                    start_abort = True
                End If
            Next

            'Sequence number item

            SeqNoItem = Form1.rtn.GetIniFileParm(full_nm, "CARD_2", "SEQUENCE_NUMBER")
            ' The sequence number comes from CARD_2, not CARD_1, and is optional: a missing value
            ' becomes 0 with no abort.
            If SeqNoItem = Nothing Then
                SeqNoItem = 0
            End If

        Catch ex As Exception

            ' Any exception shows a message and sets start_abort, since the items may be unread.
            MsgBox("Get_Ini_Values rtn failed: " & ex.ToString)
            start_abort = True

        End Try

    End Sub

    ''' <summary>
    ''' Update_Last_PPN compares the stored last PPN with the last PPN found by Get_Last and writes
    ''' the found value back only when the stored one is lower.
    ''' </summary>
    Public Sub Update_Last_PPN()

        '************************************************
        '                                               *
        ' -- Update Last PPN to start adding parcels *
        '                                               *
        '************************************************

        Try

            Dim Next_PPN As Long
            Dim Last_PPN As Long


            ' This is a reentry guard: a call made while SectionBusy is True returns at once. The
            ' flag is cleared at the normal end and in the Catch, so a failure does not lock the
            ' section.
            If SectionBusy Then
                Exit Sub
            Else
                SectionBusy = True
            End If

            Button_Do1.Enabled = False
            Doing_Delete = False
            fatal_error_msg = False

            'Find first parcel to Update
            Lbl_Processing.Text = "Update Last PPN"

            sw.WriteLine("   ===Update Last PPN")
            Lbl_Start.Text = Now()
            sw.WriteLine(Strings.Space(indent) & "Start Time = " & Lbl_Start.Text)
            Lbl_Finish.Text = " "

            Form1.rtn.card_type(0) = 1


            MaxPPN = Form1.rtn.Get_Max_PPN
            Lbl_Max_PPN.Text = MaxPPN

            ' The stored last PPN is shown in Lbl_Next_PPN and copied to Next_PPN for the
            ' comparison below.
            LastPPNUsed = Form1.rtn.Get_Last_PPN

            Lbl_Next_PPN.Text = LastPPNUsed

            Next_PPN = LastPPNUsed
            'Find our starting PPN

            u011_key_nr = 1
            ' These are the inputs for Get_First: key number 1, a 305-character buffer filled with
            ' Chr(0), and card 1 with factor 1. Get_First hands its result back in
            ' temp_export_field.
            temp_selfil_line = StrDup(305, Chr(0))
            which_card = 1
            which_factor = 1
            Get_First()
            Lbl_First_PPN_Used.Text = temp_export_field
            StartPPN = temp_export_field

            Lbl_Max_Base_Rcds.Text = b_max_base_rcds

            'Find our ending PPN

            which_card = 1
            ' Card and factor are set again before Get_Last, which also returns its result in
            ' temp_export_field.
            which_factor = 1

            Get_Last()
            Lbl_Last_PPN_Used.Text = temp_export_field
            EndPPN = temp_export_field

            Last_PPN = EndPPN


            ' Worked example: a stored value of 500 with 620 found updates the stored value to
            ' 620. A stored value of 620 or more is left unchanged, so this step can raise the
            ' value but never lower it.
            If Next_PPN >= Last_PPN Then
                Lbl_LastPPN_Msg.Text = "No adjustment to Last PPN is needed"
            Else
                Lbl_LastPPN_Msg.Text = "LastPPN set to " & EndPPN & ".  The previous value prevented adding parcels."
                Form1.rtn.Update_Last_PPN(EndPPN)
            End If


            Lbl_Processing_PPN.Text = ""
            Lbl_Res_Parcels.Text = ""
            Lbl_Com_Parcels.Text = ""

            ' The close comes after the last Form1.rtn data call and before the results are
            ' logged.
            Form1.rtn.Btrieve_Close(0, 0)

            ' The log lines repeat the label text, so the file records exactly what the form
            ' displayed.
            sw.WriteLine(Strings.Space(indent) & "Actual Last PPN Used = " & Lbl_Last_PPN_Used.Text)
            sw.WriteLine(Strings.Space(indent) & "      First PPN Used = " & Lbl_First_PPN_Used.Text)
            sw.WriteLine(Strings.Space(indent) & "            Last PPN = " & Lbl_Next_PPN.Text)
            sw.WriteLine(Strings.Space(indent) & "             Max PPN = " & Lbl_Max_PPN.Text)
            sw.WriteLine("")
            sw.WriteLine(Strings.Space(indent) & Lbl_LastPPN_Msg.Text)
            sw.WriteLine("")

            Lbl_Finish.Text = Now()
            sw.WriteLine(Strings.Space(indent) & "Stop Time  = " & Lbl_Finish.Text)
            sw.WriteLine("   ===End Update Last PPN")

            SectionBusy = False

        Catch ex As Exception

            MsgBox("Update_Last_PPN rtn failed: " & ex.ToString)
            ' On failure the close is still made and SectionBusy is cleared, so the section can be
            ' run again.
            Form1.rtn.Btrieve_Close(0, 0)
            SectionBusy = False

        End Try

    End Sub
End Class
