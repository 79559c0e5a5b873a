Imports System.Drawing.Drawing2D
Imports System.Math

Partial Public Class IgnitionDial

    Public Sub New()
        InitializeComponent()

        ' Setup style
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
    End Sub

#Region " Functions "
    ''' <summary>
    ''' Runs on every Paint event. The order sets the layering: background and ticks first, then
    ''' label and caption, then numbers, and the needle last so it sits on top. Each draw step
    ''' resets the transform itself.
    ''' </summary>
    Private Sub OnPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = SmoothingMode.AntiAlias

        DrawBackground(g)
        DrawLabel(g)
        DrawNumbers(g)
        DrawNeedle(g, m_angle)
    End Sub
    Private Sub DrawLabel(ByVal g As Graphics)
        g.ResetTransform()

        Dim labelFont As New Font(Me.Font.FontFamily, 8, FontStyle.Bold)
        Dim labelSize As SizeF = g.MeasureString(m_label, labelFont)
        Dim labelX As Single = (Me.Width - labelSize.Width) / 2
        ' Places the label just above the centre, 10 pixels higher than centred. On a 200-pixel
        ' control with a 14-pixel label: (200 - 14) / 2 - 10 - 14 = 69.
        Dim labelY As Single = ((Me.Height - labelSize.Height) / 2) - 10 - labelSize.Height

        g.DrawString(m_label, labelFont, Brushes.DarkGray, _
            labelX, labelY)

        Dim captionFont As New Font(Me.Font.FontFamily, 11, FontStyle.Bold)
        Dim captionSize As SizeF = g.MeasureString(m_caption, captionFont)
        Dim captionX As Single = (Me.Width - captionSize.Width) / 2
        ' Height \ 2 + 0.375 * Width is the bottom edge of the dial circle, since the radius is
        ' 0.375 * Width. The caption sits 30 pixels above the angle box. With 200 pixels, a
        ' 20-pixel box and an 18-pixel caption: 175 - 20 - 18 - 30 = 107.
        Dim captionY As Single = Me.Height \ 2 + 0.375F * Me.Width - tbAngle.Height - captionSize.Height - 30

        ' With detailedBackground, the grey spokes run through the caption area, so a box padded
        ' by 5 pixels is filled with BackColor behind the text.
        If detailedBackground Then
            g.FillRectangle(New SolidBrush(Me.BackColor), captionX - 5, captionY - 5, captionSize.Width + 10, captionSize.Height + 10)
        End If
        ' A dark grey copy offset by one pixel, drawn before the black text, gives it a shadow.
        g.DrawString(m_caption, captionFont, Brushes.DarkGray, _
        captionX + 1, captionY + 1)
        g.DrawString(m_caption, captionFont, Brushes.Black, _
            captionX, captionY)
        labelFont.Dispose()
        captionFont.Dispose()

    End Sub
    Private Sub DrawBackground(ByVal g As Graphics)
        ' OnSizeChange keeps the control square, so this circle fits both ways and is centred.
        Dim Diameter As Single = 0.75F * Me.Width 'Diameter of the dial

        g.ResetTransform()

        ' Draw background
        g.DrawEllipse(Pens.Black, _
            (Me.Width - Diameter) / 2, (Me.Height - Diameter) / 2, _
            Diameter, Diameter)

        ' Rotate coordinate system
        g.TranslateTransform(Me.Width \ 2, Me.Height \ 2)

        ' Draw center
        g.FillEllipse(Brushes.Black, -10, -10, 20, 20)

        ' In Rotating style the whole tick ring turns by the same formula the needle uses, 180 -
        ' angle or 180 + angle by CrankCW. The first big tick therefore lands where the needle
        ' points when Angle equals Pickup.
        If styleBackground = BackgroundStyle.Rotating Then
            If m_crankCW Then
                g.RotateTransform(180 - m_pickup)
            Else
                g.RotateTransform(180 + m_pickup)
            End If
        End If

        ' Draw ticks
        For i = 0 To 119
            ' 120 steps of 3 degrees cover the full circle. Every 30th step (90 degrees) is a big
            ' tick and every 5th (15 degrees) is a medium tick, matching the 15-degree number
            ' spacing. Big and medium ticks differ only in the length of the detailed spoke.
            If i Mod 30 = 0 Then
                'draw big ticks
                If detailedBackground Then g.FillRectangle(Brushes.DarkGray, 0, 0, 1, Diameter / 2)
                ' The mark runs from 10 pixels inside the circle to 10 pixels outside it, so it
                ' straddles the rim.
                g.FillRectangle(Brushes.Black, -2, Diameter / 2 - 10, 5, 20)

            ElseIf i Mod 5 = 0 Then
                'draw medium ticks
                If detailedBackground Then g.FillRectangle(Brushes.DarkGray, 0, 0, 1, Diameter * 0.35F)
                g.FillRectangle(Brushes.Black, -2, Diameter / 2 - 10, 5, 20)

            Else
                'draw small ticks
                g.FillRectangle(Brushes.DarkGray, 0, Diameter / 2 - 8, 1, 15)
            End If
            ' Rotations accumulate. After 120 steps the total is 360 degrees, bringing the system
            ' back to its start.
            g.RotateTransform(3)
        Next

        ' The transform is reset to drop the tick rotation. The green wedge then uses the needle's
        ' formula, so it marks where the needle points at EasyStartAngle. The pie spans 60 to 120
        ' degrees around local +y, so it opens outward toward the rim.
        If styleBackground = BackgroundStyle.Indicator Then
            'reset coordinate system
            g.ResetTransform()

            'make the coordinate system rotate sooner to make sure the ranges doesn't overlap
            g.TranslateTransform(Me.Width \ 2, Me.Height \ 2)

            If m_crankCW Then
                'set the background of the gauge
                g.RotateTransform(180 - m_easyStartAngle)
            Else
                'set the background of the gauge
                g.RotateTransform(180 + m_easyStartAngle)

            End If
            'draw a green easystart indicator
            g.FillPie(Brushes.Green, -15, Diameter / 2 - 20, 30, 30, 60, 60)

        End If

        ' Drawn after the green wedge, so the red pickup wedge covers it where the two overlap.
        If styleBackground = BackgroundStyle.Indicator Then
            'reset coordinate system
            g.ResetTransform()

            'make the coordinate system rotate sooner to make sure the ranges doesn't overlap
            g.TranslateTransform(Me.Width \ 2, Me.Height \ 2)

            If m_crankCW Then
                'set the background of the gauge
                g.RotateTransform(180 - m_pickup)
            Else
                'set the background of the gauge
                g.RotateTransform(180 + m_pickup)

            End If

            'draw a red pickup indicator
            g.FillPie(Brushes.DarkRed, -15, Diameter / 2 - 20, 30, 30, 60, 60)
        End If

    End Sub
    Private Sub DrawNumbers(ByVal g As Graphics)
        'Draw numbers

        'make the coordinate system rotate sooner to make sure the ranges doesn't overlap
        Dim adjustAngle As Integer = 0
        ' The font scales with the width, for example 200 \ 35 = 5 points, and is at least 1 point.
        Dim numberFont As Font = New Font(Me.Font.FontFamily, Max(1, Me.Width \ 35))
        ' A radius of 0.44 * Width places the numbers just outside the dial radius of 0.375 *
        ' Width.
        Dim numberRadius As Single = 0.44F * Me.Width
        Dim x As Double, y As Double
        Dim angle As Double

        If styleBackground = BackgroundStyle.Rotating Then adjustAngle = m_pickup

        'write the angle till the pickup point
        g.ResetTransform()

        'rotate the center point to draw the text in the correct position
        g.TranslateTransform(Me.Width \ 2, Me.Height \ 2)

        ' The bound of 359.9 stops at 345, so 360 is never written over 0. That gives 24 labels.
        For i As Double = 0 To 359.9 Step 15
            If m_crankCW Then
                ' Converts to a screen angle with y pointing down. In Rotating style with Pickup
                ' 40, label 0 goes to 230 degrees, or to 310 with CrankCW off, the same spot as the
                ' first tick of the rotated ring and the needle at Angle 40.
                angle = ((270 - i - adjustAngle) * PI) / 180
            Else
                angle = ((i - 90 + adjustAngle) * PI) / 180
            End If

            Dim txt As String = Convert.ToString(i)
            Dim textSize As SizeF = g.MeasureString(txt, numberFont)
            ' Subtracting half the text size centres each number on its point.
            x = numberRadius * Cos(angle) - (textSize.Width / 2)
            y = numberRadius * Sin(angle) - (textSize.Height / 2)

            g.DrawString(txt, numberFont, Brushes.DarkGray, CSng(x) + 1, CSng(y) + 1)
            g.DrawString(txt, numberFont, Brushes.Gray, CSng(x), CSng(y))

        Next
        numberFont.Dispose()
    End Sub
    ''' <summary>
    ''' Rotation 180 points the needle straight up for angle 0. When CrankCW is true, larger angles
    ''' swing it counter-clockwise; otherwise they swing it clockwise. For example, 25 with CW gives
    ''' a rotation of 155.
    ''' </summary>
    Private Sub DrawNeedle(ByVal g As Graphics, ByVal angle As Integer)
        'draw needle
        g.ResetTransform()

        g.TranslateTransform(Me.Width \ 2, Me.Height \ 2)
        If m_crankCW Then
            g.RotateTransform(180 - angle)
        Else
            g.RotateTransform(180 + angle)
        End If
        'draw main needle
        Dim pen As New Pen(Color.Black, 3)
        pen.EndCap = LineCap.NoAnchor
        pen.StartCap = LineCap.RoundAnchor
        ' The length 0.375 * Height equals the dial radius because the control is square.
        g.DrawLine(pen, 0, 0, 0, (Me.Height \ 2) * 0.75F)
        pen.Dispose()

    End Sub
    ''' <summary>
    ''' Draws BackgroundImage turned by -angle about the control centre into a new bitmap of the
    ''' control's size, which the caller receives.
    ''' </summary>
    Private Function rotateImage(ByVal angle As Single) As Bitmap
        Dim dest As New Bitmap(Me.Width, Me.Height)
        Dim g As Graphics = Graphics.FromImage(dest)
        g.TranslateTransform(Me.Width / 2, Me.Height / 2)
        g.RotateTransform(-angle)
        g.TranslateTransform(-Me.Width / 2, -Me.Height / 2)
        g.DrawImage(Me.BackgroundImage, New Point(0, 0))
        Return dest
    End Function
