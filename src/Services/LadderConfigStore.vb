Imports System.IO
Imports Newtonsoft.Json

Namespace Services
Public Class LadderStairSave
    Public Property Number As Integer
    Public Property DamageGoal As Integer
    Public Property FragsGoal As Integer?
    Public Property Prize As String = String.Empty
    Public Property Retries As Integer?
End Class

Public Class LadderSaveData
    Public Property Players As New List(Of String)
    Public Property Stairs As New List(Of LadderStairSave)
End Class

Friend NotInheritable Class LadderConfigStore
    Private Shared ReadOnly FilePath As String =
        Path.Combine(AppPaths.WritableDir, "ladder-config.json")

    Public Shared Sub Save(players As IEnumerable(Of String), stairs As IEnumerable(Of LadderStair))
        Try
            Dim data As New LadderSaveData()
            For Each p In players
                data.Players.Add(p)
            Next
            For Each s In stairs
                data.Stairs.Add(New LadderStairSave() With {
                    .Number = s.Number,
                    .DamageGoal = s.DamageGoal,
                    .FragsGoal = s.FragsGoal,
                    .Prize = s.Prize,
                    .Retries = s.Retries
                })
            Next
            ' Any error while copying or writing is caught and discarded, so callers get no signal
            ' that the save failed.
            File.WriteAllText(FilePath, JsonConvert.SerializeObject(data, Formatting.Indented))
        Catch
        End Try
    End Sub

    Public Shared Function Load() As LadderSaveData
        Try
            If Not File.Exists(FilePath) Then Return Nothing
            ' A file holding the JSON literal null also yields Nothing, so callers must check the
            ' result.
            Return JsonConvert.DeserializeObject(Of LadderSaveData)(File.ReadAllText(FilePath))
        Catch
            Return Nothing
        End Try
    End Function
End Class
End Namespace
