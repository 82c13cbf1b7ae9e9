' Holds one editable stair row: a damage goal, optional frags goal, prize text and optional
' retries, read through properties and written together by SetValues. The constructor wires
' deletion, digit-only typing and result painting. Setting IsReached recolors the result panel and
' triggers a repaint that draws a centered check mark only while reached.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace Controls
Public Class StairRowControl

    ''' <summary>
    ''' Passes the row itself so a listener can remove that exact row.
    ''' </summary>
    Public Delegate Sub DeleteRequestedEventHandler(sender As StairRowControl)

    Public Event DeleteRequested As DeleteRequestedEventHandler

    Private _stairNumber As Integer
    Private _isReached As Boolean = False

    Public Sub New()
        InitializeComponent()

        AddHandler btnDelete.Click, AddressOf BtnDelete_Click
        AddHandler txtFrags.KeyPress, AddressOf NumericOnly_KeyPress
        AddHandler txtRetries.KeyPress, AddressOf NumericOnly_KeyPress
        AddHandler pnlResult.Paint, AddressOf PnlResult_Paint
    End Sub

    Public Property StairNumber As Integer
        Get
            Return _stairNumber
        End Get
        Set(value As Integer)
            _stairNumber = value
            ' Keeps the visible label in step with the stored number.
            lblNumber.Text = value.ToString()
        End Set
    End Property

    Public ReadOnly Property DamageGoal As Integer
        Get
            Return CInt(numDamage.Value)
        End Get
    End Property

    Public ReadOnly Property FragsGoal As Integer?
        Get
            ' Blank text means no goal; text TryParse rejects, such as a value past
            ' Integer.MaxValue, also gives Nothing rather than an error.
            If String.IsNullOrWhiteSpace(txtFrags.Text) Then Return Nothing
            Dim val As Integer
            If Integer.TryParse(txtFrags.Text, val) Then Return val
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Prize As String
        Get
            Return txtPrize.Text.Trim()
        End Get
    End Property

    Public ReadOnly Property Retries As Integer?
        Get
            If String.IsNullOrWhiteSpace(txtRetries.Text) Then Return Nothing
            Dim val As Integer
            If Integer.TryParse(txtRetries.Text, val) Then Return val
            Return Nothing
        End Get
    End Property

    Public Property IsReached As Boolean
        Get
            Return _isReached
        End Get
        Set(value As Boolean)
            _isReached = value
            pnlResult.BackColor = If(value, Color.LightGreen, Color.White)
            ' Queues a repaint so PnlResult_Paint adds or removes the check mark for the new
            ' state.
            pnlResult.Invalidate()
        End Set
    End Property

    Public Sub SetValues(damageGoal As Integer, fragsGoal As Integer?, prize As String, retries As Integer?)
        ' Clamps into the control's range, since a NumericUpDown throws on an out-of-range Value;
        ' a value below Minimum becomes Minimum.
        numDamage.Value = Math.Max(numDamage.Minimum, Math.Min(numDamage.Maximum, damageGoal))
        txtFrags.Text = If(fragsGoal.HasValue, fragsGoal.Value.ToString(), "")
        ' A Nothing prize becomes an empty box.
        txtPrize.Text = If(prize, "")
        txtRetries.Text = If(retries.HasValue, retries.Value.ToString(), "")
    End Sub

    Public Sub LockInputs()
        numDamage.Enabled = False
        txtFrags.Enabled = False
        txtPrize.Enabled = False
        txtRetries.Enabled = False
        btnDelete.Enabled = False
    End Sub

    Public Sub UnlockInputs()
        numDamage.Enabled = True
        txtFrags.Enabled = True
        txtPrize.Enabled = True
        txtRetries.Enabled = True
        btnDelete.Enabled = True
    End Sub

    Private Sub BtnDelete_Click(sender As Object, e As EventArgs)
        RaiseEvent DeleteRequested(Me)
    End Sub

    Private Sub NumericOnly_KeyPress(sender As Object, e As KeyPressEventArgs)
        ' Control characters such as Backspace pass through so the text can still be edited.
        If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub PnlResult_Paint(sender As Object, e As PaintEventArgs)
        If Not _isReached Then Exit Sub
        Dim g = e.Graphics
        Using bold As New Font(Me.Font.FontFamily, 11, FontStyle.Bold)
            Dim checkWidth = g.MeasureString("✓", bold).Width
            Dim checkHeight = g.MeasureString("✓", bold).Height
            ' Centers the glyph: a 40-pixel-wide panel with a 14-pixel glyph gives x = 13.
            Dim x = (pnlResult.Width - checkWidth) / 2
            Dim y = (pnlResult.Height - checkHeight) / 2
            g.DrawString("✓", bold, System.Drawing.Brushes.DarkGreen, x, y)
        End Using
    End Sub

End Class
End Namespace
