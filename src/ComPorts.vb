Imports System.IO.Ports
Imports System.Threading
Imports System.Runtime.Remoting.Messaging

''' <summary>
''' The serial link to the ignition controller. A thread of its own reads the port, cuts the bytes
''' into frames (0x55, command, data, checksum, 0xAA) and hands each frame to the forms through the
''' shared event UserInterfaceData.
''' </summary>
Public Class ComPorts
    Public Shared myPortNames As String() = New String() {}
    Public Shared comPortExists As Boolean
    Public Shared noComPortsMessage As String = "No COM ports found"

    ''' <summary>
    ''' Raised on the receiving thread for each step of a frame ("StartOfMessage", "ProcessData",
    ''' "TableDownload", "EndOfMessage", "DisplayTimeOut") and for "LogStatus" texts.
    ''' </summary>
    Public Shared Event UserInterfaceData(ByVal action As String, ByVal bytes As Byte(), ByVal colour As Color)

    Public SelectedPort As New SerialPort()
    Public PortOpen As Boolean
    Public ParameterChanged As Boolean

    Public Delegate Function WriteToComPortDelegate(ByVal bytes As Byte()) As Boolean
    Public WriteToComPortDelegate1 As WriteToComPortDelegate

    ''' <summary>
    ''' A frame unfinished this long after its start byte is dropped.
    ''' </summary>
    Private Const frameTimeOut As Integer = 500
    Private receiver As Thread
    Private receiving As Boolean
    Private frame As New List(Of Byte)
    Private frameStart As DateTime

    Public Shared Sub FindComPorts()
        myPortNames = SerialPort.GetPortNames()
        comPortExists = myPortNames.Length > 0
    End Sub

    ''' <summary>
    ''' Opens SelectedPort as it is set and starts the receiving thread. False when it cannot open.
    ''' </summary>
    Public Function OpenComPort() As Boolean
        Try
            SelectedPort.Open()
        Catch ex As Exception
            Common.log(SelectedPort.PortName & ": " & ex.Message)
            Return False
        End Try
        frame.Clear()
        receiving = True
        receiver = New Thread(AddressOf ReceiveLoop)
        receiver.IsBackground = True
        receiver.Start()
        Return True
    End Function

    ''' <summary>
    ''' Stops the receiving thread and closes the port; both are done when it returns.
    ''' </summary>
    Public Sub CloseComPort(ByVal port As SerialPort)
        receiving = False
        If receiver IsNot Nothing Then
            receiver.Join()
            receiver = Nothing
        End If
        If port.IsOpen Then port.Close()
        PortOpen = False
    End Sub

    ''' <summary>
    ''' Writes the whole frame; a failure is reported in red and gives False.
    ''' </summary>
    Public Function WriteToComPort(ByVal bytes As Byte()) As Boolean
        Try
            SyncLock SelectedPort
                SelectedPort.Write(bytes, 0, bytes.Length)
            End SyncLock
            Return True
        Catch ex As Exception
            Report("LogStatus", ex.Message, Color.Red)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Callback of a write begun through WriteToComPortDelegate1.BeginInvoke.
    ''' </summary>
    Public Sub WriteCompleted(ByVal ar As IAsyncResult)
        Try
            DirectCast(DirectCast(ar, AsyncResult).AsyncDelegate, WriteToComPortDelegate).EndInvoke(ar)
        Catch ex As Exception
            Report("LogStatus", ex.Message, Color.Red)
        End Try
    End Sub

    Private Sub ReceiveLoop()
        Dim buffer(1023) As Byte
        Dim count As Integer
        While receiving
            count = 0
            Try
                If SelectedPort.BytesToRead > 0 Then
                    count = SelectedPort.Read(buffer, 0, buffer.Length)
                End If
            Catch ex As Exception
                Report("LogStatus", ex.Message, Color.Red)
                Exit While
            End Try
            ReceiveBytes(buffer, count)
            If count = 0 Then Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>
    ''' Takes count bytes as read from the port. A frame may end in a later call, and one call may
    ''' hold several frames. Bytes outside a frame that are not a start byte are skipped.
    ''' </summary>
    Friend Sub ReceiveBytes(ByVal buffer As Byte(), ByVal count As Integer)
        If frame.Count > 0 AndAlso (DateTime.Now - frameStart).TotalMilliseconds > frameTimeOut Then
            frame.Clear()
            Report("DisplayTimeOut", "Message timed out", Color.Red)
            RaiseEvent UserInterfaceData("EndOfMessage", Nothing, Color.Black)
        End If
        For i As Integer = 0 To count - 1
            If frame.Count = 0 Then
                If buffer(i) <> &H55 Then Continue For
                frameStart = DateTime.Now
                RaiseEvent UserInterfaceData("StartOfMessage", Nothing, Color.Black)
            End If
            frame.Add(buffer(i))
            If frame.Count = FrameLength() Then EndOfFrame()
        Next
    End Sub

    ''' <summary>
    ''' The length of the frame under way, start and end byte included, once its command (and for a
    ''' table its row count) has come in.
    ''' </summary>
    Private Function FrameLength() As Integer
        If frame.Count < 2 Then Return Integer.MaxValue
        Select Case frame(1)
            Case &H0
                If frame.Count < 3 Then Return Integer.MaxValue
                Return 3 * frame(2) + 5
            Case &H11
                Return 12
            Case Else
                Return 7
        End Select
    End Function

    Private Sub EndOfFrame()
        Dim bytes As Byte() = frame.ToArray()
        Dim n As Integer = bytes.Length
        frame.Clear()
        If bytes(n - 2) <> Common.calc_crc(bytes, 0, n - 2) Then
            Report("LogStatus", "Checksum error in message " & bytes(1).ToString("X2"), Color.Red)
        ElseIf bytes(n - 1) <> &HAA Then
            Report("LogStatus", "End byte error in message " & bytes(1).ToString("X2"), Color.Red)
        Else
            Dim data(n - 4) As Byte
            Array.Copy(bytes, 1, data, 0, n - 3)
            RaiseEvent UserInterfaceData(If(data(0) = &H0, "TableDownload", "ProcessData"), data, Color.Black)
        End If
        RaiseEvent UserInterfaceData("EndOfMessage", Nothing, Color.Black)
    End Sub

    Private Shared Sub Report(ByVal action As String, ByVal text As String, ByVal colour As Color)
        RaiseEvent UserInterfaceData(action, System.Text.Encoding.ASCII.GetBytes(text), colour)
    End Sub
End Class
