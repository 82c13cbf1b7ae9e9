Imports System.Collections.ObjectModel
Imports Microsoft.VisualBasic.ApplicationServices

''' <summary>The program's start as My.MyApplication runs it: consent, sign-in, main window.</summary>
<Collection("UI")>
Public Class StartTests

    ''' <summary>The application class itself, with its protected start made callable.</summary>
    Private Class StartingApp
        Inherits WotStreamPlus.My.MyApplication

        ''' <summary>
        ''' Start hands OnStartup an empty argument list and returns its Boolean unchanged. The
        ''' tests expect False when the consent or sign-in dialog is left without going on, and True
        ''' when a saved session lets the start through.
        ''' </summary>
        Public Function Start() As Boolean
            Return OnStartup(New StartupEventArgs(New ReadOnlyCollection(Of String)(New String() {})))
        End Function

        ''' <summary>
        ''' OnCreateMainForm builds the window and assigns MainForm, which is then returned. It is
        ''' called only after Start has returned True, the same order the application framework
        ''' uses.
        ''' </summary>
        Public Function CreateMainForm() As Form
            OnCreateMainForm()
            Return MainForm
        End Function
    End Class

    ''' <summary>Answers each dialog the start shows with the given action, and records their types.</summary>
    Private Shared Function AnswerDialogs(seen As List(Of Type), answer As Action(Of Form)) As Timer
        ' The timer ticks on the UI thread every 100 ms. Because it is message based, it keeps
        ' ticking inside the modal loops of the dialogs that Start shows, so the dialogs get
        ' answered while Start is blocked.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   ' The list is copied first because answering a dialog closes
                                   ' it, which changes Application.OpenForms during the loop.
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       ' Each form type is answered once. The seen list also keeps
                                       ' the order in which the dialog types appeared, which the
                                       ' tests compare.
                                       If f.Visible AndAlso Not seen.Contains(f.GetType()) Then
                                           seen.Add(f.GetType())
                                           Try
                                               answer(f)
                                           Catch
                                               ' A failed answer still closes the dialog, so the start goes on and the test reports it.
                                               f.Close()
                                           End Try
                                       End If
                                   Next
                               End Sub
        ' The caller's Using disposes the returned timer once Start returns, so no later form gets
        ' answered.
        timer.Start()
        Return timer
    End Function

    <Fact>
    Public Sub DecliningConsentEndsTheStart()
        RunSta(Sub()
                   ResetSettings()
                   Dim seen As New List(Of Type)
                   ' Only the consent dialog should appear. Clicking its exit button must end the
                   ' start before any sign-in form is shown.
                   Using AnswerDialogs(seen, Sub(f) Find(Of Button)(f, "btnExit").PerformClick())
                       Assert.False(New StartingApp().Start())
                   End Using
                   Assert.Equal({GetType(ConsentForm)}, seen)
                   ' ResetSettings leaves ConsentedVersion empty, and declining must not write it.
                   Assert.Equal("", My.Settings.ConsentedVersion)
               End Sub)
    End Sub

    <Fact>
    Public Sub AgreeingLeadsToSignIn()
        RunSta(Sub()
                   ResetSettings()
                   Dim seen As New List(Of Type)
                   ' The consent form is agreed to, and every other dialog (here the sign-in form)
                   ' is closed without signing in.
                   Using AnswerDialogs(seen, Sub(f)
                                                 If TypeOf f Is ConsentForm Then
                                                     Find(Of Button)(f, "btnAgree").PerformClick()
                                                 Else
                                                     f.Close()
                                                 End If
                                             End Sub)
                       ' Closing the sign-in form without signing in ends the start too.
                       Assert.False(New StartingApp().Start())
                   End Using
                   Assert.Equal({GetType(ConsentForm), GetType(LoginForm)}, seen)
                   ' Agreeing stores the running program's version, so the consent is tied to that
                   ' version.
                   Assert.Equal(My.Application.Info.Version.ToString(), My.Settings.ConsentedVersion)
               End Sub)
    End Sub

    <Fact>
    Public Sub SavedSessionOpensTheMainWindowWithItsTabs()
        RunSta(Sub()
                   ResetSettings()
                   ' A consent for the current version plus a saved account id and token is what
                   ' lets Start pass without any dialog, as the empty seen list below checks.
                   My.Settings.ConsentedVersion = My.Application.Info.Version.ToString()
                   My.Settings.WotAccountId = 500123
                   My.Settings.ServerAuthToken = "saved-token"
                   Dim seen As New List(Of Type)
                   Dim app As New StartingApp()
                   Using AnswerDialogs(seen, Sub(f) f.Close())
                       Assert.True(app.Start())
                   End Using
                   Assert.Empty(seen)
                   Using main = app.CreateMainForm()
                       main.Show()
                       ' DoEvents processes the messages queued by Show before the tab pages are
                       ' read.
                       Application.DoEvents()
                       Dim tabs = Find(Of TabControl)(main, "tabMain").TabPages.Cast(Of TabPage).Select(Function(t) t.Text)
                       ' The tab titles are compared in order, so adding or moving a tab changes
                       ' this list.
                       Assert.Equal({"Statistics", "Onslaught", "Ladder", "Versus", "YouTube", "Settings", "About"}, tabs)
                   End Using
               End Sub)
    End Sub
End Class
