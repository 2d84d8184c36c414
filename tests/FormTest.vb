<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the default Form1 as My.Application shows it, in the folder where the program looks
''' for its files (Application.StartupPath under the test runner), and reads what the stand-in
''' MIDI device prints. Removes the files it puts there.
''' </summary>
Public MustInherit Class FormTest
    Implements IDisposable

    Protected ReadOnly Folder As String = Application.StartupPath
    Protected ReadOnly Ini As String = IO.Path.Combine(Folder, "TalbeRel_INI.txt")
    Private ReadOnly m_Files As New List(Of String) From {Ini}
    Private ReadOnly m_Out As New IO.StringWriter
    Private ReadOnly m_OldOut As IO.TextWriter = Console.Out

    Public Sub New()
        Console.SetOut(m_Out)
    End Sub

    Protected ReadOnly Property Form As TalbeRel.Form1
        Get
            Return TalbeRel.My.MyProject.Forms.Form1
        End Get
    End Property

    ' Writes the INI, then shows the form and lets it load.
    Protected Sub Start(ByVal ParamArray iniLines() As String)
        IO.File.WriteAllLines(Ini, iniLines)
        Form.Show()
        Pump(300)
    End Sub

    Protected Function Control(Of T As Control)(ByVal name As String) As T
        Return CType(Form.Controls(name), T)
    End Function

    ' Raises a control's event as Windows Forms does, through its protected On... method.
    Protected Shared Sub Raise(ByVal target As Control, ByVal method As String, ByVal e As EventArgs)
        target.GetType().GetMethod(method, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic, Nothing, {e.GetType()}, Nothing).Invoke(target, {e})
    End Sub

    Protected Shared Sub Pump(ByVal milliseconds As Integer)
        WaitFor(Function() False, milliseconds)
    End Sub

    Protected Shared Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal milliseconds As Integer = 5000) As Boolean
        Dim clock As Stopwatch = Stopwatch.StartNew()
        Do Until condition()
            If clock.ElapsedMilliseconds > milliseconds Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(2)
        Loop
        Return True
    End Function

    ' What the stand-in device was sent, one message a line, e.g. "NoteOn ch 0 60 90".
    Protected Function Sent(Optional ByVal startsWith As String = "") As List(Of String)
        SyncLock Console.Out
            Return m_Out.ToString().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Where(Function(l) l.StartsWith("MIDI out: " & startsWith)).Select(Function(l) l.Substring(10).Trim()).ToList()
        End SyncLock
    End Function

    Protected Sub ClearSent()
        SyncLock Console.Out
            m_Out.GetStringBuilder().Clear()
        End SyncLock
    End Sub

    Protected Function IniValue(ByVal name As String) As String
        Return IO.File.ReadAllLines(Ini).First(Function(l) l.StartsWith(name & "=")).Substring(name.Length + 1).Trim()
    End Function

    ' When the next modal window opens (a dialog, a message box), hands it to answer.
    Protected Sub OnNextDialog(ByVal answer As Action(Of Form))
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim dialog As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f IsNot Form AndAlso f.Visible)
                                   If dialog Is Nothing Then Exit Sub
                                   timer.Stop()
                                   answer(dialog)
                               End Sub
        timer.Start()
    End Sub

    Protected Function FileMenu() As ToolStripMenuItem
        Return CType(Form.Controls.OfType(Of MenuStrip).Single().Items(0), ToolStripMenuItem)
    End Function

    ' File > Open..., typing the path into the dialog.
    Protected Sub OpenThroughDialog(ByVal path As String)
        OnNextDialog(Sub(dialog)
                         dialog.Controls.OfType(Of ComboBox).First(Function(c) c.Text <> "MIDI files").Text = path
                         dialog.Controls.OfType(Of Button).First(Function(b) b.Text = "Open").PerformClick()
                     End Sub)
        FileMenu().DropDownItems("openToolStripMenuItem").PerformClick()
    End Sub

    ' Writes a format 1 MIDI file at 100 bpm (480 ticks a beat): a tempo track, then a track
    ' for each channel. Each note is {tick, channel, note, velocity} and lasts 200 ticks.
    Protected Function WriteSong(ByVal name As String, ByVal ParamArray notes()() As Integer) As String
        Dim path As String = IO.Path.Combine(Folder, name)
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        m_Files.Add(path)
        Dim file As New List(Of Byte) From {&H4D, &H54, &H68, &H64, 0, 0, 0, 6, 0, 1, 0, 0, 1, &HE0}
        Dim tracks As New List(Of List(Of KeyValuePair(Of Integer, Byte())))
        tracks.Add(New List(Of KeyValuePair(Of Integer, Byte())) From {New KeyValuePair(Of Integer, Byte())(0, New Byte() {&HFF, &H51, 3, 9, &H27, &HC0})})
        For Each channel As Integer In notes.Select(Function(n) n(1)).Distinct()
            Dim track As New List(Of KeyValuePair(Of Integer, Byte()))
            For Each n As Integer() In notes.Where(Function(x) x(1) = channel)
                track.Add(New KeyValuePair(Of Integer, Byte())(n(0), New Byte() {CByte(&H90 + channel), CByte(n(2)), CByte(n(3))}))
                track.Add(New KeyValuePair(Of Integer, Byte())(n(0) + 200, New Byte() {CByte(&H80 + channel), CByte(n(2)), 0}))
            Next
            tracks.Add(track)
        Next
        file(11) = CByte(tracks.Count)
        For Each track As List(Of KeyValuePair(Of Integer, Byte())) In tracks
            Dim data As New List(Of Byte)
            Dim last As Integer = 0
            For Each ev As KeyValuePair(Of Integer, Byte()) In track.OrderBy(Function(x) x.Key).Concat({New KeyValuePair(Of Integer, Byte())(track.Max(Function(x) x.Key), New Byte() {&HFF, &H2F, 0})})
                Dim delta As Integer = ev.Key - last
                If delta >= 128 Then data.Add(CByte(&H80 Or (delta >> 7)))
                data.Add(CByte(delta And &H7F))
                data.AddRange(ev.Value)
                last = ev.Key
            Next
            file.AddRange(New Byte() {&H4D, &H54, &H72, &H6B, 0, 0, CByte(data.Count >> 8), CByte(data.Count And &HFF)})
            file.AddRange(data)
        Next
        IO.File.WriteAllBytes(path, file.ToArray())
        Return path
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            f.Close()
        Next
        Pump(100)
        Console.SetOut(m_OldOut)
        For Each f As String In m_Files
            IO.File.Delete(f)
        Next
    End Sub
End Class
