Namespace My

    ''' <summary>
    ''' The converter's saved choices, kept per user and written by Save.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property ImportFileName() As String
            Get
                Return CType(Me("ImportFileName"), String)
            End Get
            Set(ByVal value As String)
                Me("ImportFileName") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property ExportFileName() As String
            Get
                Return CType(Me("ExportFileName"), String)
            End Get
            Set(ByVal value As String)
                Me("ExportFileName") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property WarningAccepted() As Boolean
            Get
                Return CType(Me("WarningAccepted"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("WarningAccepted") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property DoNotDisplayWarning() As Boolean
            Get
                Return CType(Me("DoNotDisplayWarning"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("DoNotDisplayWarning") = value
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
