' Builds the three-line page headers for the detail and summary print listings, and clears one
' record in a binary file under the data path. Each header routine draws a banner line, a
' date/title/time line and a horizontal rule. Before each line it calls what_page_to_print and
' draws only when do_i_print_this_page is set, but it advances the caller's line count either way,
' so vertical positions stay the same on skipped pages. Errors are shown in a message box and are
' not rethrown.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub Print_Top_Header_Detail(ByRef e, ByRef yPos, ByRef count, ByRef leftMargin, ByRef topMargin, ByRef blackPen)
        Dim pad As Integer
        Dim title As String
        Try
            line = Space(30) + "C L T   U N I V E R S   S Y S T E M (c) 1986-" + rtn.end_copyright_year + Space(8) + "Ver " + rtn.z_rpt_version
            ' The line's vertical position is the top margin plus the current line count times the
            ' font height, so callers must pass the running count in by reference and keep it for
            ' later lines.
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 1
            title = RTrim(rtn.z_user_name) + "  DATA IMPORT LISTING"
            ' Centres the title in a 109-column line, and the integer conversion rounds halves to
            ' even: a 30-character title gives 79 / 2 = 39.5, which becomes 40. A title longer
            ' than 109 characters makes the padding negative, so Space throws and the Catch
            ' reports it.
            pad = (109 - Len(title)) / 2
            line = DateString + Space(pad) + title + Space(pad) + TimeString
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 1
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page Then
                ' The rule's length is fixed at 775 units from the left margin, whatever the text
                ' width.
                e.Graphics.DrawLine(blackPen, leftMargin, yPos, leftMargin + 775, yPos)
            End If
            count = count + 1
        Catch ex As Exception
            MsgBox("Print_Top_Header_Detail rtn failed: " + ex.ToString)
        End Try
    End Sub
    Public Sub Print_Top_Header_Summary(ByRef e, ByRef yPos, ByRef count, ByRef leftMargin, ByRef topMargin, ByRef blackPen)
        Try
            line = Space(30) + "C L T   U N I V E R S   S Y S T E M (c) 1986-" + rtn.end_copyright_year + Space(8) + "Ver " + rtn.z_rpt_version
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 1
            ' Unlike the detail header, the name is not centred: the padding is fixed at 41 and 42
            ' spaces, so longer names push the time further right.
            line = DateString + Space(41) + rtn.z_user_name + Space(42) + TimeString
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page Then
                e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
            End If
            count = count + 1
            yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
            what_page_to_print()
            If do_i_print_this_page Then
                e.Graphics.DrawLine(blackPen, leftMargin, yPos, leftMargin + 775, yPos)
            End If
            count = count + 1
        Catch ex As Exception
            MsgBox("Print_Top_Header_Summary rtn failed: " + ex.ToString)
        End Try
    End Sub
    Public Sub Prep_Detail_Print()
        Try
        Catch ex As Exception
            MsgBox("Prep_Detail_Print rtn failed: " + ex.ToString)
        End Try
    End Sub
    '======================================================================================================================================
    Public Sub Release_Selfil_Entry_In_UV011()
        Try
            ' If the file does not exist, the routine does nothing and reports nothing.
            u011_file_id = rtn.sysparfile + rtn.z_ver + rtn.z_user
            u011_pathfile = data_path + u011_file_id
            If IO.File.Exists(u011_pathfile) Then
                FileOpen(3, u011_pathfile, OpenMode.Binary)
                ' The offset is 200 * lsn + 201, which is 1-based: lsn = 1 starts at byte 401,
                ' leaving one 200-byte block ahead of record 1.
                Seek(3, ((lsn * 50) + 50) * 4 + 1) 'lsn record number start at #1 (record length is 200)
                Dim i As Integer
                For i = 1 To 8
                    FilePut(3, Chr(0))
                Next
                Dim j As Byte
                ' These reads only move the position past four bytes, leaving them unchanged
                ' between the two runs of zeros.
                For i = 1 To 4
                    FileGet(3, j)
                Next
                For i = 1 To 108
                    FilePut(3, Chr(0))
                Next
                FileClose(3)
            End If
        Catch ex As Exception
            MsgBox("Release_Selfil_Entry_In_UV011 rtn failed: " + ex.ToString)
        End Try
    End Sub
End Class
