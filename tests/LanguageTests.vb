''' <summary>Switching the UI language from Settings, as MainForm wires it.</summary>
<Collection("UI")>
Public Class LanguageTests

    <Fact>
    Public Sub SavingUkrainianSwitchesTheWindowAndBack()
        RunSta(Sub()
                   ResetSettings()
                   ' English is set before MainForm is built, so the starting texts do not depend
                   ' on the machine's language.
                   Threading.Thread.CurrentThread.CurrentUICulture = Globalization.CultureInfo.GetCultureInfo("en")
                   Using main As New MainForm()
                       main.Show()
                       Application.DoEvents()
                       Dim settings = Find(Of Controls.SettingsControl)(main, "settingsControl")
                       Dim language = Find(Of ComboBox)(settings, "cmbLanguage")
                       Dim tabs = Find(Of TabControl)(main, "tabMain")
                       ' The user opens the Settings tab, which loads the tab's choices.
                       tabs.SelectedIndex = 5
                       Application.DoEvents()
                       ' The button is looked up once, before switching, so the asserts check that
                       ' the existing control is retranslated in place.
                       Dim youTubeConnect = Find(Of Button)(Find(Of Controls.YouTubeControl)(main, "youTubeControl"), "btnConnect")

                       ' Index 1 is saved as "uk". Save alone retitles the tabs, changes the
                       ' resource lookup and relabels the YouTube button, with no reopening of the
                       ' window.
                       language.SelectedIndex = 1
                       Find(Of Button)(settings, "btnSave").PerformClick()
                       Assert.Equal("uk", My.Settings.UILanguage)
                       Assert.Equal("Налаштування", My.Resources.Strings.Tab_Settings)
                       Assert.Equal({"Статистика", "Натиск", "Драбина", "Протистояння", "YouTube", "Налаштування", "Про програму"},
                                    tabs.TabPages.Cast(Of TabPage).Select(Function(t) t.Text))
                       Assert.Equal("Підключити YouTube", youTubeConnect.Text)

                       language.SelectedIndex = 0
                       Find(Of Button)(settings, "btnSave").PerformClick()
                       Assert.Equal("Settings", tabs.TabPages(5).Text)
                       ' After switching back, the lookup is English again, so the button is
                       ' compared with the resource string rather than a literal.
                       Assert.Equal(My.Resources.Strings.YouTube_Connect, youTubeConnect.Text)
                   End Using
               End Sub)
    End Sub
End Class
