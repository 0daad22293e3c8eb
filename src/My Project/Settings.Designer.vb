Namespace My

    ''' <summary>
    ''' The user-scoped connection settings that Form1 shows at the start and saves on Quit and Code.
    ''' </summary>
    Public NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property System() As String
            Get
                Return CType(Me("System"), String)
            End Get
            Set(ByVal value As String)
                Me("System") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property Datalib() As String
            Get
                Return CType(Me("Datalib"), String)
            End Get
            Set(ByVal value As String)
                Me("Datalib") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.GeocodeApp.My.MySettings
            Get
                Return Global.GeocodeApp.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
