Imports System
Imports System.Resources
Imports System.Globalization
Imports System.Reflection
Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Runtime.CompilerServices

Namespace My.Resources
    
    '''<summary>
    '''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class Strings
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("WotStreamPlus.Strings", GetType(Strings).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
        '''  Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.About_Description ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property About_Description() As String
            Get
                Return ResourceManager.GetString("About_Description", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.About_Features ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property About_Features() As String
            Get
                Return ResourceManager.GetString("About_Features", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.About_ReleasesLabel ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property About_ReleasesLabel() As String
            Get
                Return ResourceManager.GetString("About_ReleasesLabel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.About_Title ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property About_Title() As String
            Get
                Return ResourceManager.GetString("About_Title", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.About_Version ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property About_Version() As String
            Get
                Return ResourceManager.GetString("About_Version", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.About_WebsiteLabel ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property About_WebsiteLabel() As String
            Get
                Return ResourceManager.GetString("About_WebsiteLabel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Battle_History_Map ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Battle_History_Map() As String
            Get
                Return ResourceManager.GetString("Battle_History_Map", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.BattleHistory_Damage ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property BattleHistory_Damage() As String
            Get
                Return ResourceManager.GetString("BattleHistory_Damage", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.BattleHistory_Date ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property BattleHistory_Date() As String
            Get
                Return ResourceManager.GetString("BattleHistory_Date", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.BattleHistory_Tank ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property BattleHistory_Tank() As String
            Get
                Return ResourceManager.GetString("BattleHistory_Tank", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Browse ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Browse() As String
            Get
                Return ResourceManager.GetString("Browse", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Confirm ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Confirm() As String
            Get
                Return ResourceManager.GetString("Confirm", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Consent_Agree ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Consent_Agree() As String
            Get
                Return ResourceManager.GetString("Consent_Agree", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Consent_Exit ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Consent_Exit() As String
            Get
                Return ResourceManager.GetString("Consent_Exit", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Consent_FullTerms ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Consent_FullTerms() As String
            Get
                Return ResourceManager.GetString("Consent_FullTerms", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Consent_FullTermsLink ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Consent_FullTermsLink() As String
            Get
                Return ResourceManager.GetString("Consent_FullTermsLink", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Consent_FullTermsTitle ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Consent_FullTermsTitle() As String
            Get
                Return ResourceManager.GetString("Consent_FullTermsTitle", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Consent_Summary ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Consent_Summary() As String
            Get
                Return ResourceManager.GetString("Consent_Summary", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Consent_Title ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Consent_Title() As String
            Get
                Return ResourceManager.GetString("Consent_Title", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Help_BattleLog_Body ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Help_BattleLog_Body() As String
            Get
                Return ResourceManager.GetString("Help_BattleLog_Body", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Help_BattleLog_Header ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Help_BattleLog_Header() As String
            Get
                Return ResourceManager.GetString("Help_BattleLog_Header", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Help_Logger_Body ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Help_Logger_Body() As String
            Get
                Return ResourceManager.GetString("Help_Logger_Body", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Help_Logger_Header ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Help_Logger_Header() As String
            Get
                Return ResourceManager.GetString("Help_Logger_Header", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Help_Onslaught_Logger_Body ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Help_Onslaught_Logger_Body() As String
            Get
                Return ResourceManager.GetString("Help_Onslaught_Logger_Body", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Help_Onslaught_Logger_Header ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Help_Onslaught_Logger_Header() As String
            Get
                Return ResourceManager.GetString("Help_Onslaught_Logger_Header", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Help_Onslaught_Overview ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Help_Onslaught_Overview() As String
            Get
                Return ResourceManager.GetString("Help_Onslaught_Overview", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Help_Onslaught_Settings_Body ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Help_Onslaught_Settings_Body() As String
            Get
                Return ResourceManager.GetString("Help_Onslaught_Settings_Body", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Help_Onslaught_Settings_Header ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Help_Onslaught_Settings_Header() As String
            Get
                Return ResourceManager.GetString("Help_Onslaught_Settings_Header", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Help_Onslaught_Title ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Help_Onslaught_Title() As String
            Get
                Return ResourceManager.GetString("Help_Onslaught_Title", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Help_Onslaught_Widget_Body ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Help_Onslaught_Widget_Body() As String
            Get
                Return ResourceManager.GetString("Help_Onslaught_Widget_Body", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Help_Onslaught_Widget_Header ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Help_Onslaught_Widget_Header() As String
            Get
                Return ResourceManager.GetString("Help_Onslaught_Widget_Header", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Help_Overview ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Help_Overview() As String
            Get
                Return ResourceManager.GetString("Help_Overview", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Help_Settings_Body ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Help_Settings_Body() As String
            Get
                Return ResourceManager.GetString("Help_Settings_Body", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Help_Settings_Header ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Help_Settings_Header() As String
            Get
                Return ResourceManager.GetString("Help_Settings_Header", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Help_SettingsGeneral_Body ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Help_SettingsGeneral_Body() As String
            Get
                Return ResourceManager.GetString("Help_SettingsGeneral_Body", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Help_SettingsGeneral_Header ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Help_SettingsGeneral_Header() As String
            Get
                Return ResourceManager.GetString("Help_SettingsGeneral_Header", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Help_SettingsObs_Body ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Help_SettingsObs_Body() As String
            Get
                Return ResourceManager.GetString("Help_SettingsObs_Body", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Help_SettingsObs_Header ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Help_SettingsObs_Header() As String
            Get
                Return ResourceManager.GetString("Help_SettingsObs_Header", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Help_Statistics_Body ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Help_Statistics_Body() As String
            Get
                Return ResourceManager.GetString("Help_Statistics_Body", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Help_Statistics_Header ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Help_Statistics_Header() As String
            Get
                Return ResourceManager.GetString("Help_Statistics_Header", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Help_Title ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Help_Title() As String
            Get
                Return ResourceManager.GetString("Help_Title", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Ladder_Add ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Ladder_Add() As String
            Get
                Return ResourceManager.GetString("Ladder_Add", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Ladder_AddPlayer ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Ladder_AddPlayer() As String
            Get
                Return ResourceManager.GetString("Ladder_AddPlayer", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Ladder_AddStair ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Ladder_AddStair() As String
            Get
                Return ResourceManager.GetString("Ladder_AddStair", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Ladder_BattleLog ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Ladder_BattleLog() As String
            Get
                Return ResourceManager.GetString("Ladder_BattleLog", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Ladder_Cancel ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Ladder_Cancel() As String
            Get
                Return ResourceManager.GetString("Ladder_Cancel", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Ladder_DamageGoal ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Ladder_DamageGoal() As String
            Get
                Return ResourceManager.GetString("Ladder_DamageGoal", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Ladder_Frags ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Ladder_Frags() As String
            Get
                Return ResourceManager.GetString("Ladder_Frags", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Ladder_PlayerName ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Ladder_PlayerName() As String
            Get
                Return ResourceManager.GetString("Ladder_PlayerName", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Ladder_Players ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Ladder_Players() As String
            Get
                Return ResourceManager.GetString("Ladder_Players", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Ladder_Prize ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Ladder_Prize() As String
            Get
                Return ResourceManager.GetString("Ladder_Prize", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Ladder_Remove ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Ladder_Remove() As String
            Get
                Return ResourceManager.GetString("Ladder_Remove", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Ladder_Retries ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Ladder_Retries() As String
            Get
                Return ResourceManager.GetString("Ladder_Retries", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Ladder_StairNum ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Ladder_StairNum() As String
            Get
                Return ResourceManager.GetString("Ladder_StairNum", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Ladder_Start ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Ladder_Start() As String
            Get
                Return ResourceManager.GetString("Ladder_Start", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Ladder_Stop ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Ladder_Stop() As String
            Get
                Return ResourceManager.GetString("Ladder_Stop", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Obs_AutoConnect ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Obs_AutoConnect() As String
            Get
                Return ResourceManager.GetString("Obs_AutoConnect", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Obs_Connect ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Obs_Connect() As String
            Get
                Return ResourceManager.GetString("Obs_Connect", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Obs_Host ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Obs_Host() As String
            Get
                Return ResourceManager.GetString("Obs_Host", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Obs_Password ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Obs_Password() As String
            Get
                Return ResourceManager.GetString("Obs_Password", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Obs_Port ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Obs_Port() As String
            Get
                Return ResourceManager.GetString("Obs_Port", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Obs_Status_Disconnected ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Obs_Status_Disconnected() As String
            Get
                Return ResourceManager.GetString("Obs_Status_Disconnected", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Onslaught_CopyPath ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Onslaught_CopyPath() As String
            Get
                Return ResourceManager.GetString("Onslaught_CopyPath", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Onslaught_CopyUrl ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Onslaught_CopyUrl() As String
            Get
                Return ResourceManager.GetString("Onslaught_CopyUrl", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Onslaught_Start ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Onslaught_Start() As String
            Get
                Return ResourceManager.GetString("Onslaught_Start", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Onslaught_StartDivision ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Onslaught_StartDivision() As String
            Get
                Return ResourceManager.GetString("Onslaught_StartDivision", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Onslaught_StartPoints ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Onslaught_StartPoints() As String
            Get
                Return ResourceManager.GetString("Onslaught_StartPoints", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Onslaught_StartRank ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Onslaught_StartRank() As String
            Get
                Return ResourceManager.GetString("Onslaught_StartRank", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Onslaught_StatusIdle ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Onslaught_StatusIdle() As String
            Get
                Return ResourceManager.GetString("Onslaught_StatusIdle", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Onslaught_Stop ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Onslaught_Stop() As String
            Get
                Return ResourceManager.GetString("Onslaught_Stop", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Onslaught_UpdateIcons ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Onslaught_UpdateIcons() As String
            Get
                Return ResourceManager.GetString("Onslaught_UpdateIcons", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Onslaught_WidgetPath ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Onslaught_WidgetPath() As String
            Get
                Return ResourceManager.GetString("Onslaught_WidgetPath", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Save ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Save() As String
            Get
                Return ResourceManager.GetString("Save", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Server_BaseUrl ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Server_BaseUrl() As String
            Get
                Return ResourceManager.GetString("Server_BaseUrl", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Settings_ExpiryInterval ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Settings_ExpiryInterval() As String
            Get
                Return ResourceManager.GetString("Settings_ExpiryInterval", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Settings_General ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Settings_General() As String
            Get
                Return ResourceManager.GetString("Settings_General", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Settings_Language ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Settings_Language() As String
            Get
                Return ResourceManager.GetString("Settings_Language", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Settings_MinimizeToTray ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Settings_MinimizeToTray() As String
            Get
                Return ResourceManager.GetString("Settings_MinimizeToTray", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Settings_Obs ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Settings_Obs() As String
            Get
                Return ResourceManager.GetString("Settings_Obs", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Settings_ObsGroup ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Settings_ObsGroup() As String
            Get
                Return ResourceManager.GetString("Settings_ObsGroup", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Settings_Server ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Settings_Server() As String
            Get
                Return ResourceManager.GetString("Settings_Server", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Settings_UpdateWotmod ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Settings_UpdateWotmod() As String
            Get
                Return ResourceManager.GetString("Settings_UpdateWotmod", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Settings_WotInstall ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Settings_WotInstall() As String
            Get
                Return ResourceManager.GetString("Settings_WotInstall", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Stats_AvgAssisted ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Stats_AvgAssisted() As String
            Get
                Return ResourceManager.GetString("Stats_AvgAssisted", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Stats_AvgDamage ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Stats_AvgDamage() As String
            Get
                Return ResourceManager.GetString("Stats_AvgDamage", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Stats_AvgKills ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Stats_AvgKills() As String
            Get
                Return ResourceManager.GetString("Stats_AvgKills", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Stats_BattleCount ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Stats_BattleCount() As String
            Get
                Return ResourceManager.GetString("Stats_BattleCount", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Stats_Credits ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Stats_Credits() As String
            Get
                Return ResourceManager.GetString("Stats_Credits", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Stats_CreditsProfit ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Stats_CreditsProfit() As String
            Get
                Return ResourceManager.GetString("Stats_CreditsProfit", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Stats_Delete ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Stats_Delete() As String
            Get
                Return ResourceManager.GetString("Stats_Delete", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Stats_DeleteBattle ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Stats_DeleteBattle() As String
            Get
                Return ResourceManager.GetString("Stats_DeleteBattle", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Stats_DisableConfirmMsg ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Stats_DisableConfirmMsg() As String
            Get
                Return ResourceManager.GetString("Stats_DisableConfirmMsg", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Stats_Enabled ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Stats_Enabled() As String
            Get
                Return ResourceManager.GetString("Stats_Enabled", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Stats_Group ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Stats_Group() As String
            Get
                Return ResourceManager.GetString("Stats_Group", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Stats_HTML ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Stats_HTML() As String
            Get
                Return ResourceManager.GetString("Stats_HTML", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Stats_KillBonus ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Stats_KillBonus() As String
            Get
                Return ResourceManager.GetString("Stats_KillBonus", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Stats_Output ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Stats_Output() As String
            Get
                Return ResourceManager.GetString("Stats_Output", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Stats_OverallAvg ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Stats_OverallAvg() As String
            Get
                Return ResourceManager.GetString("Stats_OverallAvg", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Stats_Points ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Stats_Points() As String
            Get
                Return ResourceManager.GetString("Stats_Points", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Stats_PrefixTotalBattles ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Stats_PrefixTotalBattles() As String
            Get
                Return ResourceManager.GetString("Stats_PrefixTotalBattles", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Stats_PrefixTotalKills ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Stats_PrefixTotalKills() As String
            Get
                Return ResourceManager.GetString("Stats_PrefixTotalKills", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Stats_PrefixWins ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Stats_PrefixWins() As String
            Get
                Return ResourceManager.GetString("Stats_PrefixWins", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Stats_ShowAsGrid ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Stats_ShowAsGrid() As String
            Get
                Return ResourceManager.GetString("Stats_ShowAsGrid", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Stats_SquadMembers ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Stats_SquadMembers() As String
            Get
                Return ResourceManager.GetString("Stats_SquadMembers", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Stats_SquadMode ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Stats_SquadMode() As String
            Get
                Return ResourceManager.GetString("Stats_SquadMode", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Stats_Start ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Stats_Start() As String
            Get
                Return ResourceManager.GetString("Stats_Start", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Stats_StatusIdle ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Stats_StatusIdle() As String
            Get
                Return ResourceManager.GetString("Stats_StatusIdle", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Stats_Stop ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Stats_Stop() As String
            Get
                Return ResourceManager.GetString("Stats_Stop", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Stats_TotalAssisted ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Stats_TotalAssisted() As String
            Get
                Return ResourceManager.GetString("Stats_TotalAssisted", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Stats_TotalDamage ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Stats_TotalDamage() As String
            Get
                Return ResourceManager.GetString("Stats_TotalDamage", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Stats_TotalKills ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Stats_TotalKills() As String
            Get
                Return ResourceManager.GetString("Stats_TotalKills", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Stats_TrackOnly ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Stats_TrackOnly() As String
            Get
                Return ResourceManager.GetString("Stats_TrackOnly", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Stats_UpdateOutput ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Stats_UpdateOutput() As String
            Get
                Return ResourceManager.GetString("Stats_UpdateOutput", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Stats_VictoryBonus ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Stats_VictoryBonus() As String
            Get
                Return ResourceManager.GetString("Stats_VictoryBonus", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Stats_Wins ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Stats_Wins() As String
            Get
                Return ResourceManager.GetString("Stats_Wins", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Subscription_ExpiredGrace ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Subscription_ExpiredGrace() As String
            Get
                Return ResourceManager.GetString("Subscription_ExpiredGrace", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Subscription_ExpiredTitle ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Subscription_ExpiredTitle() As String
            Get
                Return ResourceManager.GetString("Subscription_ExpiredTitle", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Subscription_ExpiresIn ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Subscription_ExpiresIn() As String
            Get
                Return ResourceManager.GetString("Subscription_ExpiresIn", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Subscription_GraceStopped ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Subscription_GraceStopped() As String
            Get
                Return ResourceManager.GetString("Subscription_GraceStopped", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Subscription_GraceWarning ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Subscription_GraceWarning() As String
            Get
                Return ResourceManager.GetString("Subscription_GraceWarning", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Subscription_OneHourWarning ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Subscription_OneHourWarning() As String
            Get
                Return ResourceManager.GetString("Subscription_OneHourWarning", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Tab_About ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Tab_About() As String
            Get
                Return ResourceManager.GetString("Tab_About", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Tab_Ladder ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Tab_Ladder() As String
            Get
                Return ResourceManager.GetString("Tab_Ladder", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Tab_Onslaught ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Tab_Onslaught() As String
            Get
                Return ResourceManager.GetString("Tab_Onslaught", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Tab_Settings ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Tab_Settings() As String
            Get
                Return ResourceManager.GetString("Tab_Settings", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Tab_Statistics ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Tab_Statistics() As String
            Get
                Return ResourceManager.GetString("Tab_Statistics", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Tab_Versus ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Tab_Versus() As String
            Get
                Return ResourceManager.GetString("Tab_Versus", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Tab_YouTube() As String
            Get
                Return ResourceManager.GetString("Tab_YouTube", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property YouTube_Connect() As String
            Get
                Return ResourceManager.GetString("YouTube_Connect", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property YouTube_Disconnect() As String
            Get
                Return ResourceManager.GetString("YouTube_Disconnect", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property YouTube_NotConnected() As String
            Get
                Return ResourceManager.GetString("YouTube_NotConnected", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property YouTube_NoStream() As String
            Get
                Return ResourceManager.GetString("YouTube_NoStream", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property YouTube_QuotaExceeded() As String
            Get
                Return ResourceManager.GetString("YouTube_QuotaExceeded", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property YouTube_Likes() As String
            Get
                Return ResourceManager.GetString("YouTube_Likes", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property YouTube_Viewers() As String
            Get
                Return ResourceManager.GetString("YouTube_Viewers", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property YouTube_PollInterval() As String
            Get
                Return ResourceManager.GetString("YouTube_PollInterval", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property YouTube_Connecting() As String
            Get
                Return ResourceManager.GetString("YouTube_Connecting", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property YouTube_Connected() As String
            Get
                Return ResourceManager.GetString("YouTube_Connected", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property YouTube_XpPerBattle() As String
            Get
                Return ResourceManager.GetString("YouTube_XpPerBattle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property YouTube_SoundsFolder() As String
            Get
                Return ResourceManager.GetString("YouTube_SoundsFolder", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property YouTube_Browse() As String
            Get
                Return ResourceManager.GetString("YouTube_Browse", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property YouTube_SoundName() As String
            Get
                Return ResourceManager.GetString("YouTube_SoundName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property YouTube_SoundFile() As String
            Get
                Return ResourceManager.GetString("YouTube_SoundFile", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property YouTube_SoundCost() As String
            Get
                Return ResourceManager.GetString("YouTube_SoundCost", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property YouTube_SoundsMissingWarning() As String
            Get
                Return ResourceManager.GetString("YouTube_SoundsMissingWarning", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Tracker_UpdatedAt ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Tracker_UpdatedAt() As String
            Get
                Return ResourceManager.GetString("Tracker_UpdatedAt", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.TrackerStatus_Running ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property TrackerStatus_Running() As String
            Get
                Return ResourceManager.GetString("TrackerStatus_Running", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.TrackerStatus_Waiting ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property TrackerStatus_Waiting() As String
            Get
                Return ResourceManager.GetString("TrackerStatus_Waiting", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Tray_Exit ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Tray_Exit() As String
            Get
                Return ResourceManager.GetString("Tray_Exit", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Tray_Minimized ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Tray_Minimized() As String
            Get
                Return ResourceManager.GetString("Tray_Minimized", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Strings.Tray_Show ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property Tray_Show() As String
            Get
                Return ResourceManager.GetString("Tray_Show", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Versus_AddField() As String
            Get
                Return ResourceManager.GetString("Versus_AddField", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Versus_AddRule() As String
            Get
                Return ResourceManager.GetString("Versus_AddRule", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Versus_BattleLog() As String
            Get
                Return ResourceManager.GetString("Versus_BattleLog", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Versus_BestOf() As String
            Get
                Return ResourceManager.GetString("Versus_BestOf", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Versus_CopyPath() As String
            Get
                Return ResourceManager.GetString("Versus_CopyPath", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Versus_Field_Assisted() As String
            Get
                Return ResourceManager.GetString("Versus_Field_Assisted", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Versus_Field_Credits() As String
            Get
                Return ResourceManager.GetString("Versus_Field_Credits", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Versus_Field_Damage() As String
            Get
                Return ResourceManager.GetString("Versus_Field_Damage", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Versus_Field_Kills() As String
            Get
                Return ResourceManager.GetString("Versus_Field_Kills", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Versus_Field_NetCredits() As String
            Get
                Return ResourceManager.GetString("Versus_Field_NetCredits", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Versus_Field_Win() As String
            Get
                Return ResourceManager.GetString("Versus_Field_Win", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Help_Ladder_Title() As String
            Get
                Return ResourceManager.GetString("Help_Ladder_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Help_Ladder_Body() As String
            Get
                Return ResourceManager.GetString("Help_Ladder_Body", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Versus_Field_Radio() As String
            Get
                Return ResourceManager.GetString("Versus_Field_Radio", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Versus_Field_Stun() As String
            Get
                Return ResourceManager.GetString("Versus_Field_Stun", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Versus_Field_Track() As String
            Get
                Return ResourceManager.GetString("Versus_Field_Track", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Versus_FontFamily() As String
            Get
                Return ResourceManager.GetString("Versus_FontFamily", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Versus_FontSize() As String
            Get
                Return ResourceManager.GetString("Versus_FontSize", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Versus_KillMult() As String
            Get
                Return ResourceManager.GetString("Versus_KillMult", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Versus_RemoveRule() As String
            Get
                Return ResourceManager.GetString("Versus_RemoveRule", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Versus_SideA() As String
            Get
                Return ResourceManager.GetString("Versus_SideA", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Versus_SideB() As String
            Get
                Return ResourceManager.GetString("Versus_SideB", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Versus_TeamMode() As String
            Get
                Return ResourceManager.GetString("Versus_TeamMode", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Versus_UsePoints() As String
            Get
                Return ResourceManager.GetString("Versus_UsePoints", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Versus_WinMult() As String
            Get
                Return ResourceManager.GetString("Versus_WinMult", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Versus_WinRules() As String
            Get
                Return ResourceManager.GetString("Versus_WinRules", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Versus_MatchPoint() As String
            Get
                Return ResourceManager.GetString("Versus_MatchPoint", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Versus_Decider() As String
            Get
                Return ResourceManager.GetString("Versus_Decider", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Help_Versus_Title() As String
            Get
                Return ResourceManager.GetString("Help_Versus_Title", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Help_Versus_Body() As String
            Get
                Return ResourceManager.GetString("Help_Versus_Body", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
