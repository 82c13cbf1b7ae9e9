Imports System.Runtime.InteropServices
Imports WotStreamPlus.Controls

''' <summary>The Settings tab, the tray and the About tab, in the main window as the program builds it.</summary>
<Collection("UI")>
Public Class SettingsTrayAboutTests

    ''' <summary>
    ''' Each Xlib call below is bound straight to the libX11 library, so the tests can read and
    ''' change the X server's view of a form's native window, which they reach through form.Handle.
    ''' XOpenDisplay with a null name connects to the display named by the DISPLAY environment
    ''' variable.
    ''' </summary>
    <DllImport("libX11")>
    Private Shared Function XOpenDisplay(name As IntPtr) As IntPtr
    End Function
    ''' <summary>
    ''' With onlyIfExists False the atom is created when the server does not know it yet. This lets
    ''' the tests set window manager properties even though nothing on the display has registered
    ''' them.
    ''' </summary>
    <DllImport("libX11")>
    Private Shared Function XInternAtom(display As IntPtr, name As String, onlyIfExists As Boolean) As IntPtr
    End Function
    ''' <summary>
    ''' The form's handle goes in, and the parent window comes back through the ByRef outer
    ''' argument; the tests use only that parent.
    ''' </summary>
    <DllImport("libX11")>
    Private Shared Function XQueryTree(display As IntPtr, window As IntPtr, ByRef root As IntPtr, ByRef parent As IntPtr, ByRef children As IntPtr, ByRef count As Integer) As Integer
    End Function
    ''' <summary>
    ''' Format 32 property data is handed to Xlib as an array of C longs, which are pointer sized on
    ''' 64-bit Linux, hence IntPtr() and an element count rather than a byte count.
    ''' </summary>
    <DllImport("libX11")>
    Private Shared Function XChangeProperty(display As IntPtr, window As IntPtr, prop As IntPtr, type As IntPtr, format As Integer, mode As Integer, data As IntPtr(), count As Integer) As Integer
    End Function
    ''' <summary>
    ''' The structure is filled in place through ByRef, so its layout must match Xlib's
    ''' XWindowAttributes field for field.
    ''' </summary>
    <DllImport("libX11")>
    Private Shared Function XGetWindowAttributes(display As IntPtr, window As IntPtr, ByRef attributes As XWindowAttributes) As Integer
    End Function
    ''' <summary>
    ''' Each helper opens its own connection and closes it before returning; closing also flushes
    ''' any requests still buffered, so a property change reaches the server.
    ''' </summary>
    <DllImport("libX11")>
    Private Shared Function XCloseDisplay(display As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Sequential layout keeps the C field order: C ints are Integer, and pointers, Window ids and
    ''' C longs are IntPtr, so the padding on 64-bit falls as it does in C.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Private Structure XWindowAttributes
        Public X, Y, Width, Height, BorderWidth, Depth As Integer
        Public Visual, Root As IntPtr
        Public WindowClass, BitGravity, WinGravity, BackingStore As Integer
        Public BackingPlanes, BackingPixel As IntPtr
        Public SaveUnder As Integer
        Public Colormap As IntPtr
        ''' <summary>
        ''' MapState takes the X11 values IsUnmapped 0, IsUnviewable 1 and IsViewable 2.
        ''' </summary>
        Public MapInstalled, MapState As Integer
        Public AllEventMasks, YourEventMask, DoNotPropagateMask As IntPtr
        Public OverrideRedirect As Integer
        Public Screen As IntPtr
    End Structure

    ''' <summary>Whether the form's window is mapped on the screen (map state IsViewable).</summary>
    Private Shared Function IsOnScreen(form As Form) As Boolean
        Dim d = XOpenDisplay(IntPtr.Zero)
        Dim attributes As New XWindowAttributes()
        ' The status result is ignored; on failure the structure keeps its zeroed fields, MapState
        ' reads 0 and the function answers False.
        XGetWindowAttributes(d, form.Handle, attributes)
        XCloseDisplay(d)
        ' IsViewable means the window is mapped and so are all its ancestors, so a window hidden
        ' through its outer window would not count.
        Return attributes.MapState = 2
    End Function

    ''' <summary>
    ''' Xvfb has no window manager, so the test does its part: a window manager that minimises or
    ''' restores a window sets or clears _NET_WM_STATE_HIDDEN on the form's outer window.
    ''' </summary>
    Private Shared Sub WindowManagerMinimises(form As Form, minimised As Boolean)
        Dim d = XOpenDisplay(IntPtr.Zero)
        Dim root, outer, children As IntPtr, count As Integer
        ' The property goes on the parent of the form's handle, not on the handle itself.
        XQueryTree(d, form.Handle, root, outer, children, count)
        ' Restoring writes an empty atom list, so _NET_WM_STATE stays on the window but no longer
        ' holds the hidden state.
        Dim atoms = If(minimised, {XInternAtom(d, "_NET_WM_STATE_HIDDEN", False)}, New IntPtr() {})
        ' Type 4 is XA_ATOM; mode 0 replaces the property.
        XChangeProperty(d, outer, XInternAtom(d, "_NET_WM_STATE", False), New IntPtr(4), 32, 0, atoms, atoms.Length)
        XCloseDisplay(d)
    End Sub

    ''' <summary>The main window, shown, on the given tab.</summary>
    Private Shared Function ShowMain(tab As String) As MainForm
        Dim main As New MainForm()
        main.Show()
        ' Tabs and pages are found by control name; DoEvents lets the messages queued by Show and
        ' the tab change run before the caller inspects the window.
        Find(Of TabControl)(main, "tabMain").SelectedTab = Find(Of TabPage)(main, tab)
        Application.DoEvents()
        Return main
    End Function

    <Fact>
    Public Sub SaveStoresEveryFieldAndRaisesChangesOnlyWhenChanged()
        RunSta(Sub()
                   ResetSettings()
                   Using main = ShowMain("tabSettings")
                       Dim s = Find(Of SettingsControl)(main, "settingsControl")
                       ' The two lists record each event's argument in the order raised, and
                       ' applied counts every SettingsApplied.
                       Dim languages As New List(Of String), intervals As New List(Of Integer), applied = 0
                       AddHandler s.LanguageChanged, AddressOf languages.Add
                       AddHandler s.ExpiryIntervalChanged, AddressOf intervals.Add
                       AddHandler s.SettingsApplied, Sub() applied += 1
                       Dim obsPort = StandInProcess.FreePort()
                       ' Index 1 of the language list is saved as "uk" and index 0 as "en", as the
                       ' assertions below show.
                       Find(Of ComboBox)(s, "cmbLanguage").SelectedIndex = 1
                       Find(Of CheckBox)(s, "chkMinimize").Checked = True
                       Find(Of TextBox)(s, "txtWotPath").Text = "/games/wot"
                       Find(Of TextBox)(s, "txtObsHost").Text = "127.0.0.1"
                       Find(Of NumericUpDown)(s, "numObsPort").Value = obsPort
                       Find(Of TextBox)(s, "txtObsPassword").Text = "secret"
                       Find(Of CheckBox)(s, "chkObsAuto").Checked = True
                       ' Index 1 of the expiry list is stored as 2 hours.
                       s.cmbExpiryInterval.SelectedIndex = 1
                       Dim save = Find(Of Button)(s, "btnSave")
                       save.PerformClick()

                       ' Reload rereads the persisted values, so the assertions check what Save
                       ' wrote rather than what is only held in memory.
                       My.Settings.Reload()
                       Assert.Equal({"uk", "/games/wot", "127.0.0.1", "secret"},
                                    {My.Settings.UILanguage, My.Settings.WotInstallPath, My.Settings.ObsHost, My.Settings.ObsPassword})
                       Assert.Equal({obsPort, 2}, {My.Settings.ObsPort, My.Settings.SubExpiryCheckIntervalHours})
                       Assert.True(My.Settings.MinimizeToTray AndAlso My.Settings.ObsAutoConnect)
                       Assert.Equal({"uk"}, languages)
                       Assert.Equal({2}, intervals)

                       ' Saving again unchanged raises neither; a language change alone raises only its own.
                       save.PerformClick()
                       Find(Of ComboBox)(s, "cmbLanguage").SelectedIndex = 0
                       save.PerformClick()
                       Assert.Equal({"uk", "en"}, languages)
                       Assert.Equal({2}, intervals)
                       ' Three saves give three SettingsApplied, while LanguageChanged fired twice
                       ' (uk, then en) and ExpiryIntervalChanged once, since the interval never
                       ' changed after the first save.
                       Assert.Equal(3, applied)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub SettingsTabShowsSavedValuesWithFallbacksAndHelp()
        RunSta(Sub()
                   ResetSettings()
                   My.Settings.UILanguage = "uk"
                   ' A zero port and a 9 hour interval are both out of range, so the tab must show
                   ' its fallbacks.
                   My.Settings.ObsPort = 0
                   My.Settings.SubExpiryCheckIntervalHours = 9
                   Dim titles As New List(Of String)
                   ' The timer sits in the Using block so it is disposed together with the window.
                   Using main = ShowMain("tabSettings"), closer As New Timer With {.Interval = 100}
                       Dim s = Find(Of SettingsControl)(main, "settingsControl")
                       Assert.Equal("uk - Українська", Find(Of ComboBox)(s, "cmbLanguage").Text)
                       ' A port of zero shows 4455; an interval outside 1 to 8 hours shows 4 h.
                       Assert.Equal(4455D, Find(Of NumericUpDown)(s, "numObsPort").Value)
                       Assert.Equal("4 h", s.cmbExpiryInterval.Text)
                       ' Nothing at start set an OBS status, so it reads not connected.
                       Assert.Equal(My.Resources.Strings.Obs_Status_Disconnected, Find(Of Label)(s, "lblObsStatus").Text)

                       ' Each help button opens a dialog with its text; the timer closes it.
                       AddHandler closer.Tick, Sub()
                                                   ' ToList takes a snapshot because Close changes
                                                   ' OpenForms during the loop; only modal forms are
                                                   ' taken, so the main window is left alone, and
                                                   ' Controls(0) of the dialog holds its body text.
                                                   For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList()
                                                       titles.Add(f.Text & ": " & f.Controls(0).Text)
                                                       f.Close()
                                                   Next
                                               End Sub
                       ' ShowDialog blocks each PerformClick until its dialog closes, so the timer
                       ' must run first; its ticks are handled inside the dialog's own message
                       ' loop.
                       closer.Start()
                       s.btnHelpGeneral.PerformClick()
                       s.btnHelpObs.PerformClick()
                   End Using
                   ' The titles come in click order, general before OBS.
                   Assert.Equal({My.Resources.Strings.Help_SettingsGeneral_Header & ": " & My.Resources.Strings.Help_SettingsGeneral_Body,
                                 My.Resources.Strings.Help_SettingsObs_Header & ": " & My.Resources.Strings.Help_SettingsObs_Body}, titles)
               End Sub)
    End Sub

    <Fact>
    Public Sub MinimisingHidesToTheTrayAndShowBringsTheWindowBack()
        RunSta(Sub()
                   ResetSettings()
                   Using main = ShowMain("tabStatistics")
                       Dim notify = Find(Of NotifyIcon)(main, "notify")
                       ' With the setting off, a minimised window stays a minimised window.
                       WindowManagerMinimises(main, True)
                       ' PumpUntil is expected to run out its 1000 ms here, since the window must
                       ' stay visible.
                       Assert.False(PumpUntil(Function() Not main.Visible, 1000))
                       WindowManagerMinimises(main, False)

                       ' The setting is changed without saving, and the next minimise already
                       ' hides the window, so the form reads the setting when the resize happens.
                       My.Settings.MinimizeToTray = True
                       WindowManagerMinimises(main, True)
                       Assert.True(PumpUntil(Function() Not main.Visible))
                       Assert.True(notify.Visible)

                       Find(Of ToolStripMenuItem)(main, "trayShowItem").PerformClick()
                       WindowManagerMinimises(main, False)
                       ' The window manager's restore is needed as well as the tray item before
                       ' the form reports Normal.
                       Assert.True(PumpUntil(Function() main.WindowState = FormWindowState.Normal))
                       ' Under Mono, Show raises Resize while still minimised, so the form hides once more before
                       ' WindowState = Normal maps the window again: it is back on screen though Visible stays False.
                       Assert.True(IsOnScreen(main))

                       Find(Of ToolStripMenuItem)(main, "trayExitItem").PerformClick()
                       ' The tray Exit hides the icon again.
                       Assert.False(notify.Visible)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub ClosingTheWindowAfterTheTrayIconShowedDisposesTheIcon()
        RunSta(Sub()
                   ResetSettings()
                   My.Settings.MinimizeToTray = True
                   Dim main = ShowMain("tabStatistics")
                   Dim notify = Find(Of NotifyIcon)(main, "notify")
                   Dim disposed = False
                   AddHandler notify.Disposed, Sub() disposed = True
                   WindowManagerMinimises(main, True)
                   ' The icon must first have been shown by a minimise; only then does the close
                   ' below have an icon to dispose.
                   Assert.True(PumpUntil(Function() notify.Visible))
                   Find(Of ToolStripMenuItem)(main, "trayShowItem").PerformClick()
                   WindowManagerMinimises(main, False)
                   Application.DoEvents()
                   ' The window's own close, not the tray's Exit: the form's container disposes the icon.
                   main.Close()
                   ' Disposal may come after Close returns, so both flags are pumped for.
                   Assert.True(PumpUntil(Function() disposed AndAlso main.IsDisposed))
               End Sub)
    End Sub

    <Fact>
    Public Sub AboutShowsVersionAndTextsAndLinksStartExplorer()
        ' The explorer.exe stand-in on PATH hands the URL to xdg-open, whose browser here writes it down.
        Dim dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        Dim calls = Path.Combine(dir, "calls.txt")
        Dim browser = Path.Combine(dir, "browser")
        ' The script appends its first argument, the URL, as one line to calls.txt.
        File.WriteAllText(browser, "#!/bin/sh" & vbLf & "echo ""$1"" >> '" & calls & "'" & vbLf)
        ' File.WriteAllText creates the script without the execute bit, and the script could not
        ' be run without it.
        Process.Start("chmod", "+x """ & browser & """").WaitForExit()
        ' The stubs folder is found four levels above the test output folder.
        Dim stubs = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "..", "..", "..", "..", "stubs"))
        RunSta(Sub()
                   ResetSettings()
                   Using main = ShowMain("tabAbout")
                       Dim about = Find(Of AboutControl)(main, "aboutControl")
                       ' ToString(3) gives major.minor.build, the form the label uses.
                       Assert.Equal("Version " & GetType(MainForm).Assembly.GetName().Version.ToString(3), Find(Of Label)(about, "lblVersion").Text)
                       Dim content = Find(Of RichTextBox)(about, "txtContent").Text
                       Assert.StartsWith("WotStreamPlus is a desktop helper for World of Tanks streamers.", content)
                       Assert.Contains("Features:", content)
                       Assert.Equal({"Website:", "Releases:"}, {Find(Of Label)(about, "lblWebsiteLabel").Text, Find(Of Label)(about, "lblReleasesLabel").Text})

                       Dim link = Find(Of LinkLabel)(about, "lnkReleases")
                       ' OnLinkClicked is protected, so it is called by reflection with the first
                       ' link, which runs the LinkClicked handlers as a real click would.
                       Dim click = Sub() GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                                       Invoke(link, {New LinkLabelLinkClickedEventArgs(link.Links(0))})
                       ' Without explorer.exe the start fails, and the click does nothing.
                       click()
                       ' PATH is saved so that the Finally block can restore it and clear BROWSER,
                       ' keeping other tests in the same process unaffected.
                       Dim oldPath = Environment.GetEnvironmentVariable("PATH")
                       Try
                           ' The stubs folder is put first, with the Linux ':' separator, so its
                           ' explorer.exe is found before any other.
                           Environment.SetEnvironmentVariable("PATH", stubs & ":" & oldPath)
                           Environment.SetEnvironmentVariable("BROWSER", browser)
                           click()
                           ' The process starts on its own, so the test pumps until the script has
                           ' written the file.
                           Assert.True(PumpUntil(Function() File.Exists(calls)))
                       Finally
                           Environment.SetEnvironmentVariable("PATH", oldPath)
                           Environment.SetEnvironmentVariable("BROWSER", Nothing)
                       End Try
                       ' The file holds exactly one line, which shows the earlier click without
                       ' the changed PATH started nothing.
                       Assert.Equal("https://wotstream.example/releases", File.ReadAllText(calls).Trim())
                   End Using
               End Sub)
    End Sub
End Class
