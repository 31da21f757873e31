' Settings of the module (the file that Visual Studio generates from Settings.settings).
Option Strict On
Option Explicit On

Namespace My

    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property VideoCaptureDevice() As String
            Get
                Return CType(Me("VideoCaptureDevice"), String)
            End Get
            Set(value As String)
                Me("VideoCaptureDevice") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.modImagenes.My.MySettings
            Get
                Return Global.modImagenes.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
