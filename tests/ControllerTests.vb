''' <summary>
''' What the program does with the stand-in controller over /dev/ttyUSB0: port choice, download,
''' upload, live data and settings.
''' </summary>
Public Class ControllerTests
    Implements IDisposable

    ''' <summary>
    ''' The main window of the running test. Dispose closes it and then stops the controller, so a
    ''' test that closes its own window sets this to Nothing before opening another.
    ''' </summary>
    Private form As MainForm

    ''' <summary>
    ''' Order matters: the controller and its link are up, and ComPort names that link, before
    ''' MainForm is created. Activate then raises Activated, which no window manager would raise
    ''' under the test display.
    ''' </summary>
    Private Function OpenWithController(ByVal run As Boolean) As MainForm
        Controller.Start(run)
        IgnitionControl.Properties.Settings.Default.ComPort = "/dev/ttyUSB0"
        form = OpenMain()
        Activate(form)
        Return form
    End Function

    ''' <summary>
    ''' xUnit calls this after every fact, so every test ends with its window closed and the
    ''' controller stopped, even when the test failed. The controller is stopped only after the
    ''' window has closed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If form IsNot Nothing Then
            ' The settings window outlives the main window; as a window manager would, it is
            ' deactivated so that its polling stops.
            CallPrivate(form.formSettings, GetType(Form), "OnDeactivate", EventArgs.Empty)
            form.Close()
        End If
        Controller.Stop()
    End Sub

    ''' <summary>
    ''' Flattens the table into "RPM/Laptime/Angle" strings sorted by ascending RPM, so the
    ''' assertions do not depend on row order. For example, the row 1000, 60000, 5 becomes
    ''' "1000/60000/5".
    ''' </summary>
    Private Shared Function Rows(ByVal form As MainForm) As String()
        Return Table(form).Select("", "RPM ASC").Select(Function(r) r("RPM").ToString() & "/" & r("Laptime").ToString() & "/" & r("Angle").ToString()).ToArray()
    End Function

    <Fact>
    Sub ChoosingAPortOpensItOrShowsItInRed()
        OpenWithController(False)
        Dim port As ToolStripDropDownButton = DirectCast(StatusLabel(form, "comPortStripDropDownButton"), ToolStripDropDownButton)
        port.DropDownItems.Cast(Of ToolStripItem)().First(Function(i) i.Text = "/dev/ttyUSB0").PerformClick()
        Assert.Equal("/dev/ttyUSB0", port.Text)
        Assert.Equal(Color.Green, port.ForeColor)
        Assert.Equal("19200   N 8 1   Handshake: None", StatusLabel(form, "ToolStripStatusLabel").Text)
        Assert.True(form.userPort.SelectedPort.IsOpen)

        ' With the controller stopped, the same menu click can no longer open the link. The button
        ' then falls back to "Set COM port" in red, where the first click showed the port name in
        ' green.
        Controller.Stop()
        port.DropDownItems.Cast(Of ToolStripItem)().First(Function(i) i.Text = "/dev/ttyUSB0").PerformClick()
        Assert.Equal("Set COM port", port.Text)
        Assert.Equal(Color.Red, port.ForeColor)
    End Sub

    <Fact>
    Sub DownloadAndUploadFollowTheControllerMode()
        OpenWithController(False)
        ' In program mode, both items must become enabled within four seconds. With the engine
        ' running, the second window is given 2.5 seconds of pumping and both items must still be
        ' disabled.
        Assert.True(WaitFor(Function() MenuItem(form, "Curve", "Download").Enabled AndAlso MenuItem(form, "Curve", "Upload").Enabled, 4))
        form.Close()
        form = Nothing
        OpenWithController(True)
        Pump(2500)
        Assert.False(MenuItem(form, "Curve", "Download").Enabled)
        Assert.False(MenuItem(form, "Curve", "Upload").Enabled)
    End Sub

    <Fact>
    Sub DownloadReplacesTheTableAndCurve()
        OpenWithController(False)
        ' This extra row shows that Download replaces the table rather than merging into it: the
        ' result is exactly the controller's four rows, and the curve has four points to match.
        Table(form).Rows.Add(2500, 24000, 7)
        Assert.True(WaitFor(Function() MenuItem(form, "Curve", "Download").Enabled, 4))
        MenuItem(form, "Curve", "Download").PerformClick()
        Assert.True(WaitFor(Function() Table(form).Rows.Count = 4))
        Assert.Equal({"1000/60000/5", "3000/20000/15", "6000/10000/28", "10000/6000/32"}, Rows(form))
        Assert.Equal(4, Find(Of ZedGraph.ZedGraphControl)(form, "zgCurve").GraphPane.CurveList("Angle").Points.Count)
    End Sub

    <Fact>
    Sub UploadSendsTheTableAndSavesIt()
        OpenWithController(False)
        Assert.True(WaitFor(Function() MenuItem(form, "Curve", "Upload").Enabled, 4))
        ' Clear comes first, so only the two rows added here are uploaded. The saved file lands in
        ' the fresh working folder that OpenMain set.
        MenuItem(form, "Curve", "Clear").PerformClick()
        Table(form).Rows.Add(2000, 30000, 10)
        Table(form).Rows.Add(5000, 12000, 25)
        MenuItem(form, "Curve", "Upload").PerformClick()
        Assert.Equal("Table saved", StatusLabel(form, "logToolStripStatusLabel").Text)
        Assert.True(IO.File.Exists("advanceTable.xml"))

        ' Clearing and then downloading reads the rows back from the controller. This proves they
        ' reached the controller and were not only written to the file.
        MenuItem(form, "Curve", "Clear").PerformClick()
        MenuItem(form, "Curve", "Download").PerformClick()
        Assert.True(WaitFor(Function() Table(form).Rows.Count = 2))
        Assert.Equal({"2000/30000/10", "5000/12000/25"}, Rows(form))
    End Sub

    <Fact>
    Sub UploadThatMissesRowsIsAnErrorAndKeepsTheControllerTable()
        OpenWithController(False)
        Assert.True(WaitFor(Function() MenuItem(form, "Curve", "Upload").Enabled, 4))
        MenuItem(form, "Curve", "Clear").PerformClick()
        Table(form).Rows.Add(2000, 30000, 10)
        Table(form).Rows.Add(5000, 12000, 0)
        ' An inserted row may be left with no angle; the rows after it still go out.
        Table(form).Rows.Add(3000, 20000, DBNull.Value)
        ' Only the first row has a positive angle, so the count reads 1 of the 3 rows and turns
        ' red. The Download afterwards brings back the controller's own four rows, unchanged by
        ' the failed upload.
        MenuItem(form, "Curve", "Upload").PerformClick()
        Dim label As ToolStripItem = StatusLabel(form, "logToolStripStatusLabel")
        Assert.Equal("Not all rows were sent. Sent:  1 / 3", label.Text)
        Assert.Equal(Color.Red, label.ForeColor)

        MenuItem(form, "Curve", "Download").PerformClick()
        Assert.True(WaitFor(Function() Table(form).Rows.Count = 4))
    End Sub

    <Fact>
    Sub LiveDataDrivesDialsAndCurves()
        OpenWithController(True)
        MenuItem(form, "Monitor", "Show all").PerformClick()
        Dim graph As ZedGraph.ZedGraphControl = Find(Of ZedGraph.ZedGraphControl)(form.formMonitor, "zgRPM")
        ' With the engine running, the monitor graph must gain at least five points. The dials
        ' must show values within the given ranges, and the speed must change within three
        ' seconds, which shows the values keep updating.
        Assert.True(WaitFor(Function() graph.GraphPane.CurveList(0).Points.Count >= 5, 5))
        Dim speed As Integer = form.formRPM.Speed
        Assert.InRange(speed, 900, 12100)
        Assert.InRange(form.formAngle.Angle, 5, 32)
        Assert.True(WaitFor(Function() form.formRPM.Speed <> speed, 3))
    End Sub

    <Fact>
    Sub SettingsGetAndSetTheControllerValues()
        OpenWithController(False)
        MenuItem(form, "File", "Settings").PerformClick()
        Dim settings As FormSettings = form.formSettings
        ' The settings window needs its own Activated. Its Get buttons must become usable, and the
        ' program-mode warning must hide, within four seconds.
        Activate(settings)
        Dim warning As Label = Find(Of Label)(settings, "lProgramModeWarning")
        Dim getPickup As Button = Find(Of Button)(settings, "button_Pickup_Get")
        Assert.True(WaitFor(Function() getPickup.Enabled AndAlso Not warning.Visible, 4))

        Dim pickup As NumericUpDown = Find(Of NumericUpDown)(settings, "udPickup")
        Assert.Equal(CInt(pickup.Value), Find(Of TrackBar)(settings, "tbPickup").Value)
        ' The local value 12 is overwritten by the 40 that Get fetches from the controller. That
        ' value then reaches the track bar and the angle dial's Pickup.
        pickup.Value = 12
        getPickup.PerformClick()
        Assert.True(WaitFor(Function() pickup.Value = 40))
        Assert.Equal(40, Find(Of TrackBar)(settings, "tbPickup").Value)
        Assert.Equal(40, form.formAngle.Pickup)

        Find(Of TrackBar)(settings, "tbEasyStart").Value = 9
        Find(Of Button)(settings, "button_EasyStart_Set").PerformClick()
        Dim easyStart As NumericUpDown = Find(Of NumericUpDown)(settings, "udEasyStart")
        ' Setting the box to 1 before Get proves that the 9 sent by Set came back from the
        ' controller, and the angle dial's EasyStartAngle follows it.
        easyStart.Value = 1
        Find(Of Button)(settings, "button_EasyStart_Get").PerformClick()
        Assert.True(WaitFor(Function() easyStart.Value = 9))
        Assert.Equal(9, form.formAngle.EasyStartAngle)

        Dim dwell As NumericUpDown = Find(Of NumericUpDown)(settings, "udDwelltime")
        Find(Of Button)(settings, "button_Dwelltime_Get").PerformClick()
        ' In TCI mode the dwell reads 32 * 40 = 1280. Switching to CDI lowers the maximum to 1020,
        ' and Get then gives 4 * 40 = 160.
        Assert.True(WaitFor(Function() dwell.Value = 32 * 40))
        Find(Of RadioButton)(settings, "rbCdiMode").PerformClick()
        Assert.True(WaitFor(Function() dwell.Maximum = 1020))
        Find(Of Button)(settings, "button_Dwelltime_Get").PerformClick()
        Assert.True(WaitFor(Function() dwell.Value = 4 * 40))

        Dim log As RichTextBox = Find(Of RichTextBox)(settings, "rtbTableLog")
        ' Lines(0) ends with the last request sent, so new entries go on top and the earlier
        ' easy-start request sits further down. With cbLogMessages unchecked, a Get adds no line
        ' within 300 ms.
        Assert.EndsWith("Request sent: Dwell time", log.Lines(0))
        Assert.Contains("Request sent: update of easy-start angle", log.Text)
        Find(Of CheckBox)(settings, "cbLogMessages").Checked = False
        Dim lines As Integer = log.Lines.Length
        getPickup.PerformClick()
        Pump(300)
        Assert.Equal(lines, log.Lines.Length)

        ' A controller that comes back in TCI mode, its default, turns the window to TCI.
        Controller.Start(False)
        ' The port is chosen again after the restart. The check waits for the TCI radio button and
        ' the 8160 maximum, against 1020 in CDI mode.
        DirectCast(StatusLabel(form, "comPortStripDropDownButton"), ToolStripDropDownButton).DropDownItems.Cast(Of ToolStripItem)().First(Function(i) i.Text = "/dev/ttyUSB0").PerformClick()
        Assert.True(WaitFor(Function() Find(Of RadioButton)(settings, "rbTciMode").Checked AndAlso dwell.Maximum = 8160, 4))
    End Sub

    <Fact>
    Sub SettingsAreDisabledWhileTheEngineRuns()
        ' With the engine running, after 2.5 seconds the warning must be visible, and both a
        ' single Set button and Get-all must stay disabled.
        OpenWithController(True)
        MenuItem(form, "File", "Settings").PerformClick()
        Activate(form.formSettings)
        Pump(2500)
        Assert.True(Find(Of Label)(form.formSettings, "lProgramModeWarning").Visible)
        Assert.False(Find(Of Button)(form.formSettings, "button_Pickup_Set").Enabled)
        Assert.False(Find(Of Button)(form.formSettings, "bGetAll").Enabled)
    End Sub
End Class
