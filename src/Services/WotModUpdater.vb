Imports System.IO
Imports System.Xml

Namespace Services
Public Module WotModUpdater

    ''' <summary>
    ''' Reads the game version string from version.xml e.g. "2.1.1.3"
    ''' </summary>
    Public Function ReadGameVersion(wotInstallPath As String) As String
        Dim xmlPath = Path.Combine(wotInstallPath, "version.xml")
        If Not File.Exists(xmlPath) Then Return Nothing

        Dim doc As New XmlDocument()
        doc.Load(xmlPath)

        ' <version> element text looks like "v.2.1.1.3 #1302" - extract just the version number
        Dim node = doc.DocumentElement?.SelectSingleNode("version")
        ' Falls back to a version element anywhere in the document when the root has no direct
        ' version child.
        If node Is Nothing Then node = doc.SelectSingleNode("//version")
        If node Is Nothing Then Return Nothing

        Dim raw = node.InnerText
        If String.IsNullOrWhiteSpace(raw) Then Return Nothing

        ' Parse out just the version number  ("v.2.1.1.3 #1302" -> "2.1.1.3")
        ' Strip build suffix like " #1302"
        Dim hashIdx = raw.IndexOf("#"c)
        If hashIdx >= 0 Then raw = raw.Substring(0, hashIdx)
        raw = raw.Trim()
        If raw.StartsWith("v.", StringComparison.OrdinalIgnoreCase) Then
            raw = raw.Substring(2).Trim()
        End If
        Return raw
    End Function

    ''' <summary>
    ''' Compares game version from version.xml against the mods\{version}\ folder.
    ''' If the wotmod is not there yet, copies it from common\ into mods\{version}\.
    ''' Returns (deployed As Boolean, gameVersion As String, message As String).
    ''' </summary>
    Public Function TryUpdate(
            wotInstallPath As String) _
            As (deployed As Boolean, gameVersion As String, message As String)

        If String.IsNullOrEmpty(wotInstallPath) OrElse
           Not Directory.Exists(wotInstallPath) Then
            Return (False, Nothing, "WoT install path not configured.")
        End If

        Dim gameVersion = ReadGameVersion(wotInstallPath)
        If String.IsNullOrEmpty(gameVersion) Then
            Return (False, Nothing, "Could not read version.xml.")
        End If

        ' The bundled wotmod in common\
        Dim commonDir = Path.Combine(AppPaths.InstallDir, "common")
        Dim bundledWotmods = If(Directory.Exists(commonDir),
                                 Directory.GetFiles(commonDir, "*.wotmod"),
                                 Array.Empty(Of String)())
        If bundledWotmods.Length = 0 Then
            Return (False, gameVersion, "No .wotmod file found in common\ directory.")
        End If

        ' Only one bundled file is deployed. When several exist, which one comes first depends on
        ' the order Directory.GetFiles returns them.
        Dim wotmodSource = bundledWotmods(0)
        Dim targetDir = Path.Combine(wotInstallPath, "mods", gameVersion)
        Dim wotmodDest = Path.Combine(targetDir, Path.GetFileName(wotmodSource))

        ' Already deployed - update GameVersion in settings if it changed, otherwise do nothing
        If File.Exists(wotmodDest) Then
            ' Settings are saved only when the value differs, so repeated calls on an unchanged
            ' install write nothing.
            If My.Settings.WotGameVersion <> gameVersion Then
                My.Settings.WotGameVersion = gameVersion
                My.Settings.Save()
            End If
            Return (False, gameVersion, $"Wotmod already present in mods\{gameVersion}\.")
        End If

        ' New version - create folder and copy
        Directory.CreateDirectory(targetDir)

        ' This copy does not overwrite and throws if the file appeared since the check above. Any
        ' exception leaves the stored version unchanged.
        File.Copy(wotmodSource, wotmodDest)

        ' Persist the game version the wotmod was deployed for
        My.Settings.WotGameVersion = gameVersion
        My.Settings.Save()

        Return (True, gameVersion, $"Wotmod deployed to mods\{gameVersion}\.")
    End Function

End Module
End Namespace
