Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The program's settings (AppGlobals.Settings): the last folders of the file dialogs and the main
    ''' window's state, saved per user. Under Mono the App.config holds no userSettings section.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property inputDialogPath() As String
            Get
                Return CType(Me("inputDialogPath"), String)
            End Get
            Set(value As String)
                Me("inputDialogPath") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property outputDialogPath() As String
            Get
                Return CType(Me("outputDialogPath"), String)
            End Get
            Set(value As String)
                Me("outputDialogPath") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property inputFilePath() As String
            Get
                Return CType(Me("inputFilePath"), String)
            End Get
            Set(value As String)
                Me("inputFilePath") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property wizLeft() As Integer
            Get
                Return CType(Me("wizLeft"), Integer)
            End Get
            Set(value As Integer)
                Me("wizLeft") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property wizTop() As Integer
            Get
                Return CType(Me("wizTop"), Integer)
            End Get
            Set(value As Integer)
                Me("wizTop") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("800")>
        Public Property wizWidth() As Integer
            Get
                Return CType(Me("wizWidth"), Integer)
            End Get
            Set(value As Integer)
                Me("wizWidth") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("760")>
        Public Property wizHeight() As Integer
            Get
                Return CType(Me("wizHeight"), Integer)
            End Get
            Set(value As Integer)
                Me("wizHeight") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property wizMax() As Boolean
            Get
                Return CType(Me("wizMax"), Boolean)
            End Get
            Set(value As Boolean)
                Me("wizMax") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("1")>
        Public Property activeIndex() As Integer
            Get
                Return CType(Me("activeIndex"), Integer)
            End Get
            Set(value As Integer)
                Me("activeIndex") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property activeCategory() As String
            Get
                Return CType(Me("activeCategory"), String)
            End Get
            Set(value As String)
                Me("activeCategory") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property helpDisplay() As Boolean
            Get
                Return CType(Me("helpDisplay"), Boolean)
            End Get
            Set(value As Boolean)
                Me("helpDisplay") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.WelmeRio.My.MySettings
            Get
                Return Global.WelmeRio.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
