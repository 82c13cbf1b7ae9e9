' Wraps a VersusField so its ToString text is VersusRule's display name for that field, not the
' raw value.
Imports WotStreamPlus.Services

Namespace Controls
Friend Class VersusFieldItem
    Public ReadOnly Property Field As VersusField
    Public Sub New(f As VersusField)
        Field = f
    End Sub
    Public Overrides Function ToString() As String
        Return VersusRule.GetFieldDisplayName(Field)
    End Function
End Class
End Namespace
