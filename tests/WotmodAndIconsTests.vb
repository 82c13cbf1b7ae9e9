Imports System.IO.Compression
Imports WotStreamPlus.Services

''' <summary>"Update wotmod" and "Update icons" in Settings, as MainForm runs them on the game folder in Settings.</summary>
<Collection("UI")>
Public Class WotmodAndIconsTests

    ''' <summary>The main window on the Settings tab, for a game folder given in Settings.</summary>
    Private Shared Function NewMainOnSettings(game As String) As MainForm
        ' The game folder is set before MainForm is built, because the window deploys the bundled
        ' package into that folder as soon as it starts.
        My.Settings.WotInstallPath = game
        Dim main As New MainForm()
        main.Show()
        Find(Of TabControl)(main, "tabMain").SelectedTab = Find(Of TabPage)(main, "tabSettings")
        ' DoEvents processes the tab switch and any pending window messages before the caller
        ' looks up controls on the Settings page.
        Application.DoEvents()
        Return main
    End Function

    <Fact>
    Public Sub WotmodGoesIntoTheModsFolderOfTheGameVersion()
        RunSta(Sub()
                   ResetSettings()
                   Dim game = NewGameFolder()
                   File.WriteAllText(Path.Combine(game, "version.xml"), "<version.xml><version> v.1.27.1.0 #1302</version></version.xml>")
                   Using main = NewMainOnSettings(game)
                       ' The main window deploys the bundled package at its start.
                       Dim deployed = Path.Combine(game, "mods", "1.27.1.0", "wotstreamplus.placeholder_1.0.0.wotmod")
                       Assert.True(File.Exists(deployed))
                       Assert.Equal("1.27.1.0", My.Settings.WotGameVersion)

                       Dim settings = Find(Of Control)(main, "settingsControl")
                       Dim status = Find(Of Label)(settings, "lblObsStatus")
                       ' The package for this version was already deployed at start, so the button
                       ' reports it as present.
                       Find(Of Button)(settings, "btnUpdateWotmod").PerformClick()
                       Assert.Equal("Wotmod already present in mods\1.27.1.0\.", status.Text)
                       Assert.Equal("1.27.1.0", Find(Of Label)(settings, "lblGameVersion").Text)

                       ' Once version.xml is deleted, the same button reports that it could not
                       ' read the file instead of deploying.
                       File.Delete(Path.Combine(game, "version.xml"))
                       Find(Of Button)(settings, "btnUpdateWotmod").PerformClick()
                       Assert.Equal("Could not read version.xml.", status.Text)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub IconsOfTheNewestSeasonAreCopied()
        RunSta(Sub()
                   ResetSettings()
                   Dim game = NewGameFolder()
                   ' The package is written as a zip archive of rank icons under season folders,
                   ' and each entry holds only four bytes.
                   Dim pkg = Path.Combine(game, "res", "packages", "comp7.pkg")
                   Directory.CreateDirectory(Path.GetDirectoryName(pkg))
                   Using zip = ZipFile.Open(pkg, ZipArchiveMode.Create)
                       ' The first season has one 200 icon, the second has two 200 icons and one
                       ' 100 icon, and the third has only a 100 icon. The second season should
                       ' win, and only its 200 folder is copied, which leaves out gold-ii-small.
                       For Each entry In {"first/200/gold-i.png", "second/200/gold-ii.png", "second/200/champion.png",
                                          "second/100/gold-ii-small.png", "third/100/iron-i.png"}
                           Using s = zip.CreateEntry("comp7/gui/maps/icons/ranks/" & entry).Open()
                               s.Write({137, 80, 78, 71}, 0, 4)
                           End Using
                       Next
                   End Using
                   Dim icons = Path.Combine(AppPaths.WritableDir, "icons")
                   ' Deleting the icons folder first means the later file listing holds only what
                   ' this update copied.
                   If Directory.Exists(icons) Then Directory.Delete(icons, True)

                   Using main = NewMainOnSettings(game)
                       Dim settings = Find(Of Control)(main, "settingsControl")
                       Dim status = Find(Of Label)(settings, "lblObsStatus")
                       ' The update ends with a message box; close it as a user would.
                       Using closer As New Timer With {.Interval = 100}
                           AddHandler closer.Tick, Sub()
                                                       ' ToList takes a snapshot of the forms, because
                                                       ' closing a form changes Application.OpenForms while
                                                       ' it is being enumerated.
                                                       For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x IsNot main).ToList()
                                                           f.Close()
                                                       Next
                                                   End Sub
                           closer.Start()
                           Find(Of Button)(settings, "btnUpdateIcons").PerformClick()
                           ' The label text is passed as the failure message, so a timeout shows
                           ' what the status said instead.
                           Assert.True(PumpUntil(Function() status.Text.StartsWith("Copied")), status.Text)
                       End Using
                       ' The third season has no 200px folder, so the second is the newest.
                       Assert.Equal("Copied 2 icons from season 'second' to icons\.", status.Text)
                       ' The file names are sorted so the comparison does not depend on the order
                       ' Directory.GetFiles returns them in.
                       Assert.Equal({"champion.png", "gold-ii.png"}, Directory.GetFiles(icons).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f))
                   End Using
               End Sub)
    End Sub
End Class
