' Collects a player name in a dialog: Add or Enter closes it with OK only for non-blank text,
' Cancel or Escape closes it with Cancel, and the caller then reads the trimmed text through
' PlayerName.
Namespace Controls
Public Class AddPlayerForm

    ''' <summary>
    ''' Le nom du joueur saisi.
    ''' </summary>
    Public ReadOnly Property PlayerName As String
        Get
            Return txtName.Text.Trim()
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
        AddHandler btnAdd.Click, AddressOf BtnAdd_Click
        AddHandler btnCancel.Click, AddressOf BtnCancel_Click
        AddHandler txtName.KeyDown, AddressOf TxtName_KeyDown
    End Sub

    Private Sub BtnAdd_Click(sender As Object, e As EventArgs)
        ' Whitespace-only input such as "   " leaves the form open with no result set.
        If Not String.IsNullOrWhiteSpace(txtName.Text) Then
            DialogResult = DialogResult.OK
            Close()
        End If
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs)
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Private Sub TxtName_KeyDown(sender As Object, e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            ' The keys reuse the button handlers, so Enter gets the same blank-name check as Add.
            BtnAdd_Click(sender, EventArgs.Empty)
        ElseIf e.KeyCode = Keys.Escape Then
            BtnCancel_Click(sender, EventArgs.Empty)
        End If
    End Sub

End Class
End Namespace
