Imports System.Resources
Imports System.Windows.Forms
Imports System.Globalization
Imports System.Threading

Namespace Localization
Public Class LocalizationManager
    ''' <summary>
    ''' Puts the UI thread on the given culture, so that texts read afterwards come in that
    ''' language. An unknown culture name leaves the current culture in place, as at startup.
    ''' </summary>
    Public Shared Sub ApplyCulture(control As Control, lang As String)
        Try
            Dim ci = CultureInfo.GetCultureInfo(lang)
            Thread.CurrentThread.CurrentUICulture = ci
            Thread.CurrentThread.CurrentCulture = ci
        Catch
        End Try
    End Sub
End Class
End Namespace
