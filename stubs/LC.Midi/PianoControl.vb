' Stand-in for the LC.Midi library (not available here): a piano keyboard control.
Namespace UI
    Public Class PianoKeyEventArgs
        Inherits EventArgs
        Public Property NoteID As Integer
    End Class

    Public Class PianoControl
        Inherits Control

        Public Event PianoKeyDown As EventHandler(Of PianoKeyEventArgs)
        Public Event PianoKeyUp As EventHandler(Of PianoKeyEventArgs)

        Public Property LowNoteID As Integer = 21
        Public Property HighNoteID As Integer = 108
        Public Property NoteOnColor As Color
        Public Property NoteBlackOnColor As Color

        ' Computer keys that play from middle C upwards, a semitone each.
        Private Const KeyboardKeys As String = "AWSEDFTGYHUJK"
        Private m_pressed(127) As Boolean
        Private m_mouseNote As Integer = -1

        ''' <summary>
        ''' In this stub, a note outside 0 to 127 fails on the array index, and a note inside that
        ''' range but outside LowNoteID to HighNoteID is still recorded and raises PianoKeyDown; the
        ''' library's PianoControl throws ArgumentOutOfRangeException for any note outside LowNoteID
        ''' to HighNoteID.
        ''' </summary>
        Public Sub PressPianoKey(ByVal noteID As Integer)
            SetKey(noteID, True)
        End Sub

        Public Sub ReleasePianoKey(ByVal noteID As Integer)
            SetKey(noteID, False)
        End Sub

        Public Sub PressPianoKey(ByVal k As Keys)
            Dim i As Integer = KeyboardKeys.IndexOf(ChrW(k))
            If i >= 0 Then SetKey(60 + i, True)
        End Sub

        Public Sub ReleasePianoKey(ByVal k As Keys)
            Dim i As Integer = KeyboardKeys.IndexOf(ChrW(k))
            If i >= 0 Then SetKey(60 + i, False)
        End Sub

        Private Sub SetKey(ByVal note As Integer, ByVal pressed As Boolean)
            If m_pressed(note) = pressed Then Exit Sub
            m_pressed(note) = pressed
            ' Also called from the sequencer's thread: the repaint goes to the control's own.
            If IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf Invalidate))
            If pressed Then
                RaiseEvent PianoKeyDown(Me, New PianoKeyEventArgs With {.NoteID = note})
            Else
                RaiseEvent PianoKeyUp(Me, New PianoKeyEventArgs With {.NoteID = note})
            End If
        End Sub

        Private Shared Function IsBlack(ByVal note As Integer) As Boolean
            Return "010100101010"(note Mod 12) = "1"c
        End Function

        ' The white keys share the width; a black key stands on the line between two.
        Private Function KeyBounds(ByVal note As Integer) As Rectangle
            Dim whites, whitesBelow As Integer
            For n As Integer = LowNoteID To HighNoteID
                If IsBlack(n) Then Continue For
                whites += 1
                If n < note Then whitesBelow += 1
            Next
            Dim w As Single = Width / whites
            If IsBlack(note) Then Return New Rectangle(CInt(whitesBelow * w - w / 3), 0, CInt(w * 2 / 3), Height * 2 \ 3)
            Return New Rectangle(CInt(whitesBelow * w), 0, CInt(w), Height - 1)
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            For Each black As Boolean In {False, True}
                For n As Integer = LowNoteID To HighNoteID
                    If IsBlack(n) <> black Then Continue For
                    Dim color As Color = If(black, Color.Black, Color.White)
                    If m_pressed(n) Then color = If(black, NoteBlackOnColor, NoteOnColor)
                    Dim rect As Rectangle = KeyBounds(n)
                    Using b As New SolidBrush(color)
                        e.Graphics.FillRectangle(b, rect)
                    End Using
                    e.Graphics.DrawRectangle(Pens.Black, rect)
                Next
            Next
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            For Each black As Boolean In {True, False}
                For n As Integer = LowNoteID To HighNoteID
                    If m_mouseNote < 0 AndAlso IsBlack(n) = black AndAlso KeyBounds(n).Contains(e.Location) Then m_mouseNote = n
                Next
            Next
            If m_mouseNote >= 0 Then PressPianoKey(m_mouseNote)
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            If m_mouseNote >= 0 Then ReleasePianoKey(m_mouseNote)
            m_mouseNote = -1
            MyBase.OnMouseUp(e)
        End Sub
    End Class
End Namespace
