Namespace My

    ''' <summary>
    ''' The endpoints of the two e-filing services. Their defaults are the stand-in service in
    ''' stubs/ on this machine; a caller's .exe.config sets them under
    ''' applicationSettings/VALLEMEX.My.MySettings.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost:8642/ditws/ITRVStatus")>
        Public ReadOnly Property LORSAVIA_in_gov_incometaxindiaefiling_itrvstatusService() As String
            Get
                Return CType(Me("LORSAVIA_in_gov_incometaxindiaefiling_itrvstatusService"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost:8642/ditws/ReturnStatus")>
        Public ReadOnly Property VALLEMEX_ReturnStatus_returnstatusService() As String
            Get
                Return CType(Me("VALLEMEX_ReturnStatus_returnstatusService"), String)
            End Get
        End Property
    End Class
End Namespace
