Imports System.Windows.Forms
Imports ZedGraph
Imports System.Drawing
''' <summary>
''' Class <c>FormMonitor</c> displays RPM and Angle rolling Graphs
''' </summary>
Partial Public Class FormMonitor
    Inherits Form
    Private myOwner As Form

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="owner">Parent window</param>
    Public Sub New(ByVal owner As Form)
        InitializeComponent()
        Me.myOwner = owner
    End Sub

    ''' <summary>
    ''' Graph data is passed into graphs here
    ''' </summary>
    ''' <value>RPM and Angle</value>
    Public WriteOnly Property GraphData() As Integer()
        Set(ByVal value As Integer())
            ' value(0) is plotted as RPM and value(1) as Angle, so the array needs at least two
            ' elements. The Integers widen to Double when UpdateMonitorGraph is called.
            UpdateMonitorGraph(Me.zgRPM, value(0), value(1))
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Form loaded event sets location and initializes the graph
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub OnFormLoad(ByVal sender As Object, ByVal e As EventArgs)
        Me.ResetLocation()
        ' The range 0 to 10000 only seeds both Y axes. MaxAuto stays on in InitMonitorGraph, so
        ' the top of each axis is recomputed from the data on every update.
        Me.InitMonitorGraph(Me.zgRPM, 0, 10000)
    End Sub

    ''' <summary>
    ''' Gets current size and location from settings
    ''' </summary>
    Public Sub ResetLocation()
        ' An empty saved size means no bounds have been stored yet, so a fixed offset from the
        ' working area is used. The default corners of the three windows are (5,5) for RPM,
        ' (325,5) for Angle and (5,350) for this graph.
        If Properties.Settings.Default.SizeCurves.IsEmpty Then
            Me.Top = SystemInformation.WorkingArea.Top + 350
            Me.Left = SystemInformation.WorkingArea.Left + 5
        Else
            Me.Size = Properties.Settings.Default.SizeCurves
            Me.Location = Properties.Settings.Default.LocationCurves
        End If
    End Sub

    ''' <summary>
    ''' Traps closing event to avoid actually closing the window
    ''' Window size and location are saved
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub OnClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        ' Cancelling a user's close keeps the form object and its curve buffers alive, so GraphData
        ' can keep feeding it; a close for the program's exit or a shutdown goes through. The bounds
        ' are only copied into the settings object here.
        If e.CloseReason = CloseReason.UserClosing Then e.Cancel = True
        ' When the window is maximized or minimized, Location and Size describe that state (a
        ' minimized window sits near -32000,-32000). RestoreBounds is stored instead, so the
        ' window reopens at its normal size and place.
        If Me.WindowState = FormWindowState.Normal Then
            Properties.Settings.Default.LocationCurves = Me.Location
            Properties.Settings.Default.SizeCurves = Me.Size
        Else
            Properties.Settings.Default.LocationCurves = Me.RestoreBounds.Location
            Properties.Settings.Default.SizeCurves = Me.RestoreBounds.Size
        End If
    End Sub


    ''' <summary>
    ''' Displays a reset menu item on right click context menu
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="menuStrip"></param>
    ''' <param name="mousePt"></param>
    ''' <param name="objState"></param>
    Private Sub OnRightMouseMenu(ByVal sender As ZedGraphControl, ByVal menuStrip As ContextMenuStrip, ByVal mousePt As Point, ByVal objState As ZedGraphControl.ContextMenuObjectState)
        ' Add a Reset menu item

        Dim resetZoomItem As New ToolStripMenuItem(Common.localize("strReset"))
        ' ZedGraph raises ContextMenuBuilder each time the menu opens, with a freshly built strip.
        ' Adding a new item and handler here therefore does not pile up duplicate entries.
        AddHandler resetZoomItem.Click, AddressOf OnResetClick
        menuStrip.Items.Add(resetZoomItem)
    End Sub

    ''' <summary>
    ''' Clears the graph curves
    ''' </summary>
    ''' <param name="sender">return sender</param>
    ''' <param name="e">return e</param>
    Private Sub OnResetClick(ByVal sender As Object, ByVal e As EventArgs)
        ' The graph is reached from the clicked item through its owning strip's SourceControl
        ' rather than through zgRPM. The handler therefore acts on whichever ZedGraphControl
        ' opened the menu.
        Dim toolStripItem = TryCast(sender, ToolStripMenuItem)
        Dim menuStrip = TryCast(toolStripItem.Owner, ContextMenuStrip)
        Dim zgc = TryCast(menuStrip.SourceControl, ZedGraphControl)

        Dim pane As GraphPane = zgc.GraphPane
        ' Indices 0 and 1 are the RPM and Angle curves, in the order InitMonitorGraph adds them.
        ' Clearing empties their rolling buffers, and plotting resumes from the next update.
        If pane IsNot Nothing Then
            'reset first 2 curves to empty
            pane.CurveList(0).Clear()
            pane.CurveList(1).Clear()
            'redraw
            zgc.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Monitor graph initialization
    ''' </summary>
    ''' <param name="zgc">Control to be initialized</param>
    ''' <param name="scaleMin">Minimum value of the RPM scale</param>
    ''' <param name="scaleMax">Maximum value of the RPM scale</param>
    Private Sub InitMonitorGraph(ByVal zgc As ZedGraphControl, ByVal scaleMin As Integer, ByVal scaleMax As Integer)
        Dim myPane As GraphPane = zgc.GraphPane

        zgc.BorderStyle = BorderStyle.None

        myPane.IsFontsScaled = False
        myPane.Legend.IsVisible = True
        myPane.Legend.Position = LegendPos.TopCenter
        myPane.Legend.Border.IsVisible = False
        myPane.Legend.FontSpec.Size = 14.0F
        myPane.Legend.FontSpec.IsBold = True
        myPane.Title.IsVisible = False
        myPane.Border.IsVisible = False

        ' The outer pane takes the form's colour so it blends in, while the plot area uses the
        ' control's own BackColor set in the designer.
        myPane.Fill = New Fill(zgc.Parent.BackColor)
        myPane.Chart.Border.IsVisible = True
        myPane.Chart.Fill = New Fill(zgc.BackColor)

        ' X axis
        myPane.XAxis.Type = AxisType.Date
        ' The X axis holds dates, and zero grace lets the line reach both edges.
        ' UpdateMonitorGraph later pins Min and Max to a 60 second window ending at the latest
        ' point.
        myPane.XAxis.Scale.MagAuto = False
        myPane.XAxis.IsVisible = False
        myPane.XAxis.MinorGrid.IsVisible = False
        myPane.XAxis.Title.IsVisible = False
        myPane.XAxis.Scale.MinGrace = 0
        myPane.XAxis.Scale.MaxGrace = 0
        myPane.XAxis.Scale.MinAuto = True
        myPane.XAxis.Scale.MaxAuto = True
        myPane.XAxis.MajorTic.IsOpposite = False
        myPane.XAxis.MinorTic.IsOpposite = False

        ' Y axis
        myPane.YAxis.Title.IsVisible = True
        myPane.YAxis.Title.Text = Common.localize("strRPM")
        myPane.YAxis.Scale.MagAuto = False
        myPane.YAxis.Scale.Min = scaleMin
        myPane.YAxis.Scale.Max = scaleMax
        ' The same scaleMin and scaleMax seed both Y axes. With MaxAuto on, AxisChange moves the
        ' top to fit the data plus the MaxGrace margin.
        myPane.YAxis.Scale.MaxAuto = True
        myPane.YAxis.Scale.MinGrace = 0.25
        myPane.YAxis.Scale.MaxGrace = 0.3
        ' Scales and axes start hidden so an empty graph shows no numbers. UpdateMonitorGraph
        ' makes them visible when the first point arrives.
        myPane.YAxis.Scale.IsVisible = False
        myPane.YAxis.IsVisible = False
        ' At least 60 pixels are reserved for each Y axis, so the plot width does not jump as
        ' label widths change.
        myPane.YAxis.MinSpace = 60
        myPane.YAxis.MajorTic.IsOpposite = False
        myPane.YAxis.MinorTic.IsOpposite = False

        ' Y2 axis
        myPane.Y2Axis.Title.IsVisible = True
        myPane.Y2Axis.Title.Text = Common.localize("strAngle")
        myPane.Y2Axis.Scale.MagAuto = False
        myPane.Y2Axis.Scale.Min = scaleMin
        myPane.Y2Axis.Scale.Max = scaleMax
        myPane.Y2Axis.Scale.MaxAuto = True
        myPane.Y2Axis.Scale.MinGrace = 0.25
        myPane.Y2Axis.Scale.MaxGrace = 0.3
        myPane.Y2Axis.Scale.IsVisible = False
        myPane.Y2Axis.IsVisible = False
        myPane.Y2Axis.MinSpace = 60
        myPane.Y2Axis.MajorTic.IsOpposite = False
        myPane.Y2Axis.MinorTic.IsOpposite = False

        Dim rpmCurve As LineItem
        Dim angleCurve As LineItem

        ' Each curve keeps at most 600 points and drops the oldest when full. At ten updates per
        ' second that is exactly the 60 second window; faster updates lose points before they
        ' reach the left edge.
        Dim rpmPoints As New RollingPointPairList(600)
        Dim anglePoints As RollingPointPairList

        ' Generate a dark blue RPM curve
        Dim myCurveName As String = Common.localize("strRPM")
        ' A missing translation falls back to a fixed name so the legend entry has text.
        If myCurveName Is Nothing Then
            myCurveName = "RPM"
        End If
        ' The order of AddCurve calls sets the CurveList index: RPM is index 0 and Angle is index
        ' 1. UpdateMonitorGraph and OnResetClick both depend on these indices.
        rpmCurve = myPane.AddCurve(myCurveName, rpmPoints, Color.DarkBlue, SymbolType.None)
        rpmCurve.Symbol.Fill = New Fill(Color.White)

        rpmCurve.Line.Width = 2.0F

        anglePoints = New RollingPointPairList(600)

        ' Generate a dark red Angle curve on the Y2 axis
        Dim myCurveName2 As String = Common.localize("strAngle")
        If myCurveName2 Is Nothing Then
            myCurveName2 = "Angle"
        End If
        angleCurve = myPane.AddCurve(myCurveName2, anglePoints, Color.DarkRed, SymbolType.None)
        angleCurve.Symbol.Fill = New Fill(Color.White)
        angleCurve.Line.Width = 2.0F
        ' Plotting against Y2 gives the angle its own scale, so values in degrees stay readable
        ' beside RPM values in the thousands.
        angleCurve.IsY2Axis = True

        ' Show the plot
        zgc.Invalidate()

    End Sub

    ''' <summary>
    ''' RPM and Angle data are placed into list in Rolling points mode
    ''' </summary>
    ''' <param name="zgc">Control to be updated</param>
    ''' <param name="value1">RPM value</param>
    ''' <param name="value2">Angle value</param>
    Private Sub UpdateMonitorGraph(ByVal zgc As ZedGraphControl, ByVal value1 As Double, ByVal value2 As Double)
        Dim myPane As GraphPane = zgc.GraphPane

        If myPane IsNot Nothing Then
            ' One timestamp serves both points and both X limits, so the two curves stay aligned
            ' in time.
            Dim timeNow As DateTime = DateTime.Now
            Dim x As New XDate(timeNow)

            ' Keep the X scale at a rolling 60 second interval
            myPane.XAxis.Scale.Max = x
            ' XDate stores a date as a count of days, so the 60 second span is 60/86400, about
            ' 0.000694 on the axis.
            myPane.XAxis.Scale.Min = New XDate(timeNow.AddSeconds(-60))

            ' TryCast yields Nothing if the curve is not a LineItem, and that curve is then
            ' skipped for this update.
            Dim rpmCurve As LineItem = TryCast(myPane.CurveList(0), LineItem)

            If rpmCurve IsNot Nothing Then
                Dim rpmPoints = TryCast(rpmCurve.Points, RollingPointPairList)
                rpmPoints.Add(CType(x, Double), value1)
            End If

            Dim angleCurve As LineItem = TryCast(myPane.CurveList(1), LineItem)

            If angleCurve IsNot Nothing Then
                Dim anglePoints = TryCast(angleCurve.Points, RollingPointPairList)
                anglePoints.Add(CType(x, Double), value2)
            End If
            ' The axes are switched on here rather than in InitMonitorGraph, so they appear only
            ' once there is data.
            myPane.YAxis.IsVisible = True
            myPane.YAxis.Scale.IsVisible = True
            myPane.Y2Axis.IsVisible = True
            myPane.Y2Axis.Scale.IsVisible = True
            myPane.XAxis.Type = AxisType.Date
            ' AxisChange recomputes the auto-scaled Y maxima from the new points before the
            ' repaint.
            zgc.AxisChange()
            ' Show the plot
            zgc.Invalidate()
        End If

    End Sub

End Class
