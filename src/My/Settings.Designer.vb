Namespace My

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "17.13.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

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

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("en")> _
        Public Property UILanguage() As String
            Get
                Return CType(Me("UILanguage"), String)
            End Get
            Set(ByVal value As String)
                Me("UILanguage") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property WotInstallPath() As String
            Get
                Return CType(Me("WotInstallPath"), String)
            End Get
            Set(ByVal value As String)
                Me("WotInstallPath") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("localhost")> _
        Public Property ObsHost() As String
            Get
                Return CType(Me("ObsHost"), String)
            End Get
            Set(ByVal value As String)
                Me("ObsHost") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("4455")> _
        Public Property ObsPort() As Integer
            Get
                Return CType(Me("ObsPort"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("ObsPort") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property ObsPassword() As String
            Get
                Return CType(Me("ObsPassword"), String)
            End Get
            Set(ByVal value As String)
                Me("ObsPassword") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property ObsAutoConnect() As Boolean
            Get
                Return CType(Me("ObsAutoConnect"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("ObsAutoConnect") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property ServerBaseUrl() As String
            Get
                Return CType(Me("ServerBaseUrl"), String)
            End Get
            Set(ByVal value As String)
                Me("ServerBaseUrl") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property MinimizeToTray() As Boolean
            Get
                Return CType(Me("MinimizeToTray"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("MinimizeToTray") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
        Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property StartPoints() As Integer
            Get
                Return CType(Me("StartPoints"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("StartPoints") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
        Global.System.Configuration.DefaultSettingValueAttribute("Iron")> _
        Public Property StartRank() As String
            Get
                Return CType(Me("StartRank"), String)
            End Get
            Set(ByVal value As String)
                Me("StartRank") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
        Global.System.Configuration.DefaultSettingValueAttribute("E")> _
        Public Property StartDivision() As String
            Get
                Return CType(Me("StartDivision"), String)
            End Get
            Set(ByVal value As String)
                Me("StartDivision") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property StatsEnabled() As Boolean
            Get
                Return CType(Me("StatsEnabled"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("StatsEnabled") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property StatsSquadMode() As Boolean
            Get
                Return CType(Me("StatsSquadMode"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("StatsSquadMode") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property StatsShowAsGrid() As Boolean
            Get
                Return CType(Me("StatsShowAsGrid"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("StatsShowAsGrid") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property StatsSquadMembers() As String
            Get
                Return CType(Me("StatsSquadMembers"), String)
            End Get
            Set(ByVal value As String)
                Me("StatsSquadMembers") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property StatsTrackOnly() As String
            Get
                Return CType(Me("StatsTrackOnly"), String)
            End Get
            Set(ByVal value As String)
                Me("StatsTrackOnly") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("1")> _
        Public Property StatsVictoryBonus() As Integer
            Get
                Return CType(Me("StatsVictoryBonus"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("StatsVictoryBonus") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("1")> _
        Public Property StatsKillBonus() As Integer
            Get
                Return CType(Me("StatsKillBonus"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("StatsKillBonus") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property StatsOutputMode() As Integer
            Get
                Return CType(Me("StatsOutputMode"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("StatsOutputMode") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property StatsPrefixTotalBattles() As String
            Get
                Return CType(Me("StatsPrefixTotalBattles"), String)
            End Get
            Set(ByVal value As String)
                Me("StatsPrefixTotalBattles") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property StatsPrefixWins() As String
            Get
                Return CType(Me("StatsPrefixWins"), String)
            End Get
            Set(ByVal value As String)
                Me("StatsPrefixWins") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property StatsPrefixTotalKills() As String
            Get
                Return CType(Me("StatsPrefixTotalKills"), String)
            End Get
            Set(ByVal value As String)
                Me("StatsPrefixTotalKills") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("TotalDamage,AvgDamage,TotalAssisted,AvgAssisted,TotalKills,AvgKills,OverallAvg,Bat" & _
            "tleCount,Wins,Points")> _
        Public Property StatsWidgetVisible() As String
            Get
                Return CType(Me("StatsWidgetVisible"), String)
            End Get
            Set(ByVal value As String)
                Me("StatsWidgetVisible") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("TotalDamage,AvgDamage,TotalAssisted,AvgAssisted,TotalKills,AvgKills,OverallAvg,Bat" & _
            "tleCount,Wins,Points,Credits,CreditsProfit")> _
        Public Property StatsFieldOrder() As String
            Get
                Return CType(Me("StatsFieldOrder"), String)
            End Get
            Set(ByVal value As String)
                Me("StatsFieldOrder") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("eu")> _
        Public Property WotRealm() As String
            Get
                Return CType(Me("WotRealm"), String)
            End Get
            Set(ByVal value As String)
                Me("WotRealm") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property WotAccountId() As Long
            Get
                Return CType(Me("WotAccountId"), Long)
            End Get
            Set(ByVal value As Long)
                Me("WotAccountId") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property WotNickname() As String
            Get
                Return CType(Me("WotNickname"), String)
            End Get
            Set(ByVal value As String)
                Me("WotNickname") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property ServerAuthToken() As String
            Get
                Return CType(Me("ServerAuthToken"), String)
            End Get
            Set(ByVal value As String)
                Me("ServerAuthToken") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property WotGameVersion() As String
            Get
                Return CType(Me("WotGameVersion"), String)
            End Get
            Set(ByVal value As String)
                Me("WotGameVersion") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("4")> _
        Public Property SubExpiryCheckIntervalHours() As Integer
            Get
                Return CType(Me("SubExpiryCheckIntervalHours"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("SubExpiryCheckIntervalHours") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property ConsentedVersion() As String
            Get
                Return CType(Me("ConsentedVersion"), String)
            End Get
            Set(ByVal value As String)
                Me("ConsentedVersion") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property OnslaughtOutputMode() As Integer
            Get
                Return CType(Me("OnslaughtOutputMode"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("OnslaughtOutputMode") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("1")> _
        Public Property LadderOutputMode() As Integer
            Get
                Return CType(Me("LadderOutputMode"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("LadderOutputMode") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("15")> _
        Public Property YouTubePollInterval() As Integer
            Get
                Return CType(Me("YouTubePollInterval"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("YouTubePollInterval") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property YouTubeClientId() As String
            Get
                Return CType(Me("YouTubeClientId"), String)
            End Get
            Set(ByVal value As String)
                Me("YouTubeClientId") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property YouTubeClientSecret() As String
            Get
                Return CType(Me("YouTubeClientSecret"), String)
            End Get
            Set(ByVal value As String)
                Me("YouTubeClientSecret") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property YouTubeOutputMode() As Integer
            Get
                Return CType(Me("YouTubeOutputMode"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("YouTubeOutputMode") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("10")> _
        Public Property ChatXpPerBattle() As Integer
            Get
                Return CType(Me("ChatXpPerBattle"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("ChatXpPerBattle") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property SoundsFolderPath() As String
            Get
                Return CType(Me("SoundsFolderPath"), String)
            End Get
            Set(ByVal value As String)
                Me("SoundsFolderPath") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.WotStreamPlus.My.MySettings
            Get
                Return Global.WotStreamPlus.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
