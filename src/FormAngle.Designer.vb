Partial Class FormAngle
    ''' <summary>
    ''' Required designer variable.
    ''' </summary>
    Private components As System.ComponentModel.IContainer = Nothing

    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    ''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso (components IsNot Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region "Windows Form Designer generated code"

    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAngle))
        Me.angleDial = New IgnitionDial()
        Me.SuspendLayout()
        '
        'ignitionDial
        '
        Me.angleDial.Angle = 0
        Me.angleDial.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.angleDial, "ignitionDial")
        Me.angleDial.Caption = "ANGLE"
        Me.angleDial.CrankCW = False
        Me.angleDial.DialColor = System.Drawing.Color.LightGray
        Me.angleDial.EasyStartAngle = 5
        Me.angleDial.Label = "Degrees BTDC"
        Me.angleDial.MinimumSize = New System.Drawing.Size(290, 290)
        Me.angleDial.Name = "ignitionDial"
        Me.angleDial.Pickup = 40
        Me.angleDial.Style = IgnitionDial.BackgroundStyle.Indicator
        '
        'FormAngle
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.angleDial)
        Me.HelpButton = True
        Me.Name = "FormAngle"
        Me.ShowIcon = False
        AddHandler Me.FormClosing, AddressOf Me.OnClosing
        AddHandler Me.Load, AddressOf Me.OnFormLoad
        AddHandler Me.SizeChanged, AddressOf Me.OnSizeChanged
        Me.ResumeLayout(False)

    End Sub
    Private angleDial As IgnitionDial

#End Region
End Class
