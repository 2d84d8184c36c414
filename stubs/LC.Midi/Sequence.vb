' Stand-in for the LC.Midi library (not available here): a Standard MIDI File, read by NAudio.Midi.
Imports NAudio.Midi

Friend Class TimedMessage
    Public Tick As Integer
    Public Message As Object
End Class

Public Class Sequence
    Inherits Component

    Public Event LoadProgressChanged As ProgressChangedEventHandler
    Public Event LoadCompleted As AsyncCompletedEventHandler

    ''' <summary>
    ''' Loading never sets Format in this stub, so it stays 0; the library's Sequence gives the
    ''' format read from the file's header.
    ''' </summary>
    Public Property Format As Integer
    ' Channel and SysEx messages of all tracks in tick order, the tempo changes (tick,
    ' microseconds a quarter note) and the ticks a quarter note.
    Friend Messages As New List(Of TimedMessage)
    Friend Tempos As New List(Of KeyValuePair(Of Integer, Integer))
    Friend Division As Integer = 480
    Private m_length As Integer
    Private WithEvents m_worker As New BackgroundWorker With {.WorkerReportsProgress = True}

    Public Sub LoadAsync(ByVal fileName As String)
        m_worker.RunWorkerAsync(fileName)
    End Sub

    Public Function GetLength() As Integer
        Return m_length
    End Function

    Private Sub m_worker_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles m_worker.DoWork
        Dim file As New MidiFile(CStr(e.Argument), False)
        Dim loaded As New Sequence With {.Division = file.DeltaTicksPerQuarterNote}
        For track As Integer = 0 To file.Tracks - 1
            For Each ev As MidiEvent In file.Events(track)
                Dim tick As Integer = CInt(ev.AbsoluteTime)
                loaded.m_length = Math.Max(loaded.m_length, tick)
                If TypeOf ev Is TempoEvent Then
                    loaded.Tempos.Add(New KeyValuePair(Of Integer, Integer)(tick, CType(ev, TempoEvent).MicrosecondsPerQuarterNote))
                ElseIf ev.CommandCode = MidiCommandCode.Sysex Then
                    ' Export writes the delta time (one zero byte here), F0, the length, the data
                    ' and F7; the message is F0, the data and F7.
                    Dim stream As New IO.MemoryStream
                    Dim time As Long = tick
                    ev.Export(time, New IO.BinaryWriter(stream))
                    Dim bytes As IEnumerable(Of Byte) = stream.ToArray().Skip(2).SkipWhile(Function(b) b >= &H80).Skip(1)
                    loaded.Messages.Add(New TimedMessage With {.Tick = tick, .Message = New SysExMessage({CByte(&HF0)}.Concat(bytes).ToArray())})
                ElseIf ev.CommandCode < MidiCommandCode.Sysex Then
                    Dim m As Integer = ev.GetAsShortMessage()
                    loaded.Messages.Add(New TimedMessage With {.Tick = tick, .Message = New ChannelMessage(CType(m And &HF0, ChannelCommand), m And &HF, (m >> 8) And &H7F, (m >> 16) And &H7F)})
                End If
            Next
        Next
        loaded.Messages = loaded.Messages.OrderBy(Function(t) t.Tick).ToList()
        loaded.Tempos = loaded.Tempos.OrderBy(Function(t) t.Key).ToList()
        m_worker.ReportProgress(100)
        e.Result = loaded
    End Sub

    Private Sub m_worker_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) Handles m_worker.ProgressChanged
        RaiseEvent LoadProgressChanged(Me, e)
    End Sub

    Private Sub m_worker_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles m_worker.RunWorkerCompleted
        If e.Error Is Nothing Then
            Dim loaded As Sequence = CType(e.Result, Sequence)
            Messages = loaded.Messages
            Tempos = loaded.Tempos
            Division = loaded.Division
            m_length = loaded.m_length
        End If
        RaiseEvent LoadCompleted(Me, New AsyncCompletedEventArgs(e.Error, False, Nothing))
    End Sub
End Class
