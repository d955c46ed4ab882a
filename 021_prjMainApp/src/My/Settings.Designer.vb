Option Strict On
Option Explicit On

Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "12.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1:8710/Service.asmx")> _
        Public ReadOnly Property ServiceUrl() As String
            Get
                Return CType(Me("ServiceUrl"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1:8710/feed")> _
        Public ReadOnly Property FeedUrl() As String
            Get
                Return CType(Me("FeedUrl"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("guest")> _
        Public ReadOnly Property KeyAuth() As String
            Get
                Return CType(Me("KeyAuth"), String)
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("200")> _
        Public Property ExceptCategory() As String
            Get
                Return CType(Me("ExceptCategory"), String)
            End Get
            Set(ByVal value As String)
                Me("ExceptCategory") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("AGRI;BANK;;ENERG;ICT")> _
        Public Property SectorList() As String
            Get
                Return CType(Me("SectorList"), String)
            End Get
            Set(ByVal value As String)
                Me("SectorList") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("SET;mai")> _
        Public Property Markets() As String
            Get
                Return CType(Me("Markets"), String)
            End Get
            Set(ByVal value As String)
                Me("Markets") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("NP,Net Profit#3M,6M,9M,12M|EPS,EPS#3M,6M,9M,12M")> _
        Public Property RankingPermission() As String
            Get
                Return CType(Me("RankingPermission"), String)
            End Get
            Set(ByVal value As String)
                Me("RankingPermission") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("PTT-W1;KBANK-C1;CPALL-P1;SET50-C1")> _
        Public Property WarrantSymbols() As String
            Get
                Return CType(Me("WarrantSymbols"), String)
            End Get
            Set(ByVal value As String)
                Me("WarrantSymbols") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("253;253;90;253")> _
        Public Property WarrantTradings() As String
            Get
                Return CType(Me("WarrantTradings"), String)
            End Get
            Set(ByVal value As String)
                Me("WarrantTradings") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute(";;;")> _
        Public Property WarrantDividends() As String
            Get
                Return CType(Me("WarrantDividends"), String)
            End Get
            Set(ByVal value As String)
                Me("WarrantDividends") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("2.5;2.5;2.5;2.5")> _
        Public Property WarrantRiskFreeRates() As String
            Get
                Return CType(Me("WarrantRiskFreeRates"), String)
            End Get
            Set(ByVal value As String)
                Me("WarrantRiskFreeRates") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.prjMainApp.My.MySettings
            Get
                Return Global.prjMainApp.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
