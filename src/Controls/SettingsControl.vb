' Loads the saved application settings into this panel's controls on Load, writes them back and
' saves them when Save is clicked, and shows help text in a modal read-only dialog. Work it cannot
' do itself, such as connecting to OBS or updating the wotmod or icons, goes to the host through
' events. A save raises SettingsApplied first, then LanguageChanged and ExpiryIntervalChanged only
' for values that differ from those stored before the save. The host sends OBS status and game
' version back in through the public methods.
Namespace Controls
Partial Public Class SettingsControl
    Inherits System.Windows.Forms.UserControl

    Public Event SettingsApplied()
    Public Event LanguageChanged(newLang As String)
    Public Event ConnectObsRequested()
    Public Event UpdateWotmodRequested()
    Public Event UpdateIconsRequested()
    Public Event ExpiryIntervalChanged(newIntervalHours As Integer)

    Public Sub New()
        InitializeComponent()
        AddHandler Me.Load, AddressOf SettingsControl_Load
        AddHandler btnSave.Click, AddressOf BtnSave_Click
        AddHandler btnBrowsePath.Click, AddressOf BtnBrowsePath_Click
        AddHandler btnObsConnect.Click, AddressOf BtnObsConnect_Click
        AddHandler btnUpdateWotmod.Click, AddressOf BtnUpdateWotmod_Click
        AddHandler btnUpdateIcons.Click, AddressOf BtnUpdateIcons_Click
        AddHandler btnHelpGeneral.Click, AddressOf BtnHelpGeneral_Click
        AddHandler btnHelpObs.Click, AddressOf BtnHelpObs_Click
    End Sub

    ''' <summary>
    ''' Holds the last message given to SetObsStatus so ApplyLocalizedText can show it again instead
    ''' of the disconnected text; it is Nothing until the first call.
    ''' </summary>
    Private _obsStatus As String

    Public Sub SetObsStatus(message As String)
        _obsStatus = message
        lblObsStatus.Text = message
    End Sub

    Public Sub UpdateGameVersionLabel(version As String)
        ' Null or empty shows "--", the same placeholder Load uses.
        lblGameVersion.Text = If(String.IsNullOrEmpty(version), "--", version)
    End Sub

    Friend Sub SettingsControl_Load(sender As Object, e As EventArgs)
        ' Rereads resource strings for the culture current at load time. An OBS status set earlier
        ' through SetObsStatus is kept; without one the status reads disconnected.
        ApplyLocalizedText()
        cmbLanguage.Items.Clear()
        cmbLanguage.Items.Add("en - English")
        cmbLanguage.Items.Add("uk - Українська")
        ' A missing language setting falls back to "en"; lowering it lets a stored "UK" match the
        ' "uk - " item.
        Dim lang = If(My.Settings.UILanguage, "en")
        lang = lang.ToLower()
        ' Matches on the code prefix plus " - ", so a stored "uk" finds index 1, while an unlisted
        ' code such as "de" gives -1 and English is selected.
        Dim idx = cmbLanguage.Items.Cast(Of String).ToList().FindIndex(Function(s) s.StartsWith(lang & " - ", StringComparison.OrdinalIgnoreCase))
        cmbLanguage.SelectedIndex = If(idx >= 0, idx, 0)
        chkMinimize.Checked = My.Settings.MinimizeToTray
        txtWotPath.Text = My.Settings.WotInstallPath
        txtObsHost.Text = My.Settings.ObsHost
        ' A stored port of zero or less shows 4455 instead.
        numObsPort.Value = If(My.Settings.ObsPort > 0, My.Settings.ObsPort, 4455)
        txtObsPassword.Text = My.Settings.ObsPassword
        chkObsAuto.Checked = My.Settings.ObsAutoConnect
        lblGameVersion.Text = If(String.IsNullOrEmpty(My.Settings.WotGameVersion), "--", My.Settings.WotGameVersion)
        Dim hours = My.Settings.SubExpiryCheckIntervalHours
        ' The combo index is hours minus one, so entries 0 to 7 stand for 1 to 8 hours; a stored 0
        ' or 12 shows 4 hours (index 3). BtnSave_Click reverses this with SelectedIndex + 1.
        Dim safeHours = If(hours >= 1 AndAlso hours <= 8, hours, 4)
        cmbExpiryInterval.SelectedIndex = safeHours - 1
    End Sub

    Private Sub ApplyLocalizedText()
        grpGeneral.Text = My.Resources.Strings.Settings_General
        lblLanguage.Text = My.Resources.Strings.Settings_Language
        chkMinimize.Text = My.Resources.Strings.Settings_MinimizeToTray
        lblWotPath.Text = My.Resources.Strings.Settings_WotInstall
        btnBrowsePath.Text = My.Resources.Strings.Browse
        btnUpdateWotmod.Text = My.Resources.Strings.Settings_UpdateWotmod
        lblExpiryInterval.Text = My.Resources.Strings.Settings_ExpiryInterval
        grpObs.Text = My.Resources.Strings.Settings_ObsGroup
        lblObsHost.Text = My.Resources.Strings.Obs_Host
        lblObsPort.Text = My.Resources.Strings.Obs_Port
        lblObsPassword.Text = My.Resources.Strings.Obs_Password
        chkObsAuto.Text = My.Resources.Strings.Obs_AutoConnect
        btnObsConnect.Text = My.Resources.Strings.Obs_Connect
        lblObsStatus.Text = If(_obsStatus, My.Resources.Strings.Obs_Status_Disconnected)
        btnSave.Text = My.Resources.Strings.Save
    End Sub

    Friend Sub BtnSave_Click(sender As Object, e As EventArgs)
        ' Values are read before being overwritten so the change events below fire only on a real
        ' change.
        Dim oldLang = My.Settings.UILanguage
        Dim oldExpiryInterval = My.Settings.SubExpiryCheckIntervalHours
        Dim item = If(cmbLanguage.SelectedItem?.ToString(), "en - English")
        ' Keeps the code before " - ", so "uk - Українська" is stored as "uk"; with no selection
        ' the "en - English" fallback gives "en".
        My.Settings.UILanguage = item.Split(New String() {" - "}, StringSplitOptions.None)(0).Trim()
        My.Settings.MinimizeToTray = chkMinimize.Checked
        My.Settings.WotInstallPath = txtWotPath.Text
        My.Settings.ObsHost = txtObsHost.Text
        My.Settings.ObsPort = CInt(numObsPort.Value)
        My.Settings.ObsPassword = txtObsPassword.Text
        My.Settings.ObsAutoConnect = chkObsAuto.Checked
        My.Settings.SubExpiryCheckIntervalHours = cmbExpiryInterval.SelectedIndex + 1
        ' Settings are saved before any event is raised, so handlers read the new stored values.
        My.Settings.Save()
        ' Raised on every save, even when nothing changed.
        RaiseEvent SettingsApplied()
        If My.Settings.UILanguage <> oldLang Then
            RaiseEvent LanguageChanged(My.Settings.UILanguage)
        End If
        If My.Settings.SubExpiryCheckIntervalHours <> oldExpiryInterval Then
            RaiseEvent ExpiryIntervalChanged(My.Settings.SubExpiryCheckIntervalHours)
        End If
    End Sub

    Friend Sub BtnObsConnect_Click(sender As Object, e As EventArgs)
        RaiseEvent ConnectObsRequested()
    End Sub

    Friend Sub BtnBrowsePath_Click(sender As Object, e As EventArgs)
        ' The dialog opens at the current path text; on Cancel the text box keeps its value.
        Using fbd As New FolderBrowserDialog()
            fbd.SelectedPath = txtWotPath.Text
            If fbd.ShowDialog() = DialogResult.OK Then
                txtWotPath.Text = fbd.SelectedPath
            End If
        End Using
    End Sub

    Friend Sub BtnUpdateWotmod_Click(sender As Object, e As EventArgs)
        RaiseEvent UpdateWotmodRequested()
    End Sub

    Friend Sub BtnUpdateIcons_Click(sender As Object, e As EventArgs)
        RaiseEvent UpdateIconsRequested()
    End Sub

    Private Sub BtnHelpGeneral_Click(sender As Object, e As EventArgs)
        ShowHelpDialog(My.Resources.Strings.Help_SettingsGeneral_Header, My.Resources.Strings.Help_SettingsGeneral_Body)
    End Sub

    Private Sub BtnHelpObs_Click(sender As Object, e As EventArgs)
        ShowHelpDialog(My.Resources.Strings.Help_SettingsObs_Header, My.Resources.Strings.Help_SettingsObs_Body)
    End Sub

    Private Sub ShowHelpDialog(title As String, body As String)
        ' Disposing the form also disposes the text box added to its Controls.
        Using dlg As New Form()
            dlg.Text = title
            dlg.Size = New Drawing.Size(560, 400)
            dlg.MinimumSize = New Drawing.Size(400, 280)
            dlg.StartPosition = FormStartPosition.CenterParent
            dlg.ShowInTaskbar = False
            Dim tb As New TextBox()
            tb.Multiline = True
            tb.ReadOnly = True
            tb.ScrollBars = ScrollBars.Vertical
            tb.Dock = DockStyle.Fill
            tb.Font = New Drawing.Font("Segoe UI", 9.5F)
            tb.BackColor = Drawing.SystemColors.Window
            tb.Text = body
            dlg.Controls.Add(tb)
            ' Shown modal with this control as owner, so CenterParent places it over the owning
            ' window.
            dlg.ShowDialog(Me)
        End Using
    End Sub
End Class
End Namespace
