''' <summary>
''' How ComPorts cuts received bytes into frames and hands them on (shared/protocol.md).
''' </summary>
Public Class ComPortsTests
    ''' <summary>
    ''' UserInterfaceData is Shared, so every ComPorts instance raises into this one list while
    ''' Record is attached; xUnit creates a new test-class instance for each test, which starts each
    ''' test with an empty list.
    ''' </summary>
    Private ReadOnly events As New List(Of String)

    Private Sub Record(ByVal action As String, ByVal bytes As Byte(), ByVal colour As Color)
        Dim text As String = ""
        If bytes IsNot Nothing Then
            ' Text events are decoded back from ASCII; data frames are shown as hyphenated hex,
            ' for example 24-00-FF-FF.
            text = If(action = "LogStatus" OrElse action = "DisplayTimeOut",
                System.Text.Encoding.ASCII.GetString(bytes), BitConverter.ToString(bytes))
        End If
        SyncLock events
            ' The " red" suffix lets tests check the colour with EndsWith.
            events.Add(action & If(text = "", "", " " & text) & If(colour = Color.Red, " red", ""))
        End SyncLock
    End Sub

    Private Shared Function Frame(ByVal ParamArray body As Byte()) As Byte()
        Dim bytes As New List(Of Byte) From {&H55}
        bytes.AddRange(body)
        ' The checksum covers the start byte as well, as EndOfFrame computes it over bytes 0 to
        ' n-3; a 4-byte body gives 7 bytes, with the CRC at index 5 and 0xAA at index 6.
        bytes.Add(Common.calc_crc(bytes.ToArray(), 0, bytes.Count))
        bytes.Add(&HAA)
        Return bytes.ToArray()
    End Function

    ''' <summary>
    ''' Feeds the chunks to a new ComPorts as its receiving thread would, and returns what it raised.
    ''' </summary>
    Private Function Receive(ByVal ParamArray chunks As Byte()()) As String()
        Dim port As New ComPorts()
        AddHandler ComPorts.UserInterfaceData, AddressOf Record
        Try
            For Each chunk As Byte() In chunks
                port.ReceiveBytes(chunk, chunk.Length)
            Next
        Finally
            ' The handler is removed in Finally, so a failing test does not leave Record attached
            ' to the Shared event for the tests that follow.
            RemoveHandler ComPorts.UserInterfaceData, AddressOf Record
        End Try
        ' Returns the whole list, including events from any earlier Receive in the same test.
        Return events.ToArray()
    End Function

    <Fact>
    Sub CrcMatchesCheckValue()
        Assert.Equal(&HF4, CInt(Common.calc_crc(System.Text.Encoding.ASCII.GetBytes("123456789"), 0, 9)))
    End Sub

    <Fact>
    Sub GoodFrameIsHandedOnFromItsCommand()
        ' The event carries the command and data without the start, checksum and end bytes; since
        ' the command 0x24 is not 0, the action is ProcessData.
        Assert.Equal({"StartOfMessage", "ProcessData 24-00-FF-FF", "EndOfMessage"},
            Receive(Frame(&H24, &H0, &HFF, &HFF)))
    End Sub

    <Fact>
    Sub BadChecksumAndBadEndByteAreDroppedInRed()
        Dim badCrc As Byte() = Frame(&H21, &H0, &H28, &HFF)
        badCrc(5) = CByte(badCrc(5) Xor 1)
        Dim badEnd As Byte() = Frame(&H21, &H0, &H28, &HFF)
        badEnd(6) = &HAB
        Dim raised As String() = Receive(badCrc, badEnd)
        ' Each bad frame raises StartOfMessage, LogStatus and EndOfMessage, so two frames give 6
        ' events, with LogStatus at indexes 1 and 4.
        Assert.Equal(6, raised.Length)
        Assert.StartsWith("LogStatus", raised(1))
        Assert.EndsWith(" red", raised(1))
        Assert.StartsWith("LogStatus", raised(4))
        Assert.EndsWith(" red", raised(4))
        Assert.DoesNotContain(raised, Function(e) e.StartsWith("ProcessData"))
    End Sub

    <Fact>
    Sub TableFrameTakesItsLengthFromTheRowCount()
        ' A row count of 2 gives a length of 3*2+5 = 11: start, command, count, six row bytes, CRC
        ' and end.
        Assert.Equal({"StartOfMessage", "TableDownload 00-02-05-DC-0A-1D-4C-1E", "EndOfMessage"},
            Receive(Frame(&H0, &H2, &H5, &HDC, &HA, &H1D, &H4C, &H1E)))
    End Sub

    <Fact>
    Sub FramesSplitOverReadsAndJoinedInOneReadAreCut()
        Dim live As Byte() = Frame(&H11, &H0, &H4E, &H20, &H14, &H0, &H0, &H0, &H0)
        Dim mode As Byte() = Frame(&H24, &H0, &HFF, &HFF)
        ' The first 4 bytes leave the 12-byte 0x11 frame unfinished; the second chunk completes
        ' it, holds the whole mode frame, and ends with 0x13, which is not a start byte and is
        ' skipped without an event.
        Dim raised As String() = Receive(live.Take(4).ToArray(), live.Skip(4).Concat(mode).Concat({CByte(&H13)}).ToArray())
        Assert.Equal({"StartOfMessage", "ProcessData 11-00-4E-20-14-00-00-00-00", "EndOfMessage",
                      "StartOfMessage", "ProcessData 24-00-FF-FF", "EndOfMessage"}, raised)
    End Sub

    <Fact>
    Sub UnfinishedFrameTimesOutAfterHalfASecond()
        Dim port As New ComPorts()
        AddHandler ComPorts.UserInterfaceData, AddressOf Record
        Try
            port.ReceiveBytes(New Byte() {&H55, &H21, &H0}, 3)
            ' An empty read within 500 ms leaves the partial frame in place, so only
            ' StartOfMessage has been raised.
            port.ReceiveBytes(New Byte() {}, 0)
            Assert.Single(events)
            ' 600 ms is more than frameTimeOut, so the next call first drops the partial frame,
            ' raising DisplayTimeOut and EndOfMessage, and only then starts the new frame.
            Threading.Thread.Sleep(600)
            port.ReceiveBytes(Frame(&H22, &H0, &H5, &HFF), 7)
        Finally
            RemoveHandler ComPorts.UserInterfaceData, AddressOf Record
        End Try
        Assert.StartsWith("DisplayTimeOut", events(1))
        Assert.Equal({"EndOfMessage", "StartOfMessage", "ProcessData 22-00-05-FF", "EndOfMessage"}, events.Skip(2).ToArray())
    End Sub

    <Fact>
    Sub FailedWriteIsReportedInRed()
        Dim port As New ComPorts()
        AddHandler ComPorts.UserInterfaceData, AddressOf Record
        Try
            ' SelectedPort was never opened, so Write throws and the error is reported rather than
            ' propagated.
            Assert.False(port.WriteToComPort(Frame(&H24, &H0, &HFF, &HFF)))
        Finally
            RemoveHandler ComPorts.UserInterfaceData, AddressOf Record
        End Try
        Assert.Single(events)
        Assert.StartsWith("LogStatus", events(0))
        Assert.EndsWith(" red", events(0))
    End Sub
End Class