#End Region

#Region " Properties "
    ''' <summary>
    ''' Both fields default to False. detailedBackground adds the grey spokes and the caption's
    ''' backing box.
    ''' </summary>
    Private m_crankCW, detailedBackground As Boolean
    ''' <summary>
    ''' This public field also backs Style. Setting it directly skips the repaint that the property
    ''' triggers.
    ''' </summary>
    Public styleBackground As BackgroundStyle
    Private backgroundColor As Color = Color.LightGray
    Private m_easyStartAngle As Integer = 5

    Private m_angle As Integer = 25
    Private m_caption As String = "ANGLE"
    Private m_label As String = "DEG. BTDC"

    Private m_pickup As Integer = 40


    Public Property CrankCW() As Boolean
        Get
            Return m_crankCW
        End Get
        Set(ByVal Value As Boolean)
            m_crankCW = Value
            ' Each setter queues a repaint, so a change shows on the next Paint.
            Me.Invalidate()
        End Set
    End Property

    Public Property Pickup() As Integer
        Get
            Return m_pickup
        End Get
        Set(ByVal Value As Integer)
            ' In VB, Mod keeps the sign of the value: 400 gives 40 and -370 gives -10.
            m_pickup = Value Mod 360
            Me.Invalidate()
        End Set
    End Property

    Public Property Angle() As Integer
        Get
            Return m_angle
        End Get
        Set(ByVal Value As Integer)
            ' The box shows the value before Mod, so 370 displays as "370" while the needle is
            ' drawn at 10.
            tbAngle.Text = Value.ToString
            m_angle = Value Mod 360
            Me.Invalidate()
        End Set
    End Property

    Public Property EasyStartAngle() As Integer
        Get
            Return m_easyStartAngle
        End Get
        Set(ByVal Value As Integer)
            m_easyStartAngle = Value Mod 360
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

    Public Property Style() As BackgroundStyle
        Get
            Return styleBackground
        End Get
        Set(ByVal Value As BackgroundStyle)
            styleBackground = Value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Runs on Resize. Shrinking one side raises Resize again, and that second pass finds the
    ''' control square and only moves the box. For example, 300x200 becomes 200x200.
    ''' </summary>
    Private Sub OnSizeChange(ByVal sender As Object, ByVal e As System.EventArgs)
        'Corrects the control size to a square, this prevents drawing errors

        If Me.Width < Me.Height Then
            Me.Height = Me.Width
        ElseIf Me.Height < Me.Width Then
            Me.Width = Me.Height
        End If

        'Place tbAngle on the center of the needle
        Me.tbAngle.Left = (Me.Width - tbAngle.Width) \ 2
        ' (Height + 0.75 * Width) \ 2 is the dial's bottom edge. With 200 pixels and a 20-pixel
        ' box: 175 - 20 - 25 = 130, which leaves 5 pixels below the caption's bottom edge at 125.
        Me.tbAngle.Top = (CInt(Fix(Me.Height + 0.75F * Me.Width)) \ 2) - tbAngle.Height - 25

    End Sub

    ''' <summary>
    ''' Indicator keeps the scale fixed and draws the green and red wedges. Rotating turns the scale
    ''' and numbers by Pickup and draws no wedges.
    ''' </summary>
    Public Enum BackgroundStyle As Integer
        Indicator = 0
        Rotating = 1
    End Enum
#End Region

End Class
