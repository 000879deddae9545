Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' Application settings: helpFile names the hints text file beside the program.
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
         Global.System.Configuration.DefaultSettingValueAttribute("XG_ADD_HINTS.TXT")>
        Public ReadOnly Property helpFile() As String
            Get
                Return CType(Me("helpFile"), String)
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.xgAF3_3.My.MySettings
            Get
                Return Global.xgAF3_3.My.MySettings.Default
            End Get
        End Property

    End Module

End Namespace
