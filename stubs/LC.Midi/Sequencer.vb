' Stand-in for the LC.Midi library (not available here): plays a Sequence on its own thread.

Public Class Sequencer
    Inherits Component

    Public Event ChannelMessagePlayed As EventHandler(Of ChannelMessageEventArgs)
    Public Event SysExMessagePlayed As EventHandler(Of SysExMessageEventArgs)
    Public Event Stopped As EventHandler(Of StoppedEventArgs)
    Public Event Chased As EventHandler(Of ChasedEventArgs)
    Public Event PlayingCompleted As EventHandler

    ' Playing speed: 1 plays as written.
    Public Property TimeWarping As Single = 1

    Private m_bpm As Double = 120
    Private m_sequence As Sequence
    Private m_thread As Thread
    Private m_tick As Double
    Private m_index As Integer
    Private m_held As Boolean
    Private m_completed As Boolean
    Private m_clock As Stopwatch = Stopwatch.StartNew()
    Private m_lastTime As Long
    ' Channel * 128 + note of each note that sounds.
    Private m_sounding As New HashSet(Of Integer)

    Public Property Sequence As Sequence
        Get
            Return m_sequence
        End Get
        Set(ByVal value As Sequence)
            m_sequence = value
            ' The owner disposes the sequence when it closes: playing ends with it.
            AddHandler value.Disposed, Sub() m_thread = Nothing
        End Set
    End Property

    ' In ticks. Set it while held or stopped; what is skipped is not played.
    Public Property Position As Integer
        Get
            Return CInt(Math.Floor(m_tick))
        End Get
        Set(ByVal value As Integer)
            m_tick = value
            m_completed = False
            m_index = 0
            If m_sequence Is Nothing Then Exit Property
            Do While m_index < m_sequence.Messages.Count AndAlso m_sequence.Messages(m_index).Tick < value
                m_index += 1
            Loop
        End Set
    End Property

    Public ReadOnly Property PositionSeconds As Double
        Get
            Return SecondsAt(m_tick)
        End Get
    End Property

    Public ReadOnly Property TotalSeconds As Double
        Get
            If m_sequence Is Nothing Then Return 0
            Return SecondsAt(m_sequence.GetLength())
        End Get
    End Property

    ' The tempo in force at the position: the file's, else the one set.
    Public Property BPM As Double
        Get
            Return 60000000.0 / TempoAt(m_tick)
        End Get
        Set(ByVal value As Double)
            m_bpm = value
        End Set
    End Property

    Public Sub Play_Start()
        Play_Stop()
        Position = 0
        Play_Continue()
    End Sub

    Public Sub Play_Stop()
        StopThread()
        Dim offs As New List(Of ChannelMessage)
        For Each key As Integer In m_sounding
            offs.Add(New ChannelMessage(ChannelCommand.NoteOff, key \ 128, key Mod 128))
        Next
        m_sounding.Clear()
        RaiseEvent Stopped(Me, New StoppedEventArgs With {.Messages = offs})
    End Sub

    ' Sends the controller, program and pitch values in force at the position, then plays on.
    Public Sub Play_Continue()
        StopThread()
        m_held = False
        If m_sequence Is Nothing Then Exit Sub
        Dim chase As New Dictionary(Of Integer, ChannelMessage)
        For i As Integer = 0 To m_index - 1
            Dim m As ChannelMessage = TryCast(m_sequence.Messages(i).Message, ChannelMessage)
            If m Is Nothing Then Continue For
            Select Case m.Command
                Case ChannelCommand.Controller : chase((m.Command + m.MidiChannel) * 128 + m.Data1) = m
                Case &HC0, &HE0 : chase((m.Command + m.MidiChannel) * 128) = m
            End Select
        Next
        RaiseEvent Chased(Me, New ChasedEventArgs With {.Messages = chase.Values.ToList()})
        m_lastTime = m_clock.ElapsedTicks
        m_thread = New Thread(AddressOf Play) With {.IsBackground = True}
        m_thread.Start()
    End Sub

    ' Freezes the clock. On the playing thread (inside ChannelMessagePlayed) it only waits for
    ' Play_HoldRestart; elsewhere the thread stops until Play_Continue.
    Public Sub Play_Hold()
        m_held = True
        If Thread.CurrentThread IsNot m_thread Then StopThread()
    End Sub

    ' Runs the clock again from where it was held; the held time is not counted.
    Public Sub Play_HoldRestart()
        m_lastTime = m_clock.ElapsedTicks
        m_held = False
    End Sub

    Private Sub StopThread()
        Dim t As Thread = m_thread
        m_thread = Nothing
        If t IsNot Nothing AndAlso t IsNot Thread.CurrentThread Then t.Join()
    End Sub

    Private Sub Play()
        Do While m_thread Is Thread.CurrentThread
            Thread.Sleep(1)
            Dim now As Long = m_clock.ElapsedTicks
            If Not m_held Then m_tick += (now - m_lastTime) / Stopwatch.Frequency * 1000000.0 * m_sequence.Division * TimeWarping / TempoAt(m_tick)
            m_lastTime = now
            Dim messages As List(Of TimedMessage) = m_sequence.Messages
            Do While m_index < messages.Count AndAlso messages(m_index).Tick <= m_tick AndAlso m_thread Is Thread.CurrentThread
                Dim message As Object = messages(m_index).Message
                m_index += 1
                Dim cm As ChannelMessage = TryCast(message, ChannelMessage)
                If cm Is Nothing Then
                    RaiseEvent SysExMessagePlayed(Me, New SysExMessageEventArgs With {.Message = CType(message, SysExMessage)})
                    Continue Do
                End If
                Dim key As Integer = cm.MidiChannel * 128 + cm.Data1
                If cm.Command = ChannelCommand.NoteOn AndAlso cm.Data2 > 0 Then
                    m_sounding.Add(key)
                ElseIf cm.Command = ChannelCommand.NoteOn OrElse cm.Command = ChannelCommand.NoteOff Then
                    m_sounding.Remove(key)
                End If
                RaiseEvent ChannelMessagePlayed(Me, New ChannelMessageEventArgs With {.Message = cm})
            Loop
            If Not m_completed AndAlso m_index >= messages.Count AndAlso m_tick > m_sequence.GetLength() Then
                m_completed = True
                RaiseEvent PlayingCompleted(Me, EventArgs.Empty)
            End If
        Loop
    End Sub

    ' Microseconds a quarter note at a tick.
    Private Function TempoAt(ByVal tick As Double) As Double
        Dim tempo As Double = 60000000.0 / m_bpm
        If m_sequence Is Nothing Then Return tempo
        For Each t As KeyValuePair(Of Integer, Integer) In m_sequence.Tempos
            If t.Key > tick Then Exit For
            tempo = t.Value
        Next
        Return tempo
    End Function

    Private Function SecondsAt(ByVal tick As Double) As Double
        If m_sequence Is Nothing Then Return 0
        Dim seconds As Double = 0
        Dim from As Double = 0
        Dim tempo As Double = 60000000.0 / m_bpm
        For Each t As KeyValuePair(Of Integer, Integer) In m_sequence.Tempos
            If t.Key >= tick Then Exit For
            seconds += (t.Key - from) * tempo / 1000000.0 / m_sequence.Division
            from = t.Key
            tempo = t.Value
        Next
        Return seconds + (tick - from) * tempo / 1000000.0 / m_sequence.Division
    End Function
End Class
