Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class OnslaughtTrackerControl
    Inherits System.Windows.Forms.UserControl

    Private components As System.ComponentModel.IContainer

    Private pnlControls As System.Windows.Forms.Panel
    Private lblStartPoints As System.Windows.Forms.Label
    Private numStartPoints As System.Windows.Forms.NumericUpDown
    Private btnStart As System.Windows.Forms.Button
    Private btnStop As System.Windows.Forms.Button
    Private lblOutputMode As System.Windows.Forms.Label
    Private rbModeObs As System.Windows.Forms.RadioButton
    Private rbModeHtml As System.Windows.Forms.RadioButton
    Friend btnHelp As System.Windows.Forms.Button

    Private pnlWidget As System.Windows.Forms.Panel
    Private labelWidgetPath As System.Windows.Forms.Label
    Private txtWidgetPath As System.Windows.Forms.TextBox
    Private btnCopyFsPath As System.Windows.Forms.Button
    Private btnCopyFileUrl As System.Windows.Forms.Button

    Private lblStatus As System.Windows.Forms.Label
    Private txtLog As System.Windows.Forms.TextBox

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(disposing As Boolean)
        Try
            If disposing Then
                StopTracker()
                If components IsNot Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' Designer support method - do not modify with code editor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        pnlControls = New Panel()
        lblStartPoints = New Label()
        numStartPoints = New NumericUpDown()
        btnStart = New Button()
        btnStop = New Button()
        lblOutputMode = New Label()
        rbModeObs = New RadioButton()
        rbModeHtml = New RadioButton()
        btnHelp = New Button()
        pnlWidget = New Panel()
        labelWidgetPath = New Label()
        txtWidgetPath = New TextBox()
        btnCopyFsPath = New Button()
        btnCopyFileUrl = New Button()
        lblStatus = New Label()
        txtLog = New TextBox()
        pnlControls.SuspendLayout()
        CType(numStartPoints, ComponentModel.ISupportInitialize).BeginInit()
        pnlWidget.SuspendLayout()
        SuspendLayout()
        ' 
        ' pnlControls
        ' 
        pnlControls.Controls.Add(lblStartPoints)
        pnlControls.Controls.Add(numStartPoints)
        pnlControls.Controls.Add(btnStart)
        pnlControls.Controls.Add(btnStop)
        pnlControls.Controls.Add(lblOutputMode)
        pnlControls.Controls.Add(rbModeObs)
        pnlControls.Controls.Add(rbModeHtml)
        pnlControls.Controls.Add(btnHelp)
        pnlControls.Dock = DockStyle.Top
        pnlControls.Location = New Point(0, 0)
        pnlControls.Name = "pnlControls"
        pnlControls.Padding = New Padding(6, 4, 6, 4)
        pnlControls.Size = New Size(1527, 62)
        pnlControls.TabIndex = 3
        ' 
        ' lblStartPoints
        ' 
        lblStartPoints.AutoSize = True
        lblStartPoints.Location = New Point(10, 6)
        lblStartPoints.Name = "lblStartPoints"
        lblStartPoints.Size = New Size(84, 15)
        lblStartPoints.TabIndex = 0
        lblStartPoints.Text = My.Resources.Strings.Onslaught_StartPoints
        ' 
        ' numStartPoints
        ' 
        numStartPoints.Location = New Point(10, 26)
        numStartPoints.Maximum = New Decimal(New Integer() {99999, 0, 0, 0})
        numStartPoints.Name = "numStartPoints"
        numStartPoints.Size = New Size(90, 23)
        numStartPoints.TabIndex = 1
        ' 
        ' btnStart
        ' 
        btnStart.Location = New Point(115, 23)
        btnStart.Name = "btnStart"
        btnStart.Size = New Size(75, 23)
        btnStart.TabIndex = 2
        btnStart.Text = My.Resources.Strings.Onslaught_Start
        ' 
        ' btnStop
        ' 
        btnStop.Enabled = False
        btnStop.Location = New Point(197, 23)
        btnStop.Name = "btnStop"
        btnStop.Size = New Size(75, 23)
        btnStop.TabIndex = 3
        btnStop.Text = My.Resources.Strings.Onslaught_Stop
        ' 
        ' lblOutputMode
        ' 
        lblOutputMode.AutoSize = True
        lblOutputMode.Location = New Point(285, 6)
        lblOutputMode.Name = "lblOutputMode"
        lblOutputMode.Size = New Size(82, 15)
        lblOutputMode.TabIndex = 4
        lblOutputMode.Text = My.Resources.Strings.Stats_Output
        ' 
        ' rbModeObs
        ' 
        rbModeObs.Checked = True
        rbModeObs.Location = New Point(285, 24)
        rbModeObs.Name = "rbModeObs"
        rbModeObs.Size = New Size(120, 24)
        rbModeObs.TabIndex = 5
        rbModeObs.TabStop = True
        rbModeObs.Text = My.Resources.Strings.Settings_Obs
        ' 
        ' rbModeHtml
        ' 
        rbModeHtml.Location = New Point(411, 24)
        rbModeHtml.Name = "rbModeHtml"
        rbModeHtml.Size = New Size(120, 24)
        rbModeHtml.TabIndex = 6
        rbModeHtml.Text = My.Resources.Strings.Stats_HTML
        ' 
        ' btnHelp
        ' 
        btnHelp.Cursor = Cursors.Help
        btnHelp.FlatAppearance.BorderSize = 0
        btnHelp.FlatStyle = FlatStyle.Flat
        btnHelp.Font = New Drawing.Font("Segoe UI", 9F, Drawing.FontStyle.Bold)
        btnHelp.Location = New Point(537, -3)
        btnHelp.Name = "btnHelp"
        btnHelp.Size = New Size(22, 33)
        btnHelp.TabIndex = 7
        btnHelp.TabStop = False
        btnHelp.Text = "?"
        ' 
        ' pnlWidget
        ' 
        pnlWidget.Controls.Add(labelWidgetPath)
        pnlWidget.Controls.Add(txtWidgetPath)
        pnlWidget.Controls.Add(btnCopyFsPath)
        pnlWidget.Controls.Add(btnCopyFileUrl)
        pnlWidget.Dock = DockStyle.Top
        pnlWidget.Location = New Point(0, 62)
        pnlWidget.Name = "pnlWidget"
        pnlWidget.Size = New Size(1527, 52)
        pnlWidget.TabIndex = 2
        ' 
        ' labelWidgetPath
        ' 
        labelWidgetPath.AutoSize = True
        labelWidgetPath.Location = New Point(10, 5)
        labelWidgetPath.Name = "labelWidgetPath"
        labelWidgetPath.Size = New Size(72, 15)
        labelWidgetPath.TabIndex = 0
        labelWidgetPath.Text = My.Resources.Strings.Onslaught_WidgetPath
        ' 
        ' txtWidgetPath
        ' 
        txtWidgetPath.Location = New Point(10, 22)
        txtWidgetPath.Name = "txtWidgetPath"
        txtWidgetPath.ReadOnly = True
        txtWidgetPath.Size = New Size(310, 23)
        txtWidgetPath.TabIndex = 1
        ' 
        ' btnCopyFsPath
        ' 
        btnCopyFsPath.Location = New Point(328, 21)
        btnCopyFsPath.Name = "btnCopyFsPath"
        btnCopyFsPath.Size = New Size(156, 23)
        btnCopyFsPath.TabIndex = 2
        btnCopyFsPath.Text = My.Resources.Strings.Onslaught_CopyPath
        ' 
        ' btnCopyFileUrl
        ' 
        btnCopyFileUrl.Location = New Point(490, 21)
        btnCopyFileUrl.Name = "btnCopyFileUrl"
        btnCopyFileUrl.Size = New Size(158, 23)
        btnCopyFileUrl.TabIndex = 3
        btnCopyFileUrl.Text = My.Resources.Strings.Onslaught_CopyUrl
        ' 
        ' lblStatus
        ' 
        lblStatus.Dock = DockStyle.Top
        lblStatus.Location = New Point(0, 114)
        lblStatus.Name = "lblStatus"
        lblStatus.Size = New Size(1527, 22)
        lblStatus.TabIndex = 1
        lblStatus.Text = "Status: " & My.Resources.Strings.Onslaught_StatusIdle
        ' 
        ' txtLog
        ' 
        txtLog.Dock = DockStyle.Fill
        txtLog.Font = New Drawing.Font("Consolas", 8.5F)
        txtLog.Location = New Point(0, 136)
        txtLog.Multiline = True
        txtLog.Name = "txtLog"
        txtLog.ReadOnly = True
        txtLog.ScrollBars = ScrollBars.Vertical
        txtLog.Size = New Size(1527, 582)
        txtLog.TabIndex = 0
        ' 
        ' OnslaughtTrackerControl
        ' 
        Controls.Add(txtLog)
        Controls.Add(lblStatus)
        Controls.Add(pnlWidget)
        Controls.Add(pnlControls)
        Name = "OnslaughtTrackerControl"
        Size = New Size(1527, 718)
        pnlControls.ResumeLayout(False)
        pnlControls.PerformLayout()
        CType(numStartPoints, ComponentModel.ISupportInitialize).EndInit()
        pnlWidget.ResumeLayout(False)
        pnlWidget.PerformLayout()
        ResumeLayout(False)
        PerformLayout()
    End Sub
End Class
End Namespace
