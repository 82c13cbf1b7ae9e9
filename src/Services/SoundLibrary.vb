' Builds a list of sound entries from the mp3 and wav files in one folder, each with a display
' name and a cost. Names and costs saved earlier are overlaid from a JSON file in the writable app
' directory. LoadFolder fills the list that FindByName searches, and SaveConfig writes the current
' entries back to the same JSON file that LoadFolder reads.
Imports System.Text.Json

Namespace Services

Public Class SoundEntry
    Public Property DisplayName As String
    Public Property FileName As String
    Public Property FilePath As String
    ''' <summary>
    ''' A file with no saved entry keeps this default cost of 50.
    ''' </summary>
    Public Property Cost As Integer = 50
End Class

Public Class SoundLibrary

    ''' <summary>
    ''' The saved file has a fixed name under AppPaths.WritableDir and does not depend on which
    ''' folder is loaded.
    ''' </summary>
    Private ReadOnly _configPath As String = IO.Path.Combine(AppPaths.WritableDir, "sound-config.json")
    Private _folder As String = String.Empty
    Private ReadOnly _entries As New List(Of SoundEntry)

    Public ReadOnly Property Entries As IReadOnlyList(Of SoundEntry)
        Get
            Return _entries
        End Get
    End Property

    ''' <summary>Enumerate all mp3/wav files in <paramref name="folderPath"/> and load saved costs.</summary>
    Public Sub LoadFolder(folderPath As String)
        _folder = If(folderPath, String.Empty)
        ' The list is cleared first, so a null, empty or missing folder leaves it empty.
        _entries.Clear()
        If String.IsNullOrEmpty(_folder) OrElse Not IO.Directory.Exists(_folder) Then Return

        Dim saved = ReadSavedConfig()
        For Each f In IO.Directory.EnumerateFiles(_folder, "*.*")
            ' Extensions are compared in lower case, so .MP3 and .Wav also match, and all other
            ' files are skipped.
            Select Case IO.Path.GetExtension(f).ToLowerInvariant()
                Case ".mp3", ".wav"
                    Dim entry As New SoundEntry With {
                        .FileName = IO.Path.GetFileName(f),
                        .FilePath = f,
                        .DisplayName = IO.Path.GetFileNameWithoutExtension(f),
                        .Cost = 50
                    }
                    ' Saved entries are matched by file name ignoring case. A saved null
                    ' DisplayName keeps the file's base name.
                    Dim s = saved.FirstOrDefault(Function(x) String.Equals(x.FileName, entry.FileName, StringComparison.OrdinalIgnoreCase))
                    If s IsNot Nothing Then
                        entry.DisplayName = If(s.DisplayName, entry.DisplayName)
                        entry.Cost = s.Cost
                    End If
                    _entries.Add(entry)
            End Select
        Next
    End Sub

    Public Function FindByName(name As String) As SoundEntry
        If String.IsNullOrEmpty(name) Then Return Nothing
        ' Matches either the display name or the file base name, ignoring case. The first entry in
        ' folder enumeration order wins.
        Return _entries.FirstOrDefault(Function(e) _
            String.Equals(e.DisplayName, name, StringComparison.OrdinalIgnoreCase) OrElse
            String.Equals(IO.Path.GetFileNameWithoutExtension(e.FileName), name, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Sub SaveConfig()
        Dim list = _entries.Select(Function(e) New SoundSaveEntry With {.FileName = e.FileName, .DisplayName = e.DisplayName, .Cost = e.Cost}).ToList()
        ' Rewrites the whole file from the loaded entries, so saved settings for files no longer
        ' in the folder are dropped.
        IO.File.WriteAllText(_configPath, JsonSerializer.Serialize(list))
    End Sub

    Private Function ReadSavedConfig() As List(Of SoundSaveEntry)
        If Not IO.File.Exists(_configPath) Then Return New List(Of SoundSaveEntry)
        Try
            Return JsonSerializer.Deserialize(Of List(Of SoundSaveEntry))(IO.File.ReadAllText(_configPath))
        Catch
            ' Unreadable or malformed JSON is treated as having no saved settings.
            Return New List(Of SoundSaveEntry)
        End Try
    End Function

    ''' <summary>
    ''' The saved form keys each entry by FileName and leaves FilePath out, which LoadFolder
    ''' rebuilds from the folder.
    ''' </summary>
    Private Class SoundSaveEntry
        Public Property FileName As String
        Public Property DisplayName As String
        Public Property Cost As Integer
    End Class
End Class

End Namespace
