Imports System.Drawing.Drawing2D
Imports System.Math

''' <summary>
''' Round RPM dial of the RPM window, made like IgnitionDial: 0 to 20000 rpm over three quarters of
''' the circle, from bottom left clockwise to bottom right, with a value box under the needle.
''' </summary>
Partial Public Class SpeedDial

    Public Sub New()
        InitializeComponent()

        ' Setup style
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
    End Sub

#Region " Functions "
    Private Const maxSpeed As Integer = 20000

    ''' <summary>
    ''' Rotation that turns a line drawn along +y (straight down) to point at speed: 45 degrees at 0
    ''' rpm and 315 at maxSpeed. Values past the ends stop at the ends.
    ''' </summary>
    Private Function SpeedToRotation(ByVal speed As Integer) As Single
        Return 45.0F + 270.0F * Min(Max(speed, 0), maxSpeed) / maxSpeed
    End Function

    Private Sub OnPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = SmoothingMode.AntiAlias

        DrawBackground(g)
        DrawLabel(g)
        DrawNumbers(g)
        DrawNeedle(g)
    End Sub

    Private Sub DrawLabel(ByVal g As Graphics)
        g.ResetTransform()

        Dim labelFont As New Font(Me.Font.FontFamily, 8, FontStyle.Bold)
        Dim labelSize As SizeF = g.MeasureString(m_label, labelFont)
        Dim labelX As Single = (Me.Width - labelSize.Width) / 2
        Dim labelY As Single = ((Me.Height - labelSize.Height) / 2) - 10 - labelSize.Height

        g.DrawString(m_label, labelFont, Brushes.DarkGray, labelX, labelY)

        Dim captionFont As New Font(Me.Font.FontFamily, 11, FontStyle.Bold)
        Dim captionSize As SizeF = g.MeasureString(m_caption, captionFont)
        Dim captionX As Single = (Me.Width - captionSize.Width) / 2
        Dim captionY As Single = Me.Height \ 2 + 0.375F * Me.Width - tbSpeed.Height - captionSize.Height - 30

        g.DrawString(m_caption, captionFont, Brushes.DarkGray, captionX + 1, captionY + 1)
        g.DrawString(m_caption, captionFont, Brushes.Black, captionX, captionY)
        labelFont.Dispose()
        captionFont.Dispose()
    End Sub

    Private Sub DrawBackground(ByVal g As Graphics)
        Dim Diameter As Single = 0.75F * Me.Width 'Diameter of the dial

        g.ResetTransform()

        ' The dial is rimmed with DialColor and filled with a light tint of it.
        Dim left As Single = (Me.Width - Diameter) / 2
        Dim top As Single = (Me.Height - Diameter) / 2
        Dim tint As New SolidBrush(Color.FromArgb(24, backgroundColor))
        Dim rim As New Pen(backgroundColor, 3)
        Dim center As New SolidBrush(backgroundColor)
        g.FillEllipse(tint, left, top, Diameter, Diameter)
        g.DrawEllipse(rim, left, top, Diameter, Diameter)

        g.TranslateTransform(Me.Width \ 2, Me.Height \ 2)
        g.FillEllipse(center, -10, -10, 20, 20)
        tint.Dispose()
        rim.Dispose()
        center.Dispose()

        ' One tick every 500 rpm; a big one every 2000 next to its number, a medium one every 1000.
        g.RotateTransform(SpeedToRotation(0))
        For i = 0 To maxSpeed \ 500
            If i Mod 4 = 0 Then
                g.FillRectangle(Brushes.Black, -2, Diameter / 2 - 10, 5, 20)
            ElseIf i Mod 2 = 0 Then
                g.FillRectangle(Brushes.Black, -1, Diameter / 2 - 10, 3, 15)
            Else
                g.FillRectangle(Brushes.DarkGray, 0, Diameter / 2 - 8, 1, 10)
            End If
            g.RotateTransform(270.0F / (maxSpeed \ 500))
        Next
    End Sub

    ''' <summary>
    ''' Writes the thousands, 0 to 20, just outside the dial beside the big ticks.
    ''' </summary>
    Private Sub DrawNumbers(ByVal g As Graphics)
        Dim numberFont As Font = New Font(Me.Font.FontFamily, Max(1, Me.Width \ 35))
        Dim numberRadius As Single = 0.44F * Me.Width
        Dim angle As Double

        g.ResetTransform()
        g.TranslateTransform(Me.Width \ 2, Me.Height \ 2)

        For i As Integer = 0 To maxSpeed Step 2000
            ' A line along +y turned by the rotation points at (-sin, cos).
            angle = SpeedToRotation(i) * PI / 180
            Dim txt As String = Convert.ToString(i \ 1000)
            Dim textSize As SizeF = g.MeasureString(txt, numberFont)
            Dim x As Single = CSng(-numberRadius * Sin(angle) - textSize.Width / 2)
            Dim y As Single = CSng(numberRadius * Cos(angle) - textSize.Height / 2)

            g.DrawString(txt, numberFont, Brushes.DarkGray, x + 1, y + 1)
            g.DrawString(txt, numberFont, Brushes.Black, x, y)
        Next
        numberFont.Dispose()
    End Sub

    Private Sub DrawNeedle(ByVal g As Graphics)
        g.ResetTransform()

        g.TranslateTransform(Me.Width \ 2, Me.Height \ 2)
        g.RotateTransform(SpeedToRotation(m_speed))
        Dim pen As New Pen(Color.Red, 3)
        pen.EndCap = LineCap.NoAnchor
        pen.StartCap = LineCap.RoundAnchor
        g.DrawLine(pen, 0, 0, 0, (Me.Height \ 2) * 0.75F)
        pen.Dispose()
    End Sub
#End Region

#Region " Properties "
    Private backgroundColor As Color = Color.Black
    Private m_speed As Integer
    Private m_caption As String = "RPM"
    Private m_label As String = ""

    Public Property Speed() As Integer
        Get
            Return m_speed
        End Get
        Set(ByVal Value As Integer)
            tbSpeed.Text = Value.ToString
            m_speed = Value
            Me.Invalidate()
        End Set
    End Property

    Public Property Caption() As String
        Get
            Return m_caption
        End Get
        Set(ByVal Value As String)
            m_caption = Value
            Me.Invalidate()
        End Set
    End Property

    Public Property Label() As String
        Get
            Return m_label
        End Get
        Set(ByVal Value As String)
            m_label = Value
            Me.Invalidate()
        End Set
    End Property

    Public Property DialColor() As Color
        Get
            Return backgroundColor
        End Get
        Set(ByVal Value As Color)
            backgroundColor = Value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Keeps the control square and the value box centred under the needle, as IgnitionDial does.
    ''' </summary>
    Private Sub OnSizeChange(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.Width < Me.Height Then
            Me.Height = Me.Width
        ElseIf Me.Height < Me.Width Then
            Me.Width = Me.Height
        End If

        Me.tbSpeed.Left = (Me.Width - tbSpeed.Width) \ 2
        Me.tbSpeed.Top = (CInt(Fix(Me.Height + 0.75F * Me.Width)) \ 2) - tbSpeed.Height - 25
    End Sub
#End Region

End Class
