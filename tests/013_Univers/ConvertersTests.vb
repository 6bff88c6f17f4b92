''' <summary>
''' Checks that Univers.Routines turns numbers into little-endian byte strings and back. For
''' example, 300 becomes 44, 1, 0, 0 because 44 + 1 × 256 = 300, and −300 becomes 212, 254, its
''' 16-bit two's complement. Hex output gives two uppercase digits per character.
''' </summary>
Public Class ConvertersTests
    Private ReadOnly rtn As New Univers.Routines

    <Fact>
    Public Sub Numbers_round_trip_through_their_byte_strings()
        Assert.Equal(1.5F, rtn.Convert_String_to_Single(rtn.Convert_Single_to_String(1.5F)))
        Assert.Equal(-1234.25R, rtn.Convert_String_to_Double(rtn.Convert_Double_to_String(-1234.25R)))
        Assert.Equal(Chr(44) & Chr(1) & Chr(0) & Chr(0), rtn.Convert_True_Integer_to_String(300))
        Assert.Equal(-70000, rtn.Convert_String_to_True_Integer(rtn.Convert_True_Integer_to_String(-70000)))
        Assert.Equal(Chr(212) & Chr(254), rtn.Convert_Integer_to_String(-300))
        Assert.Equal(CShort(-300), rtn.Convert_String_to_Integer(Chr(212) & Chr(254)))
        Assert.Equal(CShort(10000), rtn.Convert_String_to_Integer(Chr(16) & Chr(39)))
        Assert.Equal(Chr(0) & Chr(255), rtn.Convert_Integer_to_String(-256))
        Assert.Equal(Chr(232) & Chr(3), rtn.Convert_Short_To_2Bytes(1000))
        Assert.Equal("0A41", rtn.Convert_String_to_Hex(Chr(10) & "A"))
    End Sub
End Class
