Namespace My

    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' Built once per process; Synchronized serializes access to this shared instance from
        ''' several threads.
        ''' </summary>
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>
        ''' Application-scoped, so the value is read-only at run time, and the attribute's default
        ''' applies when the configuration file has no entry.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl), Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/IISDataService.asmx")> _
        Public ReadOnly Property Pelvera_ARKSP_Reporting_ARKSPWindowsManagement_IISDataService() As String
            Get
                ' The key must equal the property name, because the settings base registers each
                ' setting under that name.
                Return CType(Me("Pelvera_ARKSP_Reporting_ARKSPWindowsManagement_IISDataService"), String)
            End Get
        End Property
    End Class
End Namespace
