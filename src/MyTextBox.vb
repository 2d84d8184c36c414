''' <summary>
''' A TextBox that holds a number within MinValue..MaxValue. The Up and Down keys step it by
''' ArrowsIncrement, a vertical mouse drag by Increment. A new value raises TextChanged.
''' </summary>
Public Class MyTextBox
    Inherits TextBox

    Public Property MinValue As Double = 0
    ''' <summary>
    ''' Both the getter and the setter clamp to these bounds. If MinValue exceeds MaxValue, every
    ''' value comes out as MaxValue, because Math.Min is applied last.
    ''' </summary>
    Public Property MaxValue As Double = 100
    Public Property Decimals As Integer = 0
    Public Property RoundingStep As Double = 0
    Public Property SuppressZeros As Boolean
    Public Property ArrowsIncrement As Double = 1
    Public Property Increment As Double = 1
    Public Property BackColor_Over As Color
    Public Property RectangleColor As Color
    Public Property RectangleStyle As ButtonBorderStyle
    Public Property ShadowColor As Color

    Private m_BackColor As Color
    Private m_DragY As Integer
    Private m_DragValue As Double

    Public Property NumericValue As Double
        Get
            ' Val reads the leading number with "." as the decimal separator in any culture and
            ' gives 0 when there is none. So "12abc" reads as 12, and empty text reads as 0,
            ' clamped into range (10 when MinValue is 10).
            Return Math.Min(MaxValue, Math.Max(MinValue, Val(Text)))
        End Get
        Set(ByVal value As Double)
            ' Snaps to the nearest multiple, for example step 0.5 turns 1.3 into 1.5. Math.Round
            ' rounds halves to even, so 1.25 gives 2.5 steps, rounds to 2, and becomes 1.0.
            If RoundingStep > 0 Then value = Math.Round(value / RoundingStep) * RoundingStep
            ' Clamping after rounding can leave a bound off the step grid: with MaxValue 10.2 and
            ' step 0.5, 10.3 rounds to 10.5 and then clamps to 10.2.
            value = Math.Min(MaxValue, Math.Max(MinValue, value))
            ' Formatting with the invariant culture writes "." so that Val in the getter reads the
            ' text back unchanged.
            Dim s As String = value.ToString("F" & Decimals, Globalization.CultureInfo.InvariantCulture)
            ' The "." check keeps "100" from being trimmed to "1". With a point, "2.50" becomes
            ' "2.5", and "3.00" becomes "3." and then "3".
            If SuppressZeros AndAlso s.Contains(".") Then s = s.TrimEnd("0"c).TrimEnd("."c)
            Text = s
        End Set
    End Property

    Public Property NumericValueInteger As Integer
        Get
            ' CInt rounds halves to even: 2.5 gives 2 and 3.5 gives 4.
            Return CInt(NumericValue)
        End Get
        Set(ByVal value As Integer)
            NumericValue = value
        End Set
    End Property

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        ' The getter clamps first, so stepping from out-of-range text starts at the bound. Handled
        ' is set before MyBase.OnKeyDown, so KeyDown handlers see these keys as already handled.
        If e.KeyCode = Keys.Up Then NumericValue += ArrowsIncrement : e.Handled = True
        If e.KeyCode = Keys.Down Then NumericValue -= ArrowsIncrement : e.Handled = True
        MyBase.OnKeyDown(e)
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        ' Shows a typed value as it is kept.
        NumericValue = NumericValue
        MyBase.OnLostFocus(e)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        m_DragY = e.Y
        ' The value at the press is the base for every later move, so moves do not accumulate
        ' rounding.
        m_DragValue = NumericValue
        MyBase.OnMouseDown(e)
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        ' Moving up lowers Y, so dragging up raises the value. For example, 5 pixels up with
        ' Increment 0.1 adds 0.5 to the starting value.
        If e.Button = MouseButtons.Left AndAlso e.Y <> m_DragY Then NumericValue = m_DragValue + (m_DragY - e.Y) * Increment
        MyBase.OnMouseMove(e)
    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        ' Saved so leaving restores it. A BackColor set while hovered is overwritten on leave.
        m_BackColor = BackColor
        BackColor = BackColor_Over
        MyBase.OnMouseEnter(e)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        BackColor = m_BackColor
        MyBase.OnMouseLeave(e)
    End Sub
End Class
