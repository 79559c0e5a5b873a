NotInheritable Class Program
    ''' <summary>
    ''' The private constructor keeps the class from being instantiated; only its shared members are
    ''' used.
    ''' </summary>
    Private Sub New()
    End Sub
    ''' <summary>
    ''' Der Haupteinstiegspunkt der Anwendung.
    ''' </summary>
    <STAThread(), System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, Flags:=System.Security.Permissions.SecurityPermissionFlag.ControlAppDomain)>
    Shared Sub Main()
        ' Add the event handler for handling UI thread exceptions to the event.
        AddHandler Application.ThreadException, AddressOf Form_UIThreadException

        ' Set the unhandled exception mode to force all Windows Forms errors to go through
        ' our handler.
        Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)

        ' Add the event handler for handling non-UI thread exceptions to the event.
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf CurrentDomain_UnhandledException
        ' Exceptions that still escape the message loop despite the handlers registered above are
        ' written with Common.log, after which Main returns and the program ends.
        Try
            ' Aktivieren der visuellen Windows-Vista-Effekte vor der Erstellung
            ' von Steuerelementen
            Application.EnableVisualStyles()

            ' Erstellen des Hauptfensters und Starten der Ausführungsschleife
            Application.Run(New MainForm())
        Catch exc As Exception
            Common.log(exc.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the UI thread exception.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="t"></param>
    Private Shared Sub Form_UIThreadException(sender As Object, t As System.Threading.ThreadExceptionEventArgs)
        ' Writes the error and stack trace to the Windows event log under the product name; only
        ' if that write itself fails is a message box shown and the application exited. When the
        ' write succeeds the application keeps running.
        Try
            System.Diagnostics.EventLog.WriteEntry(Application.ProductName,
            t.Exception.Message + ControlChars.Lf + ControlChars.Lf +
            "Stack Trace:" + ControlChars.Lf + t.Exception.StackTrace,
            EventLogEntryType.[Error])

        Catch
            Try
                MessageBox.Show(t.Exception.Message,
                "Fatal Windows Forms Error. Exiting.",
                MessageBoxButtons.OK,
                MessageBoxIcon.Error)
            Finally
                Application.[Exit]()
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Handles the thread exception.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Shared Sub CurrentDomain_UnhandledException(sender As Object, e As UnhandledExceptionEventArgs)
        ' Logs the exception and shows it to the user; the Finally exits the application in every
        ' case, including when the cast to Exception or the event-log write fails.
        Try
            Dim exc As Exception = DirectCast(e.ExceptionObject, Exception)
            System.Diagnostics.EventLog.WriteEntry(Application.ProductName,
                exc.Message + ControlChars.Lf + ControlChars.Lf +
                "Stack Trace:" + ControlChars.Lf + exc.StackTrace,
                EventLogEntryType.[Error])

            MessageBox.Show(exc.Message,
                "Fatal Non-UI Error. Exiting.",
                MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Application.[Exit]()
        End Try
    End Sub
End Class
