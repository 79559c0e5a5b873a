''' <summary>
''' Helpers shared by every form: the console log, the localized strings of
''' Properties.Resources and the frame checksum of the serial protocol.
''' </summary>
Module Common

    ''' <summary>
    ''' Writes the message to the standard error stream, which a user who started the program from
    ''' a terminal reads.
    ''' </summary>
    Public Sub log(ByVal message As String)
        Console.Error.WriteLine(DateTime.Now.ToString() & " " & message)
    End Sub

    ''' <summary>
    ''' Returns the string stored under key in Properties.Resources, or Nothing when there is none.
    ''' </summary>
    Public Function localize(ByVal key As String) As String
        Return Properties.Resources.ResourceManager.GetString(key, Properties.Resources.Culture)
    End Function

    ''' <summary>
    ''' CRC-8 over count bytes of buffer from start: polynomial 0x07, initial value 0, most
    ''' significant bit first, no final XOR. "123456789" gives 0xF4.
    ''' </summary>
    Public Function calc_crc(ByVal buffer As Byte(), ByVal start As Integer, ByVal count As Integer) As Byte
        Dim crc As Integer = 0
        For i As Integer = start To start + count - 1
            crc = crc Xor buffer(i)
            For bit As Integer = 1 To 8
                If (crc And &H80) <> 0 Then
                    crc = ((crc << 1) Xor &H7) And &HFF
                Else
                    crc = (crc << 1) And &HFF
                End If
            Next
        Next
        Return CByte(crc)
    End Function
End Module
