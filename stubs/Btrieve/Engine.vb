' Stands in for the Btrieve record manager (BTRCALL in w3btrv7.dll): the operations, cursors and status codes.
''' <summary>
''' BTRCALL as btrnet calls it. Each open file gets a handle, written into the position block as
''' the text "BTRV#n#"; the cursor lives here under that handle, so a copy of the position block
''' serves as well as the original. Buffers are taken and given back byte for byte, a string's
''' characters being bytes as Chr and Asc give them.
''' </summary>
Public Class Engine
    Private Class Cursor
        Friend Table As Table
        Friend Current As Table.Rec
        Friend Deleted As Boolean
        Friend ReadOnlyMode As Boolean
    End Class

    Private Shared ReadOnly Gate As New Object
    Private Shared ReadOnly Cursors As New Dictionary(Of Integer, Cursor)
    Private Shared ReadOnly Tables As New Dictionary(Of String, Table)
    Private Shared NextHandle As Integer = 1
    Private Shared Snapshot As Dictionary(Of Table, List(Of Table.Rec))

    ' --- the forms btrnet passes its buffers in ---

    Public Shared Function BTRCALL(ByVal Opcode As Short, ByRef Cursor As String, ByVal DataBuffer As IntPtr, ByRef DataBufferLength As Short, ByVal KeyBuffer As IntPtr, ByVal KeyLength As Short, ByVal KeyNum As Short) As Short
        Dim k(Math.Max(KeyLength, 0) - 1) As Byte
        If KeyBuffer <> IntPtr.Zero AndAlso k.Length > 0 Then Marshal.Copy(KeyBuffer, k, 0, k.Length)
        Dim written As Integer
        Dim r As Short = Call_Pointer(Opcode, Cursor, DataBuffer, DataBufferLength, k, written, KeyNum)
        If KeyBuffer <> IntPtr.Zero AndAlso written > 0 Then Marshal.Copy(k, 0, KeyBuffer, Math.Min(written, k.Length))
        Return r
    End Function

    Public Shared Function BTRCALL(ByVal Opcode As Short, ByRef Cursor As String, ByVal DataBuffer As IntPtr, ByRef DataBufferLength As Short, ByRef KeyBuffer As String, ByVal KeyLength As Short, ByVal KeyNum As Short) As Short
        Dim k As Byte() = ToBytes(KeyBuffer, Math.Max(KeyLength, Len(KeyBuffer)))
        Dim written As Integer
        Dim r As Short = Call_Pointer(Opcode, Cursor, DataBuffer, DataBufferLength, k, written, KeyNum)
        If written > 0 Then KeyBuffer = ToText(k, Math.Max(Len(KeyBuffer), written))
        Return r
    End Function

    Public Shared Function BTRCALL(ByVal Opcode As Short, ByRef Cursor As String, ByVal DataBuffer As IntPtr, ByRef DataBufferLength As Short, ByRef KeyBuffer As Short, ByVal KeyLength As Short, ByVal KeyNum As Short) As Short
        Dim k(Math.Max(CInt(KeyLength), 2) - 1) As Byte
        BitConverter.GetBytes(KeyBuffer).CopyTo(k, 0)
        Dim written As Integer
        Dim r As Short = Call_Pointer(Opcode, Cursor, DataBuffer, DataBufferLength, k, written, KeyNum)
        If written > 0 Then KeyBuffer = BitConverter.ToInt16(k, 0)
        Return r
    End Function

    ''' <summary>A structure key buffer (its fields laid out as the key's bytes).</summary>
    Public Shared Function BTRCALL(Of T As Structure)(ByVal Opcode As Short, ByRef Cursor As String, ByVal DataBuffer As IntPtr, ByRef DataBufferLength As Short, ByRef KeyBuffer As T, ByVal KeyLength As Short, ByVal KeyNum As Short) As Short
        Dim size As Integer = Marshal.SizeOf(GetType(T))
        Dim p As IntPtr = Marshal.AllocHGlobal(size)
        Try
            Marshal.StructureToPtr(KeyBuffer, p, False)
            ' The engine writes no more than the structure holds.
            Dim r As Short = BTRCALL(Opcode, Cursor, DataBuffer, DataBufferLength, p, CShort(size), KeyNum)
            KeyBuffer = CType(Marshal.PtrToStructure(p, GetType(T)), T)
            Return r
        Finally
            Marshal.FreeHGlobal(p)
        End Try
    End Function

    ''' <summary>A data buffer given as an object: a pointer, Nothing or a string.</summary>
    Public Shared Function BTRCALL(ByVal Opcode As Short, ByRef Cursor As String, ByRef DataBuffer As Object, ByRef DataBufferLength As Short, ByRef KeyBuffer As String, ByVal KeyLength As Short, ByVal KeyNum As Short) As Short
        If DataBuffer Is Nothing OrElse TypeOf DataBuffer Is IntPtr Then
            Return BTRCALL(Opcode, Cursor, If(DataBuffer Is Nothing, IntPtr.Zero, CType(DataBuffer, IntPtr)), DataBufferLength, KeyBuffer, KeyLength, KeyNum)
        End If
        Dim s As String = CStr(DataBuffer)
        Dim n As Integer = Math.Max(CInt(DataBufferLength), Len(s))
        Dim p As IntPtr = Marshal.AllocHGlobal(Math.Max(n, 1))
        Try
            Marshal.Copy(ToBytes(s, n), 0, p, n)
            Dim r As Short = BTRCALL(Opcode, Cursor, p, DataBufferLength, KeyBuffer, KeyLength, KeyNum)
            Dim b(n - 1) As Byte
            Marshal.Copy(p, b, 0, n)
            DataBuffer = ToText(b, n)
            Return r
        Finally
            Marshal.FreeHGlobal(p)
        End Try
    End Function

    Private Shared ReadOnly CharOf(255) As Char
    Private Shared ReadOnly ByteOf As New Dictionary(Of Char, Byte)

    Shared Sub New()
        For i = 0 To 255
            CharOf(i) = Chr(i)
            ByteOf(CharOf(i)) = CByte(i)
        Next
    End Sub

    ''' <summary>A string's characters as bytes, as Asc gives them, zero-filled to at least size.</summary>
    Public Shared Function ToBytes(ByVal s As String, ByVal size As Integer) As Byte()
        Dim b(Math.Max(size, Len(s)) - 1) As Byte
        For i = 0 To Len(s) - 1
            If Not ByteOf.TryGetValue(s(i), b(i)) Then b(i) = CByte(Asc(s(i)) And &HFF)
        Next
        Return b
    End Function

    ''' <summary>The first n bytes as a string, one character a byte, as Chr gives them.</summary>
    Public Shared Function ToText(ByVal b As Byte(), ByVal n As Integer) As String
        Dim c(Math.Min(n, b.Length) - 1) As Char
        For i = 0 To c.Length - 1
            c(i) = CharOf(b(i))
        Next
        Return New String(c)
    End Function

    ''' <summary>Marshal.PtrToStringAnsi with one character a byte.</summary>
    Public Shared Function PtrToString(ByVal p As IntPtr, ByVal n As Integer) As String
        Dim b(Math.Max(n, 0) - 1) As Byte
        If b.Length > 0 Then Marshal.Copy(p, b, 0, b.Length)
        Return ToText(b, b.Length)
    End Function

    ''' <summary>Marshal.StringToHGlobalAnsi with one byte a character (and the closing zero).</summary>
    Public Shared Function StringToHGlobal(ByVal s As String) As IntPtr
        Dim b As Byte() = ToBytes(s, Len(s) + 1)
        Dim p As IntPtr = Marshal.AllocHGlobal(b.Length)
        Marshal.Copy(b, 0, p, b.Length)
        Return p
    End Function

    Private Shared Function Call_Pointer(ByVal op As Short, ByRef pos As String, ByVal data As IntPtr, ByRef dataLen As Short, ByVal key As Byte(), ByRef written As Integer, ByVal keyNum As Short) As Short
        Dim d(Math.Max(CInt(dataLen), 0) - 1) As Byte
        If data <> IntPtr.Zero AndAlso d.Length > 0 Then Marshal.Copy(data, d, 0, d.Length)
        Dim r As Short
        SyncLock Gate
            r = Run(op, pos, d, dataLen, key, written, keyNum)
        End SyncLock
        If data <> IntPtr.Zero AndAlso d.Length > 0 Then Marshal.Copy(d, 0, data, d.Length)
        Return r
    End Function

    ' --- the operations ---

    Private Shared Function Run(ByVal op As Integer, ByRef pos As String, ByVal d As Byte(), ByRef dataLen As Short, ByVal key As Byte(), ByRef written As Integer, ByVal keyNum As Short) As Short
        ' Lock biases (+100 ... +400) and the concurrent-transaction bias (+1000) do not change the operation.
        op = op Mod 100
        Select Case op
            ' Open ignores the data buffer, so an owner name given there is never checked, unlike
            ' Btrieve, which refuses a file with an owner when the name does not match.
            Case 0 : Return Open_File(pos, key, keyNum)
            Case 19
                If Snapshot IsNot Nothing Then Return 37
                ' The transaction copies every table open in this process, and an abort puts all
                ' of them back, unlike Btrieve, which undoes only the changes made inside that
                ' client's transaction.
                Snapshot = New Dictionary(Of Table, List(Of Table.Rec))
                For Each tb In Tables.Values
                    Snapshot(tb) = tb.Records.Select(Function(x) New Table.Rec With {.Data = CType(x.Data.Clone(), Byte()), .Seq = x.Seq}).ToList()
                Next
                Return 0
            Case 20
                If Snapshot Is Nothing Then Return 39
                Snapshot = Nothing
                Return 0
            Case 21
                If Snapshot Is Nothing Then Return 39
                Roll_Back()
                Return 0
            Case 28
                If Snapshot IsNot Nothing Then Roll_Back()
                ' Reset drops every cursor and table of the whole process, unlike Btrieve, which
                ' releases only those of the calling client.
                Cursors.Clear()
                Tables.Clear()
                Return 0
        End Select

        Dim c As Cursor = Nothing
        Dim h As Integer = Handle_Of(pos)
        If Not Cursors.TryGetValue(h, c) Then Return 3
        Dim t As Table = c.Table
        Refresh(t)
        Select Case op
            Case 1
                Cursors.Remove(h)
                t.OpenCount -= 1
                If t.OpenCount = 0 Then Tables.Remove(t.FullPath)
                Return 0
            Case 2, 3
                If c.ReadOnlyMode Then Return 46
                If op = 3 AndAlso (c.Current Is Nothing OrElse c.Deleted) Then Return 8
                If dataLen < t.RecordLength Then Return 22
                Dim rec As New Table.Rec With {.Data = d.Take(dataLen).ToArray(), .Seq = t.NextSeq}
                For k = 0 To t.Keys.Count - 1
                    If Not t.Keys(k).Duplicates Then
                        Dim kv As Byte() = t.KeyOf(rec.Data, k)
                        For Each other In t.Records
                            If (op = 2 OrElse other IsNot c.Current) AndAlso t.CompareKeys(kv, t.KeyOf(other.Data, k), k) = 0 Then Return 5
                        Next
                    End If
                Next
                If op = 2 Then
                    t.Records.Add(rec)
                    t.NextSeq += 1
                    c.Current = rec
                    c.Deleted = False
                Else
                    ' Update replaces the whole record without asking whether any key may be
                    ' modified, so status 10 never comes back here, unlike Btrieve.
                    c.Current.Data = rec.Data
                End If
                t.Save()
                Put_Key(t, c.Current, keyNum, key, written)
                Return 0
            Case 4
                If c.ReadOnlyMode Then Return 46
                If c.Current Is Nothing OrElse c.Deleted Then Return 8
                t.Records.Remove(c.Current)
                ' The deleted record stays as the cursor's place, so Get Next/Previous go on from it.
                c.Deleted = True
                t.Save()
                Return 0
            Case 5 To 13
                If keyNum < 0 OrElse keyNum >= t.Keys.Count Then Return 6
                Dim found As Table.Rec = Nothing
                Dim kv(t.Keys(keyNum).Length - 1) As Byte
                Array.Copy(key, kv, Math.Min(key.Length, kv.Length))
                If (op = 6 OrElse op = 7) AndAlso c.Current Is Nothing Then Return 8
                For Each r In t.Records
                    Dim cmp As Integer
                    Select Case op
                        ' Get Next and Get Previous compare under whatever key number is passed,
                        ' so the different-key-number status 7 never comes back here, unlike
                        ' Btrieve.
                        Case 6, 7 : cmp = t.CompareRecs(r, c.Current, keyNum)
                        Case 12, 13 : cmp = 0
                        Case Else : cmp = t.CompareKeys(t.KeyOf(r.Data, keyNum), kv, keyNum)
                    End Select
                    ' Take r when it fits the operation and lies nearer the start (or the end) than what was found.
                    Dim fits As Boolean
                    Dim fromStart As Boolean = (op = 5 OrElse op = 6 OrElse op = 8 OrElse op = 9 OrElse op = 12)
                    Select Case op
                        Case 5, 12, 13 : fits = (cmp = 0)
                        Case 6, 8 : fits = (cmp > 0)
                        Case 7, 10 : fits = (cmp < 0)
                        Case 9 : fits = (cmp >= 0)
                        Case 11 : fits = (cmp <= 0)
                    End Select
                    If fits AndAlso (found Is Nothing OrElse (t.CompareRecs(r, found, keyNum) < 0) = fromStart) Then found = r
                Next
                If found Is Nothing Then Return If(op = 5, CShort(4), CShort(9))
                Return Give(c, found, d, dataLen, t, keyNum, key, written)
            Case 15
                Dim segs As Integer = t.Keys.Sum(Function(x) x.Segments.Count)
                Dim need As Integer = 16 + 16 * segs
                If d.Length < need Then Return 22
                Array.Clear(d, 0, need)
                BitConverter.GetBytes(CUShort(t.RecordLength)).CopyTo(d, 0)
                BitConverter.GetBytes(CUShort(t.PageSize)).CopyTo(d, 2)
                d(4) = CByte(t.Keys.Count)
                d(5) = &H70
                BitConverter.GetBytes(CUInt(t.Records.Count)).CopyTo(d, 6)
                Dim o As Integer = 16
                For k = 0 To t.Keys.Count - 1
                    For s = 0 To t.Keys(k).Segments.Count - 1
                        Dim sg As Table.Segment = t.Keys(k).Segments(s)
                        BitConverter.GetBytes(CUShort(sg.Position + 1)).CopyTo(d, o)
                        BitConverter.GetBytes(CUShort(sg.Length)).CopyTo(d, o + 2)
                        Dim flags As Integer = &H100 Or If(t.Keys(k).Duplicates, 1, 0) Or If(s < t.Keys(k).Segments.Count - 1, &H10, 0)
                        BitConverter.GetBytes(CUShort(flags)).CopyTo(d, o + 4)
                        d(o + 10) = CByte(If(sg.Type = "integer", 1, If(sg.Type = "unsigned", 14, 0)))
                        d(o + 14) = CByte(k)
                        o += 16
                    Next
                Next
                dataLen = CShort(need)
                Return 0
            Case 22
                If c.Current Is Nothing OrElse c.Deleted Then Return 8
                If d.Length < 4 Then Return 22
                ' The position given is the record's insert sequence number, not a physical
                ' address in the file as in Btrieve; Get Direct here takes that same number back.
                BitConverter.GetBytes(c.Current.Seq).CopyTo(d, 0)
                dataLen = 4
                Return 0
            Case 23
                If d.Length < 4 Then Return 22
                Dim seq As Integer = BitConverter.ToInt32(d, 0)
                Dim found As Table.Rec = t.Records.FirstOrDefault(Function(x) x.Seq = seq)
                If found Is Nothing Then Return 43
                Return Give(c, found, d, dataLen, t, keyNum, key, written)
            Case 24
                Dim after As Integer = If(c.Current Is Nothing, 0, c.Current.Seq)
                ' Step Next walks records in insert sequence order, unlike Btrieve, which follows
                ' their physical order in the file.
                Dim found As Table.Rec = t.Records.FirstOrDefault(Function(x) x.Seq > after)
                If found Is Nothing Then Return 9
                Return Give(c, found, d, dataLen, t, -1, key, written)
        End Select
        Return 1
    End Function

    ''' <summary>Hands a found record over: status 22 (and no move) when the buffer is too short.</summary>
    Private Shared Function Give(ByVal c As Cursor, ByVal r As Table.Rec, ByVal d As Byte(), ByRef dataLen As Short, ByVal t As Table, ByVal keyNum As Integer, ByVal key As Byte(), ByRef written As Integer) As Short
        If r.Data.Length > d.Length Then
            Array.Copy(r.Data, d, d.Length)
            Return 22
        End If
        Array.Copy(r.Data, d, r.Data.Length)
        dataLen = CShort(r.Data.Length)
        c.Current = r
        c.Deleted = False
        Put_Key(t, r, keyNum, key, written)
        Return 0
    End Function

    Private Shared Sub Put_Key(ByVal t As Table, ByVal r As Table.Rec, ByVal keyNum As Integer, ByVal key As Byte(), ByRef written As Integer)
        If keyNum < 0 OrElse keyNum >= t.Keys.Count Then Return
        Dim kv As Byte() = t.KeyOf(r.Data, keyNum)
        Array.Copy(kv, key, Math.Min(kv.Length, key.Length))
        written = Math.Min(kv.Length, key.Length)
    End Sub

    Private Shared Sub Roll_Back()
        For Each e In Snapshot
            e.Key.Records = e.Value
            e.Key.Save()
        Next
        For Each c In Cursors.Values
            c.Current = Nothing
        Next
        Snapshot = Nothing
    End Sub

    ''' <summary>
    ''' Reads the file again when another program (another process with its own stand-in) has
    ''' written it since; each cursor stays on the record with the same bytes, or else where that
    ''' record was.
    ''' </summary>
    Private Shared Sub Refresh(ByVal t As Table)
        If t.Disk_Stamp() = t.Stamp Then Return
        Dim fresh As Table = Table.Load(t.FullPath)
        If fresh Is Nothing Then Return
        t.Records = fresh.Records
        t.NextSeq = fresh.NextSeq
        t.Stamp = fresh.Stamp
        For Each c In Cursors.Values
            If c.Table Is t AndAlso c.Current IsNot Nothing Then
                Dim old As Table.Rec = c.Current
                Dim same As Table.Rec = t.Records.FirstOrDefault(Function(x) x.Data.SequenceEqual(old.Data))
                If same IsNot Nothing Then c.Current = same Else c.Deleted = True
            End If
        Next
    End Sub

    Private Shared Function Handle_Of(ByVal pos As String) As Integer
        If pos Is Nothing OrElse Not pos.StartsWith("BTRV#") Then Return 0
        Dim e As Integer = pos.IndexOf("#"c, 5)
        Dim h As Integer
        If e < 0 OrElse Not Integer.TryParse(pos.Substring(5, e - 5), h) Then Return 0
        Return h
    End Function

    ''' <summary>Opens the file named in the key buffer (to its first zero byte); mode -2 is read-only.</summary>
    Private Shared Function Open_File(ByRef pos As String, ByVal key As Byte(), ByVal mode As Short) As Short
        Dim n As Integer = Array.IndexOf(key, CByte(0))
        Dim name As String = ToText(key, If(n < 0, key.Length, n)).Trim()
        If name = "" Then Return 11
        Dim full As String = Find_File(name)
        If full Is Nothing Then Return 12
        Dim t As Table = Nothing
        If Tables.TryGetValue(full, t) Then
            Refresh(t)
        Else
            Try
                t = Table.Load(full)
            Catch ex As Exception
                t = Nothing
            End Try
            If t Is Nothing Then Return 30
            Tables(full) = t
        End If
        t.OpenCount += 1
        Dim h As Integer = NextHandle
        NextHandle += 1
        ' Only mode -2 changes anything; an exclusive open (-4) does not keep other opens out
        ' here, unlike Btrieve.
        Cursors(h) = New Cursor With {.Table = t, .ReadOnlyMode = (mode = -2)}
        Dim text As String = "BTRV#" & h & "#"
        pos = text.PadRight(Math.Max(Len(pos), 128))
        Return 0
    End Function

    ''' <summary>
    ''' Backslashes become slashes and each part of the path is matched against the names on disk,
    ''' exactly if it can be, else without regard to case; the result carries the names as on disk.
    ''' </summary>
    Private Shared Function Find_File(ByVal name As String) As String
        Dim full As String = Path.GetFullPath(name.Replace("\"c, "/"c))
        Dim cur As String = "/"
        For Each part In full.Split(New Char() {"/"c}, StringSplitOptions.RemoveEmptyEntries)
            If Not Directory.Exists(cur) Then Return Nothing
            Dim entries() As String = Directory.GetFileSystemEntries(cur)
            Dim nxt As String = entries.FirstOrDefault(Function(x) Path.GetFileName(x) = part)
            If nxt Is Nothing Then nxt = entries.FirstOrDefault(Function(x) String.Equals(Path.GetFileName(x), part, StringComparison.OrdinalIgnoreCase))
            If nxt Is Nothing Then Return Nothing
            cur = nxt
        Next
        If File.Exists(cur) Then Return cur
        Return Nothing
    End Function
End Class
