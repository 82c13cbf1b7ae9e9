Partial Class ConsentForm
    Inherits System.Windows.Forms.Form
    Private components As System.ComponentModel.IContainer
    Private lblSummary As System.Windows.Forms.Label
    Private lnkFullTerms As System.Windows.Forms.LinkLabel
    Private btnAgree As System.Windows.Forms.Button
    Private btnExit As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lblSummary = New System.Windows.Forms.Label()
        Me.lnkFullTerms = New System.Windows.Forms.LinkLabel()
        Me.btnAgree = New System.Windows.Forms.Button()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblSummary
        '
        Me.lblSummary.AutoSize = False
        Me.lblSummary.Size = New System.Drawing.Size(440, 120)
        Me.lblSummary.Location = New System.Drawing.Point(20, 20)
        Me.lblSummary.Font = New System.Drawing.Font("Segoe UI", 9.5F)
        Me.lblSummary.Text = ""
        '
        'lnkFullTerms
        '
        Me.lnkFullTerms.AutoSize = True
        Me.lnkFullTerms.Location = New System.Drawing.Point(20, 148)
        Me.lnkFullTerms.Font = New System.Drawing.Font("Segoe UI", 9.5F)
        Me.lnkFullTerms.Text = ""
        '
        'btnAgree
        '
        Me.btnAgree.Size = New System.Drawing.Size(130, 36)
        Me.btnAgree.Location = New System.Drawing.Point(20, 196)
        Me.btnAgree.Font = New System.Drawing.Font("Segoe UI", 9.5F)
        Me.btnAgree.Text = ""
        '
        'btnExit
        '
        Me.btnExit.Size = New System.Drawing.Size(130, 36)
        Me.btnExit.Location = New System.Drawing.Point(162, 196)
        Me.btnExit.Font = New System.Drawing.Font("Segoe UI", 9.5F)
        Me.btnExit.Text = ""
        '
        'ConsentForm
        '
        Me.Text = "WotStreamPlus"
        Me.ClientSize = New System.Drawing.Size(480, 252)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblSummary, Me.lnkFullTerms, Me.btnAgree, Me.btnExit})
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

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

End Class
