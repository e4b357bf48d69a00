Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The user settings of Settings.settings: where the input-data editor was left (InpState -1:
    ''' nothing saved yet).
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("-1")> _
        Public Property InpState() As Integer
            Get
                Return CType(Me("InpState"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("InpState") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0, 0")> _
        Public Property InpSize() As Global.System.Drawing.Size
            Get
                Return CType(Me("InpSize"), Global.System.Drawing.Size)
            End Get
            Set(ByVal value As Global.System.Drawing.Size)
                Me("InpSize") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0, 0")> _
        Public Property InpLoc() As Global.System.Drawing.Point
            Get
                Return CType(Me("InpLoc"), Global.System.Drawing.Point)
            End Get
            Set(ByVal value As Global.System.Drawing.Point)
                Me("InpLoc") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.StormWISE.My.MySettings
            Get
                Return Global.StormWISE.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
