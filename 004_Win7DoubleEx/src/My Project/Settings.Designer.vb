Option Strict On
Option Explicit On

Namespace My

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "10.0.0.0")>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("600")>  _
        Public Property ApplicationHeight() As Double
            Get
                Return CType(Me("ApplicationHeight"),Double)
            End Get
            Set
                Me("ApplicationHeight") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1000")>  _
        Public Property ApplicationWidth() As Double
            Get
                Return CType(Me("ApplicationWidth"),Double)
            End Get
            Set
                Me("ApplicationWidth") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("100")>  _
        Public Property ApplicationLeft() As Double
            Get
                Return CType(Me("ApplicationLeft"),Double)
            End Get
            Set
                Me("ApplicationLeft") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("100")>  _
        Public Property ApplicationTop() As Double
            Get
                Return CType(Me("ApplicationTop"),Double)
            End Get
            Set
                Me("ApplicationTop") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LeftPath() As String
            Get
                Return CType(Me("LeftPath"),String)
            End Get
            Set
                Me("LeftPath") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property RightPath() As String
            Get
                Return CType(Me("RightPath"),String)
            End Get
            Set
                Me("RightPath") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.Win7DoubleEx.My.MySettings
            Get
                Return Global.Win7DoubleEx.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
