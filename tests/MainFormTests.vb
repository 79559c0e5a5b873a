Imports System.ComponentModel
Imports ZedGraph

''' <summary>
''' What the main window does without a controller: start, table, curve, files, monitor
''' windows, status messages and exit.
''' </summary>
Public Class MainFormTests
    ''' <summary>
    ''' A two-row table, 2000/30000/10 and 6000/10000/30, in which each Laptime equals 60000000 \
    ''' RPM. The tests rely on 2000 and 6000 as its end points and on angle 10 in row 0.
    ''' </summary>
    Private Const tableXml As String = "<AdvanceTable><Advance><RPM>2000</RPM><Laptime>30000</Laptime><Angle>10</Angle></Advance>" &
        "<Advance><RPM>6000</RPM><Laptime>10000</Laptime><Angle>30</Angle></Advance></AdvanceTable>"

    ''' <summary>
    ''' The points of the "Angle" curve. The tests compare their count and X values with the table
    ''' rows to check that the curve follows the table.
    ''' </summary>
    Private Shared Function CurvePoints(ByVal form As MainForm) As IPointList
        Return Find(Of ZedGraphControl)(form, "zgCurve").GraphPane.CurveList("Angle").Points
    End Function

    ''' <summary>
    ''' Puts the file name on the form's private dialog field and raises that dialog's FileOk
    ''' directly. The form's handler then runs as if a file had been chosen, without a dialog being
    ''' shown.
    ''' </summary>
    Private Shared Sub RaiseFileOk(ByVal form As MainForm, ByVal dialog As String, ByVal fileName As String)
        Dim fileDialog As FileDialog = DirectCast(Member(form, dialog), FileDialog)
        fileDialog.FileName = fileName
        CallPrivate(fileDialog, GetType(FileDialog), "OnFileOk", New CancelEventArgs())
    End Sub

    ''' <summary>
    ''' The file is written before OpenMain makes the folder the working directory, so the window
    ''' loads these two rows at start. Pass a folder to keep its path for later files.
    ''' </summary>
    Private Shared Function OpenWithTable(Optional ByVal folder As String = Nothing) As MainForm
        If folder Is Nothing Then folder = NewFolder()
        IO.File.WriteAllText(IO.Path.Combine(folder, "advanceTable.xml"), tableXml)
        Return OpenMain(folder)
    End Function

    <Fact>
    Sub StartOpensMenusTableAndSavedBounds()
        ' Set before the window is created, because the window reads them when it starts; the size
        ' must come back unchanged.
        IgnitionControl.Properties.Settings.Default.Size = New Size(720, 520)
        IgnitionControl.Properties.Settings.Default.Location = New Point(30, 40)
        Dim form As MainForm = OpenWithTable()
        Try
            ' The "&" is stripped because menu texts carry mnemonic markers.
            Assert.Equal({"File", "Curve", "Monitor", "Help"},
                form.MainMenuStrip.Items.Cast(Of ToolStripItem)().Select(Function(i) i.Text.Replace("&", "")).ToArray())
            Assert.Equal(2, Table(form).Rows.Count)
            Assert.Equal(2, CurvePoints(form).Count)
            Assert.Equal("Table loaded", StatusLabel(form, "logToolStripStatusLabel").Text)
            Assert.Equal(New Size(720, 520), form.Size)
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Sub GridInsertSetsLaptimeDeleteRemovesAndCurveFollows()
        Dim form As MainForm = OpenWithTable()
        Try
            Dim grid As DataGridView = Find(Of DataGridView)(form, "dgAdvanceTable")
            ' Insert leaves the new row's RPM cell in edit. Entering 4000 gives Laptime 60000000 \
            ' 4000 = 15000, and the curve's X values become 2000, 4000, 6000.
            grid.ContextMenuStrip.Items("insertToolStripMenuItem").PerformClick()
            grid.EditingControl.Text = "4000"
            grid.NotifyCurrentCellDirty(True)
            Assert.True(grid.EndEdit())
            grid.CurrentRow.Cells(2).Value = 20
            ' Moving the current cell to another row commits the inserted row to the table before
            ' the checks.
            grid.CurrentCell = grid.Rows(0).Cells(0)
            Pump(100)
            Assert.Equal(Table(form).Rows.Count, grid.Rows.Count)
            Assert.Equal(15000, CInt(Table(form).Select("RPM=4000")(0)("Laptime")))
            Assert.Equal({2000.0, 4000.0, 6000.0}, Enumerable.Range(0, 3).Select(Function(i) CurvePoints(form)(i).X).ToArray())

            ' An RPM entry that moves its row down sets that row's Laptime, and the grid follows.
            grid.CurrentCell = grid.Rows(0).Cells(0)
            ' Changing 2000 to 5000 gives Laptime 60000000 \ 5000 = 12000. The row moves below
            ' 4000, so the grid reads 4000, 5000, 6000.
            grid.BeginEdit(False)
            grid.EditingControl.Text = "5000"
            grid.NotifyCurrentCellDirty(True)
            Assert.True(grid.EndEdit())
            Pump(100)
            Assert.Equal(12000, CInt(Table(form).Select("RPM=5000")(0)("Laptime")))
            Assert.Equal({4000, 5000, 6000}, grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CInt(r.Cells(0).Value)).ToArray())

            grid.ClearSelection()
            ' Row 0, now the 4000 row, is deleted, leaving two rows and two curve points.
            grid.Rows(0).Selected = True
            grid.ContextMenuStrip.Items("deleteToolStripMenuItem").PerformClick()
            Assert.Equal(2, Table(form).Rows.Count)
            Assert.Equal(2, CurvePoints(form).Count)
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Sub CurveDragAndContextMenuChangeTheTable()
        Dim form As MainForm = OpenWithTable()
        Try
            Dim graph As ZedGraphControl = Find(Of ZedGraphControl)(form, "zgCurve")
            Dim pane As GraphPane = graph.GraphPane
            Pump(100)
            ' GeneralTransform maps an (RPM, angle) value to a pixel in the graph. Pixel rounding
            ' can shift the inserted RPM, so the row is found by a range, and its Laptime is
            ' checked against 60000000 \ its own RPM.
            Dim spot As PointF = pane.GeneralTransform(4000, 25, CoordType.AxisXYScale)
            RightClick(graph, Point.Round(spot))
            ClickMenuItem(graph.ContextMenuStrip, "Insert point here")
            Pump(100)
            Assert.Equal(3, Table(form).Rows.Count)
            Dim added As DataRow = Table(form).Select("RPM>2000 AND RPM<6000")(0)
            Assert.Equal(60000000 \ CInt(added("RPM")), CInt(added("Laptime")))

            ' A right-click on the added point's exact pixel lets "Remove this point" act on that
            ' point.
            Dim existing As PointF = pane.GeneralTransform(CInt(added("RPM")), CInt(added("Angle")), CoordType.AxisXYScale)
            RightClick(graph, Point.Round(existing))
            ClickMenuItem(graph.ContextMenuStrip, "Remove this point")
            Assert.Equal(2, Table(form).Rows.Count)

            Pump(100)
            ' The designer asks for Alt with the left button, which a test cannot hold; without Alt
            ' the left button would zoom.
            graph.EditModifierKeys = Keys.None
            graph.ZoomButtons = MouseButtons.None
            ' The drag goes through the control's protected mouse handlers, from the 6000/30 point
            ' to 5000/20. Rounding allows ±100 RPM and ±1 degree, and "RPM>3000" picks the moved
            ' row because the only other row is 2000.
            Dim from As PointF = pane.GeneralTransform(6000, 30, CoordType.AxisXYScale)
            Dim target As PointF = pane.GeneralTransform(5000, 20, CoordType.AxisXYScale)
            CallPrivate(graph, GetType(Control), "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, CInt(from.X), CInt(from.Y), 0))
            CallPrivate(graph, GetType(Control), "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, CInt(target.X), CInt(target.Y), 0))
            CallPrivate(graph, GetType(Control), "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, CInt(target.X), CInt(target.Y), 0))
            Dim moved As DataRow = Table(form).Select("RPM>3000")(0)
            Assert.InRange(CInt(moved("RPM")), 4900, 5100)
            Assert.Equal(60000000 \ CInt(moved("RPM")), CInt(moved("Laptime")))
            Assert.InRange(CInt(moved("Angle")), 19, 21)
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Sub GridRefusesNonPositiveValuesAndFullTable()
        Dim form As MainForm = OpenWithTable()
        Try
            Dim grid As DataGridView = Find(Of DataGridView)(form, "dgAdvanceTable")
            ' EndEdit refuses each text; CancelEdit then restores the cell, so row 0 keeps angle
            ' 10.
            For Each text As String In {"abc", "0", "-5"}
                grid.CurrentCell = grid.Rows(0).Cells(2)
                grid.BeginEdit(False)
                grid.EditingControl.Text = text
                grid.NotifyCurrentCellDirty(True)
                Assert.False(grid.EndEdit())
                grid.CancelEdit()
            Next
            Assert.Equal(10, CInt(Table(form).Rows(0)("Angle")))

            ' In an inserted row, Enter on a refused value keeps the row in edit and out of the table.
            Dim pressKey As Action(Of Keys) = Sub(key) grid.EditingControl.PreProcessMessage(Message.Create(grid.EditingControl.Handle, &H100, New IntPtr(key), IntPtr.Zero))
            grid.ContextMenuStrip.Items("insertToolStripMenuItem").PerformClick()
            grid.EditingControl.Text = "abc"
            ' Enter on "abc" stays in edit. Tab accepts 5000, the angle 0 is refused while the
            ' table still has two rows, and 20 is accepted. Moving to row 0 then commits the row,
            ' giving the order 2000, 5000, 6000.
            pressKey(Keys.Enter)
            Assert.True(grid.IsCurrentCellInEditMode)
            grid.EditingControl.Text = "5000"
            pressKey(Keys.Tab)
            grid.CurrentCell = grid.CurrentRow.Cells(2)
            grid.BeginEdit(False)
            grid.EditingControl.Text = "0"
            pressKey(Keys.Enter)
            Assert.True(grid.IsCurrentCellInEditMode)
            Assert.Equal(2, Table(form).Rows.Count)
            grid.EditingControl.Text = "20"
            pressKey(Keys.Enter)
            grid.CurrentCell = grid.Rows(0).Cells(0)
            Pump(100)
            Assert.Equal({2000, 5000, 6000}, grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CInt(r.Cells(0).Value)).ToArray())
            Assert.Equal(20, CInt(Table(form).Select("RPM=5000")(0)("Angle")))

            ' The 29 rows with RPM 10100 to 12900 bring three rows up to 32. For example, rpm = 1
            ' gives 10100 and Laptime 60000000 \ 10100 = 5940. The next Add throws, and the count
            ' stays at 32.
            For rpm As Integer = 1 To 29
                Table(form).Rows.Add(10000 + rpm * 100, 60000000 \ (10000 + rpm * 100), rpm)
            Next
            Assert.ThrowsAny(Of Exception)(Sub() Table(form).Rows.Add(9999, 6000, 9))
            Assert.Equal(32, Table(form).Rows.Count)
            Assert.Equal("Table full", StatusLabel(form, "logToolStripStatusLabel").Text)
            Assert.Equal(Color.Red, StatusLabel(form, "logToolStripStatusLabel").ForeColor)
            ' The rows of a full table can still be edited.
            Table(form).Rows(0)("Angle") = 12

            ' A refused inserted row is dropped by Escape, and the grid can move on.
            grid.ContextMenuStrip.Items("insertToolStripMenuItem").PerformClick()
            grid.EditingControl.Text = "5000"
            grid.NotifyCurrentCellDirty(True)
            Assert.True(grid.EndEdit())
            Assert.ThrowsAny(Of Exception)(Sub() grid.CurrentCell = grid.Rows(0).Cells(0))
            grid.PreProcessMessage(Message.Create(grid.Handle, &H100, New IntPtr(Keys.Escape), IntPtr.Zero))
            Pump(100)
            Assert.Equal(32, grid.Rows.Count)
            grid.CurrentCell = grid.Rows(0).Cells(0)
            Assert.Equal(0, grid.CurrentRow.Index)
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Sub CurveMenuSavesClearsAndLoadsTable()
        Dim folder As String = NewFolder()
        Dim form As MainForm = OpenWithTable(folder)
        Try
            Dim file As String = IO.Path.Combine(folder, "saved.xml")
            ' Saving through sfDialogTable writes the file. Clear then empties both the table and
            ' the curve.
            RaiseFileOk(form, "sfDialogTable", file)
            Assert.True(IO.File.Exists(file))
            Assert.Equal("Table saved", StatusLabel(form, "logToolStripStatusLabel").Text)

            MenuItem(form, "Curve", "Clear").PerformClick()
            Assert.Equal(0, Table(form).Rows.Count)
            Assert.Equal(0, CurvePoints(form).Count)

            ' The 1500 row added before loading is gone afterwards, so loading replaces the table
            ' rather than adding to it.
            Table(form).Rows.Add(1500, 40000, 3)
            RaiseFileOk(form, "ofDialogTable", file)
            Assert.Equal({2000, 6000}, Table(form).Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("RPM"))).OrderBy(Function(r) r).ToArray())
            Assert.Equal(2, CurvePoints(form).Count)

            ' A file over the 32-row limit loads its first 32 rows and says that the table is full.
            IO.File.WriteAllText(file, "<AdvanceTable>" & String.Concat(Enumerable.Range(0, 33).Select(Function(i) _
                "<Advance><RPM>" & (1000 + i * 300) & "</RPM><Laptime>" & (60000000 \ (1000 + i * 300)) & "</Laptime><Angle>10</Angle></Advance>")) & "</AdvanceTable>")
            ' The file holds 33 rows, RPM 1000 to 10600 in steps of 300, each with Laptime
            ' 60000000 \ RPM. Only 32 of them appear in the table and on the curve.
            RaiseFileOk(form, "ofDialogTable", file)
            Assert.Equal(32, Table(form).Rows.Count)
            Assert.Equal(32, CurvePoints(form).Count)
            Assert.Equal("Table full", StatusLabel(form, "logToolStripStatusLabel").Text)
            Assert.Equal(Color.Red, StatusLabel(form, "logToolStripStatusLabel").ForeColor)
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Sub StatusMessageClearsAfterTwoSeconds()
        Dim form As MainForm = OpenMain()
        Try
            Dim label As ToolStripItem = StatusLabel(form, "logToolStripStatusLabel")
            ' The start-up message must clear first, so that the timing of the next message starts
            ' from a blank label. "Table cleared" is still shown after one second and must be gone
            ' within three more.
            Assert.True(WaitFor(Function() label.Text = "", 3))
            MenuItem(form, "Curve", "Clear").PerformClick()
            Pump(1000)
            Assert.Equal("Table cleared", label.Text)
            Assert.True(WaitFor(Function() label.Text = "", 3))
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Sub MonitorMenuShowsHidesAndKeepsBounds()
        ' Emptied first, so finding the window's real size after the close shows that closing
        ' wrote it.
        IgnitionControl.Properties.Settings.Default.SizeRPM = Size.Empty
        Dim form As MainForm = OpenMain()
        Try
            MenuItem(form, "Monitor", "Show all").PerformClick()
            Pump(300)
            Assert.True(form.formRPM.Visible AndAlso form.formAngle.Visible AndAlso form.formMonitor.Visible)

            ' A user close only hides the window: it stays undisposed, its menu item is unchecked
            ' and its size is saved. A close for the program's exit is not cancelled.
            form.formRPM.Close()
            Pump(100)
            Assert.False(form.formRPM.Visible)
            Assert.False(MenuItem(form, "Monitor", "RPM").Checked)
            Assert.False(form.formRPM.IsDisposed)
            Assert.Equal(form.formRPM.Size, IgnitionControl.Properties.Settings.Default.SizeRPM)
            ' A close for the program's exit is not refused.
            Dim exiting As New FormClosingEventArgs(CloseReason.ApplicationExitCall, False)
            CallPrivate(form.formRPM, GetType(Form), "OnFormClosing", exiting)
            Assert.False(exiting.Cancel)

            ' Cascade shows the window again and places it 60 pixels from the left edge of the
            ' working area.
            MenuItem(form, "Monitor", "Cascade").PerformClick()
            Pump(100)
            Assert.True(form.formRPM.Visible)
            Assert.Equal(SystemInformation.WorkingArea.Left + 60, form.formRPM.Left)

            ' Assigning a pair to GraphData adds one point; Reset from the context menu then
            ' empties the curve.
            form.formMonitor.GraphData = New Integer() {3000, 20}
            Dim graph As ZedGraphControl = Find(Of ZedGraphControl)(form.formMonitor, "zgRPM")
            Assert.Equal(1, graph.GraphPane.CurveList(0).Points.Count)
            RightClick(graph, New Point(40, 40))
            ClickMenuItem(graph.ContextMenuStrip, "Reset")
            Assert.Equal(0, graph.GraphPane.CurveList(0).Points.Count)

            MenuItem(form, "Monitor", "Hide all").PerformClick()
            Pump(100)
            Assert.False(form.formRPM.Visible OrElse form.formAngle.Visible OrElse form.formMonitor.Visible)
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Sub ExitStopsClosesAndSavesForNextStart()
        Dim form As MainForm = OpenMain()
        ' Exit must stop the logger worker and close the port. Reload reads the settings back from
        ' storage, proving Exit saved the size and port, and a new window then opens at 800 x 540.
        form.Size = New Size(800, 540)
        MenuItem(form, "File", "Exit").PerformClick()
        Pump(200)
        Assert.True(form.IsDisposed OrElse Not form.Visible)
        Assert.False(DirectCast(Member(form, "threadLogger"), BackgroundWorker).IsBusy)
        Assert.False(form.userPort.SelectedPort.IsOpen)

        IgnitionControl.Properties.Settings.Default.Reload()
        Assert.Equal(New Size(800, 540), IgnitionControl.Properties.Settings.Default.Size)
        Assert.Equal(form.userPort.SelectedPort.PortName, IgnitionControl.Properties.Settings.Default.ComPort)
        Dim again As MainForm = OpenMain()
        Try
            Assert.Equal(New Size(800, 540), again.Size)
        Finally
            again.Close()
        End Try
    End Sub
End Class
