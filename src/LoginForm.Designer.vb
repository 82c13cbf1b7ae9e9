Partial Class LoginForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    Private lblTitle As Label
    Private lblSubtitle As Label
    Private lblRealm As Label
    Private cmbRealm As ComboBox
    Private btnLogin As Button
    Private lblStatus As Label

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()

        lblTitle = New Label()
        lblSubtitle = New Label()
        lblRealm = New Label()
        cmbRealm = New ComboBox()
        btnLogin = New Button()
        lblStatus = New Label()
        SuspendLayout()

        ' lblTitle
        lblTitle.Text = "Sign in to WotStreamPlus"
        lblTitle.Font = New Font("Segoe UI", 14, FontStyle.Bold)
        lblTitle.AutoSize = True
        lblTitle.Location = New Point(30, 28)

        ' lblSubtitle
        lblSubtitle.Text = "Use your World of Tanks account to continue."
        lblSubtitle.Font = New Font("Segoe UI", 9)
        lblSubtitle.ForeColor = Color.Gray
        lblSubtitle.AutoSize = True
        lblSubtitle.Location = New Point(30, 60)

        ' lblRealm
        lblRealm.Text = "Region:"
        lblRealm.AutoSize = True
        lblRealm.Font = New Font("Segoe UI", 9)
        lblRealm.Location = New Point(30, 104)

        ' cmbRealm
        cmbRealm.DropDownStyle = ComboBoxStyle.DropDownList
        cmbRealm.Items.AddRange({"EU", "NA", "ASIA", "RU"})
        cmbRealm.SelectedIndex = 0
        cmbRealm.Location = New Point(86, 100)
        cmbRealm.Width = 90
        cmbRealm.Font = New Font("Segoe UI", 9)

        ' btnLogin
        btnLogin.Text = "Login with World of Tanks"
        btnLogin.Size = New Size(220, 38)
        btnLogin.Location = New Point(30, 144)
        btnLogin.Font = New Font("Segoe UI", 10)

        ' lblStatus
        lblStatus.Text = ""
        lblStatus.AutoSize = False
        lblStatus.Size = New Size(360, 36)
        lblStatus.Location = New Point(30, 196)
        lblStatus.Font = New Font("Segoe UI", 8.5F)
        lblStatus.ForeColor = Color.DimGray

        ' LoginForm
        Text = "WotStreamPlus"
        ClientSize = New Size(420, 252)
        FormBorderStyle = FormBorderStyle.FixedSingle
        MaximizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        Controls.AddRange({lblTitle, lblSubtitle, lblRealm, cmbRealm, btnLogin, lblStatus})
        ResumeLayout(False)
        PerformLayout()
    End Sub

End Class
