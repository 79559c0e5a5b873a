Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the program's forms the way Program does: on one thread with a Windows Forms
''' synchronization context, pumping messages while waiting.
''' </summary>
Module Ui
    ''' <summary>
    ''' Creates and shows the main window as Program.Main does, in a fresh working folder.
    ''' </summary>
    Function OpenMain(Optional ByVal folder As String = Nothing) As MainForm
        If folder Is Nothing Then folder = NewFolder()
        Environment.CurrentDirectory = folder
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Dim form As New MainForm()
        form.Show()
        Pump(300)
        Return form
    End Function

    ''' <summary>
    ''' No window manager runs under Xvfb, so the X server never activates a window; this raises the
    ''' form's Activated as a window manager's focus would.
    ''' </summary>
    Sub Activate(ByVal form As Form)
        CallPrivate(form, GetType(Form), "OnActivated", EventArgs.Empty)
        Pump(100)
    End Sub

    Function NewFolder() As String
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "ic-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(folder)
        Return folder
    End Function

    Sub Pump(ByVal milliseconds As Integer)
        Dim until As DateTime = DateTime.Now.AddMilliseconds(milliseconds)
        While DateTime.Now < until
            Application.DoEvents()
            Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>
    ''' Pumps messages until the condition holds or the time is up; returns the condition.
    ''' </summary>
    Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 5) As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(seconds)
        While DateTime.Now < until
            If condition() Then Return True
            Application.DoEvents()
            Thread.Sleep(10)
        End While
        Return condition()
    End Function

    Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return DirectCast(parent.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' A main-menu item by its text path, e.g. MenuItem(form, "Curve", "Download").
    ''' </summary>
    Function MenuItem(ByVal form As Form, ByVal ParamArray path As String()) As ToolStripMenuItem
        Dim items As ToolStripItemCollection = form.MainMenuStrip.Items
        Dim item As ToolStripMenuItem = Nothing
        For Each text As String In path
            item = items.OfType(Of ToolStripMenuItem)().First(Function(i) i.Text.Replace("&", "").TrimEnd("."c) = text)
            items = item.DropDownItems
        Next
        Return item
    End Function

    Function StatusLabel(ByVal form As MainForm, ByVal name As String) As ToolStripItem
        Return Find(Of StatusStrip)(form, "StatusStrip").Items(name)
    End Function

    Function Table(ByVal form As MainForm) As DataTable
        Return DirectCast(Find(Of DataGridView)(form, "dgAdvanceTable").DataSource, DataSet).Tables("Advance")
    End Function

    ''' <summary>
    ''' A private member of the program's classes, read or called by name.
    ''' </summary>
    Function Member(ByVal target As Object, ByVal name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(target)
    End Function

    ''' <summary>
    ''' A right-click at point of the control: the pointer moves there and the control gets the
    ''' context-menu message that opens its menu.
    ''' </summary>
    Sub RightClick(ByVal control As Control, ByVal point As Point)
        Dim screen As Point = control.PointToScreen(point)
        Cursor.Position = screen
        Pump(50)
        Dim message As Message = Message.Create(control.Handle, &H7B, control.Handle, New IntPtr((screen.Y << 16) Or screen.X))
        CallPrivate(control, GetType(Control), "WndProc", message)
        Pump(100)
    End Sub

    Sub ClickMenuItem(ByVal menu As ToolStrip, ByVal text As String)
        Dim texts As String() = menu.Items.Cast(Of ToolStripItem)().Select(Function(i) i.Text).ToArray()
        Assert.True(texts.Contains(text), String.Join("|", texts))
        menu.Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = text).PerformClick()
        If TypeOf menu Is ContextMenuStrip Then DirectCast(menu, ContextMenuStrip).Close()
    End Sub

    Function CallPrivate(ByVal target As Object, ByVal type As Type, ByVal name As String, ByVal ParamArray args As Object()) As Object
        Return type.GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, args)
    End Function
End Module
