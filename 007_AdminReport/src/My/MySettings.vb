Namespace My

    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' Synchronized wraps the single instance so that access from several threads is
        ''' serialised. Default always returns this wrapper.
        ''' </summary>
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>
        ''' Application-scoped, so the property is read-only at run time. The attribute value is
        ''' used when the configuration supplies none.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("Admin Report Kit for SharePoint 2007")> _
        Public ReadOnly Property FullName() As String
            Get
                Return CType(Me("FullName"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("Email: support@pelvera.example  Web: www.pelvera.example")> _
        Public ReadOnly Property Contact() As String
            Get
                Return CType(Me("Contact"), String)
            End Get
        End Property
    End Class

    Friend Module MySettingsProperty

        ''' <summary>
        ''' As a module member, this lets code reach the shared Default instance as My.Settings.
        ''' </summary>
        Friend ReadOnly Property Settings() As Global.My.MySettings
            Get
                Return Global.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
