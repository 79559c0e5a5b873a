Partial Public Class IgnitionDial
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private tbAngle As System.Windows.Forms.TextBox
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(IgnitionDial))
        Me.tbAngle = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'tbAngle
        '
        Me.tbAngle.BackColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Me.tbAngle, "tbAngle")
        Me.tbAngle.Name = "tbAngle"
        Me.tbAngle.ReadOnly = True
        '
        'IgnitionDial
        '
        Me.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.tbAngle)
        Me.DoubleBuffered = True
        Me.Name = "IgnitionDial"
        AddHandler Me.Paint, AddressOf OnPaint
        AddHandler Me.Resize, AddressOf OnSizeChange

        Me.ResumeLayout(False)
        Me.PerformLayout()


    End Sub

#End Region

End Class
