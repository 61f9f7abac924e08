' Loads an Intel HEX firmware image and sends it to a board over a serial port in 132-byte blocks.
' The user opens the port and picks a file, then Start runs the whole job: an optional EEPROM pass
' with a bundled data file, a gap-fill pass through avr-objcopy, a block count for the progress
' bar, a start handshake, the block-by-block transfer with acknowledgements, and a closing byte.
' SendBuffer, Bytecount, Blocknumber, Bigblock and Retry are shared state used by GetBlocks,
' Flash, CalcChecksum, Send_Data and FinalTransmission, so each packing pass resets them before
' filling the buffer. Port and baud rate choices are kept between runs in the VB settings store.
Imports System
Imports System.IO.Ports
Imports System.IO
Public Class F_Main
    ''' <summary>
    ''' End stops the whole process as soon as the window begins to close.
    ''' </summary>
    Private Sub F_Main_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        End
    End Sub

    Private Sub F_Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        L_Info.Text = "JalmeNo v." & Version
        L_Status.Text = "Disconnected"
        C_Comport.Items.Clear()
        Dim x As Integer
        ' Offers COM1 to COM14 only.
        For x = 1 To 14 Step 1
            C_Comport.Items.Add(x)
        Next
        ' The stored value comes back as a string with 1 as default and is compared as a number,
        ' so a stored "15" shows port 1.
        If (GetSetting("Torvanor", "JalmeNo", "Commport", 1) >= 15) Then
            C_Comport.Text = "1"
        Else
            C_Comport.Text = GetSetting("Torvanor", "JalmeNo", "Commport", 1)
        End If
        ' 38400 is used when no baud rate has been stored.
        C_Baudrate.Text = GetSetting("Torvanor", "JalmeNo", "CommBaud", 38400)
    End Sub

    Private Sub C_Open_Click(sender As System.Object, e As System.EventArgs) Handles C_Open.Click
        If SerialPort1.IsOpen = False Then
            ' Val reads the leading number of the combo text, so a port text of "3" opens COM3.
            SerialPort1.BaudRate = CInt(Val(C_Baudrate.Text))
            SerialPort1.PortName = "COM" & CStr(Val(C_Comport.Text))
            Try
                SerialPort1.Open()
            Catch
                MsgBox(Err.Description, vbCritical)
                Exit Sub
            End Try
            L_Status.Text = "Connected"
            C_Open.Text = "Close Port"
            C_Start.Enabled = True
            ' Port and speed are locked while open, because they are only applied at the moment of
            ' opening.
            C_Baudrate.Enabled = False
            C_Comport.Enabled = False
        Else
            ' Controls are reset before closing, and any Close error is ignored, so the form
            ' always returns to the disconnected state.
            C_Baudrate.Enabled = True
            C_Comport.Enabled = True
            C_Start.Enabled = False
            Try
                SerialPort1.Close()
            Catch ex As Exception

            End Try
            C_Open.Text = "Open Port"
            L_Status.Text = "Disconnected"
        End If
    End Sub

    Private Sub C_Datei_Click(sender As System.Object, e As System.EventArgs) Handles C_Datei.Click
        OpenFileDialog1.Filter = "Hexfile (*.hex)|*.hex|Alle Dateien (*.*)|*.*"
        ' Clearing the name first means a cancelled dialog leaves it empty, which then clears
        ' T_Hexfile as well.
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.ShowDialog()
        ' The match is a case-sensitive substring of the full path, so any path containing this
        ' name is rejected and T_Hexfile keeps its previous value.
        If (InStr(OpenFileDialog1.FileName, "BootLoaderMega1284P_REB165.hex", vbBinaryCompare) <> 0) Then

            MsgBox("Sie haben die falsche Datei ausgewählt. Die Datei BootLoaderMega1284P_REB165.hex kann nicht übertragen werden. Bitte wählen Sie die REB165.hex Datei aus dem Verzeichnis Source Codes\REB165_1 Firmware Atmel Studio 6\REB165\Release", vbInformation)
            Exit Sub
        End If
        T_Hexfile.Text = OpenFileDialog1.FileName
    End Sub

    ''' <summary>
    ''' Fills the block frame around the data in SendBuffer: index 2 holds the block number, 3 its
    ''' complement, 132 the low byte of the sum of indexes 4..131. Example: Blocknumber 5 gives 250
    ''' at index 3, and 128 bytes of 0xFF sum to 32640, where 32640 Mod 256 = 128.
    ''' </summary>
    Sub CalcChecksum()
        Dim Checksum As Long
        Dim x As Integer
        SendBuffer(2) = Blocknumber
        SendBuffer(3) = 255 - Blocknumber
        ' Index 132 may hold padding from the caller, but it is left out of the sum and
        ' overwritten below.
        For x = 4 To 131 Step 1
            Checksum = Checksum + SendBuffer(x)
        Next
        SendBuffer(132) = Checksum Mod 256
    End Sub

    ''' <summary>
    ''' Packs the file exactly as Flash does but only counts blocks, so the result matches the
    ''' number of Send_Data calls. It overwrites SendBuffer and Bytecount, which is why Flash resets
    ''' them before its own pass.
    ''' </summary>
    Function GetBlocks(ByVal Dateiname As String) As Integer
        Dim t As String
        Dim y As Integer
        Dim z As Integer
        Dim Reader As StreamReader
        Dim BlockCount As Integer
        BlockCount = 0
        ' Versuch die angegebene Datei zu öffnen.
        Bytecount = 3
        SendBuffer(1) = 1
        Reader = New StreamReader(Dateiname)
        ' Lies die Datei zeilenweise bis zum Ende ein.
        Do
            t = Reader.ReadLine
            If t Is Nothing Then Exit Do

            ' Record type 2 (extended segment address) carries no image bytes and is skipped;
            ' every other record adds its data bytes.
            If IntelRecordtype(t) <> 2 Then
                For y = 1 To IntelBytecount(t) Step 1
                    Bytecount = Bytecount + 1
                    ' Data characters of an Intel HEX line start at position 10, after colon,
                    ' length, address and type, so byte y starts at 2*y+8.
                    SendBuffer(Bytecount) = Hex2Dec(Mid$(t, y * 2 + 8, 2))
                Next
                ' A block closes when its 128 data bytes are full, or at the end-of-file record
                ' (type 1), which flushes a partial block.
                If ((Bytecount = 131) Or (IntelRecordtype(t) = 1)) Then
                    If Bytecount < 131 Then
                        ' Pads with 0x1A up to index 132. From Bytecount 100 the loop runs 32
                        ' times and fills 101..132. At Bytecount 3 the end record yields a block
                        ' made wholly of padding.
                        For z = Bytecount To 131 Step 1
                            Bytecount = Bytecount + 1
                            SendBuffer(Bytecount) = &H1A
                        Next
                    End If
                    BlockCount = BlockCount + 1
                    Bytecount = 3
                End If
            End If
        Loop
        Reader.Close()
        GetBlocks = BlockCount
    End Function

    ''' <summary>
    ''' Sends "{" every half second, up to 15 times, while the device is reset. Success needs "{"
    ''' (0x7B) followed by 0x15. DiscardInBuffer drops leftover bytes so they are not read as the next
    ''' reply.
    ''' </summary>
    Function InitTransmission() As Boolean
        InitTransmission = False
        Dim x, eingabe As Integer
        For x = 1 To 15

            ' Each attempt appends to the log before sending.
            T_Status.Text = T_Status.Text & vbNewLine & "Init Transmission, waiting for reset"

            SerialPort1.Write("{")
            M_Pause.Pause(0.5)
            ' Only the first two reply bytes are checked. If the first is not 0x7B, the buffer is
            ' kept and its remaining bytes are read on the next attempt.
            If (SerialPort1.BytesToRead <> 0) Then
                If SerialPort1.ReadByte = &H7B Then
                    eingabe = SerialPort1.ReadByte
                    SerialPort1.DiscardInBuffer()
                    If eingabe = &H15 Then
                        InitTransmission = True
                        Exit For
                    End If
                End If
            End If
            ' Reached only by a failed attempt, since success leaves the loop first.
            T_Status.Text = T_Status.Text & vbNewLine & "Retry: " & x
        Next
    End Function

    ''' <summary>
    ''' Sends each 132-byte block with Send_Data. Block numbers run 1..255, then wrap to 0 and
    ''' Bigblock goes up, so the number always fits one byte. On a failed block the controls are
    ''' restored here and False is returned; an unanswered end of transmission returns False too.
    ''' </summary>
    Function Flash(ByVal Datei As String) As Boolean
        L_Status.Text = "Flashing..."
        Dim t As String
        Dim y, z As Integer
        Dim Reader As StreamReader
        Reader = New StreamReader(Datei)
        ' Reset here so values left by GetBlocks or an earlier pass do not carry into this one.
        Bigblock = 1
        Blocknumber = 1
        Bytecount = 3
        SendBuffer(1) = 1
        Do
            t = Reader.ReadLine
            If t Is Nothing Then Exit Do
            If IntelRecordtype(t) <> 2 Then
                For y = 1 To IntelBytecount(t) Step 1
                    Bytecount = Bytecount + 1
                    SendBuffer(Bytecount) = Hex2Dec(Mid$(t, y * 2 + 8, 2))
                Next
                If Bytecount = 131 Or IntelRecordtype(t) = 1 Then
                    If Bytecount < 131 Then
                        For z = Bytecount To 131 Step 1
                            Bytecount = Bytecount + 1
                            SendBuffer(Bytecount) = &H1A
                        Next
                    End If
                    ' The order is pack, checksum, send. The block number advances only after an
                    ' acknowledged block, so a failed block is never counted as sent.
                    CalcChecksum()
                    If Send_Data() = False Then
                        Reader.Close()
                        Reader.Dispose()
                        Reader = Nothing
                        P_Progress.Value = 0
                        C_Start.Enabled = True
                        C_Open.Enabled = True
                        C_Datei.Enabled = True
                        T_Status.Enabled = True
                        L_Status.Text = "Connected"
                        Return False
                    Else
                        If Blocknumber = 255 Then
                            Blocknumber = 0
                            Bigblock = Bigblock + 1
                        Else
                            Blocknumber = Blocknumber + 1
                        End If
                        ' The cap keeps Value within Maximum, which ProgressBar requires.
                        If P_Progress.Value + 1 <= P_Progress.Maximum Then P_Progress.Value = P_Progress.Value + 1
                    End If
                    Bytecount = 3
                End If
            End If
        Loop
        Reader.Close()
        Reader.Dispose()
        Reader = Nothing
        ' The end byte goes out only after every block was acknowledged, since a failed block
        ' returns earlier.
        If FinalTransmission() = False Then Return False
        T_Status.Text = T_Status.Text & vbNewLine & "Ready, thanks have a nice day."
        Return True
    End Function


    Private Sub C_Start_Click(sender As System.Object, e As System.EventArgs) Handles C_Start.Click
        ' Data file in the program folder, flashed before the main image when the EEPROM box is
        ' checked.
        Dim eepromlöschen As String = System.Windows.Forms.Application.StartupPath & "\REB165.dat"


        Dim Flashfile As String
        If T_Hexfile.Text = "" Then
            MsgBox("Choose your Hex File!", MsgBoxStyle.Information)
            Exit Sub
        End If
        ' Controls stay disabled until one of the exits below restores them; each exit repeats the
        ' same restore steps.
        C_Start.Enabled = False
        C_Open.Enabled = False
        C_Datei.Enabled = False
        T_Status.Enabled = False
        C_EEPROM.Enabled = False

        ' The EEPROM pass runs its own handshake and Flash. The main image later gets a second
        ' InitTransmission, which again waits for the board to answer.
        If C_EEPROM.Checked Then ' Eeprom löschen
            If InitTransmission() = False Then
                Beep()
                T_Status.Text = T_Status.Text & vbNewLine & "ABORT To many retry's"
                P_Progress.Value = 0
                C_Start.Enabled = True
                C_Open.Enabled = True
                C_Datei.Enabled = True
                T_Status.Enabled = True
                C_EEPROM.Enabled = True
                L_Status.Text = "Connected"
                Exit Sub
            End If
            T_Status.Text = T_Status.Text & vbNewLine & "Erasing EEPROM..."
            ' GetBlocks has not run for this file, so the progress bar keeps its current Maximum,
            ' and the cap in Flash keeps Value in range.
            If Flash(eepromlöschen) = False Then
                Beep()
                T_Status.Text = T_Status.Text & vbNewLine & "Flash failed!"
                P_Progress.Value = 0
                C_Start.Enabled = True
                C_Open.Enabled = True
                C_Datei.Enabled = True
                T_Status.Enabled = True
                C_EEPROM.Enabled = True
                L_Status.Text = "Connected"
                Exit Sub
            End If
            T_Status.Text = T_Status.Text & vbNewLine & "EEPROM erased! Continue flashing..."
            P_Progress.Value = 0
        End If


        ' Old output is deleted first so that, if avr-objcopy writes nothing, a file left by an
        ' earlier run is not flashed.
        If File.Exists(My.Computer.FileSystem.SpecialDirectories.Temp & "\WDBL.hex") Then

            Try
                Kill(My.Computer.FileSystem.SpecialDirectories.Temp & "\WDBL.hex")

            Catch ex As Exception

            End Try

        End If

        Dim Prozess As New System.Diagnostics.ProcessStartInfo
        Prozess.FileName = System.Windows.Forms.Application.StartupPath & "\avr-objcopy.exe"


        ' Rewrites the HEX file with gaps between sections filled with 0xFF, giving the blocks a
        ' contiguous image.
        Prozess.Arguments = "-I ihex -O ihex --gap-fill 0xFF " & ControlChars.Quote & T_Hexfile.Text & ControlChars.Quote & " " _
            & ControlChars.Quote & My.Computer.FileSystem.SpecialDirectories.Temp & "\WDBL.hex" & ControlChars.Quote

        Prozess.WindowStyle = ProcessWindowStyle.Hidden
        Prozess.CreateNoWindow = True
        Prozess.UseShellExecute = False

        Dim warten As New Process
        warten.StartInfo = Prozess
        warten.Start()
        ' WaitForExit blocks the UI thread until the conversion finishes.
        If warten.HasExited = False Then
            warten.WaitForExit()
        End If
        warten.Dispose()

        Flashfile = T_Hexfile.Text
        ' Falls back to the user's own file when no converted output exists.
        If File.Exists(My.Computer.FileSystem.SpecialDirectories.Temp & "\WDBL.hex") Then
            Flashfile = My.Computer.FileSystem.SpecialDirectories.Temp & "\WDBL.hex"
        End If
        ' Runs before Flash because both use SendBuffer and Bytecount, and Flash resets them
        ' itself.
        P_Progress.Maximum = GetBlocks(Flashfile)
        P_Progress.Value = 0
        If InitTransmission() = False Then
            Beep()
            T_Status.Text = T_Status.Text & vbNewLine & "ABORT To many retry's"
            P_Progress.Value = 0
            C_Start.Enabled = True
            C_Open.Enabled = True
            C_Datei.Enabled = True
            T_Status.Enabled = True
            C_EEPROM.Enabled = True
            L_Status.Text = "Connected"
            Exit Sub
        End If
        If Flash(Flashfile) = False Then
            Beep()
            T_Status.Text = T_Status.Text & vbNewLine & "Flash failed!"
            P_Progress.Value = 0
            C_Start.Enabled = True
            C_Open.Enabled = True
            C_Datei.Enabled = True
            T_Status.Enabled = True
            C_EEPROM.Enabled = True
            L_Status.Text = "Connected"
            Exit Sub
        End If
        P_Progress.Value = 0
        C_Start.Enabled = True
        C_Open.Enabled = True
        C_Datei.Enabled = True
        T_Status.Enabled = True
        C_EEPROM.Enabled = True
        L_Status.Text = "Connected"
    End Sub
    Private Function Send_Data() As Boolean
        Dim x As Integer
        Dim result As Boolean
        ' Retry is shared with FinalTransmission; each block starts counting from 0.
        Retry = 0
        Send_Data = True

        Do
            T_Status.Text = T_Status.Text & vbNewLine & "Sending block: " & Bigblock & "." & Blocknumber
            ' Sends indexes 1..132 one byte at a time; index 0 is never sent.
            For x = 1 To 132 Step 1

                SerialPort1.BaseStream.WriteByte(SendBuffer(x))
            Next
            result = False
            ' Reply window of up to 10 polls 0.1 s apart. The first byte is read and the rest
            ' discarded; any byte but 0x06 keeps the wait going.
            For x = 1 To 10 Step 1
                M_Pause.Pause(0.1)
                If SerialPort1.BytesToRead <> 0 Then
                    Dim eingabe As Integer
                    eingabe = SerialPort1.ReadByte
                    SerialPort1.DiscardInBuffer()
                    If eingabe = &H6 Then
                        result = True
                        Exit For
                    End If
                End If
            Next
            If result = True Then
                Exit Function
            Else
                ' With the condition Retry <= 5, failures raise Retry from 1 to 6, so a block is
                ' sent 6 times before the abort.
                Retry = Retry + 1
                T_Status.Text = T_Status.Text & vbNewLine & "Retry: " & Retry
            End If
        Loop While Retry <= 5
        Beep()
        T_Status.Text = T_Status.Text & vbNewLine & "ABORT To many retry's"
        ' False makes Flash restore the controls and return False.
        Send_Data = False
    End Function

    ''' <summary>
    ''' Sends 0x04 with the same 6 tries and 1 s reply window as Send_Data. Retry is the counter
    ''' shared with Send_Data and is reset here.
    ''' Gives False when the board never answers 0x06.
    ''' </summary>
    Private Function FinalTransmission() As Boolean
        Dim result As Boolean
        Dim eingabe As Integer
        Dim x As Integer
        Retry = 0
        FinalTransmission = True
        Do
            T_Status.Text = T_Status.Text & vbNewLine & "Finalize Transmission"

            ' Written to the base stream as a raw byte, like the block bytes.
            SerialPort1.BaseStream.WriteByte(&H4)
            result = False
            For x = 1 To 10 Step 1
                M_Pause.Pause(0.1)
                If SerialPort1.BytesToRead <> 0 Then
                    eingabe = SerialPort1.ReadByte
                    SerialPort1.DiscardInBuffer()
                    If eingabe = &H6 Then
                        result = True
                        Exit For
                    End If
                End If
            Next
            If result = True Then
                Exit Function
            Else
                Retry = Retry + 1
                T_Status.Text = T_Status.Text & vbNewLine & "Retry: " & Retry
            End If
        Loop While Retry <= 5
        Beep()
        T_Status.Text = T_Status.Text & vbNewLine & "ABORT To many retry's"
        FinalTransmission = False
        Exit Function
    End Function
    Private Sub T_Status_TextChanged(sender As System.Object, e As System.EventArgs) Handles T_Status.TextChanged
        ' Moving the caret to the end and scrolling keeps the newest log line visible after each
        ' append.
        T_Status.Select(T_Status.TextLength, 0)
        T_Status.ScrollToCaret()
    End Sub

    Private Sub C_Baudrate_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles C_Baudrate.SelectedIndexChanged
        ' Saved on each selection and read back in F_Main_Load.
        SaveSetting("Torvanor", "JalmeNo", "CommBaud", C_Baudrate.Text)
    End Sub

    Private Sub C_Comport_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles C_Comport.SelectedIndexChanged
        SaveSetting("Torvanor", "JalmeNo", "Commport", C_Comport.Text)
    End Sub


End Class
