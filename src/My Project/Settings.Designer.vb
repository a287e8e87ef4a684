'------------------------------------------------------------------------------
' The program's user settings: language and display units (1 = English, mg/dL, mmHg, cm, kg, °C;
' 2 = mmol/L, kPa, ft/in, lb, °F).
'------------------------------------------------------------------------------

Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("1")> _
        Public Property SLang() As Integer
            Get
                Return CType(Me("SLang"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("SLang") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("1")> _
        Public Property SBGUnit() As Integer
            Get
                Return CType(Me("SBGUnit"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("SBGUnit") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("1")> _
        Public Property SBPUnit() As Integer
            Get
                Return CType(Me("SBPUnit"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("SBPUnit") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("1")> _
        Public Property SHeightUnit() As Integer
            Get
                Return CType(Me("SHeightUnit"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("SHeightUnit") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("1")> _
        Public Property SWeightUnit() As Integer
            Get
                Return CType(Me("SWeightUnit"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("SWeightUnit") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("1")> _
        Public Property SThermoUnit() As Integer
            Get
                Return CType(Me("SThermoUnit"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("SThermoUnit") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.Teldalor.My.MySettings
            Get
                Return Global.Teldalor.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
