' Stands in for the Btrieve record manager (BTRCALL in w3btrv7.dll): one table file in the stand-in's text format.
''' <summary>
''' A table file: a header ("BTRIEVE-STANDIN 1", record_length, page_size, one "key K.S" line per
''' key segment, "records"), then one record a line between a leading and a trailing "|", where
''' bytes 0x20-0x7E except the backslash stand as themselves and every other byte as \XX.
''' </summary>
Friend Class Table
    Friend Class Segment
        Friend Position As Integer  ' 0-based
        Friend Length As Integer
        Friend Type As String       ' string, integer or unsigned
    End Class
    Friend Class KeyDef
        Friend Segments As New List(Of Segment)
        Friend Duplicates As Boolean
        Friend ReadOnly Property Length As Integer
            Get
                Dim n As Integer = 0
                For Each s In Segments
                    n += s.Length
                Next
                Return n
            End Get
        End Property
    End Class
    ''' <summary>Seq is the record's physical position (its Get Position value), in insertion order.</summary>
    Friend Class Rec
        Friend Data As Byte()
        Friend Seq As Integer
    End Class

    Friend FullPath As String
    Friend Header As New List(Of String)
    Friend RecordLength As Integer
    Friend PageSize As Integer
    Friend Keys As New List(Of KeyDef)
    Friend Records As New List(Of Rec)
    Friend NextSeq As Integer = 1
    Friend OpenCount As Integer
    ''' <summary>Size and write time of the file as last read or written here.</summary>
    Friend Stamp As String

    Friend Function Disk_Stamp() As String
        Dim fi As New FileInfo(FullPath)
        Return fi.Length & "/" & fi.LastWriteTimeUtc.Ticks
    End Function

    Friend Shared Function Load(ByVal path As String) As Table
        Dim t As New Table With {.FullPath = path}
        Dim lines() As String = File.ReadAllText(path, Text.Encoding.ASCII).Split(ControlChars.Lf)
        Dim i As Integer = 0
        If Not lines(0).TrimEnd(ControlChars.Cr).StartsWith("BTRIEVE-STANDIN ") Then Return Nothing
        Do While i < lines.Length
            Dim line As String = lines(i).TrimEnd(ControlChars.Cr)
            t.Header.Add(line)
            i += 1
            Dim w() As String = line.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            If w.Length = 0 Then Continue Do
            Select Case w(0)
                Case "record_length" : t.RecordLength = CInt(w(1))
                Case "page_size" : t.PageSize = CInt(w(1))
                Case "key"
                    Dim ks() As String = w(1).Split("."c)
                    Dim k As Integer = CInt(ks(0))
                    Do While t.Keys.Count <= k
                        t.Keys.Add(New KeyDef)
                    Loop
                    Dim s As New Segment
                    For Each a In w.Skip(2)
                        Dim nv() As String = a.Split("="c)
                        Select Case nv(0)
                            Case "position" : s.Position = CInt(nv(1)) - 1
                            Case "length" : s.Length = CInt(nv(1))
                            Case "type" : s.Type = nv(1)
                            Case "duplicates" : t.Keys(k).Duplicates = (nv(1) = "yes")
                        End Select
                    Next
                    ' Segments are placed by their number S, so the lines may come in any order.
                    Dim segNo As Integer = CInt(ks(1)) - 1
                    Do While t.Keys(k).Segments.Count <= segNo
                        t.Keys(k).Segments.Add(Nothing)
                    Loop
                    t.Keys(k).Segments(segNo) = s
                Case "records" : Exit Do
            End Select
        Loop
        Do While i < lines.Length
            Dim a As Integer = lines(i).IndexOf("|"c), b As Integer = lines(i).LastIndexOf("|"c)
            If b > a Then
                t.Records.Add(New Rec With {.Data = Unescape(lines(i).Substring(a + 1, b - a - 1)), .Seq = t.NextSeq})
                t.NextSeq += 1
            End If
            i += 1
        Loop
        t.Stamp = t.Disk_Stamp()
        Return t
    End Function

    ''' <summary>Writes the whole file back: the header as read, then the records in physical order.</summary>
    Friend Sub Save()
        Dim sb As New Text.StringBuilder
        For Each h In Header
            sb.Append(h).Append(ControlChars.Lf)
        Next
        For Each r In Records
            sb.Append("|")
            For Each c In r.Data
                If c >= &H20 AndAlso c <= &H7E AndAlso c <> &H5C Then sb.Append(ChrW(c)) Else sb.Append("\").Append(c.ToString("X2"))
            Next
            sb.Append("|").Append(ControlChars.Lf)
        Next
        File.WriteAllText(FullPath, sb.ToString(), Text.Encoding.ASCII)
        Stamp = Disk_Stamp()
    End Sub

    Private Shared Function Unescape(ByVal s As String) As Byte()
        Dim out As New List(Of Byte)
        Dim i As Integer = 0
        Do While i < s.Length
            If s(i) = "\"c AndAlso i + 2 < s.Length Then
                out.Add(Convert.ToByte(s.Substring(i + 1, 2), 16))
                i += 3
            Else
                out.Add(CByte(AscW(s(i)) And &HFF))
                i += 1
            End If
        Loop
        Return out.ToArray()
    End Function

    ''' <summary>The key's bytes, its segments one after another; bytes past the record's end count as zero.</summary>
    Friend Function KeyOf(ByVal data As Byte(), ByVal k As Integer) As Byte()
        Dim kd As KeyDef = Keys(k)
        Dim out(kd.Length - 1) As Byte
        Dim o As Integer = 0
        For Each s In kd.Segments
            For j = 0 To s.Length - 1
                If s.Position + j < data.Length Then out(o + j) = data(s.Position + j)
            Next
            o += s.Length
        Next
        Return out
    End Function

    ''' <summary>Compares two key values segment by segment, each by its type.</summary>
    Friend Function CompareKeys(ByVal a As Byte(), ByVal b As Byte(), ByVal k As Integer) As Integer
        Dim o As Integer = 0
        For Each s In Keys(k).Segments
            Dim c As Integer = 0
            Select Case s.Type
                Case "integer"
                    c = ReadNumber(a, o, s.Length, True).CompareTo(ReadNumber(b, o, s.Length, True))
                Case "unsigned"
                    For j = s.Length - 1 To 0 Step -1
                        c = a(o + j).CompareTo(b(o + j))
                        If c <> 0 Then Exit For
                    Next
                Case Else
                    For j = 0 To s.Length - 1
                        c = a(o + j).CompareTo(b(o + j))
                        If c <> 0 Then Exit For
                    Next
            End Select
            If c <> 0 Then Return Math.Sign(c)
            o += s.Length
        Next
        Return 0
    End Function

    Private Shared Function ReadNumber(ByVal a As Byte(), ByVal o As Integer, ByVal n As Integer, ByVal signed As Boolean) As Long
        Dim v As Long = 0
        For j = n - 1 To 0 Step -1
            v = (v << 8) Or a(o + j)
        Next
        If signed AndAlso n < 8 AndAlso (a(o + n - 1) And &H80) <> 0 Then v -= (1L << (8 * n))
        Return v
    End Function

    ''' <summary>Key order, then physical order among equal keys (duplicates keep insertion order).</summary>
    Friend Function CompareRecs(ByVal a As Rec, ByVal b As Rec, ByVal k As Integer) As Integer
        Dim c As Integer = CompareKeys(KeyOf(a.Data, k), KeyOf(b.Data, k), k)
        If c <> 0 Then Return c
        Return a.Seq.CompareTo(b.Seq)
    End Function
End Class
