' The project's settings (My.Settings): where Form1 finds its sample files and where the library
' writes its temporary files. The defaults are the Windows paths the program was written for;
' Project1.exe.config (app.config) sets them for this machine.
Namespace My

    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("C:\Program Files\GardeVel Software Inc\PDF Maker Class .NET")>
        Public ReadOnly Property AppPath() As String
            Get
                Return CType(Me("AppPath"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("c:\temp")>
        Public ReadOnly Property TempFilePath() As String
            Get
                Return CType(Me("TempFilePath"), String)
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.Project1.My.MySettings
            Get
                Return Global.Project1.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
