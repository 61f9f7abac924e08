Module HexFile
    ' n bytes that differ from their neighbours and from the 0x1A padding.
    Function Sample(n As Integer) As Byte()
        Return Enumerable.Range(0, n).Select(Function(i) CByte(i Mod 251)).ToArray()
    End Function

    ' Writes data as an Intel HEX file of 16-byte records and the end record; gives its path.
    Function Write(data As Byte()) As String
        Dim lines As New List(Of String)
        For a As Integer = 0 To data.Length - 1 Step 16
            Dim record As New List(Of Byte) From {CByte(Math.Min(16, data.Length - a)), CByte(a \ 256), CByte(a Mod 256), 0}
            record.AddRange(data.Skip(a).Take(16))
            record.Add(CByte((256 - record.Sum(Function(b) CInt(b)) Mod 256) Mod 256))
            lines.Add(":" & String.Concat(record.Select(Function(b) b.ToString("X2"))))
        Next
        lines.Add(":00000001FF")
        Dim file As String = Path.Combine(Path.GetTempPath(), "JalmeNoTest.hex")
        System.IO.File.WriteAllLines(file, lines)
        Return file
    End Function
End Module
