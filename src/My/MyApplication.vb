Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports WotStreamPlus.Services

Namespace My

    ''' <summary>
    ''' Startup checks before the UI is shown:
    ''' - Privacy notice → ConsentForm appears until accepted for the current version.
    ''' - Returning user  → the saved session is reused and MainForm loads immediately.
    ''' - First launch    → LoginForm appears first.
    ''' </summary>
    Partial Class MyApplication

        ''' <summary>
        ''' Reads the saved UI culture (or the language left in a legacy setup file) before
        ''' any form is created, so the entire session starts in the right language.
        ''' </summary>
        Private Shared Sub ApplySavedCulture()
            If String.IsNullOrWhiteSpace(Settings.UILanguage) Then
                Dim legacy = Path.Combine(AppPaths.WritableDir, "setup-lang.txt")
                If File.Exists(legacy) Then
                    Try
                        Dim lang = File.ReadAllText(legacy).Trim()
                        Settings.UILanguage = lang
                        Settings.Save()
                    Catch
                    End Try
                    ' Deletion is attempted even when reading or saving failed. The legacy file is
                    ' read again only if deletion fails.
                    Try : File.Delete(legacy) : Catch : End Try
                End If
            End If

            Dim name = Settings.UILanguage

            If Not String.IsNullOrWhiteSpace(name) Then
                Try
                    ' An unknown culture name throws and is ignored, leaving the system culture in
                    ' place.
                    Dim ci = CultureInfo.GetCultureInfo(name)
                    Thread.CurrentThread.CurrentUICulture = ci
                    Thread.CurrentThread.CurrentCulture = ci
                Catch
                End Try
            End If
        End Sub

        ''' <summary>Returns True when a previous successful login exists in user settings.</summary>
        Private Shared Function HasStoredSession() As Boolean
            ' Both the account id and the token are required. Either one missing sends the user to
            ' LoginForm.
            Return Settings.WotAccountId > 0 AndAlso Not String.IsNullOrEmpty(Settings.ServerAuthToken)
        End Function

        ''' <summary>
        ''' Returns True when the privacy notice has been accepted for the current major.minor version.
        ''' </summary>
        Private Shared Function HasConsented() As Boolean
            Dim consented = Settings.ConsentedVersion
            If String.IsNullOrEmpty(consented) Then Return False
            Try
                Dim cv As New Version(consented)
                Dim av As Version = My.Application.Info.Version
                Return cv.Major = av.Major AndAlso cv.Minor = av.Minor
            Catch
                ' A stored value that Version cannot parse counts as no consent, so the notice is
                ' shown again.
                Return False
            End Try
        End Function

        Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) _
            Handles Me.Startup

            ' This must run before ConsentForm, the first form created, so every window uses the
            ' saved language.
            ApplySavedCulture()

            If Not HasConsented() Then
                Dim consentResult As DialogResult = (New ConsentForm()).ShowDialog()
                If consentResult <> DialogResult.OK Then
                    ' Cancelling Startup ends the application before MainForm is created, so
                    ' declining consent exits without showing any window.
                    e.Cancel = True
                    Return
                End If
                Settings.ConsentedVersion = My.Application.Info.Version.ToString()
                Settings.Save()
            End If

            If HasStoredSession() Then
                WotStreamPlus.Services.WotService.Configure(Settings.ServerAuthToken)
            Else
                Dim loginResult As DialogResult = (New LoginForm()).ShowDialog()
                If loginResult <> DialogResult.OK Then
                    e.Cancel = True
                End If
            End If
        End Sub

    End Class

End Namespace
