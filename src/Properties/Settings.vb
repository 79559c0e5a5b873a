Imports System.Configuration

Namespace Properties

    ''' <summary>
    ''' The user-scoped settings the program reads and saves: the port, its bit rate and handshake,
    ''' and the size and place of every window. An empty size means the window uses its own default
    ''' place.
    ''' </summary>
    Friend NotInheritable Class Settings
        Inherits ApplicationSettingsBase

        ''' <summary>
        ''' Synchronized wraps the new instance so that access to its values from several threads
        ''' goes through one lock; every reader and writer shares this instance through Default.
        ''' </summary>
        Private Shared defaultInstance As Settings = CType(Synchronized(New Settings()), Settings)

        ''' <summary>
        ''' Values set on this instance stay in memory until ApplicationSettingsBase.Save writes
        ''' them to the user's configuration.
        ''' </summary>
        Public Shared ReadOnly Property [Default]() As Settings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>
        ''' The default text "19200" is converted to Integer by the settings provider when BitRate
        ''' is first read without a saved value.
        ''' </summary>
        <UserScopedSetting(), DefaultSettingValue("19200")> _
        Public Property BitRate() As Integer
            Get
                ' The key must match the property name exactly, because ApplicationSettingsBase
                ' finds the setting by that name; the CType unboxes the stored object, so the
                ' property's declared type and the cast must stay the same.
                Return CType(Me("BitRate"), Integer)
            End Get
            Set(ByVal value As Integer)
                ' Assigning through the indexer raises PropertyChanged; nothing is written to disk
                ' here.
                Me("BitRate") = value
            End Set
        End Property

        ''' <summary>
        ''' Kept as plain text; nothing here checks it against the port names
        ''' SerialPort.GetPortNames finds.
        ''' </summary>
        <UserScopedSetting(), DefaultSettingValue("/dev/ttyUSB0")> _
        Public Property ComPort() As String
            Get
                Return CType(Me("ComPort"), String)
            End Get
            Set(ByVal value As String)
                Me("ComPort") = value
            End Set
        End Property

        ''' <summary>
        ''' "None" is parsed by name into the Handshake enumeration, so a saved value must be one of
        ''' that enumeration's member names.
        ''' </summary>
        <UserScopedSetting(), DefaultSettingValue("None")> _
        Public Property Handshaking() As System.IO.Ports.Handshake
            Get
                Return CType(Me("Handshaking"), System.IO.Ports.Handshake)
            End Get
            Set(ByVal value As System.IO.Ports.Handshake)
                Me("Handshaking") = value
            End Set
        End Property

        ''' <summary>
        ''' "0, 0" is converted by the Size type converter to an empty size, the value the class
        ''' summary treats as "use the window's own default place".
        ''' </summary>
        <UserScopedSetting(), DefaultSettingValue("0, 0")> _
        Public Property Size() As Size
            Get
                Return CType(Me("Size"), Size)
            End Get
            Set(ByVal value As Size)
                Me("Size") = value
            End Set
        End Property

        ''' <summary>
        ''' Paired with Size; the point 0, 0 is only meaningful once a non-empty size has been
        ''' saved.
        ''' </summary>
        <UserScopedSetting(), DefaultSettingValue("0, 0")> _
        Public Property Location() As Point
            Get
                Return CType(Me("Location"), Point)
            End Get
            Set(ByVal value As Point)
                Me("Location") = value
            End Set
        End Property

        ''' <summary>
        ''' SizeSettings and LocationSettings follow the same pattern as Size and Location, each
        ''' with its own key, so saving one window's place leaves the others unchanged.
        ''' </summary>
        <UserScopedSetting(), DefaultSettingValue("0, 0")> _
        Public Property SizeSettings() As Size
            Get
                Return CType(Me("SizeSettings"), Size)
            End Get
            Set(ByVal value As Size)
                Me("SizeSettings") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("0, 0")> _
        Public Property LocationSettings() As Point
            Get
                Return CType(Me("LocationSettings"), Point)
            End Get
            Set(ByVal value As Point)
                Me("LocationSettings") = value
            End Set
        End Property

        ''' <summary>
        ''' The Curves pair follows the same pattern, with its empty default size.
        ''' </summary>
        <UserScopedSetting(), DefaultSettingValue("0, 0")> _
        Public Property SizeCurves() As Size
            Get
                Return CType(Me("SizeCurves"), Size)
            End Get
            Set(ByVal value As Size)
                Me("SizeCurves") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("0, 0")> _
        Public Property LocationCurves() As Point
            Get
                Return CType(Me("LocationCurves"), Point)
            End Get
            Set(ByVal value As Point)
                Me("LocationCurves") = value
            End Set
        End Property

        ''' <summary>
        ''' The Angle pair follows the same pattern.
        ''' </summary>
        <UserScopedSetting(), DefaultSettingValue("0, 0")> _
        Public Property SizeAngle() As Size
            Get
                Return CType(Me("SizeAngle"), Size)
            End Get
            Set(ByVal value As Size)
                Me("SizeAngle") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("0, 0")> _
        Public Property LocationAngle() As Point
            Get
                Return CType(Me("LocationAngle"), Point)
            End Get
            Set(ByVal value As Point)
                Me("LocationAngle") = value
            End Set
        End Property

        ''' <summary>
        ''' The RPM pair follows the same pattern; because each key is separate, adding a window
        ''' means adding a pair with new names.
        ''' </summary>
        <UserScopedSetting(), DefaultSettingValue("0, 0")> _
        Public Property SizeRPM() As Size
            Get
                Return CType(Me("SizeRPM"), Size)
            End Get
            Set(ByVal value As Size)
                Me("SizeRPM") = value
            End Set
        End Property

        <UserScopedSetting(), DefaultSettingValue("0, 0")> _
        Public Property LocationRPM() As Point
            Get
                Return CType(Me("LocationRPM"), Point)
            End Get
            Set(ByVal value As Point)
                Me("LocationRPM") = value
            End Set
        End Property
    End Class
End Namespace
