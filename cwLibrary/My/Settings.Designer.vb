Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The library part's user settings, kept in the user's settings file.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>
        ''' The folder last chosen for adding several components at once.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property MultipleCptsPath() As String
            Get
                Return CType(Me("MultipleCptsPath"), String)
            End Get
            Set(ByVal value As String)
                Me("MultipleCptsPath") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.cwLibrary.My.MySettings
            Get
                Return Global.cwLibrary.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
