Public Partial Class FormSettings
    Inherits Form
    ''' <summary>
    ''' The owner form is kept so that pickup and easy-start values read back from the device or
    ''' edited here are mirrored into its Pickup and EasyStartAngle properties.
    ''' </summary>
    Public Sub New(ByVal owner As MainForm)
        InitializeComponent()
        myOwner = owner
    End Sub

    Private myOwner As MainForm
    ''' <summary>
    ''' Set True only by a mode reply (command 0x24) whose status byte is 0, and cleared by every
    ''' timer tick after it has been used to enable or disable the controls, so the controls stay
    ''' enabled only while replies keep arriving between ticks.
    ''' </summary>
    Private m_programMode As Boolean
    ''' <summary>
    ''' One-shot flag: when True the next LogStatus call writes nothing, and LogStatus clears it
    ''' again afterwards, so the timer's polling requests do not fill the log.
    ''' </summary>
    Private muted As Boolean


    ' This is a delegate, a BeginInvoke on AccessFormMarshal will marshal
    ' over to this Private delegate to handle data written back by the
    ' other thread. 
    Private Delegate Sub AccessFormMarshalDelegate(ByVal action As String, ByVal textToAdd() As Byte, ByVal textColor As System.Drawing.Color)


    Private m_userPort As ComPorts
    ''' <summary>
    ''' Must be assigned before any Get, Set or mode request is sent; SendMessageToComPort sends
    ''' nothing while it is Nothing.
    ''' </summary>
    Public Property UserPort() As ComPorts
        Get
            Return m_userPort
        End Get
        Set(value As ComPorts)
            m_userPort = value
        End Set
    End Property
    Public ReadOnly Property ProgramMode() As Boolean
        Get
            Return m_programMode
        End Get
    End Property

    ' This sub handles the data that was marshalled over to the main thread
    ' via a delegate.
    Private Sub AccessForm(ByVal action As String, ByVal formText() As Byte, ByVal textColor As System.Drawing.Color)
        Dim TextAscii As New System.Text.ASCIIEncoding()
        ' Replies are dispatched on their first byte, the same command code that
        ' SendMessageToComPort puts in byte 1 of a request; the second byte must be 0 before a
        ' value is accepted, and the third byte carries the value.
        Select Case action
            Case "ProcessData"
                Select Case formText(0)
                    Case &H21
                        If formText(1) = 0 Then
                            udPickup.Value = formText(2)
                            myOwner.Pickup = Decimal.ToInt32(udPickup.Value)
                        End If
                    Case &H22
                        If formText(1) = 0 Then
                            udEasyStart.Value = formText(2)
                            myOwner.EasyStartAngle = Decimal.ToInt32(udEasyStart.Value)
                        End If
                    Case &H23
                        If formText(1) = 0 Then
                            If rbCdiMode.Checked Then
                                If formText(2) <= 255 Then
                                    ' The raw byte is scaled by the current mode, 4 per step in
                                    ' CDI and 32 in TCI, so a reply byte of 40 shows 160 in CDI
                                    ' mode and 1280 in TCI mode, and 255 gives 1020 and 8160.
                                    udDwelltime.Value = 4 * formText(2)
                                Else
                                    udDwelltime.Value = 1020
                                End If
                            Else
                                If formText(2) <= 255 Then
                                    udDwelltime.Value = 32 * formText(2)
                                Else
                                    udDwelltime.Value = 8160
                                End If
                            End If
                        End If
                    Case &H24
                        If formText(1) = 0 Then
                            ' A third byte of 0 selects CDI mode, any other TCI mode; the dwell
                            ' ranges are then reapplied for whichever mode button is checked.
                            If formText(2) = 0 Then
                                rbCdiMode.Checked = True
                            Else
                                rbTciMode.Checked = True
                            End If
                            ' Marks the device as answering in programming mode; the next timer
                            ' tick reads this to enable the controls.
                            m_programMode = True
                            UpdateCdiSettings()
                        End If
                End Select
            Case "LogStatus"
                ' Status text arrives as bytes and is decoded as ASCII before being logged with
                ' the supplied color.
                If formText IsNot Nothing Then
                    ' Write to form.
                    LogStatus(TextAscii.GetString(formText), textColor)
                End If
        End Select

    End Sub
    ' This sub passes textToDisplay to the AccessForm Sub by marshalling
    ' over to the main thread via a delegate.
    ' This sub is THREAD SAFE
    Private Sub AccessFormMarshal(ByVal action As String, ByVal textToDisplay() As Byte, ByVal textColor As System.Drawing.Color)

        ' Runs on the thread that raises ComPorts.UserInterfaceData; BeginInvoke queues AccessForm
        ' onto the form's UI thread and returns without waiting, so the controls are only touched
        ' from that thread.
        Dim myDelegate As AccessFormMarshalDelegate = New AccessFormMarshalDelegate(AddressOf AccessForm)
        Dim args(2) As Object

        ' The argument order must match the delegate's parameters: action, bytes, color.
        args(0) = action
        args(1) = textToDisplay
        args(2) = textColor
        BeginInvoke(myDelegate, args)
    End Sub

    ''' <summary>
    ''' Newest messages go at the top of the log: each line is inserted at position 0, then that
    ''' same span is selected again to color it.
    ''' </summary>
    Private Sub LogStatus(ByVal status As String, ByVal textColor As System.Drawing.Color)

        If Not muted Then
            ' Red messages are logged even when message logging is switched off; other colors only
            ' when cbLogMessages is checked.
            If cbLogMessages.Checked OrElse textColor = Color.Red Then
                Dim outputString As String = System.DateTime.Now.ToString() + " " + status
                ' Add text to StreamOutput.
                rtbTableLog.SelectionStart = 0
                rtbTableLog.SelectionLength = 0
                rtbTableLog.SelectedText = outputString + ControlChars.Lf
                ' Sets the cursor back to the first To give the user
                ' the ability to scroll down and see (after its written).
                rtbTableLog.SelectionStart = 0
                rtbTableLog.SelectionLength = outputString.Length
                rtbTableLog.SelectionColor = textColor
                ' Mono's RichTextBox does not redraw the lines that the insert pushed down.
                rtbTableLog.Invalidate()
            End If
        End If
        ' Cleared after every call, whether or not anything was written, so muting never lasts
        ' beyond one message.
        muted = False

    End Sub
    ''' <summary>
    ''' With no saved size the window is centred over the owner; for example, an owner 800 high at
    ''' Top 100 and a 400-high window give Top = 100 + (800 - 400) \ 2 = 300. Otherwise the saved
    ''' size and location are restored.
    ''' </summary>
    Private Sub OnFormLoad(sender As Object, e As EventArgs)
        ' Set default position and size.
        If IgnitionControl.Properties.Settings.Default.SizeSettings.IsEmpty Then
            ' Settings were not saved
            Me.Top = myOwner.Top + (myOwner.Height - Me.Height) \ 2
            Me.Left = myOwner.Left + (myOwner.Width - Me.Width) \ 2
        Else
            Me.Size = IgnitionControl.Properties.Settings.Default.SizeSettings
            Me.Location = IgnitionControl.Properties.Settings.Default.LocationSettings
        End If
    End Sub
    ''' <summary>
    ''' A user's close is cancelled and the window only hidden, so the same instance and its state
    ''' are reused; a close for the program's exit or a shutdown goes through. RestoreBounds is
    ''' stored when the window is minimized or maximized, so the saved size is always the normal one.
    ''' </summary>
    Private Sub OnFormClose(sender As Object, e As System.Windows.Forms.FormClosingEventArgs)
        ' Don't actually close, that way we don't have to recreate from scratch.
        If e.CloseReason = CloseReason.UserClosing Then e.Cancel = True
        ' Save the normal size/location info.
        If Me.WindowState = FormWindowState.Normal Then
            IgnitionControl.Properties.Settings.Default.LocationSettings = Me.Location
            IgnitionControl.Properties.Settings.Default.SizeSettings = Me.Size
        Else
            IgnitionControl.Properties.Settings.Default.LocationSettings = Me.RestoreBounds.Location
            IgnitionControl.Properties.Settings.Default.SizeSettings = Me.RestoreBounds.Size
        End If
        ' Hide yourself
        Me.Hide()

    End Sub
    ''' <summary>
    ''' The button is identified by its Name, so a renamed button falls into Case Else and does
    ''' nothing. A Get passes the current value too, but SendMessageToComPort ignores it for reads.
    ''' </summary>
    Private Sub OnGetSetClick(sender As Object, e As EventArgs)

        ' Check that a valid button was pressed.
        Dim pressedButton As Button = DirectCast(sender, Button)
        Select pressedButton.Name
            Case "button_Pickup_Get"
                SendMessageToComPort("Pickup", Convert.ToByte(udPickup.Value), False)
            Case "button_Pickup_Set"
                SendMessageToComPort("Pickup", Convert.ToByte(udPickup.Value), True)
            Case "button_EasyStart_Get"
                SendMessageToComPort("EasyStart", Convert.ToByte(udEasyStart.Value), False)
            Case "button_EasyStart_Set"
                SendMessageToComPort("EasyStart", Convert.ToByte(udEasyStart.Value), True)
            Case "button_Dwelltime_Get"
                If rbCdiMode.Checked Then
                    ' The dwell value is divided back into device steps for the current mode, for
                    ' example 1280 / 32 = 40 in TCI mode; Convert.ToByte rounds the Decimal
                    ' quotient to a whole byte.
                    SendMessageToComPort("Dwelltime", Convert.ToByte(udDwelltime.Value / 4), False)

                Else
                    SendMessageToComPort("Dwelltime", Convert.ToByte(udDwelltime.Value / 32), False)
                End If
            Case "button_Dwelltime_Set"
                If rbCdiMode.Checked Then
                    SendMessageToComPort("Dwelltime", Convert.ToByte(udDwelltime.Value / 4), True)
                Else
                    SendMessageToComPort("Dwelltime", Convert.ToByte(udDwelltime.Value / 32), True)
                End If
            Case Else
                ' Do nothing.
                Exit Sub
        End Select

    End Sub
    ''' <summary>
    ''' Builds a seven-byte frame: 0x55, the command code, a read/write flag, the value, a filler
    ''' byte of 255, a checksum and 0xAA. An unknown name leaves the command byte at 0.
    ''' </summary>
    Private Sub SendMessageToComPort(ByVal name As String, ByVal value As Byte, ByVal isUpdate As Boolean)
        Dim payload(6) As Byte
        If userPort IsNot Nothing Then
            ' The polling timer is stopped while sending and started again afterwards, which also
            ' restarts its one-second interval so a poll does not immediately follow a user
            ' request.
            tmrProgramModeCheck.Stop()
            userPort.WriteToComPortDelegate1 = New ComPorts.WriteToComPortDelegate(AddressOf userPort.WriteToComPort)
            payload(0) = &H55
            Select Case name
                Case "Pickup"
                    payload(1) = &H21
                Case "EasyStart"
                    payload(1) = &H22
                Case "Dwelltime"
                    payload(1) = &H23
                Case "CDI"
                    payload(1) = &H24
                Case Else

            End Select
            ' A read sends flag 0 and value 255; a write sends flag 255 and the real value.
            If Not isUpdate Then
                payload(2) = 0
                payload(3) = 255
            Else
                payload(2) = 255
                payload(3) = value
            End If
            payload(4) = 255
            ' The checksum is computed only after bytes 0 to 4 are filled, so it reflects the
            ' command, flag and value.
            payload(5) = Common.calc_crc(payload, 0, 5)
            payload(6) = &HAA

            ' The write runs asynchronously through the delegate's BeginInvoke, with
            ' userPort.WriteCompleted as the callback and the send time as state; the reply
            ' arrives later through ComPorts.UserInterfaceData, not from this call.
            userPort.WriteToComPortDelegate1.BeginInvoke(payload, AddressOf userPort.WriteCompleted, System.DateTime.Now.ToString())

            Dim logMessage As String = Common.localize("strRequestSent") + " "
            If isUpdate Then
                logMessage = logMessage + Common.localize("strUpdateOf") + " "
            End If
            Select Case name
                Case "Pickup"
                    logMessage = logMessage + Common.localize("strPickupPosition")
                Case "EasyStart"
                    logMessage = logMessage + Common.localize("strEasyStartAngle")
                Case "Dwelltime"
                    logMessage = logMessage + Common.localize("strDwellTime")
                Case "CDI"
                    logMessage = logMessage + Common.localize("strCDITCIMode")
                Case Else

            End Select
            ' Subject to the muted flag, so the entry for a polling request from the timer is
            ' dropped here.
            LogStatus(logMessage, Color.Black)
            tmrProgramModeCheck.Start()
        End If

    End Sub
    ''' <summary>
    ''' Keeps each NumericUpDown and its TrackBar in step: setting the partner raises the partner's
    ''' ValueChanged, which sets this control back to the value it already has, and the chain stops
    ''' there because neither control raises the event for an unchanged value.
    ''' </summary>
    Private Sub CDISettingValueChanged(sender As Object, e As EventArgs)
        If sender Is udPickup Then
            tbPickup.Value = Decimal.ToInt32(DirectCast(sender, NumericUpDown).Value)
        ElseIf sender Is tbPickup Then
            udPickup.Value = DirectCast(sender, TrackBar).Value
        ElseIf sender Is udEasyStart Then
            tbEasyStart.Value = Decimal.ToInt32(DirectCast(sender, NumericUpDown).Value)
        ElseIf sender Is tbEasyStart Then
            udEasyStart.Value = DirectCast(sender, TrackBar).Value
        ElseIf sender Is udDwelltime Then
            tbDwelltime.Value = Decimal.ToInt32(DirectCast(sender, NumericUpDown).Value)
        ElseIf sender Is tbDwelltime Then
            udDwelltime.Value = DirectCast(sender, TrackBar).Value
        End If
        ' Both owner values are pushed on every change, including changes to the dwell controls.
        myOwner.EasyStartAngle = Decimal.ToInt32(udEasyStart.Value)
        myOwner.Pickup = Decimal.ToInt32(udPickup.Value)
    End Sub
    ''' <summary>
    ''' Runs once a second while the form is active: it sends a mode read, then applies the
    ''' programming-mode flag left by replies received since the previous tick and clears it, so the
    ''' reply to this tick's request takes effect at the next tick.
    ''' </summary>
    Private Sub OnTimerProgramModeCheck(sender As Object, e As EventArgs)
        ' Suppresses the log entry that SendMessageToComPort writes for this polling request.
        muted = True
        SendMessageToComPort("CDI", 0, False)
        rbCdiMode.Enabled = m_programMode
        rbTciMode.Enabled = m_programMode

        button_Dwelltime_Get.Enabled = m_programMode
        button_Dwelltime_Set.Enabled = m_programMode

        button_EasyStart_Get.Enabled = m_programMode
        button_EasyStart_Set.Enabled = m_programMode

        button_Pickup_Get.Enabled = m_programMode
        button_Pickup_Set.Enabled = m_programMode

        bGetAll.Enabled = m_programMode

        lProgramModeWarning.Visible = Not m_programMode
        m_programMode = False
    End Sub
    ''' <summary>
    ''' Replies and polling are only active while this window is the active window; the handler is
    ''' removed and the timer stopped on deactivation, so an inactive or hidden form neither handles
    ''' replies nor polls.
    ''' </summary>
    Private Sub OnFocus(sender As Object, e As EventArgs)
        AddHandler ComPorts.UserInterfaceData, AddressOf AccessFormMarshal
        tmrProgramModeCheck.Start()
    End Sub

    Private Sub OnLostFocus(sender As Object, e As EventArgs)
        RemoveHandler ComPorts.UserInterfaceData, AddressOf AccessFormMarshal
        tmrProgramModeCheck.Stop()
    End Sub
    ''' <summary>
    ''' Sends read requests for commands 0x21 to 0x24 in turn, pausing 20 ms between frames; the
    ''' writes block the UI thread, so the replies queued by AccessFormMarshal are only handled
    ''' after the loop finishes.
    ''' </summary>
    Private Sub OnGetAllClick(sender As Object, e As EventArgs)
        Dim payload(6) As Byte
        tmrProgramModeCheck.Stop()
        payload(0) = &H55
        payload(2) = 0
        payload(3) = 255
        payload(4) = 255
        payload(6) = &HAA
        For j As Byte = &H21 To &H24
            payload(1) = j
            ' Recalculated on each pass because byte 1 changes with every command.
            payload(5) = Common.calc_crc(payload, 0, 5)
            userPort.WriteToComPort(payload)
            System.Threading.Thread.Sleep(20)
        Next j

        tmrProgramModeCheck.Start()

    End Sub
    ''' <summary>
    ''' Switches both dwell controls between the CDI pulse-width range 4 to 1020 in steps of 4 and
    ''' the TCI dwell range 32 to 8160 in steps of 32; both span 255 device steps, matching the
    ''' scaling in AccessForm and OnGetSetClick. Changing Minimum or Maximum can move the current
    ''' value into the new range.
    ''' </summary>
    Private Sub UpdateCdiSettings()
        If rbCdiMode.Checked Then
            lDwellTime.Text = Common.localize("strPulseWidth")
            tbDwelltime.Minimum = 4
            tbDwelltime.Maximum = 1020
            tbDwelltime.SmallChange = 4
            tbDwelltime.LargeChange = 64
            tbDwelltime.TickFrequency = 32
            udDwelltime.Minimum = 4
            udDwelltime.Maximum = 1020
            udDwelltime.Increment = 4
        Else
            lDwellTime.Text = Common.localize("strDwellTime")
            tbDwelltime.Minimum = 32
            tbDwelltime.Maximum = 8160
            tbDwelltime.SmallChange = 32
            tbDwelltime.LargeChange = 256
            tbDwelltime.TickFrequency = 256
            udDwelltime.Minimum = 32
            udDwelltime.Maximum = 8160
            udDwelltime.Increment = 32
        End If
    End Sub
    ''' <summary>
    ''' Handles a click on either mode button, so a mode set from a reply sends nothing; sends a
    ''' mode write of 0 for CDI and 255 for TCI. The dwell ranges are not changed here; they
    ''' follow once a mode reply is handled in AccessForm.
    ''' </summary>
    Private Sub OnCdiTciClick(sender As Object, e As EventArgs)
        If rbCdiMode.Checked Then
            SendMessageToComPort("CDI", 0, True)
        Else
            SendMessageToComPort("CDI", 255, True)
        End If
    End Sub

End Class
