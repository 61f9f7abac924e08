' Runs F_Main against the board stand-in on a serial line of socat's, linked as COMn in the
' working folder (mono is started with the stubs' ptyshim.so preloaded).
Public Class SerialTests
    Implements IDisposable

    Private ReadOnly Started As New List(Of Process)

    ' Links COMn to one end of a new pseudo-terminal pair and gives the path of the other end.
    Private Function Line(n As Integer) As String
        Dim other As String = Path.GetFullPath("line" & n)
        ' Links left by an earlier run would pass the wait below before socat has made its own.
        File.Delete(other)
        File.Delete("COM" & n)
        Started.Add(Process.Start("socat", "pty,raw,echo=0,link=COM" & n & " pty,raw,echo=0,link=" & other))
        Dim waited As Integer = 0
        Do Until File.Exists(other) AndAlso File.Exists("COM" & n)
            Threading.Thread.Sleep(50)
            waited += 1
            Assert.True(waited < 100, "socat made no serial line")
        Loop
        Return other
    End Function

    ' The board stand-in on the far end of COMn; it saves session k as prefix & k & ".bin".
    Private Function Board(n As Integer) As String
        Dim prefix As String = Path.Combine(Path.GetTempPath(), "board" & n & "-" & Process.GetCurrentProcess().Id & "-")
        Started.Add(Process.Start("mono", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Board.exe") & " " & Line(n) & " " & prefix))
        Return prefix
    End Function

    ' A board on the far end of COMn that takes the handshake and every block but never answers
    ' the end of transmission (0x04).
    Private Sub Mute(n As Integer)
        Dim other As String = Line(n)
        Dim input As New FileStream(other, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
        Dim output As New FileStream(other, FileMode.Open, FileAccess.Write, FileShare.ReadWrite)
        Dim board As New Threading.Thread(
            Sub()
                Do
                    Select Case input.ReadByte()
                        Case &H7B
                            output.Write({&H7B, &H15}, 0, 2)
                        Case &H1
                            For i As Integer = 1 To 131
                                input.ReadByte()
                            Next
                            output.WriteByte(&H6)
                        Case &H4
                            Exit Do
                    End Select
                    output.Flush()
                Loop
            End Sub) With {.IsBackground = True}
        board.Start()
    End Sub

    Private Shared Function Opened(n As Integer) As F_Main
        Dim form As F_Main = FormTests.Started()
        form.C_Comport.SelectedItem = n
        form.C_Open.PerformClick()
        Return form
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each p As Process In Started
            If Not p.HasExited Then p.Kill()
        Next
    End Sub

    <Fact>
    Sub OpenPortConnectsAndClosePortUndoesIt()
        Line(11)
        Dim form As F_Main = Opened(11)
        Assert.Equal("Connected", form.L_Status.Text)
        Assert.Equal("Close Port", form.C_Open.Text)
        Assert.True(form.C_Start.Enabled)
        Assert.False(form.C_Comport.Enabled Or form.C_Baudrate.Enabled)

        form.C_Open.PerformClick()
        Assert.Equal("Disconnected", form.L_Status.Text)
        Assert.Equal("Open Port", form.C_Open.Text)
        Assert.False(form.C_Start.Enabled)
        Assert.True(form.C_Comport.Enabled And form.C_Baudrate.Enabled)
    End Sub

    <Fact>
    Sub StartErasesEepromThenFlashesTheFile()
        Dim prefix As String = Board(12)
        Dim data As Byte() = HexFile.Sample(300)
        Dim form As F_Main = Opened(12)
        form.T_Hexfile.Text = HexFile.Write(data)
        form.C_Start.PerformClick()

        Assert.EndsWith("Ready, thanks have a nice day.", form.T_Status.Text)
        Assert.True(form.C_Start.Enabled And form.C_Open.Enabled And form.C_EEPROM.Enabled)
        Assert.Equal(Enumerable.Repeat(CByte(&HFF), 128), File.ReadAllBytes(prefix & "1.bin").Take(128))
        Assert.Equal(data.Concat(Enumerable.Repeat(CByte(&H1A), 84)), File.ReadAllBytes(prefix & "2.bin"))
    End Sub

    <Fact>
    Sub StartGivesUpWhenNothingAnswers()
        Line(13)
        Dim form As F_Main = Opened(13)
        form.T_Hexfile.Text = HexFile.Write(HexFile.Sample(16))
        form.C_Start.PerformClick()

        Assert.EndsWith("ABORT To many retry's", form.T_Status.Text)
        Assert.Equal("Connected", form.L_Status.Text)
        Assert.True(form.C_Start.Enabled And form.C_Open.Enabled And form.C_Datei.Enabled And form.C_EEPROM.Enabled)
    End Sub

    <Fact>
    Sub StartFailsWhenTheBoardNeverAnswersTheEnd()
        Mute(14)
        Dim form As F_Main = Opened(14)
        form.C_EEPROM.Checked = False
        form.T_Hexfile.Text = HexFile.Write(HexFile.Sample(16))
        form.C_Start.PerformClick()

        Assert.EndsWith("ABORT To many retry's" & vbNewLine & "Flash failed!", form.T_Status.Text)
        Assert.DoesNotContain("Ready", form.T_Status.Text)
        Assert.Equal("Connected", form.L_Status.Text)
        Assert.True(form.C_Start.Enabled And form.C_Open.Enabled And form.C_Datei.Enabled And form.C_EEPROM.Enabled)
    End Sub
End Class
