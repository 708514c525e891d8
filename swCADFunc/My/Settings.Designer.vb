Option Strict On
Option Explicit On


Namespace My

    ''' <summary>
    ''' The user settings of this part: the last size of the properties window (0 until it has been
    ''' closed once).
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property frmWidth() As UInteger
            Get
                Return CType(Me("frmWidth"), UInteger)
            End Get
            Set(ByVal value As UInteger)
                Me("frmWidth") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property frmHeight() As UInteger
            Get
                Return CType(Me("frmHeight"), UInteger)
            End Get
            Set(ByVal value As UInteger)
                Me("frmHeight") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.swCADFunc.My.MySettings
            Get
                Return Global.swCADFunc.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
