Namespace Controls
Partial Class AboutControl
    Inherits System.Windows.Forms.UserControl
    Private components As System.ComponentModel.IContainer

    Private pnlHeader As System.Windows.Forms.Panel
    Private lblAppName As System.Windows.Forms.Label
    Private lblVersion As System.Windows.Forms.Label
    Private txtContent As System.Windows.Forms.RichTextBox
    Private pnlLinks As System.Windows.Forms.Panel
    Private lblWebsiteLabel As System.Windows.Forms.Label
    Private lnkWebsite As System.Windows.Forms.LinkLabel
    Private lblReleasesLabel As System.Windows.Forms.Label
    Private lnkReleases As System.Windows.Forms.LinkLabel

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlHeader = New System.Windows.Forms.Panel()
        Me.lblAppName = New System.Windows.Forms.Label()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.txtContent = New System.Windows.Forms.RichTextBox()
        Me.pnlLinks = New System.Windows.Forms.Panel()
        Me.lblWebsiteLabel = New System.Windows.Forms.Label()
        Me.lnkWebsite = New System.Windows.Forms.LinkLabel()
        Me.lblReleasesLabel = New System.Windows.Forms.Label()
        Me.lnkReleases = New System.Windows.Forms.LinkLabel()

        ' --- pnlHeader ---
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Height = 80
        Me.pnlHeader.Padding = New System.Windows.Forms.Padding(20, 14, 20, 8)
        Me.pnlHeader.BackColor = System.Drawing.Color.FromArgb(40, 40, 40)
        Me.pnlHeader.Controls.Add(Me.lblVersion)
        Me.pnlHeader.Controls.Add(Me.lblAppName)

        ' --- lblAppName ---
        Me.lblAppName.AutoSize = True
        Me.lblAppName.Font = New System.Drawing.Font("Segoe UI", 16.0!, System.Drawing.FontStyle.Bold)
        Me.lblAppName.ForeColor = System.Drawing.Color.White
        Me.lblAppName.Location = New System.Drawing.Point(20, 12)
        Me.lblAppName.Text = "WotStreamPlus"

        ' --- lblVersion ---
        Me.lblVersion.AutoSize = True
        Me.lblVersion.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblVersion.ForeColor = System.Drawing.Color.Silver
        Me.lblVersion.Location = New System.Drawing.Point(22, 48)
        Me.lblVersion.Text = "Version: ..."

        ' --- txtContent ---
        Me.txtContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtContent.ReadOnly = True
        Me.txtContent.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtContent.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.txtContent.Padding = New System.Windows.Forms.Padding(16)
        Me.txtContent.BackColor = System.Drawing.SystemColors.Control
        Me.txtContent.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.txtContent.TabStop = False

        ' --- pnlLinks ---
        Me.pnlLinks.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlLinks.Height = 56
        Me.pnlLinks.Padding = New System.Windows.Forms.Padding(20, 8, 20, 8)
        Me.pnlLinks.BackColor = System.Drawing.SystemColors.ControlLight
        Me.pnlLinks.Controls.Add(Me.lnkReleases)
        Me.pnlLinks.Controls.Add(Me.lblReleasesLabel)
        Me.pnlLinks.Controls.Add(Me.lnkWebsite)
        Me.pnlLinks.Controls.Add(Me.lblWebsiteLabel)

        ' --- lblWebsiteLabel ---
        Me.lblWebsiteLabel.AutoSize = True
        Me.lblWebsiteLabel.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblWebsiteLabel.Location = New System.Drawing.Point(20, 10)
        Me.lblWebsiteLabel.Text = "Website:"

        ' --- lnkWebsite ---
        Me.lnkWebsite.AutoSize = True
        Me.lnkWebsite.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lnkWebsite.Location = New System.Drawing.Point(76, 10)
        Me.lnkWebsite.Text = "wotstream.example"

        ' --- lblReleasesLabel ---
        Me.lblReleasesLabel.AutoSize = True
        Me.lblReleasesLabel.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblReleasesLabel.Location = New System.Drawing.Point(20, 32)
        Me.lblReleasesLabel.Text = "Releases:"

        ' --- lnkReleases ---
        Me.lnkReleases.AutoSize = True
        Me.lnkReleases.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lnkReleases.Location = New System.Drawing.Point(76, 32)
        Me.lnkReleases.Text = "wotstream.example/releases"

        ' --- AboutControl ---
        Me.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Controls.Add(Me.txtContent)
        Me.Controls.Add(Me.pnlLinks)
        Me.Controls.Add(Me.pnlHeader)

        ' --- Event handlers ---
        AddHandler Me.lnkWebsite.LinkClicked, AddressOf Me.LnkWebsite_LinkClicked
        AddHandler Me.lnkReleases.LinkClicked, AddressOf Me.LnkReleases_LinkClicked

    End Sub

End Class
End Namespace
