''' <summary>
''' Starts and stops the stand-in controller of stubs/ behind its link at /dev/ttyUSB0.
''' </summary>
Module Controller
    Function Root() As String
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        While Not IO.Directory.Exists(IO.Path.Combine(folder, "stubs"))
            folder = IO.Path.GetDirectoryName(folder.TrimEnd("/"c))
        End While
        Return folder
    End Function

    Private Sub Link(ByVal arguments As String)
        Dim start As New ProcessStartInfo("bash", IO.Path.Combine(Root(), "stubs", "link") & " " & arguments)
        start.UseShellExecute = False
        Using process As Process = Process.Start(start)
            process.WaitForExit()
        End Using
    End Sub

    ''' <summary>
    ''' A fresh stand-in: in program mode, or with its engine running when run is True.
    ''' </summary>
    Sub Start(ByVal run As Boolean)
        Link("start" & If(run, " --run", ""))
    End Sub

    Sub [Stop]()
        Link("stop")
    End Sub
End Module
