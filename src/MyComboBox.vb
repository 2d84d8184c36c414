''' <summary>
''' Draws a ComboBox's items itself, coloring each row by its state, and tracks hovering so the edit
''' part can be repainted in the right color. The mouse and focus overrides only set m_Over or call
''' Invalidate, and the next OnDrawItem call reads m_Over and Focused to choose the edit part's back
''' color, with hover taking precedence over focus. HorizontalAlign values are cast directly to
''' StringAlignment, so the member order must stay Left, Center, Right to map to Near, Center, Far.
''' WinForms calls OnDrawItem only when DrawMode is an owner-draw mode, so none of the item drawing
''' happens otherwise.
''' </summary>
Public Enum HorizontalAlign
    Left
    Center
    Right
End Enum

''' <summary>
''' A ComboBox that draws its own items: DropDown_ForeColor on DropDown_BackColor, the selected
''' one DropDown_ForeSelected on DropDown_BackSelected, placed by TextPosition. The box shows
''' BackColor_Over while hovered and BackColor_Focused while focused.
''' </summary>
Public Class MyComboBox
    Inherits ComboBox

    Public Property DropDown_BackColor As Color
    Public Property DropDown_ForeColor As Color
    Public Property DropDown_BackSelected As Color
    Public Property DropDown_ForeSelected As Color
    Public Property DropDown_BorderColor As Color
    Public Property BackColor_Over As Color
    Public Property BackColor_Focused As Color
    Public Property TextPosition As HorizontalAlign
    Public Property ArrowButtonColor As Color
    Public Property ArrowColor As Color
    Public Property BorderColor As Color
    Public Property BorderSize As Integer
    Public Property ShadowColor As Color

    ''' <summary>
    ''' Set by OnMouseEnter and cleared by OnMouseLeave; only OnDrawItem reads it, and only for the
    ''' edit part.
    ''' </summary>
    Private m_Over As Boolean

    Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
        ' Index is -1 when there is no item to draw, for example in an empty list; returning here
        ' keeps Items(e.Index) from being read out of range.
        If e.Index < 0 Then Exit Sub
        Dim back As Color = DropDown_BackColor
        Dim fore As Color = DropDown_ForeColor
        ' ComboBoxEdit marks the box itself rather than a dropdown row. It is tested first, so the
        ' box never takes the selected-row colors: hovered and focused gives BackColor_Over,
        ' focused only gives BackColor_Focused.
        If (e.State And DrawItemState.ComboBoxEdit) <> 0 Then
            back = If(m_Over, BackColor_Over, If(Focused, BackColor_Focused, BackColor))
            fore = ForeColor
        ElseIf (e.State And DrawItemState.Selected) <> 0 Then
            back = DropDown_BackSelected
            fore = DropDown_ForeSelected
        End If
        Using b As New SolidBrush(back), f As New SolidBrush(fore), sf As New StringFormat
            ' For example, Right (2) becomes StringAlignment.Far (2).
            sf.Alignment = CType(TextPosition, StringAlignment)
            sf.LineAlignment = StringAlignment.Center
            e.Graphics.FillRectangle(b, e.Bounds)
            ' The row shows the item's ToString, not a DisplayMember value.
            e.Graphics.DrawString(Items(e.Index).ToString, e.Font, f, e.Bounds, sf)
        End Using
    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        m_Over = True
        Invalidate()
        MyBase.OnMouseEnter(e)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        m_Over = False
        Invalidate()
        MyBase.OnMouseLeave(e)
    End Sub

    ''' <summary>
    ''' No focus state is stored; the repaint lets OnDrawItem read Focused again.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        Invalidate()
        MyBase.OnGotFocus(e)
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        Invalidate()
        MyBase.OnLostFocus(e)
    End Sub
End Class
