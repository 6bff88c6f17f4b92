Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.IO
Imports System.Math
Imports VB = Microsoft.VisualBasic

Partial Public Class Form3
    Inherits System.Windows.Forms.Form
    Public univers_data_max_compiled As Int32 = 3000
    ''' <summary>
    ''' VB arrays are declared by upper bound, so this holds 3001 entries (0 to 3000). The size is
    ''' fixed when the form is built, so changing univers_data_max_compiled later does not resize
    ''' it.
    ''' </summary>
    Public univers_data(univers_data_max_compiled) As String
    Public Const disp_max As Int32 = 24
    ''' <summary>
    ''' Has 25 slots. Clear_Disp_Lines fills only slots 1 to 24, so slot 0 is never set there.
    ''' </summary>
    Public disp_line(disp_max) As String
    Public progress_bar_max_set As Boolean = False
    Public file_id_ext As Int32 = 0
    Public file_ready As Boolean = False
    Dim WEIGHT(5) As Single
    Public NbhdGrp(10) As String
    Public CompParcelID(7) As Object
    Public CompLocation(7) As Object
    Public CompSaleDate(7) As Object
    Public CompSalePrice(7) As Object
    Public CompTotalLivingArea(7) As Object
    Public CompStyle(7) As Object
    Public CompGrade(7) As Object
    Public CompYearBuilt(7) As Object
    Public CompBedrooms(7) As Object
    Public CompFullBaths(7) As Object
    Public CompTotalAcres(7) As Object
    Public CompHalfBaths(7) As Object
    Public S_DIST(10) As Single
    Public FF(48) As String
    Public FFP(7) As String
    Public C_FL(48) As Integer
    Public C_FLP(7) As Integer
    Public POS(10) As Integer
    Public PCL_ID(10) As String
    Public PARM(25) As String
    Public Hdr(2) As String
    Public C_CARD(48) As String
    Public C_ITEM(48) As String
    Public C_TYPE(48) As Integer
    Public C_MSK(48) As String
    Public C_FNAM(48) As String
    Public ScrnFac(48) As Integer
    Public SELWGT(48) As String
    Public SelTyp(48) As Integer
    Public ADJUS(48) As String
    Public AdjTyp(48) As Integer
    Public S_FAC(48) As String
    Public C_FAC(10, 48) As String
    Public PARMV(10, 2) As Single
    Public P_TYPE(7) As Integer
    Public LVDFrame(10) As String
    Public nbhd_ndx(8200) As String
    Public nbhd_grp(8200) As String
    Public TOT_ADJ(5) As Single
    Public ADJ_SALE(5) As Single
    Public RatioEst(5) As Single
    Public MARKET(10) As Single

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub Form3_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            SetDesktopLocation(0, 0)

            ' ****************************************************
            ' *  Clear any data that may have been displayed 	   *
            ' *	  on the previous Run.							   *
            ' ****************************************************

            Clear_Disp_Lines()

            ' *******************************************************
            ' *  Read the VALGEN.INI file to get the location of	*
            ' *	      "universp.exe" and valgen data files.			*
            ' *******************************************************

            Get_Ini_Info()
            ' On a fatal error the Run button is disabled, so the user can only quit.
            If fatal_error_msg Then
                Button_Pause.Enabled = False
                Exit Sub
            End If

            ' ***********************************************************
            ' *  Set values and turn on indicators to the default		*
            ' *		  starting conditions.								*
            ' ***********************************************************
            starting_remark = 18

            ' The form always opens paused at command 1, with no print file open.
            paused = True
            processed_quit = False
            doing_a_copy_cmd = False
            stepping = False
            lbl_status.Text = "Status = PAUSED"
            Button_Pause.Text = "Run"
            current_command_seq_nr = 1
            Button_Pause.Focus()
            update_database = False
            print_file_open = False
            how_many_get_selfils = 0

            ' **************************************************************
            ' *    Initialize the 'universp.exe' routines so they can 		*
            ' *		 be used by this form.									*
            ' **************************************************************

            Form1.univers_index_in_use_flag = False
            Form1.Validate_Using_Cards()

            ' ***************************************************
            ' *     Get the file id which is entered by user 	*
            ' *		 on Form1.									*
            ' ***************************************************

            temp_selfil_line = Form1.selfil_line(Form1.u011_current_selfil)

            ' Mid positions start at 1. RWFLAG is the character code at position 303, read before
            ' the fields below are overwritten.
            RWFLAG = (Asc(Mid(temp_selfil_line, 303, 1)))
            If Form1.u011_chain_selfil = -1 Then
                ' With no chained selection (-1), this line is 305 Chr(0) characters. That is long
                ' enough for reads at positions up to 303, as on a real selection line.
                temp_chain_selfil_line = StrDup(305, Chr(0))
            Else
                temp_chain_selfil_line = Form1.selfil_line(Form1.u011_chain_selfil)
            End If


            ' The Mid statement overwrites in place and never changes the string's length. If the
            ' new value is shorter than 30 characters, only that many are replaced and the old
            ' characters after them stay.
            Mid(temp_selfil_line, 45, 30) = Form1.u011_low_value
            Mid(temp_selfil_line, 75, 30) = Form1.u011_high_value

            ' The find and key numbers are stored as two bytes each, at positions 301 and 43.
            Mid(temp_selfil_line, 301, 2) = Form1.rtn.Convert_Short_To_2Bytes(Form1.u011_find_nr)
            Mid(temp_selfil_line, 43, 2) = Form1.rtn.Convert_Short_To_2Bytes(Form1.u011_key_nr)

            ' The table number is padded to three digits, so table 7 gives the prefix plus
            ' "007.DAT".
            univers_generate_file_id = Form1.rtn.m241dat & Format(Form1.ul, "000") & ".DAT"
            univers_generate_pathfile = Form1.data_path & univers_generate_file_id

            ' This is the same base name with ".NDR", so both files follow the same table number.
            univers_nbhd_file_id = Form1.rtn.m241dat & Format(Form1.ul, "000") & ".NDR"
            univers_nbhd_pathfile = Form1.data_path & univers_nbhd_file_id

            ' *******************************************************
            ' *    	Read the VALGEN.STG file to get the various 	*
            ' *		   parameters to be used during the ValGen run.		*
            ' *******************************************************

            Load_Parms()
            ' Val returns 0 for empty or non-numeric text, so a blank PARM(17) gives a MaxDist of
            ' 0.
            MaxDist = Val(PARM(17))
            SplitChar = Val(PARM(25))
            ' Only the first character is checked, and any value starting with "P" selects the
            ' printer.
            If VB.Left(PARM(18), 1) = "P" Then
                Printer = True
            Else
                Printer = False
            End If


            ' *********************************************************************
            ' *		Open the variable type file (TYPEF). This file				*
            ' *		supplies information about the fields used in ValGen,	*
            ' *		whether the field is an Attribute or Feature field;	*
            ' *		the relative position of the field in the Target			*
            ' *		Data.Search and Specifications Sold.Search; the weight	*
            ' *		associated with the field for both the Number of Similar*
            ' *		Features and Total Adjustments sort routines.			*
            ' *********************************************************************

            loadtype()

            ' ********************************************************************
            ' *		Open the Sales Records. These are the records defined on	*
            ' *		"IDFILE" card in 'universp.exe'. They are considered the 	*
            ' *		sales. They will be compared with the records defined on	*
            ' * 		"NEW.IDFILE" in 'universp.exe'. Those will be considered	*
            ' * 		the Comp records. 											*
            ' ********************************************************************

            opensales()
            ' If the sales file cannot be opened, the Run button is disabled the same way.
            If fatal_error_msg Then
                Button_Pause.Enabled = False
                Exit Sub
            End If

            '*** the next line is to shorten the header if present
            HEAD1 = RTrim(StrConv(Form1.rtn.WipeOut(Mid(Form1.univers_index_line(Form1.ul), 1, 39)), VbStrConv.ProperCase))

            Tbl = Format(Form1.ul, "000")
            OnlineCompFlag = False
            processed_quit = False
            ' In printer mode the run starts at once, and a False result from ContinueRun ends the
            ' load here. Otherwise the form stays paused until Run is pressed.
            If Printer Then
                If Not ContinueRun Then
                    Exit Sub
                End If
            Else
                PauseRpt = True
                paused = True
                lbl_status.Text = "Status = PAUSED"
                Button_Pause.Text = "Run"
            End If

        Catch ex As Exception
			' Any failure during load ends the whole program, not just this form.
			MsgBox("Form3 Load rtn failed: " & ex.ToString)
			Quit_Valgen()
        End Try
    End Sub

    Dim what_page_am_i_on As Integer = 1
    Dim do_i_print_this_page As Boolean = True

    Dim blackPen As New Pen(Color.Black, 1)
    Dim sketch_blackPen As New Pen(Color.Black, 1)
    Dim sketch_whitePen As New Pen(Color.White, 1)
    Dim sketch_clearPen As New Pen(Color.Transparent, 1)

    Private Sub Button_Quit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Quit.Click
        Try

            ' The user is asked to confirm only after a run has started (command number above 1)
            ' and the quit commands have not yet run.
            If current_command_seq_nr > 1 And processed_quit = False Then
                Dim quit_no_processing As MsgBoxResult = MsgBox("You are in the middle of a Run.  Quitting now may " & vbCr & _
                                                                "cause erroneous results?  Do you wish to continue?", MsgBoxStyle.YesNo)
                If quit_no_processing = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If
            Process_Quit_Commands()
        Catch ex As Exception
			MsgBox("Button_Quit rtn failed: " & ex.ToString)
			Quit_Valgen()
        End Try
	End Sub

    Sub Process_Quit_Commands()
        Try
            If print_file_open Then
                Dim create_print_file As MsgBoxResult = MsgBox("You have created a Print file.  Do you wish to Print it?", MsgBoxStyle.YesNo, "Valgen Report")
                If create_print_file = MsgBoxResult.No Then
                    ' The writer must be closed before the file is deleted.
                    sw.Close()
                    My.Computer.FileSystem.DeleteFile(print_pathfile)
                Else

                    ' The file is closed so universp sees all the data written to it. The path is
                    ' put in quotes to allow spaces, and Shell waits for universp to finish before
                    ' going on.
                    sw.Close()
                    Dim parms As String = Form1.rtn.universp_exe & " /YES /VALGEN=" & Chr(34) & print_pathfile & Chr(34)
                    Shell((my_path & "\" & parms), AppWinStyle.NormalFocus, True)
                End If
                ' Clearing the flag keeps a later quit from closing or printing the same file a
                ' second time.
                print_file_open = False
            End If
            FileClose(14, 15)
            ' Form1 is shown again before this form is hidden and closed. Its Start is enabled
            ' again, and after a run it asks before running again.
            Form1.SetDesktopLocation(0, 0)
            Form1.Visible = True
            Form1.Button_Start.Enabled = True
            Form1.processed_quit = processed_quit
            Form1.Activate()
            Me.Visible = False

            Me.Close()
        Catch ex As Exception
            ' Unlike the other handlers, a failure here does not call Quit_Valgen.
            MsgBox("Process_Quit_Commands rtn failed: " & ex.ToString)
        End Try
    End Sub
    Sub Clear_Disp_Lines()
		Try

			disp_index = 1
			' The upper bound 24 is typed in directly rather than using disp_max, so the two must
			' be changed together.
			Do While disp_index <= 24
				' Each display line is reset to 80 spaces rather than an empty string.
				disp_line(disp_index) = Space(80)
				disp_index += 1
			Loop
			'*** blank the display up!
			Display_Lines()
		Catch ex As Exception
			MsgBox("Clear_Disp_Lines rtn failed: " & ex.ToString)
			Quit_Valgen()
		End Try
	End Sub

#End Region

End Class
