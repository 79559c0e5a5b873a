Partial Class FormRPM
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

        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormRPM))
        Me.speedControl = New SpeedDial()
        Me.SuspendLayout()
        '
        'speedControl
        '
        resources.ApplyResources(Me.speedControl, "speedControl")
        Me.speedControl.BackColor = System.Drawing.Color.Transparent
        Me.speedControl.Caption = "TOEREN"
        Me.speedControl.DialColor = System.Drawing.Color.Black
        Me.speedControl.MinimumSize = New System.Drawing.Size(290, 290)
        Me.speedControl.Name = "speedControl"
        Me.speedControl.Speed = 0
        '
        'FormRPM
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.speedControl)
        Me.HelpButton = True
        Me.Name = "FormRPM"
        Me.ShowIcon = False
        AddHandler Me.FormClosing, AddressOf Me.OnClosing
        AddHandler Me.Load, AddressOf Me.OnFormLoad
        AddHandler Me.SizeChanged, AddressOf Me.OnSizeChanged
        Me.ResumeLayout(False)

    End Sub

    Private speedControl As SpeedDial

#End Region
End Class
