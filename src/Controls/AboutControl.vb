' Fills an about panel with the app version and localized texts as soon as it is constructed, and
' opens the website or releases page through explorer.exe when a link handler runs.
Namespace Controls
Public Class AboutControl

    Private Const WebsiteUrl As String = "https://wotstream.example"
    Private Const ReleasesUrl As String = "https://wotstream.example/releases"

    Public Sub New()
        InitializeComponent()
        PopulateContent()
    End Sub

    Private Sub PopulateContent()
        ' Version
        Dim version = My.Application.Info.Version
        lblVersion.Text = String.Format(My.Resources.Strings.About_Version, $"{version.Major}.{version.Minor}.{version.Build}")

        ' Links
        lblWebsiteLabel.Text = My.Resources.Strings.About_WebsiteLabel
        lblReleasesLabel.Text = My.Resources.Strings.About_ReleasesLabel

        ' Description + features body text
        Dim desc = My.Resources.Strings.About_Description
        Dim feat = My.Resources.Strings.About_Features

        ' A blank line separates the description from the features list.
        txtContent.Text = desc & Environment.NewLine & Environment.NewLine & feat
    End Sub

    ' === Link click handlers ===

    Private Sub LnkWebsite_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        OpenUrl(WebsiteUrl)
    End Sub

    Private Sub LnkReleases_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        OpenUrl(ReleasesUrl)
    End Sub

    Private Sub OpenUrl(url As String)
        Try
            ' The URL is handed to explorer.exe as its argument, which opens it with the system's
            ' default handler for that address.
            Process.Start(New ProcessStartInfo("explorer.exe", url))
        Catch ex As Exception
            ' Ignore — user can copy URL manually
        End Try
    End Sub

End Class
End Namespace
