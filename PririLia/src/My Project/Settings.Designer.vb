Namespace My

    ''' <summary>
    ''' The logger's saved choices, kept per user and written by Save.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property LoggingOn() As Boolean
            Get
                Return CType(Me("LoggingOn"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("LoggingOn") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property TracingOn() As Boolean
            Get
                Return CType(Me("TracingOn"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("TracingOn") = value
            End Set
        End Property

        ''' <summary>
        ''' The VELVIVANLogLevel number; 3 (Exception) lets every level show.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("3")>
        Public Property TraceLevel() As Integer
            Get
                Return CType(Me("TraceLevel"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("TraceLevel") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0, 0")>
        Public Property Location() As Global.System.Drawing.Point
            Get
                Return CType(Me("Location"), Global.System.Drawing.Point)
            End Get
            Set(ByVal value As Global.System.Drawing.Point)
                Me("Location") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As MySettings
            Get
                Return MySettings.Default
            End Get
        End Property
    End Module
End Namespace
