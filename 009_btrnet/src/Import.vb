' Loads rows from a tab-delimited text file into tables through the Acc object passed in. The
' first line gives headings as table.field, with an asterisk and a number after fields whose
' values also go to Update as its first argument. Each later non-blank line is split on tabs, and
' for each table named in the headings its values go to Update and, when that returns 4, to
' Insert. When the headings name more than one table, each row runs between Begin_trans and
' End_trans, and any exception aborts it and ends the import.
Imports System.IO
Imports btrnet.Cnst

Public Class Import

    ''' <summary>
    ''' Status is 1 after a failed insert or update and 2 after any exception, such as a short row or
    ''' a key number that is not numeric.
    ''' </summary>
    Public Function TAB_delimited_ASCII(ByVal db As btrnet.Acc, ByVal file_name As String) As Int16

        Dim cnt As Long = 0
        Dim i As Long = 0
        Dim line As String

        ' Keys are the distinct table prefixes of the headings, compared without case, and the
        ' values are unused; Hashtable enumeration does not follow heading order, so tables may be
        ' written in any order.
        Dim file_struct_order As New Hashtable(StringComparer.OrdinalIgnoreCase)
        Dim one_file As StreamReader = Nothing
        Dim whole_line As String
        Dim headings() As String

        Dim table_caches As New Hashtable(StringComparer.OrdinalIgnoreCase)

        Dim fs As IDictionaryEnumerator

        Dim status As Int16 = 0


        Dim table_name As String
        Dim field_name As String
        Dim field_num As Int16
        Dim equals_sign As Int16
        Dim file_names() As String

        Dim file_data() As String
        Dim htns As New Hashtable(StringComparer.OrdinalIgnoreCase)



        Try

            one_file = New StreamReader(file_name, System.Text.Encoding.Default)

            Do

                line = one_file.ReadLine
                Console.WriteLine(line)
                ' Comparing a String with Nothing by <> treats Nothing as empty, so blank lines
                ' are skipped like the end of file.
                If cnt = 0 And line <> Nothing Then

                    whole_line = line
                    headings = Split(whole_line, vbTab)
                    For i = 0 To headings.Length - 1
                        file_names = Split(headings(i), ".")

                        If Not file_struct_order.ContainsKey(file_names(0)) Then

                            file_struct_order.Add(file_names(0), "")

                        End If


                    Next
                ElseIf line <> Nothing Then

                    If file_struct_order.Count > 1 Then db.Begin_trans()

                    file_data = Split(line, vbTab)

                    fs = file_struct_order.GetEnumerator()

                    Do While fs.MoveNext

                        ' Both tables are rebuilt for each table, so one table's values never
                        ' reach another table's Update or Insert.
                        table_caches.Clear()
                        htns.Clear()

                        For i = 0 To headings.Length - 1

                            file_names = Split(headings(i), ".")

                            If String.Equals(file_names(0), CStr(fs.Key), StringComparison.OrdinalIgnoreCase) Then

                                ' For heading Cust.Id*0, InStr gives 8, the number is one
                                ' character from position 9, giving 0, and the field name is
                                ' Cust.Id, which keeps the table prefix just as unstarred headings
                                ' do.
                                equals_sign = InStr(headings(i), "*")

                                If equals_sign > 0 Then

                                    ' Storing the result in an Int16 throws OverflowException
                                    ' above 32767, which ends the import with status 2.
                                    field_num = CInt(Mid(headings(i), equals_sign + 1, Len(headings(i)) - equals_sign))
                                    field_name = Mid(headings(i), 1, equals_sign - 1)
                                    ' Hashtable.Add throws on a repeated field name, so a heading
                                    ' given twice also ends the import with status 2.
                                    table_caches.Add(field_name, file_data(i))
                                    htns.Add(field_name, file_data(i))
                                    table_name = fs.Key

                                Else

                                    htns.Add(headings(i), file_data(i))

                                End If

                            End If

                        Next

                        ' A result of 4 inserts the same fields. Other nonzero results are failed
                        ' updates.
                        Select Case db.Update(table_caches, field_num, htns)
                            Case 0
                                ' A successful update keeps any earlier status.
                            Case 4
                                Dim istat As Int16 = db.Insert(htns, field_num)
                                If istat <> 0 Then
                                    status = 1
                                End If
                            Case Else
                                status = 1

                        End Select

                    Loop

                    ' This still runs after a failed Update or Insert, because a nonzero result
                    ' only sets status 1.
                    If file_struct_order.Count > 1 Then db.End_trans()

                End If
                cnt = cnt + 1

            Loop Until line Is Nothing

            one_file.Close()

        Catch ex As System.Exception

            ' The exception leaves the read loop, so later lines are not imported.
            status = 2
            ' A row that fails part way takes back what it wrote in the other tables.
            If file_struct_order.Count > 1 Then db.Abort_trans()

        Finally

            ' Runs on every path; after the normal close above, a second Close has no further
            ' effect.
            If one_file IsNot Nothing Then one_file.Close()

        End Try

        Return status

    End Function


End Class
