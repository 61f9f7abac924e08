<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class RuleTests
    <Fact>
    Sub Hex2DecWeighsEachDigitBySixteen()
        ' Worked: "1A" is 1 × 16 + 10 = 26.
        Assert.Equal(26L, Hex2Dec("1A"))
        Assert.Equal(65535L, Hex2Dec("FFFF"))
        Assert.Equal(0L, Hex2Dec("00"))
    End Sub

    <Fact>
    Sub IntelFieldsAreReadFromTheirPlaces()
        Const record As String = ":10012300000102030405060708090A0B0C0D0E0F54"
        Assert.Equal(16, IntelBytecount(record))
        Assert.Equal(&H123L, IntelAdress(record))
        Assert.Equal(0, IntelRecordtype(record))
        ' The checksum is the last two characters: 0x10 + 0x01 + 0x23 plus data bytes 0..15 (120)
        ' make 172, and 256 - 172 = 0x54.
        Assert.Equal(&H54, IntelChecksum(record))
        Assert.Equal(1, IntelRecordtype(":00000001FF"))
    End Sub

    <Fact>
    Sub CalcChecksumFillsNumberComplementAndChecksum()
        Dim form As New F_Main
        Blocknumber = 1
        For x As Integer = 4 To 131
            SendBuffer(x) = &HFF
        Next
        ' The number goes at 2, the complement at 3 and the data at 4..131; 128 × 0xFF is 32640,
        ' which mod 256 leaves 128 at 132.
        form.CalcChecksum()
        Assert.Equal(1, SendBuffer(2))
        Assert.Equal(254, SendBuffer(3))
        Assert.Equal(128, SendBuffer(132))
    End Sub

    <Fact>
    Sub GetBlocksCountsBlocksAndPadsTheShortLastOne()
        Dim form As New F_Main
        Dim data As Byte() = HexFile.Sample(300)
        ' 300 bytes fill 128 + 128 + 44, so three blocks.
        Assert.Equal(3, form.GetBlocks(HexFile.Write(data)))
        ' The last block holds bytes 256..299 at 4..47, then 0x1A.
        Assert.Equal(data(299), SendBuffer(47))
        Assert.All(SendBuffer.Skip(48).Take(84), Sub(b) Assert.Equal(&H1A, b))
    End Sub
End Class
