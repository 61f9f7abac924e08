' Stand-in for the board: its bootloader's side of the flashing protocol, on the far end of the
' serial line (a pseudo-terminal). Board.exe LINE [PREFIX] answers the handshake, checks each
' block, and at the end of each session saves the data it received as PREFIX1.bin, PREFIX2.bin...
' (PREFIX board-session by default).

Module Board
    Sub Main(args As String())
        ' Apart, since Mono's FileStream sends bytes it has read back out when it is then written to.
        Dim line As New FileStream(args(0), FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
        Dim answer As New FileStream(args(0), FileMode.Open, FileAccess.Write, FileShare.ReadWrite)
        Dim prefix As String = If(args.Length > 1, args(1), "board-session")
        Dim session As Integer = 0
        Do
            ' Handshake: "{" is answered with "{" and 0x15.
            Dim b As Integer
            Do
                b = line.ReadByte()
                If b = -1 Then Return
            Loop Until b = &H7B
            Reply(answer, &H7B, &H15)
            session += 1
            Dim received As New MemoryStream()
            Dim expected As Integer = 1
            Do
                b = line.ReadByte()
                If b = -1 Then Return
                If b = &H4 Then Exit Do
                ' Anything but a block start (such as a late "{") is passed over.
                If b <> &H1 Then Continue Do
                ' Block number, its complement, 128 data bytes, checksum.
                Dim block(130) As Byte
                Dim got As Integer = 0
                Do While got < block.Length
                    Dim n As Integer = line.Read(block, got, block.Length - got)
                    If n <= 0 Then Return
                    got += n
                Loop
                Dim sum As Integer = 0
                For i As Integer = 2 To 129
                    sum += block(i)
                Next
                If block(0) = expected AndAlso block(1) = 255 - expected AndAlso block(130) = sum Mod 256 Then
                    received.Write(block, 2, 128)
                    expected = (expected + 1) Mod 256
                    Reply(answer, &H6)
                Else
                    Reply(answer, &H15)
                End If
            Loop
            Dim saved As String = Path.GetFullPath(prefix & session & ".bin")
            File.WriteAllBytes(saved, received.ToArray())
            Console.WriteLine("Board: session " & session & ", " & received.Length & " bytes received, saved to " & saved)
            Reply(answer, &H6)
        Loop
    End Sub

    Sub Reply(answer As FileStream, ParamArray bytes As Byte())
        answer.Write(bytes, 0, bytes.Length)
        answer.Flush()
    End Sub
End Module
