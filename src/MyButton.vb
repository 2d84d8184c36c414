''' <summary>
''' A Button filled with a vertical color blend. With CheckButton a click toggles Checked and
''' the fill changes to ColorFillBlendChecked.
''' </summary>
Public Class MyButton
    Inherits Button

    Public Enum eFillType
        LinearVertical
    End Enum

    Public Enum eShape
        Rectangle
    End Enum

    ''' <summary>
    ''' Raised by the Checked setter only on a real change, after the repaint is requested, so
    ''' handlers read the new state.
    ''' </summary>
    Public Event CheckedChanged As EventHandler

    Public Property CheckButton As Boolean
    ''' <summary>
    ''' Colors and positions are passed, entry by entry, into the gradient's InterpolationColors;
    ''' the default of two whites at 0 and 1 fills plain white.
    ''' </summary>
    Public Property ColorFillBlend As New cBlendItems
    Public Property ColorFillBlendChecked As New cBlendItems
    Public Property BorderColor As Color
    Public Property FillType As eFillType
    Public Property FillTypeChecked As eFillType
    Public Property Shape As eShape
    Public Property ColorFillSolid As Color
    Public Property ColorFillSolidChecked As Color
    Public Property DimFactorOver As Integer
    Public Property Corners As New cCorners
    Public Property FocalPoints As New cFocalPoints
    Public Property FocalPointsChecked As New cFocalPoints
    Public Property CenterPtTracker As DesignerRectTracker
    Public Property FocusPtTracker As DesignerRectTracker
    Public Property ImageSize As Size
    Public Property SideImage As Image
    Public Property SideImageAlign As ContentAlignment
    Public Property SideImageSize As Size
    Public Property TextMargin As Padding
    Public Property TextShadow As Color

    Private m_Checked As Boolean

    Public Property Checked As Boolean
        Get
            Return m_Checked
        End Get
        Set(ByVal value As Boolean)
            ' Setting the current value again returns here, so there is no repaint and no
            ' CheckedChanged.
            If value = m_Checked Then Exit Property
            m_Checked = value
            Invalidate()
            RaiseEvent CheckedChanged(Me, EventArgs.Empty)
        End Set
    End Property

    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        ' Toggling before MyBase.OnClick makes CheckedChanged fire before Click, and Click
        ' handlers already see the new Checked value.
        If CheckButton Then Checked = Not Checked
        MyBase.OnClick(e)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' The rectangle is one pixel smaller in each direction because DrawRectangle covers Width
        ' + 1 by Height + 1 pixels, so the right and bottom border would otherwise fall outside
        ' the control. A control under 2 pixels wide or high gives an empty rectangle, which
        ' LinearGradientBrush rejects.
        Dim rect As New Rectangle(0, 0, Width - 1, Height - 1)
        Dim blend As cBlendItems = If(Checked, ColorFillBlendChecked, ColorFillBlend)
        Using b As New Drawing2D.LinearGradientBrush(rect, Color.White, Color.White, Drawing2D.LinearGradientMode.Vertical)
            ' The brush's two white end colors are replaced by the blend. Colors and Positions
            ' must be the same length, with positions running from 0 to 1, or GDI+ refuses the
            ' blend with an ArgumentException.
            b.InterpolationColors = New Drawing2D.ColorBlend With {.Colors = blend.iColor, .Positions = blend.iPoint}
            e.Graphics.FillRectangle(b, rect)
        End Using
        Using p As New Pen(BorderColor)
            e.Graphics.DrawRectangle(p, rect)
        End Using
        TextRenderer.DrawText(e.Graphics, Text, Font, rect, ForeColor)
    End Sub
End Class

Public Class cBlendItems
    ''' <summary>
    ''' Keep this the same length as iPoint: color i is drawn at fraction iPoint(i) of the height,
    ''' with 0 at the top and 1 at the bottom.
    ''' </summary>
    Public Property iColor As Color() = {Color.White, Color.White}
    Public Property iPoint As Single() = {0, 1}
End Class

Public Class DesignerRectTracker
    Public Property IsActive As Boolean
    Public Property TrackerRectangle As RectangleF
End Class

Public Class cCorners
    Public Property All As Short
    Public Property LowerLeft As Short
    Public Property LowerRight As Short
    Public Property UpperLeft As Short
    Public Property UpperRight As Short
End Class

Public Class cFocalPoints
    Public Property CenterPtX As Single
    Public Property CenterPtY As Single
    Public Property FocusPtX As Single
    Public Property FocusPtY As Single
End Class
