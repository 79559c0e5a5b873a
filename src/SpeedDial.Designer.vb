Partial Public Class SpeedDial
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.Container = Nothing

    Private tbSpeed As System.Windows.Forms.TextBox
    Private Sub InitializeComponent()
        Me.tbSpeed = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'tbSpeed
        '
        Me.tbSpeed.BackColor = System.Drawing.SystemColors.Window
        Me.tbSpeed.Name = "tbSpeed"
        Me.tbSpeed.ReadOnly = True
        Me.tbSpeed.Size = New System.Drawing.Size(60, 20)
        Me.tbSpeed.Text = "0"
        Me.tbSpeed.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'SpeedDial
        '
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.tbSpeed)
        Me.DoubleBuffered = True
        Me.Name = "SpeedDial"
        Me.Size = New System.Drawing.Size(300, 300)
        AddHandler Me.Paint, AddressOf OnPaint
        AddHandler Me.Resize, AddressOf OnSizeChange

        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
