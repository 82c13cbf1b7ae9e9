' Copies one season's rank icons out of the game's comp7.pkg, read as a zip archive, into the
' app's writable icons folder. TryUpdateIcons checks the install path and package first, then asks
' FindLatestSeason to choose a season folder, and copies that season's PNGs under 200/.
' OrdinalRank supplies the sort order used for that choice. Outcomes come back as a tuple with a
' message, while I/O exceptions reach the caller.
Imports System.IO
Imports System.IO.Compression

Namespace Services
Public Module WotIconUpdater

    ''' <summary>
    ''' Gives case-insensitive ranks 1–10 to season folders named with English ordinal words, so
    ''' these sort below numeric names and unknown names.
    ''' </summary>
    Private ReadOnly OrdinalRank As New Dictionary(Of String, Integer)(
        StringComparer.OrdinalIgnoreCase) From {
        {"first", 1},
        {"second", 2},
        {"third", 3},
        {"fourth", 4},
        {"fifth", 5},
        {"sixth", 6},
        {"seventh", 7},
        {"eighth", 8},
        {"ninth", 9},
        {"tenth", 10}
    }

    ''' <summary>
    ''' Opens comp7.pkg, finds the newest season folder whose 200px icons are present as PNG,
    ''' and copies those icons to AppPaths.WritableDir\icons.
    ''' </summary>
    Public Function TryUpdateIcons(
            wotInstallPath As String) _
            As (updated As Boolean, season As String, count As Integer, message As String)

        If String.IsNullOrEmpty(wotInstallPath) OrElse
           Not Directory.Exists(wotInstallPath) Then
            Return (False, Nothing, 0, "WoT install path not configured.")
        End If

        Dim pkgPath = Path.Combine(wotInstallPath, "res", "packages", "comp7.pkg")
        If Not File.Exists(pkgPath) Then
            Return (False, Nothing, 0, $"Package not found: {pkgPath}")
        End If

        Dim iconsDir = Path.Combine(AppPaths.WritableDir, "icons")

        ' The Using block disposes the archive on the early returns as well as on success.
        Using zip = ZipFile.OpenRead(pkgPath)
            Dim season = FindLatestSeason(zip)
            If season Is Nothing Then
                Return (False, Nothing, 0, "No season folder with 200px icons found in comp7.pkg.")
            End If

            Dim iconsPrefix = $"comp7/gui/maps/icons/ranks/{season}/200/"
            Dim entries = zip.Entries.
                Where(Function(e) e.FullName.StartsWith(iconsPrefix, StringComparison.OrdinalIgnoreCase) _
                               AndAlso e.FullName.EndsWith(".png", StringComparison.OrdinalIgnoreCase)).
                ToList()
            ' FindLatestSeason only needs some entry under 200/, which need not be a PNG, so this
            ' can still find nothing.
            If entries.Count = 0 Then
                Return (False, season, 0, $"No PNG icons found for season '{season}'.")
            End If

            Directory.CreateDirectory(iconsDir)
            Dim copied = 0
            For Each entry In entries
                Dim fileName = Path.GetFileName(entry.FullName)
                ' Subfolders are flattened to the bare file name, and File.Create truncates
                ' existing files, so a later entry with the same name replaces an earlier one.
                Dim dest = Path.Combine(iconsDir, fileName)
                Using src = entry.Open(), dst = File.Create(dest)
                    src.CopyTo(dst)
                End Using
                copied += 1
            Next

            Return (True, season, copied, $"Copied {copied} icons from season '{season}' to icons\.")
        End Using
    End Function

    ''' <summary>
    ''' Returns the highest-ranked season folder name that holds PNG icons
    ''' and also has a 200/ subdirectory.
    ''' </summary>
    Private Function FindLatestSeason(zip As ZipArchive) As String
        Const IconsRoot = "comp7/gui/maps/icons/ranks/"

        Dim pngEntries = zip.Entries.
            Where(Function(e) e.FullName.StartsWith(IconsRoot, StringComparison.OrdinalIgnoreCase) _
                           AndAlso e.FullName.EndsWith(".png", StringComparison.OrdinalIgnoreCase))

        Dim seasonNames = pngEntries.
            Select(Function(e) e.FullName.Substring(IconsRoot.Length)) _
            .Select(Function(rest)
                        ' Requiring i > 0 drops PNGs sitting directly under the ranks root and
                        ' paths with an empty segment.
                        Dim i = rest.IndexOf("/"c)
                        Return If(i > 0, rest.Substring(0, i), Nothing)
                    End Function) _
            .Where(Function(s) s IsNot Nothing) _
            .Distinct(StringComparer.OrdinalIgnoreCase)

        Dim candidates = seasonNames.
            Where(Function(s)
                      Dim prefix = $"{IconsRoot}{s}/200/"
                      Return zip.Entries.Any(Function(e) e.FullName.StartsWith(prefix, StringComparison.OrdinalIgnoreCase))
                  End Function).
            ToList()

        If candidates.Count = 0 Then Return Nothing

        ' Ordinal words rank 1–10, numbers rank 100 plus their value, and anything else ranks 999.
        ' For example, "second", "fifth" and "4" get keys 2, 5 and 104, so "4" wins. Equal keys
        ' keep their archive order, so Last takes the later one.
        Return candidates.
            OrderBy(Function(s)
                        Dim v As Integer
                        If OrdinalRank.TryGetValue(s, v) Then Return v
                        Dim seasonNumber As Integer
                        If Integer.TryParse(s, seasonNumber) Then Return seasonNumber + 100
                        Return 999
                    End Function).
            Last()
    End Function

End Module
End Namespace
