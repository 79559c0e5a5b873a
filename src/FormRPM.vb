Imports System.Windows.Forms

Partial Public Class FormRPM
    Inherits Form
    Private myOwner As Form


    Public Sub New(ByVal owner As Form)
        InitializeComponent()
        Me.myOwner = owner
    End Sub

    ''' <summary>
    ''' Get or set the controlled speed value
    ''' </summary>
    ''' <value>Speed value to be displayed</value>
    Public Property Speed() As Integer
        Get
            Return speedControl.Speed
        End Get
        Set(ByVal value As Integer)
            ' The speed lives only in the dial; the form forwards it and repaints.
            speedControl.Speed = value
            Me.Invalidate()
        End Set
    End Property


    Private Sub OnFormLoad(ByVal sender As Object, ByVal e As EventArgs)
        Me.ResetLocation()
        ' Localized texts replace the designer caption "TOEREN" and the label once the form loads.
        speedControl.Caption = Common.localize("strRPM")
        speedControl.Label = Common.localize("strRPMLabel")
    End Sub

    ''' <summary>
    ''' Traps closing event to avoid actually closing the window
    ''' Window size and location are saved
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e">System.Windows.Forms.FormClosingEventArgs</param>
    Private Sub OnClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        ' Cancelling a user's close keeps the dial alive; a close for the program's exit or a
        ' shutdown goes through. RestoreBounds is stored under the RPM settings when the window is
        ' maximized or minimized, so it reopens at its normal bounds.
        If e.CloseReason = CloseReason.UserClosing Then e.Cancel = True
        If Me.WindowState = FormWindowState.Normal Then
            Properties.Settings.Default.LocationRPM = Me.Location
            Properties.Settings.Default.SizeRPM = Me.Size
        Else
            Properties.Settings.Default.LocationRPM = Me.RestoreBounds.Location
            Properties.Settings.Default.SizeRPM = Me.RestoreBounds.Size
        End If
    End Sub

    ''' <summary>
    ''' Gets current size and location from settings
    ''' </summary>
    Public Sub ResetLocation()
        ' With no saved size, the window sits 5 pixels in from the top left corner of the working
        ' area.
        If Properties.Settings.Default.SizeRPM.IsEmpty Then
            Me.Top = SystemInformation.WorkingArea.Top + 5
            Me.Left = SystemInformation.WorkingArea.Left + 5
        Else
            Me.Size = Properties.Settings.Default.SizeRPM
            Me.Location = Properties.Settings.Default.LocationRPM
        End If
    End Sub

    ''' <summary>
    ''' Automatically adjusts the size of the dial
    ''' </summary>
    ''' <param name="sender">Event sender</param>
    ''' <param name="e">Event data</param>
    Private Sub OnSizeChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' The dial's 290 by 290 minimum caps this sizing from below. In a smaller window the
        ' centering offset goes negative and the dial is clipped evenly on each side.
        speedControl.Size = Me.ClientSize
        speedControl.Left = (Me.ClientRectangle.Width - speedControl.Width) \ 2
        speedControl.Top = (Me.ClientRectangle.Height - speedControl.Height) \ 2
    End Sub
End Class
