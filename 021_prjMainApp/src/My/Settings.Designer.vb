Option Strict On
Option Explicit On

Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "12.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
        Private Shared addedHandler As Boolean

        Private Shared addedHandlerLockObject As New Object

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
            If My.Application.SaveMySettingsOnExit Then
                My.Settings.Save()
            End If
        End Sub
#End If
#End Region

        ''' <summary>
        ''' Mono saves a setting that still holds its default as an empty value: each setting is given its own value first.
        ''' </summary>
        Private Sub KeepEveryValue(ByVal sender As Object, ByVal e As Global.System.ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            For Each value As Global.System.Configuration.SettingsPropertyValue In Me.PropertyValues
                value.PropertyValue = value.PropertyValue
            Next
        End Sub

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
#If _MyType = "WindowsForms" Then
                If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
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

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property FundamentalStatusMarket() As String
            Get
                Return CType(Me("FundamentalStatusMarket"), String)
            End Get
            Set(ByVal value As String)
                Me("FundamentalStatusMarket") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property FundamentalStatusSymbol() As String
            Get
                Return CType(Me("FundamentalStatusSymbol"), String)
            End Get
            Set(ByVal value As String)
                Me("FundamentalStatusSymbol") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property ImpactAutoRefresh() As Boolean
            Get
                Return CType(Me("ImpactAutoRefresh"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("ImpactAutoRefresh") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property ImpactRefreshTime() As String
            Get
                Return CType(Me("ImpactRefreshTime"), String)
            End Get
            Set(ByVal value As String)
                Me("ImpactRefreshTime") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property NvdrSymbolType() As String
            Get
                Return CType(Me("NvdrSymbolType"), String)
            End Get
            Set(ByVal value As String)
                Me("NvdrSymbolType") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property FScoreSymbol() As String
            Get
                Return CType(Me("FScoreSymbol"), String)
            End Get
            Set(ByVal value As String)
                Me("FScoreSymbol") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property FScoreType() As String
            Get
                Return CType(Me("FScoreType"), String)
            End Get
            Set(ByVal value As String)
                Me("FScoreType") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property RankingIndexCmd() As Integer
            Get
                Return CType(Me("RankingIndexCmd"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("RankingIndexCmd") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property RankingIndexPriod() As Integer
            Get
                Return CType(Me("RankingIndexPriod"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("RankingIndexPriod") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property RankingIndexSelectGroup() As Integer
            Get
                Return CType(Me("RankingIndexSelectGroup"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("RankingIndexSelectGroup") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property RankingOnOffSymbol() As String
            Get
                Return CType(Me("RankingOnOffSymbol"), String)
            End Get
            Set(ByVal value As String)
                Me("RankingOnOffSymbol") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property RankingHeight() As Double
            Get
                Return CType(Me("RankingHeight"), Double)
            End Get
            Set(ByVal value As Double)
                Me("RankingHeight") = value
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
