' Lets the user pick a realm and sign in through a browser, then saves the returned account id,
' nickname and token to settings and passes the token to WotService. On load the realm list is set
' from the saved realm. A click disables the inputs and awaits the login under a cancellation
' source that closing the form cancels. A null account or an error re-enables the inputs and shows
' a message.
Imports System.Threading
Imports System.Windows.Forms
Imports WotStreamPlus.Services

Public Class LoginForm

    Private _loginCts As CancellationTokenSource

    Public Sub New()
        InitializeComponent()
        AddHandler Load, AddressOf LoginForm_Load
        AddHandler btnLogin.Click, AddressOf BtnLogin_Click
    End Sub

    Private Sub LoginForm_Load(sender As Object, e As EventArgs)
        ' A missing setting falls back to "EU"; upper-casing lets a stored "eu" match the "EU"
        ' item.
        Dim saved = If(My.Settings.WotRealm, "EU").ToUpper()
        Dim idx = cmbRealm.Items.IndexOf(saved)
        ' IndexOf gives -1 for a realm not in the list, so the first item is selected instead.
        cmbRealm.SelectedIndex = If(idx >= 0, idx, 0)
    End Sub

    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        ' Null before the first click; otherwise a pending login ends with
        ' OperationCanceledException.
        _loginCts?.Cancel()
        MyBase.OnFormClosing(e)
    End Sub

    Private Sub SetStatus(msg As String)
        ' A login can finish after the form is disposed, so writes to controls are skipped then.
        If IsDisposed Then Return
        lblStatus.Text = msg
    End Sub

    Private Sub EnableControls()
        If IsDisposed Then Return
        btnLogin.Enabled = True
        cmbRealm.Enabled = True
    End Sub

    Private Async Sub BtnLogin_Click(sender As Object, e As EventArgs)
        btnLogin.Enabled = False
        cmbRealm.Enabled = False
        SetStatus("Opening browser — please log in with your WoT account…")

        ' The service gets the lower-case realm, while settings keep the item's own text.
        Dim realm = cmbRealm.SelectedItem.ToString().ToLower()
        My.Settings.WotRealm = cmbRealm.SelectedItem.ToString()
        _loginCts = New CancellationTokenSource()

        Try
            Dim auth = New WotAuthService()
            Dim account = Await auth.StartLoginAsync(realm, _loginCts.Token, 120)

            If IsDisposed Then Return

            If account Is Nothing Then
                SetStatus("Login was cancelled or timed out. Try again.")
                EnableControls()
                Return
            End If

            My.Settings.WotAccountId    = account.AccountId
            My.Settings.WotNickname     = account.Nickname
            My.Settings.ServerAuthToken = account.Token
            My.Settings.Save()
            WotService.Configure(account.Token)
            ' Closing with OK tells whoever showed the dialog that the login succeeded.
            DialogResult = DialogResult.OK
            Close()

        Catch ex As OperationCanceledException
            ' Form was closing

        Catch ex As Exception
            If Not IsDisposed Then
                SetStatus($"Login failed: {ex.Message}")
                EnableControls()
            End If
        End Try
    End Sub

End Class
