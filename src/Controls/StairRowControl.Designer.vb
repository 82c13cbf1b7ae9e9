Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class StairRowControl
    Inherits System.Windows.Forms.UserControl

    <Global.System.Diagnostics.DebuggerNonUserCode()>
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

    Private lblNumber As System.Windows.Forms.Label
    Private numDamage As System.Windows.Forms.NumericUpDown
    Private txtFrags As System.Windows.Forms.TextBox
    Friend txtPrize As System.Windows.Forms.TextBox
    Private txtRetries As System.Windows.Forms.TextBox
    Friend pnlResult As System.Windows.Forms.Panel
    Private btnDelete As System.Windows.Forms.Button

    <Global.System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.lblNumber = New System.Windows.Forms.Label()
        Me.numDamage = New System.Windows.Forms.NumericUpDown()
        Me.txtFrags = New System.Windows.Forms.TextBox()
        Me.txtPrize = New System.Windows.Forms.TextBox()
        Me.txtRetries = New System.Windows.Forms.TextBox()
        Me.pnlResult = New System.Windows.Forms.Panel()
        Me.btnDelete = New System.Windows.Forms.Button()
        '
        'lblNumber
        '
        Me.lblNumber.Text = "1"
        Me.lblNumber.Location = New System.Drawing.Point(2, 6)
        Me.lblNumber.Size = New System.Drawing.Size(28, 18)
        Me.lblNumber.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblNumber.Font = New System.Drawing.Font(Me.Font, System.Drawing.FontStyle.Bold)
        '
        'numDamage
        '
        Me.numDamage.Location = New System.Drawing.Point(34, 4)
        Me.numDamage.Size = New System.Drawing.Size(82, 22)
        Me.numDamage.Minimum = 0
        Me.numDamage.Maximum = 999900
        Me.numDamage.Increment = 100
        Me.numDamage.Value = 0
        '
        'txtFrags
        '
        Me.txtFrags.Location = New System.Drawing.Point(120, 4)
        Me.txtFrags.Size = New System.Drawing.Size(52, 22)
        Me.txtFrags.Text = ""
        '
        'txtPrize
        '
        Me.txtPrize.Location = New System.Drawing.Point(176, 4)
        Me.txtPrize.Size = New System.Drawing.Size(62, 22)
        Me.txtPrize.Text = ""
        '
        'txtRetries
        '
        Me.txtRetries.Location = New System.Drawing.Point(242, 4)
        Me.txtRetries.Size = New System.Drawing.Size(52, 22)
        Me.txtRetries.Text = ""
        '
        'pnlResult
        '
        Me.pnlResult.Location = New System.Drawing.Point(298, 6)
        Me.pnlResult.Size = New System.Drawing.Size(20, 20)
        Me.pnlResult.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlResult.BackColor = System.Drawing.Color.White
        '
        'btnDelete
        '
        Me.btnDelete.Text = "X"
        Me.btnDelete.Location = New System.Drawing.Point(322, 3)
        Me.btnDelete.Size = New System.Drawing.Size(26, 24)
        '
        'StairRowControl
        '
        Me.ClientSize = New System.Drawing.Size(352, 30)
        Me.Controls.Add(Me.lblNumber)
        Me.Controls.Add(Me.numDamage)
        Me.Controls.Add(Me.txtFrags)
        Me.Controls.Add(Me.txtPrize)
        Me.Controls.Add(Me.txtRetries)
        Me.Controls.Add(Me.pnlResult)
        Me.Controls.Add(Me.btnDelete)
    End Sub
End Class
End Namespace
