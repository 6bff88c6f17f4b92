#Region " IMPORT NAMESPACES "
Imports System.Drawing.Printing
#End Region

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " DECLARATIONS "

#End Region


#Region " PRINT ROUTINES "

  Public Sub Print_Top_Header(ByRef e As Object, ByRef yPos As Object, ByRef count As Object, ByRef leftMargin As Object, ByRef topMargin As Object, ByRef blackPen As Object)

    Try

      line = Space(30) & "X Y Z   U N I V E R S   S Y S T E M (c) 1986-" & _
              rtn.end_copyright_year & Space(8) & "Ver " & rtn.z_rpt_version
      ' With topMargin 100, count 0 and a font height of 15, yPos is 100, and the next row is at
      ' 115.
      yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
      what_page_to_print()
      If do_i_print_this_page = True Then
        e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
      End If
      ' The count advances even when the row was skipped, so later rows keep their positions.
      count = count + 1

      line = DateString & Space(41) & rtn.z_user_name & Space(42) & TimeString
      yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
      what_page_to_print()
      If do_i_print_this_page = True Then
        e.Graphics.DrawString(line, printFont, Brushes.Black, leftMargin, yPos, New StringFormat)
      End If
      count = count + 1

      yPos = topMargin + (count * printFont.GetHeight(e.Graphics))
      what_page_to_print()
      If do_i_print_this_page = True Then
        e.Graphics.DrawLine(blackPen, leftMargin, yPos, leftMargin + 775, yPos)
      End If
      count = count + 1

    Catch ex As Exception
      ' Errors are not passed up, so count may be only partly advanced.
      MsgBox("Print_Top_Header rtn failed: " & ex.ToString)
    End Try

  End Sub

#End Region

End Class
