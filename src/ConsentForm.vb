''' <summary>
''' Shows a consent prompt and reports the user's choice through DialogResult: OK from the agree
''' button, Cancel from the exit button, each then closing the form. Handlers are attached in the
''' constructor after InitializeComponent creates the controls, and all visible texts come from
''' localized string resources at load.
''' </summary>
Public Class ConsentForm
    Public Sub New()
        InitializeComponent()
        AddHandler Me.Load, AddressOf ConsentForm_Load
        AddHandler lnkFullTerms.LinkClicked, AddressOf LnkFullTerms_LinkClicked
        AddHandler btnAgree.Click, AddressOf BtnAgree_Click
        AddHandler btnExit.Click, AddressOf BtnExit_Click
    End Sub

    Private Sub ConsentForm_Load(sender As Object, e As EventArgs)
        Me.Text = My.Resources.Strings.Consent_Title
        lblSummary.Text = My.Resources.Strings.Consent_Summary
        lnkFullTerms.Text = My.Resources.Strings.Consent_FullTermsLink
        btnAgree.Text = My.Resources.Strings.Consent_Agree
        btnExit.Text = My.Resources.Strings.Consent_Exit
    End Sub

    Private Sub LnkFullTerms_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        ' A modal form is hidden, not disposed, when closed, so the Using block disposes this
        ' throwaway terms dialog after ShowDialog returns.
        Using dlg As New Form()
            dlg.Text = My.Resources.Strings.Consent_FullTermsTitle
            dlg.Size = New Size(620, 520)
            dlg.MinimumSize = New Size(400, 320)
            dlg.StartPosition = FormStartPosition.CenterParent
            dlg.ShowInTaskbar = False

            Dim tb As New TextBox()
            tb.Multiline = True
            tb.ReadOnly = True
            tb.ScrollBars = ScrollBars.Vertical
            tb.Dock = DockStyle.Fill
            tb.Font = New Font("Segoe UI", 9.5F)
            tb.BackColor = SystemColors.Window
            tb.Text = My.Resources.Strings.Consent_FullTerms
            dlg.Controls.Add(tb)

            ' Passing Me as owner lets CenterParent place the dialog over this form.
            dlg.ShowDialog(Me)
        End Using
    End Sub

    Private Sub BtnAgree_Click(sender As Object, e As EventArgs)
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub BtnExit_Click(sender As Object, e As EventArgs)
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
