Imports System.Windows.Forms
Imports System.Drawing

''' <summary>
''' Class <c>FormAngle</c> Owns IgnitionDial to control an analog displayed angle
''' </summary>
Partial Public Class FormAngle
    Inherits Form
    Private myOwner As Form

    Public Sub New(ByVal owner As Form)
        InitializeComponent()
        Me.myOwner = owner
    End Sub

    ''' <summary>
    ''' Get and set angle 
    ''' </summary>
    ''' <value>Angle value</value>
    Public Property Angle() As Integer
        Get
            ' Each property reads and writes the dial directly, so the form keeps no copy of these
            ' values. Every setter also invalidates the form to repaint it.
            Return angleDial.Angle
        End Get
        Set(ByVal value As Integer)
            angleDial.Angle = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Get or set clockwise turning of the crank
    ''' </summary>
    ''' <value>Turning clockwise</value>
    Public Property CrankCW() As Boolean
        Get
            Return angleDial.CrankCW
        End Get
        Set(ByVal value As Boolean)
            angleDial.CrankCW = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Distance between Stationary pickup and sensor point
    ''' </summary>
    ''' <value>Pickup relative angle</value>
    Public Property Pickup() As Integer
        Get
            Return angleDial.Pickup
        End Get
        Set(ByVal value As Integer)
            ' Pickup and EasyStartAngle are passed straight to the dial, and IgnitionDial decides
            ' how they are drawn.
            angleDial.Pickup = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' hold start angle
    ''' </summary>
    ''' <value>the <c>EasyStartAngle</c></value>
    Public Property EasyStartAngle() As Integer
        Get
            Return angleDial.EasyStartAngle
        End Get
        Set(ByVal value As Integer)
            angleDial.EasyStartAngle = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Form loaded event sets graphic elements
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub OnFormLoad(ByVal sender As Object, ByVal e As EventArgs)
        Me.ResetLocation()
        ' The localized texts replace the designer defaults "ANGLE" and "Degrees BTDC" once the
        ' form loads.
        angleDial.Caption = Common.localize("strAngle")
        angleDial.Label = Common.localize("strAngleLabel")
    End Sub

    ''' <summary>
    ''' Traps closing event to avoid actually closing the window
    ''' Window size and location are saved
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub OnClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        ' Cancelling a user's close keeps the dial and its values alive for later updates; a close
        ' for the program's exit or a shutdown goes through. When the window is maximized or
        ' minimized, RestoreBounds is saved so the stored bounds are the normal ones.
        If e.CloseReason = CloseReason.UserClosing Then e.Cancel = True
        If Me.WindowState = FormWindowState.Normal Then
            Properties.Settings.Default.LocationAngle = Me.Location
            Properties.Settings.Default.SizeAngle = Me.Size
        Else
            Properties.Settings.Default.LocationAngle = Me.RestoreBounds.Location
            Properties.Settings.Default.SizeAngle = Me.RestoreBounds.Size
        End If
    End Sub

    ''' <summary>
    ''' Gets current size and location from settings
    ''' </summary>
    Public Sub ResetLocation()
        ' With no saved size, the window goes 325 pixels right of the working area's left edge,
        ' beside the RPM window's default spot at 5.
        If Properties.Settings.Default.SizeAngle.IsEmpty Then
            Me.Top = SystemInformation.WorkingArea.Top + 5
            Me.Left = SystemInformation.WorkingArea.Left + 325
        Else
            Me.Size = Properties.Settings.Default.SizeAngle
            Me.Location = Properties.Settings.Default.LocationAngle
        End If
    End Sub

    ''' <summary>
    ''' Automatically adjusts the size of the dial
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub OnSizeChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' The dial fills the client area, but its MinimumSize of 290 by 290 wins when the window
        ' is smaller. Centering then gives a negative offset: a 250 pixel wide client yields (250
        ' - 290) \ 2 = -20, so the dial is clipped equally on both sides.
        angleDial.Size = Me.ClientSize
        angleDial.Left = (Me.ClientRectangle.Width - angleDial.Width) \ 2
        angleDial.Top = (Me.ClientRectangle.Height - angleDial.Height) \ 2
    End Sub
End Class
