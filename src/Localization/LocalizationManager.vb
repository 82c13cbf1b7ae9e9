Imports System.Resources
Imports System.Windows.Forms

Namespace Localization
Public Class LocalizationManager
    Public Shared Sub ApplyCulture(control As Control, lang As String)
    End Sub
End Class
End Namespace
