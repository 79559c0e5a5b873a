' Stand-in for the real ignition controller device, which we don't have. It plays the controller
' side of the serial protocol (protocol.md): requests come in on standard input, replies go out on
' standard output, both raw binary; stubs/link puts it behind a pseudo-terminal. One line per
' request goes to standard error.
Imports System.IO
Imports System.Threading

''' <summary>
''' The stand-in controller. Without arguments it is in program mode: it answers reads and writes
''' of its settings with status 0 and takes table uploads. With --run it plays a turning engine:
''' settings requests get status 1 and change nothing, and live data goes out ten times a second.
''' </summary>
Module Program
    Private ReadOnly output As Stream = Console.OpenStandardOutput()
    Private ReadOnly writeLock As New Object()
    Private ReadOnly tableLock As New Object()
    Private running As Boolean

    ''' <summary>
    ''' Settings 0x21 pickup, 0x22 easy start, 0x23 dwell steps, 0x24 mode (0xFF = TCI).
    ''' </summary>
    Private ReadOnly settings As New Dictionary(Of Byte, Byte) From {
        {&H21, 40}, {&H22, 5}, {&H23, 40}, {&H24, &HFF}}
    Private ReadOnly names As New Dictionary(Of Byte, String) From {
        {&H21, "pickup"}, {&H22, "easy start"}, {&H23, "dwell"}, {&H24, "mode"}}

    ''' <summary>
    ''' The advance table, rows of (interval in microseconds, angle in degrees), highest RPM first.
    ''' </summary>
    Private table As List(Of Integer()) = New List(Of Integer()) From {
        TableRow(10000, 32), TableRow(6000, 28), TableRow(3000, 15), TableRow(1000, 5)}
    ''' <summary>
    ''' Rows of an upload, collected since the last end frame (0x02).
    ''' </summary>
    Private ReadOnly uploaded As New List(Of Integer())

    Sub Main(ByVal args As String())
        running = args.Contains("--run")
        Log("stand-in controller started" & If(running, ", engine running", ", program mode"))
        If running Then
            Dim engine As New Thread(AddressOf EngineLoop)
            engine.IsBackground = True
            engine.Start()
        End If
        ReadRequests(Console.OpenStandardInput())
        Log("end of input, exiting")
        Environment.Exit(0)
    End Sub

    Private Function TableRow(ByVal rpm As Integer, ByVal angle As Integer) As Integer()
        Return New Integer() {(60000000 \ rpm) \ 2, angle}
    End Function

    ''' <summary>
    ''' CRC-8: polynomial 0x07, initial value 0, most significant bit first, no final XOR.
    ''' </summary>
    Public Function Crc(ByVal buffer As Byte(), ByVal count As Integer) As Byte
        Dim value As Integer = 0
        For i As Integer = 0 To count - 1
            value = value Xor buffer(i)
            For bit As Integer = 1 To 8
                If (value And &H80) <> 0 Then
                    value = ((value << 1) Xor &H7) And &HFF
                Else
                    value = (value << 1) And &HFF
                End If
            Next
        Next
        Return CByte(value)
    End Function

    ''' <summary>
    ''' Reads 7-byte requests until end of input. A frame starts at a 0x55; one with a wrong
    ''' checksum or end byte is reported, and the search for a start byte goes on after its first
    ''' byte, as the next byte is added.
    ''' </summary>
    Private Sub ReadRequests(ByVal input As Stream)
        Dim frame As New List(Of Byte)
        Dim buffer(255) As Byte
        Dim count As Integer = input.Read(buffer, 0, buffer.Length)
        While count > 0
            For i As Integer = 0 To count - 1
                frame.Add(buffer(i))
                While frame.Count > 0 AndAlso frame(0) <> &H55
                    frame.RemoveAt(0)
                End While
                If frame.Count = 7 Then
                    Dim request As Byte() = frame.ToArray()
                    If request(6) = &HAA AndAlso request(5) = Crc(request, 5) Then
                        frame.Clear()
                        Handle(request)
                    Else
                        Log("<- " & Hex(request) & " bad checksum or end byte, dropped")
                        frame.RemoveAt(0)
                    End If
                End If
            Next
            count = input.Read(buffer, 0, buffer.Length)
        End While
    End Sub

    ''' <summary>
    ''' Answers one request with a good checksum and end byte, and logs it.
    ''' </summary>
    Private Sub Handle(ByVal request As Byte())
        Dim cmd As Byte = request(1)
        Dim text As String = "<- " & Hex(request)
        Select Case cmd
            Case &H0
                Dim reply As New List(Of Byte) From {&H55, &H0}
                SyncLock tableLock
                    reply.Add(CByte(table.Count))
                    For Each row As Integer() In table
                        reply.Add(CByte(row(0) >> 8))
                        reply.Add(CByte(row(0) And &HFF))
                        reply.Add(CByte(row(1)))
                    Next
                End SyncLock
                text &= " table read -> " & Hex(Send(reply))
            Case &H1
                Dim row As Integer() = {request(2) * 256 + request(3), request(4)}
                uploaded.Add(row)
                text &= String.Format(" table row {0}: interval {1} ({2} rpm), {3} deg, no reply",
                                      uploaded.Count, row(0), RowRpm(row), row(1))
            Case &H2
                If request(2) <= uploaded.Count Then
                    SyncLock tableLock
                        table = uploaded.GetRange(uploaded.Count - request(2), request(2))
                    End SyncLock
                    text &= String.Format(" table end, {0} rows: table replaced, no reply", request(2))
                Else
                    text &= String.Format(" table end, {0} rows but {1} received: table kept, no reply",
                                          request(2), uploaded.Count)
                End If
                uploaded.Clear()
            Case &H21 To &H24
                Dim status As Byte = 0
                Dim isWrite As Boolean = request(2) = &HFF
                If running Then
                    status = 1
                    text &= String.Format(" {0} {1}: engine running, nothing changed", If(isWrite, "write", "read"), names(cmd))
                ElseIf isWrite Then
                    settings(cmd) = request(3)
                    text &= String.Format(" write {0} = {1}", names(cmd), request(3))
                Else
                    text &= String.Format(" read {0}", names(cmd))
                End If
                text &= " -> " & Hex(Send(New List(Of Byte) From {&H55, cmd, status, settings(cmd), &HFF}))
            Case Else
                text &= " unknown command, no reply"
        End Select
        Log(text)
    End Sub

    ''' <summary>
    ''' Adds checksum and end byte to the frame, writes it at once and returns it.
    ''' </summary>
    Private Function Send(ByVal frame As List(Of Byte)) As Byte()
        frame.Add(Crc(frame.ToArray(), frame.Count))
        frame.Add(&HAA)
        Dim bytes As Byte() = frame.ToArray()
        SyncLock writeLock
            output.Write(bytes, 0, bytes.Length)
            output.Flush()
        End SyncLock
        Return bytes
    End Function

    Private Function RowRpm(ByVal row As Integer()) As Integer
        If row(0) = 0 Then Return 0
        Return 30000000 \ row(0)
    End Function

    ''' <summary>
    ''' The table's angle at rpm, linear between rows and clamped outside the table.
    ''' </summary>
    Private Function AngleAt(ByVal rpm As Integer) As Integer
        Dim rows As List(Of Integer())
        SyncLock tableLock
            rows = table.OrderBy(Function(r) RowRpm(r)).ToList()
        End SyncLock
        If rows.Count = 0 Then Return 0
        If rpm <= RowRpm(rows(0)) Then Return rows(0)(1)
        For i As Integer = 1 To rows.Count - 1
            Dim low As Integer = RowRpm(rows(i - 1))
            Dim high As Integer = RowRpm(rows(i))
            If rpm <= high Then
                If high = low Then Return rows(i)(1)
                Return rows(i - 1)(1) + (rows(i)(1) - rows(i - 1)(1)) * (rpm - low) \ (high - low)
            End If
        Next
        Return rows(rows.Count - 1)(1)
    End Function

    ''' <summary>
    ''' Sends live data ten times a second; the RPM goes from 1000 up to 12000 and back in 10 s.
    ''' </summary>
    Private Sub EngineLoop()
        Dim clock As Stopwatch = Stopwatch.StartNew()
        While True
            Dim phase As Double = (clock.ElapsedMilliseconds Mod 10000) / 5000.0
            If phase > 1 Then phase = 2 - phase
            Dim rpm As Integer = 1000 + CInt(11000 * phase)
            Dim laptime As Integer = 60000000 \ rpm
            Dim angle As Integer = AngleAt(rpm)
            Try
                Send(New List(Of Byte) From {&H55, &H11, CByte(laptime >> 16), CByte((laptime >> 8) And &HFF),
                                             CByte(laptime And &HFF), CByte(angle And &HFF), 0, 0, 0, 0})
            Catch ex As IOException
                Log("live data: " & ex.Message)
                Environment.Exit(1)
            End Try
            Thread.Sleep(100)
        End While
    End Sub

    Private Function Hex(ByVal bytes As Byte()) As String
        Return String.Join(" ", bytes.Select(Function(b) b.ToString("X2")))
    End Function

    Private Sub Log(ByVal message As String)
        Console.Error.WriteLine(DateTime.Now.ToString("HH:mm:ss.fff") & " controller: " & message)
    End Sub
End Module
