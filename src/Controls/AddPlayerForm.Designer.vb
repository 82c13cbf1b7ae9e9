Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class AddPlayerForm
    Inherits System.Windows.Forms.Form

    Private lblName As System.Windows.Forms.Label
    Private txtName As System.Windows.Forms.TextBox
    Private btnAdd As System.Windows.Forms.Button
    Private btnCancel As System.Windows.Forms.Button

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.lblName = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        '
        'lblName
        '
        Me.lblName.Text = My.Resources.Strings.Ladder_PlayerName
        Me.lblName.Location = New System.Drawing.Point(12, 14)
        Me.lblName.Size = New System.Drawing.Size(220, 18)
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(12, 34)
        Me.txtName.Size = New System.Drawing.Size(220, 22)
        '
        'btnAdd
        '
        Me.btnAdd.Text = My.Resources.Strings.Ladder_Add
        Me.btnAdd.Location = New System.Drawing.Point(12, 68)
        Me.btnAdd.Size = New System.Drawing.Size(100, 28)
        '
        'btnCancel
        '
        Me.btnCancel.Text = My.Resources.Strings.Ladder_Cancel
        Me.btnCancel.Location = New System.Drawing.Point(120, 68)
        Me.btnCancel.Size = New System.Drawing.Size(100, 28)
        '
        'AddPlayerForm
        '
        Me.Text = My.Resources.Strings.Ladder_AddPlayer
        Me.ClientSize = New System.Drawing.Size(244, 108)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.AcceptButton = Me.btnAdd
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.btnCancel)
    End Sub

End Class
End Namespace
