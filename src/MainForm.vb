Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Configuration
Imports System.Drawing
Imports System.IO.Ports
Imports System.Threading
Imports System.Globalization
Imports System.Text
Imports ZedGraph


Public Class MainForm
  Private Const ModuleName As String = "COM Port Monitor"
  ''' <summary>
  ''' Upper bound that OnTableRowChanging checks against the row count of the Advance table before
  ''' letting a row be added.
  ''' </summary>
  Private Const maxTableSize As Integer = 32

  Private colorReceive As Color = Color.Green
  Private colorTransmit As Color = Color.Red
  Private captureBuffer(323) As Byte
  Private maximumTextBoxLength As Integer
  Private receiveBuffer As String
  Private userInputIndex As Integer
  Private muted As Boolean
  ''' <summary>
  ''' Set by a program-mode status reply with a zero status byte, and read and cleared once a second
  ''' by OnTimerProgramModeCheck. So it only tells whether such a reply came in during the last
  ''' timer period.
  ''' </summary>
  Private programMode As Boolean
  ''' <summary>
  ''' Written on the UI thread by AccessForm and threadLogger_ProgressChanged, and polled from the
  ''' worker thread in threadLogger_DoWork. When it is True, the worker pushes the latest laptime,
  ''' angle and engineRpm to the gauge forms.
  ''' </summary>
  Private incomingData As Boolean
  Private laptime As Integer
  Private angle As Integer
  Private delay As Integer
  Private engineRpm As Integer
  Private bufLength As Integer
  ''' <summary>
  ''' Data coordinates, truncated to integers, remembered by zgCurve_ContextMenuBuilder for
  ''' OnInsertPointClick and OnRemovePointClick. Both are -1 while no background spot or curve point
  ''' is selected.
  ''' </summary>
  Private selectedCurvePoint As New Point(0, 0)
  Private selectedItem As CurveItem

  Friend formSettings As FormSettings
  Friend formMonitor As FormMonitor
  Friend formRPM As FormRPM
  Friend formAngle As FormAngle
  ''' <summary>
  ''' Must match the signature of AccessForm, because AccessFormMarshal wraps AccessForm in this
  ''' delegate to queue it on the UI thread.
  ''' </summary>
  Private Delegate Sub AccessFormMarshalDelegate(ByVal action As String, ByVal textToAdd As Byte(), ByVal textColor As Color)
  Friend userPort As ComPorts

  Private Shared m_defaultInstance As MainForm

  ''' <summary>
  ''' Lazily creates a form when none exists yet. The constructor also registers the first MainForm
  ''' it builds, so this returns that instance rather than a second one.
  ''' </summary>
  Shared ReadOnly Property DefaultInstance As MainForm
    Get
      If m_defaultInstance Is Nothing Then
        m_defaultInstance = New MainForm
      End If
      Return m_defaultInstance
    End Get
  End Property

  ''' <summary>
  ''' Forwards to formAngle, which the constructor creates, so it can only be set after
  ''' construction.
  ''' </summary>
  Public WriteOnly Property Pickup As Integer
    Set(ByVal value As Integer)
      formAngle.Pickup = value
    End Set
  End Property

  Public WriteOnly Property EasyStartAngle As Integer
    Set(ByVal value As Integer)
      formAngle.EasyStartAngle = value
    End Set
  End Property

  ''' <summary>
  ''' InitializeComponent must run first so the designer fields exist. Each sub-form receives this
  ''' form as its owner reference, and they are all created up front so their Visible state can
  ''' later be toggled from the Monitor menu.
  ''' </summary>
  Public Sub New()

    ' This call is required by the designer.
    InitializeComponent()
    If m_defaultInstance Is Nothing Then
      m_defaultInstance = Me
    End If
    ' Add any initialization after the InitializeComponent() call.
    userPort = New ComPorts

    formSettings = New FormSettings(Me)
    formRPM = New FormRPM(Me)
    formAngle = New FormAngle(Me)
    formMonitor = New FormMonitor(Me)

  End Sub

  ''' <summary>
  ''' Runs on the UI thread only, queued there by AccessFormMarshal. The action string selects the
  ''' work, and formText carries the raw bytes from the serial side or ASCII text for status
  ''' messages.
  ''' </summary>
  Private Sub AccessForm(ByVal action As String, _
    ByVal formText As Byte(), ByVal textColor As Color)

    Dim encoding As New System.Text.ASCIIEncoding
    Dim index As Integer
    Dim interval As Integer

    Select Case action
      Case "StartOfMessage"
        ' The status-strip label works as a receive indicator: it is green from the start of a
        ' message until the end-of-message action restores the control colour.
        lCommLED.BackColor = Color.FromArgb(0, 192, 0)
        incomingData = True
      Case "EndOfMessage"
        lCommLED.BackColor = Color.FromKnownColor(KnownColor.Control)
      Case "TableDownload"
            ' Replaces the whole table with the received one. formText(1) holds the entry count,
            ' and each entry is three bytes starting at index 2.
            dsIgnition.Tables("Advance").Clear()

            index = 2
            ' Example: a count of 4 gives the bound 3*4+2 = 14, so entries are read at indices 2,
            ' 5, 8 and 11.
            While index < (3 * formText(1)) + 2
                ' Two bytes, high byte first. Bytes 05 DC give 5*256+220 = 1500, stored as RPM
                ' 30000000\1500 = 20000 and Laptime 3000. This matches 60000000\3000 = 20000 used
                ' elsewhere. A zero interval is skipped, which also avoids dividing by zero.
                interval = (formText(index)) * 256 + (formText(index + 1))
                If interval > 0 Then
                    ' rpm, laptime, angle
                    dsIgnition.Tables("Advance").Rows.Add(30000000 \ interval, _
               interval * 2, CInt(formText(index + 2)))
                End If
                index = index + 3
            End While

            ' Redrawn explicitly once, after all rows are added.
            DrawCurve(zgCurve)
          Case "ProcessData"
        ' Data received from micro
        Select Case formText(0)
          Case &H11		' Data buffer
            ' 24-bit laptime, high byte first. For example, bytes 00 4E 20 give 20000, and
            ' 60000000\20000 = 3000 rpm. A zero laptime reports 0 rpm instead of dividing.
            laptime = ((CInt(formText(1)) * 256) + CInt(formText(2))) * 256 + CInt(formText(3))
            angle = CInt(formText(4))
            delay = CInt(formText(5)) * 256 + CInt(formText(6))
            If laptime > 0 Then
              engineRpm = 60000000 \ laptime
            Else
              engineRpm = 0
            End If
            bufLength = CInt(formText(7)) * 256 + CInt(formText(8))
          Case &H24		' Program mode status
            ' A zero status byte marks program mode. Live data is stopped and both gauges are
            ' zeroed so they do not show stale values while the controller is being programmed.
            If formText(1) = 0 Then
              programMode = True
              incomingData = False
              formRPM.Speed = 0
              formAngle.Angle = 0
            End If
        End Select
      Case "DisplayTimeOut"
        If Not formText Is Nothing Then
                    LogStatus(encoding.GetString(formText), textColor)
                End If
        incomingData = False
      Case "LogStatus"
        If Not formText Is Nothing Then
                    LogStatus(encoding.GetString(formText), textColor)
                End If
            Case "DisplayCurrentSettings"
                DisplayCurrentSettings()
        End Select
    End Sub

    ''' <summary>
    ''' Handler for ComPorts.UserInterfaceData. BeginInvoke posts AccessForm to the thread that owns
    ''' the form and returns without waiting. Calls therefore run in posting order, but after this
    ''' method has returned.
    ''' </summary>
    Private Sub AccessFormMarshal(ByVal action As String, ByVal textToDisplay As Byte(), ByVal textColor As Color)
        Dim argsArray() As Object
        Dim myDelegate As AccessFormMarshalDelegate = New AccessFormMarshalDelegate(AddressOf AccessForm)
        argsArray = New Object() {action, textToDisplay, textColor}
        Me.BeginInvoke(myDelegate, argsArray)
  End Sub

  Private Sub DisplayException(ByVal moduleName As String, _
    ByVal ex As Exception)

    Dim message As String

    message = "Exception: " & ex.Message & " Module: " & moduleName & _
      ". Method: " & ex.TargetSite.Name

    EventLog.WriteEntry( _
      Application.ProductName, _
      message, _
      EventLogEntryType.Error)
  End Sub

  ''' <summary>
  ''' Setting the text raises TextChanged, which starts tmrClearStatusLable, so each message is
  ''' cleared about two seconds later.
  ''' </summary>
  Private Sub LogStatus(ByVal status As String, ByVal textColor As Color)

    logToolStripStatusLabel.ForeColor = textColor
        logToolStripStatusLabel.Text = status

    End Sub

  ''' <summary>
  ''' Shows the configured bit rate with fixed framing and no handshake when a port exists.
  ''' Otherwise it shows the no-port message and empties the settings label.
  ''' </summary>
  Private Sub DisplayCurrentSettings()

        If ComPorts.comPortExists Then
            UpdateStatusLabel(Convert.ToString(Properties.Settings.Default.BitRate) & "   N 8 1   Handshake: None")
        Else
            LogStatus(ComPorts.noComPortsMessage, Color.Red)
            UpdateStatusLabel("")
        End If
  End Sub

  Private Sub UpdateStatusLabel(ByVal status As String)

    ToolStripStatusLabel.Text = status
    StatusStrip.Update()

  End Sub

  ''' <summary>
  ''' Order matters here. The port is configured and opened, the graph is created before any table
  ''' data is drawn, and the startup file is read before the table event handlers are attached.
  ''' Because of that, the row limit in OnTableRowChanging does not apply to that initial load.
  ''' Serial events and the logger thread start last, once everything they touch exists.
  ''' </summary>
  Private Sub OnFormLoad(ByVal sender As Object, _
      ByVal e As EventArgs)
    AddHandler formMonitor.FormClosing, AddressOf Me.OnSubFormClose
    AddHandler formRPM.FormClosing, AddressOf Me.OnSubFormClose
    AddHandler formAngle.FormClosing, AddressOf Me.OnSubFormClose

    Dim ver As Version = System.Reflection.Assembly.GetExecutingAssembly().GetName.Version
    Me.Text = Me.Text + " (" + ver.ToString + ")"

    ComPorts.FindComPorts()

      For Each port As String In ComPorts.myPortNames
                Dim comPort As New ToolStripMenuItem(port, Nothing, AddressOf OnComPortClick)
                comPortStripDropDownButton.DropDownItems.Add(comPort)
            Next

      ' Get the communication port parameters from the settings file, and configure
      ' the com port object with them for initialization
      SetInitialPortParameters()

      ' Now try to open the communication port with the parameters that are
      ' contained in the userPort object. 
      If userPort IsNot Nothing Then _
        OpenPort(userPort.SelectedPort.PortName, userPort.SelectedPort.BaudRate, _
          userPort.SelectedPort.Handshake)

      ' Restore the previous window's size and position
      If (Not Properties.Settings.Default.Size.IsEmpty) Then
        Me.Size = Properties.Settings.Default.Size
        Me.Location = Properties.Settings.Default.Location
      End If

      InitCurveGraph(zgCurve)

      ' Relative path, so it is resolved against the current working directory. bUpload_Click
      ' writes the same file after a complete upload.
      If System.IO.File.Exists("advanceTable.xml") Then
        dsIgnition.Tables("Advance").ReadXml("advanceTable.xml")
        LogStatus(Common.localize("strTableLoaded"), Color.Black)
      End If

      ' Sorting the rows by RPM keeps the grid row order equal to the curve's point order, which
      ' zgCurve_PointEditEvent relies on.
      SortAdvanceTable()
      DrawCurve(zgCurve)
      '    refuse new rows when the table is full
      AddHandler dsIgnition.Tables("Advance").RowChanging, AddressOf OnTableRowChanging

      '    catch event when any column changes
      AddHandler dsIgnition.Tables("Advance").ColumnChanged, AddressOf Table_ColumnChanged

      '    catch event when any row is updated
      AddHandler dsIgnition.Tables("Advance").RowChanged, AddressOf Table_RowChanged

      ' Add the event handlers for incoming data from the serial port object
      AddHandler ComPorts.UserInterfaceData, AddressOf AccessFormMarshal

      ' Runs until OnFormClose cancels it.
      threadLogger.RunWorkerAsync()

    End Sub

  ''' <summary>
  ''' Program-mode polling only runs while this form is active and the port is open, and OnLostFocus
  ''' stops it again.
  ''' </summary>
  Private Sub OnFocus(ByVal sender As Object, _
    ByVal e As EventArgs)

    If Not userPort Is Nothing Then
            If userPort.SelectedPort.IsOpen Then tmrProgramModeCheck.Start()
        End If

    End Sub

  Private Sub OnLostFocus(ByVal sender As Object, _
      ByVal e As EventArgs)

        tmrProgramModeCheck.Stop()

    End Sub
  Private Sub SavePreferences()
    ' Save the comm port and handshake being used 
    Properties.Settings.Default.ComPort = userPort.SelectedPort.PortName
    Properties.Settings.Default.Handshaking = userPort.SelectedPort.Handshake
    ' Save the form's dimensions and state
    If WindowState = FormWindowState.Normal Then
      Properties.Settings.Default.Location = Location
      Properties.Settings.Default.Size = Size
    Else
      Properties.Settings.Default.Location = RestoreBounds.Location
      Properties.Settings.Default.Size = RestoreBounds.Size
    End If

    ' Save the settings
    Properties.Settings.Default.Save()

  End Sub

    Private Sub SetInitialPortParameters()

        'Sets the initial port parameters and status label
        'text based on com port data retrieved from the 
        'persistent settings. Called during form load.

        ' Assume that the com port object is closed.
        ' Now set the com port parameters to the parameters retrieved
        ' from the settings
        ' Check to see if there are any com ports available
        If Not ComPorts.comPortExists Then
            ' If no com ports, keep looking for them and display
            ' "No Com Ports" in the status label
            tmrLookForPortChanges.Start()
            LogStatus(ComPorts.noComPortsMessage, Color.Red)
        Else
            ' If com ports are available, check whether the selected
            ' com port is available. Preference is given to the com
            ' port previously selected and saved in the program's 
            ' settings.
            If Array.IndexOf(ComPorts.myPortNames, Properties.Settings.Default.ComPort) <> -1 Then
                userPort.SelectedPort.PortName = Properties.Settings.Default.ComPort
            ElseIf Not (Array.IndexOf(ComPorts.myPortNames, "COM" & Properties.Settings.Default.ComPort) = -1) Then
                userPort.SelectedPort.PortName = "COM" & Properties.Settings.Default.ComPort
            Else
                userPort.SelectedPort.PortName = ComPorts.myPortNames(0)
            End If

            userPort.SelectedPort.BaudRate = Properties.Settings.Default.BitRate
            userPort.SelectedPort.Handshake = Handshake.None
      End If
    ' Cleared so the parameters just loaded from settings do not count as a user change. OpenPort
    ' sets it back to True.
    userPort.ParameterChanged = False
    End Sub

    Private Sub OpenPort(ByVal portname As String, ByVal baudrate As Integer, ByVal handshake As System.IO.Ports.Handshake)

        ' Closes the current port before reopening with the new parameters. The loop then blocks
        ' the UI thread until IsOpen turns False.
        If userPort.SelectedPort.IsOpen Then
            userPort.CloseComPort(userPort.SelectedPort)
        End If

        Do While userPort.SelectedPort.IsOpen
            ' do nothing while waiting for port to close
        Loop

        ' Now open the attached communication port
        ' Set the class' com port object to the parameters of the
        ' selected control panel. The class' SerialPort object 
        ' will be configured with these same parameters in the
        ' OpenComPort method
        userPort.SelectedPort.PortName = portname
        userPort.SelectedPort.BaudRate = baudrate
        userPort.SelectedPort.Handshake = handshake

        Try
            ' Try to open the com port. 
            userPort.PortOpen = userPort.OpenComPort()

        Catch exceptionObject As Exception
            Common.log(exceptionObject.Message)

        End Try

        If userPort.PortOpen Then
            ' If the port is open, display the name of the com port 
            ' with green text on the menu strip's topic item
            comPortStripDropDownButton.Text = userPort.SelectedPort.PortName
            comPortStripDropDownButton.ForeColor = Color.Green
            ' The settings form is only handed the port after a successful open.
            formSettings.UserPort = userPort
        Else
            ' If the port did not open, set the menu strip topic item
            ' to display no com ports with red text.
            comPortStripDropDownButton.Text = Common.localize("strSetComPort")
            comPortStripDropDownButton.ForeColor = Color.Red
        End If
        ' Display the current port status on the status strip
        DisplayCurrentSettings()
    ' Setting the new port parameters into the com port object
    ' constitutes a change in these parameters
    userPort.ParameterChanged = True
    End Sub

    Private Sub OnComPortClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The menu item's text is the port name, because items are created from
        ' ComPorts.myPortNames.
        OpenPort(TryCast(sender, ToolStripMenuItem).Text, Properties.Settings.Default.BitRate, Properties.Settings.Default.Handshaking)
    End Sub

    ''' <summary>
    ''' Attached to RowChanging, so it fires before a row is added or changed. Throwing here aborts
    ''' that pending change. Once the table holds maxTableSize rows, a further row is rejected with
    ''' the localized message; edits of the rows it holds go through.
    ''' </summary>
    Private Sub OnTableRowChanging(ByVal sender As Object, ByVal e As DataRowChangeEventArgs)

    If e.Action = DataRowAction.Add AndAlso e.Row.Table.Rows.Count >= maxTableSize Then
      LogStatus(Common.localize("strTableFull"), Color.Red)
      Throw New Exception(Common.localize("strTableFull"))
    End If
  End Sub

  Private Sub OnFormClose(ByVal sender As Object, _
      ByVal e As FormClosingEventArgs)
    ' Clearing the flag first stops the worker from reporting more progress during shutdown.
    incomingData = False

    ' Stop the logger thread
    threadLogger.CancelAsync()
    ' RunWorkerCompleted is raised through the UI message loop, so IsBusy only turns False if
    ' messages keep being pumped. Without DoEvents this loop would never end.
    While threadLogger.IsBusy
      Application.DoEvents()
    End While

        ' Remove the event handlers for incoming data on serial port
        RemoveHandler ComPorts.UserInterfaceData, AddressOf AccessFormMarshal

        ' Close the current COM port
        ' This is syncronous to prevent the thread from closing prior to exit of the program
        userPort.CloseComPort(userPort.SelectedPort)

        ' Save the form's dimensions and state
        Properties.Settings.Default.Location = Me.Location
        Properties.Settings.Default.Size = Me.Size

    End Sub

  ''' <summary>
  ''' Runs after OnFormClose. SavePreferences therefore overwrites the Location and Size stored
  ''' there with values that account for a maximised or minimised window.
  ''' </summary>
  Private Sub OnFormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
    ' Close all child windows.
    Dim form As Form
    For Each form In Application.OpenForms
      form.Close()
    Next

    ' Save the current port and current port parameters
    SavePreferences()

  End Sub

  ''' <summary>
  ''' Only runs while no port exists. Once ports appear, it fills the port menu, stops itself and
  ''' opens the first listed port with the saved bit rate and handshake.
  ''' </summary>
  Private Sub tmrLookForPortChanges_Tick(ByVal sender As Object, _
      ByVal e As EventArgs)

    ' Called by the system timer. Continues to look for changes in the 
    ' system's com port configuration as long as no com ports are detected.
        ComPorts.FindComPorts()

    If ComPorts.comPortExists Then
      tmrLookForPortChanges.Stop()
      LogStatus(Common.localize("strPortsFound"), Color.Black)
      For Each port As String In ComPorts.myPortNames
        Dim comPort As New ToolStripMenuItem(port, Nothing, AddressOf OnComPortClick)
        comPortStripDropDownButton.DropDownItems.Add(comPort)
      Next

      OpenPort(comPortStripDropDownButton.DropDownItems(0).Text, Properties.Settings.Default.BitRate, Properties.Settings.Default.Handshaking)
    End If

  End Sub

  ''' <summary>
  ''' Fires every second while the form is active. It queues a status request on a thread-pool
  ''' thread through the delegate's BeginInvoke, then enables Download and Upload from the
  ''' programMode flag the previous replies set. Clearing the flag afterwards means the items stay
  ''' enabled only while the controller keeps answering with a zero status.
  ''' </summary>
  Private Sub OnTimerProgramModeCheck(ByVal sender As Object, ByVal e As EventArgs)
    Dim buf(6) As Byte

    muted = True
    userPort.WriteToComPortDelegate1 = AddressOf userPort.WriteToComPort

        buf(0) = &H55
        buf(1) = &H24
        buf(2) = &H0
        buf(3) = &HFF  'anything
        buf(4) = &HFF  'anything
        ' Bytes 0 to 4 are filled before the checksum is computed, and the end byte is written
        ' after it.
        buf(5) = Common.calc_crc(buf, 0, 5)
        buf(6) = &HAA
        userPort.WriteToComPortDelegate1.BeginInvoke(buf, New AsyncCallback(AddressOf userPort.WriteCompleted), DateTime.Now.ToString())

        downloadToolStripMenuItem.Enabled = programMode
        uploadToolStripMenuItem.Enabled = programMode
        programMode = False

    End Sub

    ''' <summary>
    ''' Only sends the request. The table is rebuilt when AccessForm later receives the
    ''' TableDownload action.
    ''' </summary>
    Private Sub bDownload_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim buf(6) As Byte

        userPort.WriteToComPortDelegate1 = AddressOf userPort.WriteToComPort

        buf(0) = &H55
        buf(1) = &H0
        buf(2) = &HFF  'Any value
        buf(3) = &HFF  'Any value
        buf(4) = &HFF  'Any value
        buf(5) = Common.calc_crc(buf, 0, 5)
        buf(6) = &HAA

        userPort.WriteToComPortDelegate1.BeginInvoke(buf, New AsyncCallback(AddressOf userPort.WriteCompleted), DateTime.Now.ToString())

        LogStatus(Common.localize("strDownloadRequest"), Color.Black)
    End Sub

    ''' <summary>
    ''' Sends one seven-byte frame per row, highest RPM first, and then a closing frame with the row
    ''' count. The closing frame goes out only if every row of the table was written.
    ''' </summary>
    Private Sub bUpload_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim buf(6) As Byte
        Dim i As Byte

        i = 0

        ' Select the rows of the table, sorted from highest to lowest rpm
        Dim rows() As DataRow = dsIgnition.Tables("Advance").Select("RPM>0", "RPM DESC")

        ' Now iterate through all of the rows of the ignition table
        ' and transmit them to the controller
        If (rows.Length = 0) Then
            Return ' exit sub
        End If

        LogStatus((Common.localize("strStartUpload") + ": " + _
                    dsIgnition.Tables("Advance").Rows.Count.ToString() + _
                    Common.localize("strRows") + "."), Color.Black)
        userPort.WriteToComPortDelegate1 = AddressOf userPort.WriteToComPort
        buf(0) = &H55
        buf(6) = &HAA

        Dim row As DataRow
        Dim interval As Integer
        ' This local hides the field angle, which holds the live angle from the controller.
        Dim angle As Byte

        For Each row In rows
            ' The inverse of the download conversion. Laptime 3000 gives 1500, sent as bytes 05
            ' DC. Only the low 16 bits are sent.
            interval = CInt(row("Laptime")) \ 2
            ' A row whose angle cannot be sent as a byte (none, or over 255) is skipped like an
            ' angle of 0.
            Try
                angle = Convert.ToByte(row("Angle"))
            Catch
                Continue For
            End Try

            ' Insert the interval into the packet buffer
            If interval <> 0 AndAlso angle <> 0 Then
                buf(1) = &H1      ' Data Packet
                buf(2) = CByte((interval >> 8) And &HFF)
                buf(3) = CByte(interval And &HFF)
                buf(4) = angle
                buf(5) = Common.calc_crc(buf, 0, 5)
                ' Rows are written synchronously with a 5 ms pause between them. Only writes that
                ' return True are counted in i.
                If userPort.WriteToComPort(buf) Then
                    i += 1
                    Thread.Sleep(5)
                End If
            End If
        Next

        ' Only a complete upload sends the closing frame and saves advanceTable.xml, so the next
        ' start loads what the controller last received in full.
        If i = dsIgnition.Tables("Advance").Rows.Count Then
            buf(1) = &H2
            buf(2) = i
            buf(3) = &HFF   'anything
            buf(4) = &HFF   'anything
            buf(5) = Common.calc_crc(buf, 0, 5)
            userPort.WriteToComPortDelegate1.BeginInvoke(buf, New AsyncCallback(AddressOf userPort.WriteCompleted), DateTime.Now.ToString())
            dsIgnition.Tables("Advance").WriteXml("advanceTable.xml")
            LogStatus(Common.localize("strTableSaved"), Color.Black)
        Else
            LogStatus(Common.localize("strErrorNotAllRowsSent") + Common.localize("strSent") + ":  " + i.ToString() + " / " + dsIgnition.Tables("Advance").Rows.Count.ToString(), Color.Red)
        End If
    End Sub

    ''' <summary>
    ''' Clearing the table does not raise the table's row events, so the curve is redrawn here.
    ''' </summary>
    Private Sub bClear_Click(ByVal sender As Object, ByVal e As EventArgs)
        dsIgnition.Tables("Advance").Clear()
        DrawCurve(zgCurve)
        LogStatus(Common.localize("strTableCleared"), Color.Green)
    End Sub

    Private Sub OnHover(ByVal sender As Object, ByVal e As EventArgs)
        muted = True
    End Sub

    Private Sub OnLeave(ByVal sender As Object, ByVal e As EventArgs)
        muted = False
    End Sub

    ''' <summary>
    ''' Creates the single curve labelled "Angle" with an empty point list. DrawCurve finds it by
    ''' that label, so the two strings must stay equal. The axes start at 0 to 20000 rpm and 0 to 40
    ''' degrees, with auto-scaling enabled.
    ''' </summary>
    Private Sub InitCurveGraph(ByVal zgc As ZedGraphControl)
        Dim pane As GraphPane = zgc.GraphPane

        zgc.BorderStyle = BorderStyle.None
        pane.IsFontsScaled = False
        pane.Border.Color = Color.White
        pane.Chart.Border.IsVisible = False
        pane.Legend.IsVisible = False
        pane.Title.IsVisible = False

        ' X Axis
        pane.XAxis.Title.IsVisible = False
        pane.XAxis.Scale.MinGrace = 0
    pane.XAxis.Scale.Mag = 0
    pane.XAxis.Scale.MaxGrace = 0.01
    pane.XAxis.Scale.MagAuto = False
        pane.XAxis.Scale.Min = 0
        pane.XAxis.Scale.Max = 20000
        pane.XAxis.Scale.MinAuto = True
        pane.XAxis.Scale.MaxAuto = True
        pane.XAxis.MajorTic.IsOpposite = False
        pane.XAxis.MinorTic.IsOpposite = False

        ' Y axis - Angle
    pane.YAxis.Scale.MagAuto = False
        pane.YAxis.Title.IsVisible = False
        pane.YAxis.Scale.Mag = 0
        pane.YAxis.Scale.MinGrace = 0
        pane.YAxis.Scale.MaxGrace = 0.01
        pane.YAxis.Scale.Min = 0
        pane.YAxis.Scale.Max = 40
        pane.YAxis.Scale.MinAuto = True
        pane.YAxis.Scale.MaxAuto = True
        pane.YAxis.MajorTic.IsOpposite = False
        pane.YAxis.MinorTic.IsOpposite = False

        Dim li As LineItem
        Dim list As PointPairList
        list = New PointPairList()
        li = pane.AddCurve("Angle", list, Color.DarkBlue, SymbolType.Diamond)
        li.Symbol.Fill = New Fill(Color.White)
        li.Line.Width = 2

    End Sub

    ''' <summary>
    ''' Rebuilds the curve's points from the table, in ascending RPM order so the line runs left to
    ''' right. It is called after every table or grid change.
    ''' </summary>
    Private Sub DrawCurve(ByVal zgc As ZedGraphControl)

        Dim rows() As DataRow = dsIgnition.Tables("Advance").Select("RPM>0", "RPM ASC")
        Dim pane As GraphPane = zgc.GraphPane

        ' Now, clear the curve and recreate it with the
        ' current table
        Dim idx As Integer
        idx = pane.CurveList.IndexOf("Angle")
        If idx <> -1 Then
            Dim c As LineItem = TryCast(pane.CurveList(idx), LineItem)
            c.Clear()
            Dim p As PointPairList = TryCast(c.Points, PointPairList)
            Dim row As DataRow
            For Each row In rows
                Try
                    p.Add(Convert.ToDouble(row("RPM")), Convert.ToDouble(row("Angle")))
                Catch ex As Exception
                    Common.log(ex.Message)
                End Try
            Next

            'autorange axis on optimum value
            If (rows.Length = 0) Then
                pane.XAxis.Scale.Min = 0
                pane.XAxis.Scale.Max = 20000
                pane.YAxis.Scale.Min = 0
                pane.YAxis.Scale.Max = 40
            ElseIf (rows.Length = 1) Then
                pane.XAxis.Scale.MinAuto = True
                pane.XAxis.Scale.MaxAuto = True
                pane.YAxis.Scale.MinAuto = True
                pane.YAxis.Scale.MaxAuto = True
            End If
            zgc.AxisChange()
            zgc.Invalidate()
        End If
    End Sub

    Private Sub Table_ColumnChanged(ByVal sender As Object, _
      ByVal e As DataColumnChangeEventArgs)
        DrawCurve(zgCurve)
    End Sub

    Private Sub Table_RowChanged(ByVal sender As Object, _
      ByVal e As DataRowChangeEventArgs)
        DrawCurve(zgCurve)
        BeginInvoke(New MethodInvoker(AddressOf SortAdvanceTable))
    End Sub

    ''' <summary>
    ''' Puts the table's rows in ascending RPM order. Mono's DataGridView rebuilds its rows whenever a
    ''' sorted view moves one, which breaks the edit or row change in progress, so the view stays
    ''' unsorted and Table_RowChanged queues this to run after the grid is done. A new row committed
    ''' through the binding leaves Mono's grid one row too many; a refresh rebuilds it from the view.
    ''' </summary>
    Private Sub SortAdvanceTable()
        Dim table As DataTable = dsIgnition.Tables("Advance")
        Dim rows() As DataRow = table.Select("", "RPM ASC")
        If Not rows.SequenceEqual(table.Rows.Cast(Of DataRow)()) Then
            For Each row As DataRow In rows
                Dim values() As Object = row.ItemArray
                table.Rows.Remove(row)
                table.Rows.Add(values)
            Next
        End If
        Dim advance As CurrencyManager = DirectCast(BindingContext(dsIgnition, "Advance"), CurrencyManager)
        If dgAdvanceTable.Rows.Count <> advance.Count Then advance.Refresh()
        dgAdvanceTable.AutoResizeColumns()
    End Sub

    ''' <summary>
    ''' Called as a point is dragged on the graph. Point index iPt is used as the grid row index,
    ''' which only holds while the grid is sorted by ascending RPM like the curve. The row is looked
    ''' up by the grid's RPM value and gets the dragged position rounded to integers. For example,
    ''' (3012.6, 14.4) becomes RPM 3013 and Angle 14, and Laptime becomes 60000000\3013 = 19913.
    ''' </summary>
    Private Function zgCurve_PointEditEvent(ByVal sender As ZedGraphControl, ByVal pane As GraphPane, ByVal curve As CurveItem, ByVal iPt As Integer) As String

    Dim dgRow As DataGridViewRow = dgAdvanceTable.Rows(iPt)
        Dim aRows() As DataRow = dsIgnition.Tables("Advance").Select("RPM=" & dgRow.Cells(0).Value)
        Dim p As PointPair = curve.Points(iPt)

        If (aRows.Length = 1) Then
            aRows(0)("RPM") = Convert.ToInt32(Math.Abs(p.X))
            aRows(0)("Laptime") = 60000000 \ CInt(aRows(0)("RPM"))
            aRows(0)("Angle") = Convert.ToInt32(Math.Abs(p.Y))
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Polls every 100 ms until cancelled. ReportProgress runs threadLogger_ProgressChanged on the
    ''' UI thread, which clears incomingData, so the gauges refresh at most about ten times a second
    ''' however fast data arrives.
    ''' </summary>
    Private Sub threadLogger_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)

    Dim worker As BackgroundWorker = TryCast(sender, BackgroundWorker)

        While Not worker.CancellationPending
            If incomingData Then
                worker.ReportProgress(0)
            End If

            Thread.Sleep(100)
        End While

        e.Result = 0
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' Copies the latest values that AccessForm parsed into whichever gauge forms are showing, then
    ''' clears the flag so the same data is not pushed again.
    ''' </summary>
    Private Sub threadLogger_ProgressChanged(ByVal sender As Object, _
      ByVal e As ProgressChangedEventArgs)

        If formAngle.Visible Then
            formAngle.Angle = angle
        End If
        If formRPM.Visible Then
            formRPM.Speed = engineRpm
        End If
        If formMonitor.Created Then
            formMonitor.GraphData = New Integer() {engineRpm, angle}
        End If
        incomingData = False
    End Sub

    Private Sub button_OpenFile_Click(ByVal sender As Object, _
      ByVal e As EventArgs)

        ofDialogTable.ShowDialog()
    End Sub

    Private Sub ofDialogTable_FileOk(ByVal sender As Object, _
      ByVal e As System.ComponentModel.CancelEventArgs)

        ' loading the selected table file
        Dim fileName As String
        fileName = ofDialogTable.FileName
        If System.IO.File.Exists(fileName) Then
            ' The old rows are cleared before reading, so the file replaces the table rather than
            ' merging into it. Because the table handlers are attached by now, the row limit
            ' applies to this load: the table keeps the rows read before it and shows "Table full".
            dsIgnition.Tables("Advance").Clear()
            Try
                dsIgnition.Tables("Advance").ReadXml(fileName)
                LogStatus(Common.localize("strTableLoaded"), Color.Black)
            Catch exceptionObject As Exception
                Common.log(exceptionObject.Message)
            End Try
            DrawCurve(zgCurve)
        End If
    End Sub

    Private Sub bSaveTable_Click(ByVal sender As Object, ByVal e As EventArgs)
        sfDialogTable.ShowDialog()
    End Sub

    Private Sub sfDialogTable_FileOk(ByVal sender As Object, _
  ByVal e As System.ComponentModel.CancelEventArgs)
        ' saving the table to the selected file
        dsIgnition.Tables("Advance").WriteXml(sfDialogTable.FileName)
        LogStatus(Common.localize("strTableSaved"), Color.Black)
    End Sub

    Private Sub OnDataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs)
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' Adds a new row through the binding, scrolls it into view and starts editing its RPM cell.
    ''' Committing that row adds a data row to the table.
    ''' </summary>
    Private Sub insertToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim advance As BindingManagerBase = BindingContext(dsIgnition, "Advance")
        advance.AddNew()
        dgAdvanceTable.CurrentCell = dgAdvanceTable.Rows(advance.Position).Cells(0)
        dgAdvanceTable.FirstDisplayedCell = dgAdvanceTable.CurrentCell
        dgAdvanceTable.BeginEdit(False)
    End Sub

    Private Sub toolStripMenuItemDelete_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Each selected grid row's data row is removed from the table, and the grid follows it.
        For Each row As DataGridViewRow In Me.dgAdvanceTable.SelectedRows
            dsIgnition.Tables("Advance").Rows.Remove(DirectCast(row.DataBoundItem, DataRowView).Row)
        Next
    End Sub

    Private Sub dgAdvanceTable_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs)
        DrawCurve(zgCurve)
    End Sub

    Private Sub dgAdvanceTable_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs)
        DrawCurve(zgCurve)
    End Sub

    ''' <summary>
    ''' Escape in the grid on an inserted row that is not committed, refused or not, drops the row,
    ''' as the grid does for its own new row. Mono's grid leaves it, and after it cancels a cell edit
    ''' its keys go nowhere, so the form takes the key before the grid does.
    ''' Enter or Tab on a refused value of that row is taken as well: Mono's grid would commit the row
    ''' with that cell empty. CommitEdit runs the same check without committing the row.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        Dim advance As BindingManagerBase = BindingContext(dsIgnition, "Advance")
        If dgAdvanceTable.ContainsFocus AndAlso advance.Count > 0 AndAlso DirectCast(advance.Current, DataRowView).IsNew Then
            If keyData = Keys.Escape Then
                dgAdvanceTable.CancelEdit()
                advance.CancelCurrentEdit()
                Return True
            End If
            If (keyData And Keys.KeyCode) = Keys.Enter OrElse (keyData And Keys.KeyCode) = Keys.Tab Then
                If dgAdvanceTable.IsCurrentCellInEditMode AndAlso Not dgAdvanceTable.CommitEdit(DataGridViewDataErrorContexts.Commit) Then Return True
            End If
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    ''' <summary>
    ''' Extends ZedGraph's own context menu. A right-click on the background offers to insert a
    ''' point at the clicked data position. A right-click near a curve point offers to remove it.
    ''' Coordinates are truncated with Fix, so 2999.8 becomes 2999.
    ''' </summary>
    Private Sub zgCurve_ContextMenuBuilder(ByVal sender As ZedGraphControl, ByVal menuStrip As System.Windows.Forms.ContextMenuStrip, ByVal mousePt As System.Drawing.Point, ByVal objState As ZedGraphControl.ContextMenuObjectState)
    Dim x As Double
    Dim y As Double

        selectedCurvePoint.X = -1
        selectedCurvePoint.Y = -1
        selectedItem = Nothing

        'Captures the Zedgraph control's current context menu via the ContextMenuBuilder event.
        If (objState = ZedGraphControl.ContextMenuObjectState.Background) Then
            'Clicked on the background of the graph: offer to insert a point there
            sender.GraphPane.ReverseTransform(mousePt, x, y)
            selectedCurvePoint.X = CInt(Fix(x))
            selectedCurvePoint.Y = CInt(Fix(y))
            menuStrip.Items.Add(Common.localize("strInsertPointHere"), Nothing, AddressOf OnInsertPointClick)
            Return
        End If

        'Captures the Zedgraph control's context menu via the ContextMenuBuilder event. 
        'Finds a nearby point and offers to remove it
        Dim nearestPane As GraphPane
        Dim nearestObject As Object
        Dim nearestIndex As Integer
    Dim gr As Graphics = sender.CreateGraphics()

        ' Hit-tests the pane objects at the mouse position. Only a result that is a CurveItem with
        ' a point index of zero or more leads to a removal offer.
        If sender.MasterPane.FindNearestPaneObject(mousePt, gr, nearestPane, nearestObject, nearestIndex) Then
            selectedItem = TryCast(nearestObject, CurveItem)
        If selectedItem IsNot Nothing Then
        If (nearestIndex >= 0) Then
                    selectedCurvePoint.X = CInt(Fix(selectedItem.Points(nearestIndex).X))
                    selectedCurvePoint.Y = CInt(Fix(selectedItem.Points(nearestIndex).Y))
                            menuStrip.Items.Add(Common.localize("strRemoveThisPoint"), Nothing, AddressOf OnRemovePointClick)
                        End If
                    End If
                End If
        gr.Dispose()
    End Sub

    ''' <summary>
    ''' Adds a row at the remembered position and derives Laptime from the RPM. X = 3000 gives
    ''' 60000000\3000 = 20000. An X of 0 throws on the division, and an RPM that already exists
    ''' breaks the unique key. Both cases are caught and logged, and the table stays unchanged.
    ''' </summary>
    Private Sub OnInsertPointClick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            dsIgnition.Tables("Advance").Rows.Add(selectedCurvePoint.X, 60000000 \ selectedCurvePoint.X, _
                                                  selectedCurvePoint.Y)

        Catch exceptionObject As Exception
            Common.log(exceptionObject.Message)
        End Try
    End Sub

    Private Sub OnRemovePointClick(ByVal sender As Object, ByVal e As EventArgs)
        ' Matches on both RPM and Angle. Since RPM is the primary key, at most one row can be
        ' found, and only the first match is removed.
        Dim rows() As DataRow = dsIgnition.Tables("Advance").Select("RPM=" & selectedCurvePoint.X & " AND Angle=" & selectedCurvePoint.Y)
        Try
            If rows.Length <> 0 Then
                dsIgnition.Tables("Advance").Rows.Remove(rows(0))
            End If

        Catch exceptionObject As Exception
            Common.log(exceptionObject.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps Laptime derived from RPM as 60000000\RPM. An RPM of 4000 gives 15000. An edit to the
    ''' Laptime column is also overwritten with the value derived from RPM. An RPM of 0 makes the
    ''' division throw.
    ''' </summary>
    Private Sub OnEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim rpmValue As Integer
        Select Case e.ColumnIndex
            Case 0
                'user modify the rpm value
                rpmValue = dgAdvanceTable.Rows(e.RowIndex).Cells(0).Value
                dgAdvanceTable.Rows(e.RowIndex).Cells(1).Value = 60000000 \ rpmValue
            Case 1
                'user modify the interval value
                rpmValue = dgAdvanceTable.Rows(e.RowIndex).Cells(0).Value
                dgAdvanceTable.Rows(e.RowIndex).Cells(1).Value = 60000000 \ rpmValue
        End Select
    End Sub

    Private Sub OnCellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs)
        Dim newInteger As Integer = 0
        Dim isError As Boolean = False
        ' Don't try to validate the 'new row' until finished   
        ' editing since there is not any point in validating its   
        ' initial value.   
        dgAdvanceTable.Rows(e.RowIndex).ErrorText = ""
        If dgAdvanceTable.Rows(e.RowIndex).IsNewRow Then
            Return
        End If

        Try
            newInteger = Integer.Parse(e.FormattedValue.ToString(), NumberStyles.AllowThousands)
        Catch
            isError = True
        End Try

        If isError OrElse newInteger <= 0 Then
            ' Cancel the user's edit and set an error message.   
            e.Cancel = True
            dgAdvanceTable.Rows(e.RowIndex).ErrorText = Common.localize("strErrorNoInteger")
        End If
    End Sub

    Private Sub OnSettingsClick(ByVal sender As Object, ByVal e As EventArgs)
        If formSettings.Visible Then
            formSettings.BringToFront()
        Else
            formSettings.Show()
        End If
    End Sub

    ''' <summary>
    ''' Each Monitor menu item's checked state drives its form's visibility. The names compared must
    ''' match the Name values set in the designer. The window is restored to normal first so that
    ''' showing it is not left minimised.
    ''' </summary>
    Private Sub OnCheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim tsMenuItem As ToolStripMenuItem

        tsMenuItem = DirectCast(sender, ToolStripMenuItem)
        Select Case tsMenuItem.Name
            Case "rpmToolStripMenuItem"
                formRPM.WindowState = FormWindowState.Normal
                formRPM.Visible = tsMenuItem.Checked
            Case "angleToolStripMenuItem"
                formAngle.WindowState = FormWindowState.Normal
                formAngle.Visible = tsMenuItem.Checked
            Case "curvesToolStripMenuItem"
                formMonitor.WindowState = FormWindowState.Normal
                formMonitor.Visible = tsMenuItem.Checked
        End Select
    End Sub

    Private Sub OnShowAllClicked(ByVal sender As Object, ByVal e As EventArgs)
        ShowAll()
    End Sub

    ''' <summary>
    ''' Setting Checked raises CheckedChanged, so OnCheckedChanged makes each form visible before it
    ''' is brought to the front.
    ''' </summary>
    Private Sub ShowAll()
        curvesToolStripMenuItem.Checked = True
        formMonitor.WindowState = FormWindowState.Normal
        formMonitor.BringToFront()
        rpmToolStripMenuItem.Checked = True
        formRPM.WindowState = FormWindowState.Normal
        formRPM.BringToFront()
        angleToolStripMenuItem.Checked = True
        formAngle.WindowState = FormWindowState.Normal
        formAngle.BringToFront()
    End Sub

    Private Sub OnHideAllClicked(ByVal sender As Object, ByVal e As EventArgs)
        rpmToolStripMenuItem.Checked = False
        angleToolStripMenuItem.Checked = False
        curvesToolStripMenuItem.Checked = False
    End Sub

    ''' <summary>
    ''' A user's closing of a gauge or monitor window is cancelled and turned into unchecking its
    ''' menu item. That hides the form through OnCheckedChanged, so each form object lives as long as
    ''' this one; a close for the program's exit or a shutdown goes through. The names compared are
    ''' the sub-forms' Name values.
    ''' </summary>
    Private Sub OnSubFormClose(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        Dim form As Form = DirectCast(sender, Form)

        If e.CloseReason = CloseReason.UserClosing Then e.Cancel = True
        Select Case form.Name
            Case "FormMonitor"
                curvesToolStripMenuItem.Checked = False
            Case "FormAngle"
                angleToolStripMenuItem.Checked = False
            Case "FormRPM"
                rpmToolStripMenuItem.Checked = False
        End Select
    End Sub

    Private Sub OnExitClick(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub

    Private Sub OnTileAllClick(ByVal sender As Object, ByVal e As EventArgs)
        formRPM.ResetLocation()
        formAngle.ResetLocation()
        formMonitor.ResetLocation()
        ShowAll()
    End Sub

    Private Sub OnCascadeClick(ByVal sender As Object, ByVal e As EventArgs)
        ' Staggers the windows by 30 pixels each from the top-left corner of the working area,
        ' then shows them all.
        formMonitor.Top = SystemInformation.WorkingArea.Top + 30
        formMonitor.Left = SystemInformation.WorkingArea.Left + 30
        formRPM.Top = SystemInformation.WorkingArea.Top + 60
        formRPM.Left = SystemInformation.WorkingArea.Left + 60
        formAngle.Top = SystemInformation.WorkingArea.Top + 90
        formAngle.Left = SystemInformation.WorkingArea.Left + 90
        ShowAll()
    End Sub

    Private Sub OnTimerClearStatusLabelTick(ByVal sender As Object, ByVal e As EventArgs)
        ' Stop the timer since will only clear the status label once
        tmrClearStatusLable.Stop()
        logToolStripStatusLabel.ForeColor = Me.ForeColor
        logToolStripStatusLabel.Text = ""
    End Sub

    Private Sub OnStatusLabelTextChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Start timer to clear status label
        tmrClearStatusLable.Start()
    End Sub
    End Class
