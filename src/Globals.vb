''' <summary>
''' Holds shared block-transfer state (acknowledge flags, retry count, a 133-byte send buffer and
''' block counters) and helpers that read Intel HEX record fields at fixed character positions.
''' </summary>
Module Globals
    Public Version As String = "1.07"

    Public Ack As Boolean = False
    Public Nack As Boolean = False
    Public AckTimeout As Boolean
    Public Retry As Byte
    Public SendBuffer(0 To 132) As Byte
    Public Bytecount, Blocknumber, Bigblock As Byte

    Function Hex2Dec(ByVal strHex As String) As Int64
        Dim i As Integer
        Dim dec As Int64
        For i = Len(strHex) To 1 Step -1
            ' Adds each digit's position in the hex alphabet times 16 to its place power, so "1A"
            ' gives 10 + 1*16 = 26.
            dec = dec + (InStr(1, "0123456789ABCDEF", Mid(strHex, i, 1)) - 1) * 16 ^ (Len(strHex) - i)
        Next
        Hex2Dec = dec
    End Function

    Function IntelBytecount(ByVal strHex As String) As Byte
        IntelBytecount = Hex2Dec(Mid(strHex, 2, 2))
    End Function

    Function IntelAdress(ByVal strHex As String) As Int64
        IntelAdress = Hex2Dec(Mid(strHex, 4, 4))
    End Function

    Function IntelRecordtype(ByVal strHex As String) As Byte
        IntelRecordtype = Hex2Dec(Mid(strHex, 8, 2))
    End Function

    Function IntelChecksum(ByVal strHex As String) As Byte
        ' Data begins at character 10 with two characters per byte, so a count of 16 puts the
        ' checksum at 42.
        Dim Checksum_Start As Byte = 10 + (IntelBytecount(strHex) * 2)
        IntelChecksum = Hex2Dec(Mid(strHex, Checksum_Start, 2))
    End Function


    Function FileExists(ByVal Filename As String) As Boolean
        On Error GoTo Lbl_noFile
        If (GetAttr(Filename) And vbDirectory) = 0 Then
            FileExists = True 'Es ist vorhanden
        Else
            FileExists = False 'Es ist ein Verzeichnis mit dem Namen
        End If
        Exit Function
' Any GetAttr error jumps here and leaves the default False.
Lbl_noFile:
    End Function
End Module
