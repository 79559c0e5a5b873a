Partial Class FormMonitor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMonitor))
        Me.zgRPM = New ZedGraph.ZedGraphControl()
        Me.SuspendLayout()
        '
        'zgRPM
        '
        Me.zgRPM.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(204, Byte), Integer))
        resources.ApplyResources(Me.zgRPM, "zgRPM")
        Me.zgRPM.IsAntiAlias = True
        Me.zgRPM.IsAutoScrollRange = True
        Me.zgRPM.IsEnableSelection = True
        Me.zgRPM.IsShowPointValues = True
        Me.zgRPM.IsSynchronizeXAxes = True
        Me.zgRPM.IsSynchronizeYAxes = True
        Me.zgRPM.Name = "zgRPM"
        Me.zgRPM.ScrollGrace = 0R
        Me.zgRPM.ScrollMaxX = 0R
        Me.zgRPM.ScrollMaxY = 0R
        Me.zgRPM.ScrollMaxY2 = 0R
        Me.zgRPM.ScrollMinX = 0R
        Me.zgRPM.ScrollMinY = 0R
        Me.zgRPM.ScrollMinY2 = 0R
        AddHandler Me.zgRPM.ContextMenuBuilder, AddressOf Me.OnRightMouseMenu
        '
        'FormMonitor
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.zgRPM)
        Me.HelpButton = True
        Me.Name = "FormMonitor"
        Me.ShowIcon = False
        AddHandler Me.FormClosing, AddressOf Me.OnClosing
        AddHandler Me.Load, AddressOf Me.OnFormLoad
        Me.ResumeLayout(False)

    End Sub
    Private zgRPM As ZedGraph.ZedGraphControl

#End Region
End Class
