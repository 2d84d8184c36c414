' Plays a MIDI file that is loaded asynchronously into sequence1 and driven by sequencer1,
' forwarding played messages to the chosen output device and mirroring note state on the on-screen
' piano. In sync mode, a NoteOn on the sync channel pauses the sequencer inside
' HandleChannelMessagePlayed. That handler then polls slot readings through PollSlots until the
' first slot fires. The fired level sets the note velocity, and further slots replay recent notes
' held in the LastMsg ring. Notes sent this way are tracked in SustainList, and each timer1 tick
' fades them down and ends them with NoteOffs. Nearly every handler shares the EventsAreEnabled
' flag to ignore events raised while another handler changes controls or sequencer state, and
' settings are read and written through Load_INI and Save_INI.
Imports LC.Midi.UI
Imports LC.Midi

Public Class Form1
    '■■■■■■■■ GLOBALS ■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■
    Dim EventsAreEnabled As Boolean
    ''' <summary>
    ''' Set in FormClosing so HandleChannelMessagePlayed drops messages that arrive while the form
    ''' shuts down.
    ''' </summary>
    Dim m_closing As Boolean = False
    Friend WithEvents m_MruList As Class_MruList
    Friend StartFileName As String = "" '  its set in INI file
    Dim ttp1 As ToolTip

    '---------------------------------------------
    ' Midi player
    '---------------------------------------------
    Friend OutputDeviceID As Integer = -1               '  its set in INI file
    ''' <summary>
    ''' Stays Nothing when OutputDeviceID is out of range, so every send path checks for Nothing,
    ''' either directly or through its caller.
    ''' </summary>
    Dim MidiOutDevice As OutputDevice
    Dim KeyboardChannel As Integer = 0
    Dim KeyboardVelocity As Integer = 100
    ''' <summary>
    ''' Last level returned by PollSlots, kept between messages, so NoteOns on played channels that
    ''' did not trigger a wait reuse the previous level.
    ''' </summary>
    Dim vol As Single = 0.0
    ''' <summary>
    ''' True while HandleChannelMessagePlayed waits for a slot; start, continue, scroll and file
    ''' load set it False, which makes the wait exit without restarting the sequencer or playing the
    ''' note.
    ''' </summary>
    Dim SyncHold As Boolean
    Dim SyncBpm As Integer = 100                        ' it's set in the INI file
    ''' <summary>
    ''' -1 turns the sync branch of HandleChannelMessagePlayed off; otherwise it is the index of the
    ''' first slot that PollSlots reads.
    ''' </summary>
    Dim SyncSlot As Integer = -1                        ' it's set in the INI file
    Dim SyncTrigLevel As Integer = 100                  ' it's set in the INI file
    ''' <summary>
    ''' Zero-based value taken from a one-based text box minus one, so an entry of 0 becomes -1,
    ''' meaning all channels; SingleChannel below follows the same rule.
    ''' </summary>
    Dim SyncChannel As Integer = -1                     ' it's set in the INI file
    Dim SingleChannel As Integer = -1                   ' it's set in the INI file
    '---------------------------------------------
    Dim LastMsg(64) As ChannelMessage
    Dim LastMsgIndex As Integer = 0
    ''' <summary>
    ''' Per-slot state for PollSlots: OldValues holds the previous reading, and Ready holds 0 when
    ''' idle, 1 when armed after rising above the trigger level, and -1 after firing until the
    ''' reading falls back.
    ''' </summary>
    Dim OldValues(128) As Single
    Dim Ready(128) As Integer
    ''' <summary>
    ''' Number of consecutive slots, starting at SyncSlot, that PollSlots reads on each call.
    ''' </summary>
    Dim NumSlots As Integer = 9
    Dim Compander As Single = 1.0                       ' it's set in the INI file
    Dim VelocityMultiplier As Single = 1.0              ' it's set in the INI file
    Dim UseMidiVelocity As Boolean = False              ' it's set in the INI file
    Dim SingleNoteOff As Boolean = False                ' it's set in the INI file
    ''' <summary>
    ''' Amount subtracted from each tracked velocity on every timer tick; it is also the level at or
    ''' below which the note is released.
    ''' </summary>
    Dim SustainDecreaseSpeed As Integer = 5
    ''' <summary>
    ''' NoteOns sent in sync mode, faded by DecreaseSustain and consulted by CanChangeNote to decide
    ''' whether a note may be re-sent or turned off.
    ''' </summary>
    Dim SustainList As New List(Of ChannelMessage)


    '■■■■■■■■ FORM ■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ToolTips_Init()
        ' Settings are read first so the device ID and sync text boxes hold their saved values
        ' before the next three calls use them.
        Load_INI("")

        ShowOutDeviceName()
        OpenOutputDevice()
        SetSyncModeParams()

        Me.Text = AppTitleAndVersion("TalbeRel")

        ' MRU List (File menu)
        m_MruList = New Class_MruList(menu_File, 6)
        ' With an empty StartFileName this only releases notes; with a name that cannot be found
        ' it shows a message and clears the name.
        LoadFile(StartFileName)

        Opacity = 100

        AddHandler Me.sequence1.LoadProgressChanged, AddressOf HandleLoadProgressChanged
        AddHandler Me.sequence1.LoadCompleted, AddressOf HandleLoadCompleted

        AddHandler Me.sequencer1.PlayingCompleted, AddressOf HandlePlayingCompleted
        AddHandler Me.sequencer1.ChannelMessagePlayed, AddressOf HandleChannelMessagePlayed
        AddHandler Me.sequencer1.Stopped, AddressOf HandleStopped
        AddHandler Me.sequencer1.SysExMessagePlayed, AddressOf HandleSysExMessagePlayed
        AddHandler Me.sequencer1.Chased, AddressOf HandleChased

        ' From here on, piano, setting and sequencer handlers act on their events.
        EventsAreEnabled = True
    End Sub

    Private Sub Form1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Me.pianoControl1.PressPianoKey(e.KeyCode)
    End Sub

    Private Sub Form1_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyUp
        Me.pianoControl1.ReleasePianoKey(e.KeyCode)
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Raised before FormClosed; from this point, played channel messages are ignored.
        m_closing = True

    End Sub

    Private Sub Form1_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' Settings are saved and the sequence is disposed before the output device is closed.
        Save_INI("")
        Me.sequence1.Dispose()
        CloseOutputDevice()
    End Sub


    '■■■■■■■■ MENU ITEMS ■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■
    ' ---- Make background gradient ----
    Private Sub MenuStrip1_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles menuStrip1.Paint
        Dim rect As New Rectangle(0, 0, menuStrip1.Width, menuStrip1.Height)
        Dim b As New System.Drawing.Drawing2D.LinearGradientBrush(rect, Color.FromArgb(230, 230, 230), Color.FromArgb(200, 200, 200), System.Drawing.Drawing2D.LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(b, rect)
        b.Dispose()
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        If m.Msg = &H210 AndAlso Not Me.Focused Then Me.Activate()
        MyBase.WndProc(m)
    End Sub


    '■■■■■■■■ TOOLTIPS ■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■
    Private Sub ToolTips_Init()
        ttp1 = New ToolTip

        ttp1.ShowAlways = True
        ttp1.UseAnimation = True
        ttp1.UseFading = True
        ttp1.IsBalloon = True
        ' Delays are in milliseconds, so balloons stay up about 33 seconds.
        ttp1.AutoPopDelay = 32700
        ttp1.InitialDelay = 700
        ttp1.ReshowDelay = 500


        ' The value 0 described here becomes -1 in SetSyncModeParams, the all-channels value.
        ttp1.SetToolTip(txt_SingleChannel, " Single channel" & vbCrLf & _
        " - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -" & vbCrLf & _
        " The single MIDI channel to be played." & vbCrLf & _
        " The special vaue ""0"" means to play all channels.")

        ttp1.SetToolTip(chk_SyncMode, " Sync mode" & vbCrLf & _
        " - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -" & vbCrLf & _
        " The playing is synchronized from slot signals." & vbCrLf & _
        " Normally slot signals are generated with piezo sensors.")

        ttp1.SetToolTip(txt_SyncChannel, " Sync channel" & vbCrLf & _
        " - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -" & vbCrLf & _
        " The MIDI channel used for synchronization." & vbCrLf & _
        " The special vaue ""0"" synchronizes all channels.")

        ttp1.SetToolTip(txt_TimeWarping, " Time warping" & vbCrLf & _
        " - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -" & vbCrLf & _
        " Time distortion which allows you to play slow and fast at the same time." & vbCrLf & _
        " Too low values could prevent fast improvisations." & vbCrLf & _
        " Too high values may result in the loss of some notes." & vbCrLf & _
        " Normal values are 10 to 30.")

        ttp1.SetToolTip(txt_SyncSlot, " Sync slot" & vbCrLf & _
        " - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -" & vbCrLf & _
        " The first slot used for synchronization." & vbCrLf & _
        " The following slots are the last used notes." & vbCrLf & _
        " Normally 1 to 9 slots are used to play.")

        ttp1.SetToolTip(txt_SyncTrigLevel, " Sync trig level" & vbCrLf & _
        " - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -" & vbCrLf & _
        " The sync-slot level that triggers a Note-ON." & vbCrLf & _
        " Increase this value to reduce false triggerings." & vbCrLf & _
        " Normal trigger value is 100 to 200.")

        ttp1.SetToolTip(txt_VelocityMultiplier, " Velocity multiplier" & vbCrLf & _
        " - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -" & vbCrLf & _
        " This values increases or decreases the velocity of the notes." & vbCrLf & _
        " Normal value is 1.")

        ttp1.SetToolTip(txt_Compander, " Compander" & vbCrLf & _
        " - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -" & vbCrLf & _
        " This values expand or compress the velocity range." & vbCrLf & _
        " Normal value is 1.")

        ttp1.SetToolTip(chk_UseMidiVelocity, " Use MIDI velocity" & vbCrLf & _
        " - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -" & vbCrLf & _
        " OFF: The note velocity is controlled by the user only." & vbCrLf & _
        "  ON: The MIDI file velocity values are used too.")

        ttp1.SetToolTip(chk_SingleNoteOff, " Single NoteOFF for all the MIDI channels" & vbCrLf & _
        " - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -" & vbCrLf & _
        " Disabled: Each NoteON is followed with a corresponding NoteOFF." & vbCrLf & _
        " Enabled: A single NoteON is sent for all the channels." & vbCrLf & _
        vbCrLf & " Hint" & vbCrLf & _
        " - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -" & vbCrLf & _
        " Disable to avoid notes that are playing for infinite time." & vbCrLf & _
        " Enable to avoid spurios NoteOFFs when channels are unified in the Synth.")
    End Sub


    '■■■■■■■■ FILE ■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■
    Private Sub openToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles openToolStripMenuItem.Click
        ' Only when no file name is remembered is a start folder chosen, trying Media\Midi_Files,
        ' then Midi, then the application folder itself.
        If StartFileName = "" Then
            openMidiFileDialog.InitialDirectory = Application.StartupPath & "\Media\Midi_Files"
            If Not FolderExists(openMidiFileDialog.InitialDirectory) Then
                openMidiFileDialog.InitialDirectory = Application.StartupPath & "\Midi\"
                If Not FolderExists(openMidiFileDialog.InitialDirectory) Then
                    openMidiFileDialog.InitialDirectory = Application.StartupPath & "\"
                End If
            End If
        End If

        If openMidiFileDialog.ShowDialog() = DialogResult.OK Then
            LoadFile(openMidiFileDialog.FileName)
        End If
    End Sub

    Private Sub m_MruList_OpenFile(ByVal filename As String) Handles m_MruList.OpenFile
        LoadFile(filename)
    End Sub

    Private Sub exitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles exitToolStripMenuItem.Click
        Me.Close()
    End Sub

    '■■■■■■■■ FILE ROUTINES ■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■
    Private Sub LoadFile(ByVal filename As String)

        ' Notes are silenced before any check, so even a rejected or failed load leaves no note
        ' hanging.
        ReleaseAllNotes()
        If filename Is Nothing Then Exit Sub

        ' ----- Add file to Player -----
        filename = FindFileInAppFolders(filename)
        ' Assigned even when the lookup failed, so a missing file clears the remembered name.
        StartFileName = filename  ' save file name
        If filename = "" Then Exit Sub

        ' Clearing SyncHold ends any pending sync wait without replaying its note.
        SyncHold = False
        sequencer1.Play_Stop()

        Me.Cursor = Cursors.WaitCursor

        ' These controls stay disabled until HandleLoadCompleted re-enables them.
        startButton.Enabled = False
        stopButton.Enabled = False
        continueButton.Enabled = False
        positionHScrollBar.Enabled = False
        openToolStripMenuItem.Enabled = False

        sequence1.LoadAsync(filename)

        Me.Text = AppTitleAndVersion("TalbeRel") & " - " & System.IO.Path.GetFileName(filename)

        ' Add to the MRU list
        m_MruList.Add(filename)
        ' Only the bare name is stored, so the next start finds the file again through
        ' FindFileInAppFolders.
        StartFileName = System.IO.Path.GetFileName(filename)
        Save_INI("")
    End Sub

    Private Function FindFileInAppFolders(ByVal filename As String) As String
        If filename = "" Then Return ""

        ' Get file list for Midi files
        Dim filters(0) As String
        filters(0) = "*.mid"
        Dim FilesList As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
        ' The whole application folder tree is searched for *.mid on every call, and only file
        ' names are compared, so a full path from the dialog or the MRU list loads only if a file
        ' of that name lies under the application folder.
        FilesList = My.Computer.FileSystem.GetFiles(Application.StartupPath & "\", FileIO.SearchOption.SearchAllSubDirectories, filters)

        ' ----- Search file name -----
        For Each fn As String In FilesList
            ' Matching is by file name, so the first listed file with this name wins.
            If System.IO.Path.GetFileName(fn) = System.IO.Path.GetFileName(filename) Then Return fn
        Next
        MsgBox("File not found" & vbCrLf & filename)
        Return ""
    End Function


    '■■■■■■■■ MIDI DEVICES ■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■
    ' ----- Name of the desired output device -----
    Private Function OutputDeviceName(ByVal id As Integer) As String
        ' Valid IDs run from 0 to DeviceCount - 1; anything else shows "Unused", which matches
        ' combo item 0.
        If id < 0 Or id >= OutputDeviceBase.DeviceCount Then Return "Unused"
        Return OutputDeviceBase.GetDeviceCapabilities(id).name
    End Function
    Private Sub ShowOutDeviceName()
        Combo_Init(cmb_OutputDevice, OutputDeviceName(OutputDeviceID))
    End Sub


    '■■■■■■■■ OUTPUT DEVICES ■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■
    ' ------------------------------------------
    '    Open and close output device
    ' ------------------------------------------
    Private Sub OpenOutputDevice()
        ' ----- Close the previous one if open -----
        CloseOutputDevice()
        ' ----- Check the device ID -----
        If OutputDeviceID < 0 Or OutputDeviceID >= OutputDeviceBase.DeviceCount Then Exit Sub
        ' ----- Open the new one -----
        MidiOutDevice = New OutputDevice(OutputDeviceID)
    End Sub
    Private Sub CloseOutputDevice()
        ' Safe to call repeatedly, because the field is reset to Nothing after closing.
        If MidiOutDevice Is Nothing Then Exit Sub
        MidiOutDevice.Close()
        MidiOutDevice = Nothing
    End Sub


    ' ------------------------------------------
    '   OutputDevice ComboBox
    ' ------------------------------------------
    Private Sub cmb_OutputDevice_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_OutputDevice.DropDown
        ' The list is rebuilt on each opening so its contents follow the current device count;
        ' item 0 is "Unused" and device i sits at index i + 1.
        If OutputDeviceBase.DeviceCount <= 0 Then Exit Sub
        ' The current text is kept before the list is cleared so the same entry can be reselected
        ' by name afterwards.
        Dim s As String = cmb_OutputDevice.Items(0).ToString
        cmb_OutputDevice.ItemHeight = 15
        cmb_OutputDevice.Items.Clear()
        cmb_OutputDevice.Items.Add("Unused")
        For i As Integer = 0 To OutputDeviceBase.DeviceCount - 1
            cmb_OutputDevice.Items.Add(OutputDeviceName(i))
        Next
        If OutputDeviceID >= 0 And OutputDeviceID < cmb_OutputDevice.Items.Count - 1 Then _
            cmb_OutputDevice.SelectedIndex = OutputDeviceID + 1
        ' This string-based selection is applied last, so it decides the index shown.
        Combo_SetIndex_FromString(cmb_OutputDevice, s)
    End Sub

    Private Sub cmb_OutputDevice_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_OutputDevice.DropDownClosed
        ' Height is reduced again once the list closes, and the box is re-initialised with the
        ' chosen text.
        cmb_OutputDevice.ItemHeight = 10
        Combo_Init(cmb_OutputDevice, cmb_OutputDevice.Text)
    End Sub

    Private Sub cmb_OutputDevice_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb_OutputDevice.SelectionChangeCommitted
        ' The offset of one maps "Unused" at index 0 to -1, which OpenOutputDevice treats as no
        ' device.
        OutputDeviceID = cmb_OutputDevice.SelectedIndex - 1
        OpenOutputDevice()
        Save_INI("")
    End Sub

    '■■■■■■■■ BUTTONS ■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■
    ' ------------------------------------------
    '              Start and stop
    ' ------------------------------------------
    Private Sub startButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles startButton.Click
        ' Events are ignored while notes are released and playback restarts, so key releases and
        ' messages raised meanwhile send nothing.
        EventsAreEnabled = False
        ReleaseAllNotes()

        SyncHold = False
        sequencer1.Play_Start()
        timer1.Start()

        EventsAreEnabled = True
    End Sub

    Private Sub stopButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles stopButton.Click
        EventsAreEnabled = False
        ReleaseAllNotes()

        ' In sync mode, Stop only silences notes; the sequencer and timer keep running.
        If chk_SyncMode.Checked = False Then
            sequencer1.Play_Stop()
            timer1.Stop()
        End If

        EventsAreEnabled = True
    End Sub

    Private Sub continueButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles continueButton.Click
        EventsAreEnabled = False
        ReleaseAllNotes()

        SyncHold = False
        sequencer1.Play_Continue()
        timer1.Start()

        EventsAreEnabled = True
    End Sub


    '■■■■■■■■ SCROLL BAR ■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■
    Private Sub positionHScrollBar_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles positionHScrollBar.Scroll
        ' ----- Check for re-entrant calls -----
        If Not EventsAreEnabled Then Exit Sub

        ' The sequencer is held before its position moves and continues afterwards, so playback
        ' resumes at the new place.
        EventsAreEnabled = False
        SyncHold = False
        sequencer1.Play_Hold()

        sequencer1.Position = e.NewValue
        timer1.Start()
        ShowInfo()

        sequencer1.Play_Continue()
        ' Piano keys are released after the jump so no keys from the old position stay lit.
        ReleaseKeyboardNotes()
        EventsAreEnabled = True
    End Sub

    Private Sub ReleaseKeyboardNotes()
        Dim note As Integer
        For note = 0 To 127
            Me.pianoControl1.ReleasePianoKey(note)
        Next
    End Sub
    Private Sub ReleaseAllNotes()
        ' ----- Send note off to all channels (just in case) -----
        ReleaseKeyboardNotes()

        If MidiOutDevice Is Nothing Then Exit Sub
        Dim ch As Integer
        For ch = 0 To 15
            ' Controller 123 is sent on all 16 channels to silence every sounding note.
            MidiOutDevice.Send(New ChannelMessage(ChannelCommand.Controller, ch, 123))
        Next
    End Sub

    '■■■■■■■■ TIMER ■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■
    Private Sub timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timer1.Tick
        ' If position is past the end, then go to the beginning
        If sequencer1.Position <= sequence1.GetLength() Then
            positionHScrollBar.Value = sequencer1.Position
        Else
            SyncHold = False
            sequencer1.Play_Start()
        End If
        ShowInfo()
        ' Sustain fading is driven by this tick, so the fade speed depends on the timer interval.
        DecreaseSustain()
    End Sub

    Private Sub ShowInfo()
        Dim time As Double
        time = sequencer1.PositionSeconds
        ' Shown as mm:ss; for example, 125.7 seconds gives Int(2.095) = 2 and Int(5.7) = 5, so the
        ' label reads "02:05".
        Label1.Text = Int(time / 60).ToString("00") & ":" & Int(time Mod 60).ToString("00")
        time = sequencer1.TotalSeconds
        Label2.Text = Int(time / 60).ToString("00") & ":" & Int(time Mod 60).ToString("00")
        Label3.Text = sequencer1.BPM.ToString("0 bpm")
    End Sub

    '■■■■■■■■ PIANO ■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■
    Private Sub pianoControl1_PianoKeyDown(ByVal sender As Object, ByVal e As PianoKeyEventArgs) Handles pianoControl1.PianoKeyDown
        ' ----- Check for re-entrant calls -----
        If Not EventsAreEnabled Then Exit Sub
        ' ----- Check the device -----
        If MidiOutDevice Is Nothing Then Exit Sub
        ' ----- Send the message -----
        Dim msg As New ChannelMessage(ChannelCommand.NoteOn, KeyboardChannel, e.NoteID, KeyboardVelocity)
        MidiOutDevice.Send(msg)
    End Sub

    Private Sub pianoControl1_PianoKeyUp(ByVal sender As Object, ByVal e As PianoKeyEventArgs) Handles pianoControl1.PianoKeyUp
        ' ----- Check for re-entrant calls -----
        If Not EventsAreEnabled Then Exit Sub
        ' ----- Check the device -----
        If MidiOutDevice Is Nothing Then Exit Sub
        ' ----- Send the message -----
        Dim msg As New ChannelMessage(ChannelCommand.NoteOff, KeyboardChannel, e.NoteID)
        MidiOutDevice.Send(msg)
    End Sub

    Private Sub PianoControl_UpdatePressedKeys(ByVal message As ChannelMessage)
        ' Events are ignored while the key changes, so any PianoKeyDown or PianoKeyUp this raises
        ' sends no second note; the flag is set True afterwards whatever its value was before.
        EventsAreEnabled = False
        ' A NoteOn with velocity 0 counts as a release, the same as a NoteOff.
        If message.Command = ChannelCommand.NoteOn AndAlso message.Data2 > 0 Then
            pianoControl1.PressPianoKey(message.Data1)
        Else
            pianoControl1.ReleasePianoKey(message.Data1)
        End If
        EventsAreEnabled = True
    End Sub


    '■■■■■■■■ SEQUENCE ■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■
    Private Sub HandleLoadProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
    End Sub

    Private Sub HandleLoadCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        Me.Cursor = Cursors.Arrow

        ' Controls are re-enabled whether or not the load succeeded.
        startButton.Enabled = True
        continueButton.Enabled = True
        stopButton.Enabled = True
        positionHScrollBar.Enabled = True
        openToolStripMenuItem.Enabled = True

        If e.Error Is Nothing Then
            positionHScrollBar.Maximum = sequence1.GetLength()
            ' A page click moves one twentieth of the sequence; for example, a length of 9600
            ' gives a LargeChange of 480.
            positionHScrollBar.LargeChange = sequence1.GetLength() \ 20

            positionHScrollBar.Value = 0
            sequencer1.Position = 0
            ShowInfo()
            SyncHold = False
            ' A successful load starts playback from the beginning at once.
            sequencer1.Play_Start()
            timer1.Start()

        Else
            MessageBox.Show(e.Error.Message)
        End If
    End Sub

    Private Sub HandleChased(ByVal sender As Object, ByVal e As ChasedEventArgs)
        If MidiOutDevice Is Nothing Then Exit Sub
        ' Messages produced by a chase go straight to the device without updating the piano.
        For Each message As ChannelMessage In e.Messages
            MidiOutDevice.Send(message)
        Next message
    End Sub

    Private Sub HandleSysExMessagePlayed(ByVal sender As Object, ByVal e As SysExMessageEventArgs)
        If MidiOutDevice IsNot Nothing Then
            MidiOutDevice.Send(e.Message)
        End If
    End Sub

    Private Sub HandleStopped(ByVal sender As Object, ByVal e As StoppedEventArgs)
        If MidiOutDevice Is Nothing Then Exit Sub
        For Each message As ChannelMessage In e.Messages
            ' Each stop message updates the piano before it is sent, so the displayed keys follow
            ' the device.
            PianoControl_UpdatePressedKeys(message)
            MidiOutDevice.Send(message)
        Next message
    End Sub

    Private Sub HandlePlayingCompleted(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    '■■■■■■■■ PLAY ■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■
    Private Sub HandleChannelMessagePlayed(ByVal sender As Object, ByVal e As ChannelMessageEventArgs)
        If m_closing Then Exit Sub

        ' ----- Check for re-entrant calls -----
        If Not EventsAreEnabled Then Exit Sub

        Dim cmd = e.Message.Command
        Dim ch As Integer = e.Message.MidiChannel
        Dim nt As Integer = e.Message.Data1
        Dim vel = e.Message.Data2

        ' A SyncSlot of 0 or more means sync mode is on.
        If SyncSlot >= 0 Then
            ' ----- Sync hold -----
            If SyncChannel = -1 OrElse SyncChannel = ch Then
                If cmd = ChannelCommand.NoteOn Then
                    If vel > 0 Then
                        ' A sounding NoteOn on the sync channel pauses the sequencer, and this
                        ' handler then waits for a slot to fire.
                        sequencer1.Play_Hold()
                        SyncHold = True
                        ' The loop polls about every millisecond. It returns without playing the
                        ' note if SyncHold is cleared. It stops waiting if sync mode is switched
                        ' off or if the first slot fires with a level above 0. PollSlots returns
                        ' -1 while the first slot has not fired.
                        Do
                            Threading.Thread.Sleep(1)
                            If SyncHold = False Then Exit Sub
                            If SyncSlot < 0 Then Exit Do
                            vol = PollSlots()
                            If vol > 0 Then Exit Do
                        Loop
                        sequencer1.Play_HoldRestart()

                    End If
                End If
            End If

            ' ----- Play note -----
            If SingleChannel = -1 OrElse SingleChannel = ch Then
                PianoControl_UpdatePressedKeys(e.Message)
                If Not MidiOutDevice Is Nothing Then
                    If cmd = ChannelCommand.NoteOn Then
                        If e.Message.Data2 > 0 Then
                            ' Velocity example: vol 0.5 with a file velocity of 80 gives 0.5 * 1.3
                            ' * 80 = 52 when file velocity is used, and 0.5 * 120 = 60 otherwise.
                            If vol < 0 Then vol = 0
                            If UseMidiVelocity Then
                                vel = vol * 1.3F * e.Message.Data2
                            Else
                                vel = vol * 120
                            End If
                            If vel > 127 Then vel = 127
                            SendNoteOnToDevice(ch, nt, vel)
                            PianoControl_UpdatePressedKeys(e.Message)
                            ' The note is stored in the ring so later slots in PollSlots can
                            ' replay it.
                            LastMsgIndex += 1
                            If LastMsgIndex > 60 Then LastMsgIndex = 0
                            LastMsg(LastMsgIndex) = e.Message
                        End If
                    End If
                End If
            End If
        Else
            ' ----- Play all messages -----
            If SingleChannel = -1 OrElse SingleChannel = ch Then
                ' Outside sync mode, every message on the selected channel is passed to the device
                ' unchanged.
                PianoControl_UpdatePressedKeys(e.Message)
                If Not MidiOutDevice Is Nothing Then MidiOutDevice.Send(e.Message)
            End If
        End If

    End Sub

    '■■■■■■■■ SETTINGS ■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■
    Private Sub SetSyncModeParams()
        If chk_SyncMode.Checked Then
            ' The form is widened to show the sync controls while sync mode is on.
            Me.Width = txt_TimeWarping.Right + 12
            SyncBpm = txt_TimeWarping.NumericValueInteger
            SyncSlot = txt_SyncSlot.NumericValueInteger
            SyncTrigLevel = txt_SyncTrigLevel.NumericValueInteger
            ' Subtracting one turns the one-based box value into a channel number, and the box
            ' value 0 into -1, meaning all channels.
            SyncChannel = txt_SyncChannel.NumericValueInteger - 1
            VelocityMultiplier = txt_VelocityMultiplier.NumericValue
            Compander = txt_Compander.NumericValue
            UseMidiVelocity = chk_UseMidiVelocity.Checked
            SingleNoteOff = chk_SingleNoteOff.Checked
            sequencer1.TimeWarping = txt_TimeWarping.NumericValueInteger
            ' If the timer is stopped, enabling sync mode resumes playback.
            If timer1.Enabled = False Then
                sequencer1.Play_Continue()
                timer1.Start()
            End If
        Else
            Me.Width = positionHScrollBar.Right + 14
            ' SyncSlot -1 turns the sync branch of HandleChannelMessagePlayed off.
            SyncSlot = -1
            SyncChannel = -1
        End If
        ' The single-channel filter applies in both modes.
        SingleChannel = txt_SingleChannel.NumericValueInteger - 1
    End Sub

    Private Sub SyncMode_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles chk_SyncMode.LostFocus, _
        txt_VelocityMultiplier.LostFocus, txt_Compander.LostFocus, chk_UseMidiVelocity.LostFocus, _
        txt_TimeWarping.LostFocus, txt_SyncChannel.LostFocus, txt_SingleChannel.LostFocus, _
        txt_SyncSlot.LostFocus, txt_SyncTrigLevel.LostFocus, chk_SingleNoteOff.LostFocus

        ' ----- Check for re-entrant calls -----
        If Not EventsAreEnabled Then Exit Sub

        ' Settings are saved when focus leaves a control, not on every keystroke.
        Save_INI("")
    End Sub
    Private Sub SyncMode_ParamChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
      Handles chk_SyncMode.CheckedChanged, _
         txt_TimeWarping.TextChanged, txt_SyncChannel.TextChanged, txt_SingleChannel.TextChanged, _
         txt_SyncSlot.TextChanged, txt_SyncTrigLevel.TextChanged, txt_VelocityMultiplier.TextChanged, _
         txt_Compander.TextChanged, chk_UseMidiVelocity.CheckedChanged, chk_SingleNoteOff.CheckedChanged
        ' ----- Check for re-entrant calls -----
        If Not EventsAreEnabled Then Exit Sub

        ' Any change re-reads every setting, not only the one that changed.
        SetSyncModeParams()
    End Sub

    ''' <summary>
    ''' This handles the same CheckedChanged event as SyncMode_ParamChanged, adding the time-warp
    ''' and sustain work.
    ''' </summary>
    Private Sub chk_SyncMode_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_SyncMode.CheckedChanged
        ' ----- Check for re-entrant calls -----
        If Not EventsAreEnabled Then Exit Sub

        If chk_SyncMode.Checked Then
            sequencer1.TimeWarping = txt_TimeWarping.NumericValueInteger
            ' This adds a velocity-10 entry for every note on every channel. The first
            ' DecreaseSustain tick takes each to 5 and releases it, sending a NoteOff unless a
            ' louder entry for that note is still tracked.
            PreselectAllSustainedNotesForNoteOFF()

        Else
            ' A time warping of 1 is used when sync mode is off.
            sequencer1.TimeWarping = 1
        End If
        ReleaseAllNotes()
    End Sub

    Private Function PollSlots() As Single
        If MidiOutDevice Is Nothing Then Return 0

        Dim Pol, Slot, Oval, Msg As Single
        Dim msgIndex, Velocity As Integer

        ' Scale for a fired level; for example, VelocityMultiplier 1 and trigger level 100 give
        ' Pol = 1/900, so a peak reading of 550 yields (550 - 100) / 900 = 0.5 before the
        ' Compander power.
        Pol = VelocityMultiplier / (1000 - SyncTrigLevel)
        Msg = -1

        For i As Integer = 0 To NumSlots - 1
            Slot = Pribevel.Slots.ReadSlot_NoNan(SyncSlot + i)
            If Ready(i) >= 1 Then
                ' A slot fires on its falling edge, when the reading drops below 90% of the
                ' previous one, and uses that previous reading as the peak.
                If Slot < OldValues(i) * 0.9 Then
                    Oval = (OldValues(i) - SyncTrigLevel) * Pol
                    If Oval < 0 Then Oval = 0
                    Oval = Oval ^ Compander
                    ' Only the first slot sets the return value; the others replay stored notes
                    ' directly.
                    If i = 0 Then Msg = Oval
                    If i > 0 Then
                        ' Slots after the first replay recent notes from the LastMsg ring: i = 1
                        ' is the newest note, i = 2 the one before it. Negative indexes wrap by
                        ' adding 61, the ring's size.
                        msgIndex = LastMsgIndex + 1 - i
                        If msgIndex < 0 Then msgIndex += 61
                        If Not LastMsg(msgIndex) Is Nothing Then
                            Dim m As ChannelMessage
                            m = LastMsg(msgIndex)
                            If UseMidiVelocity Then
                                Velocity = Oval * 1.3F * LastMsg(msgIndex).Data2
                            Else
                                Velocity = Oval * 120
                            End If
                            If Velocity > 127 Then Velocity = 127

                            SendNoteOnToDevice(m.MidiChannel, m.Data1, Velocity)

                            PianoControl_UpdatePressedKeys(LastMsg(msgIndex))
                        End If
                    End If
                    ' After firing, the slot cannot fire again until its reading falls to the
                    ' trigger level.
                    Ready(i) = -1
                End If

            Else
                If Ready(i) = -1 Then
                    ' Re-arming to idle happens once the reading is at or below the trigger level.
                    If Slot <= SyncTrigLevel Then Ready(i) = 0
                Else
                    If Slot > OldValues(i) Then
                        ' A slot is armed only while its reading is rising and above the trigger
                        ' level.
                        If Slot > SyncTrigLevel Then Ready(i) = 1
                    End If
                End If
            End If
            OldValues(i) = Slot
        Next
        ' Returns -1 when the first slot did not fire, or 0 when there is no device.
        Return Msg
    End Function

    ' ---------------------------------------------------
    '
    '                   Manage sustain
    '
    ' ---------------------------------------------------
    Private Sub SendNoteOnToDevice(ByVal channel As Integer, ByVal note As Integer, ByVal velocity As Integer)
        ' Velocity is clamped to the MIDI range 0 to 127 before use.
        If velocity < 0 Then velocity = 0
        If velocity > 127 Then velocity = 127
        ' The note is neither sent nor tracked when CanChangeNote refuses it.
        If CanChangeNote(channel, note, velocity) Then
            Dim msg As New ChannelMessage(ChannelCommand.NoteOn, channel, note, velocity)
            ' Tracking the note lets DecreaseSustain fade it and later send its NoteOff.
            SustainList.Add(msg)
            MidiOutDevice.Send(msg)
        End If
    End Sub

    Private Sub DecreaseSustain()
        If MidiOutDevice Is Nothing Then Exit Sub
        ' The list is walked backwards so RemoveAt does not shift entries that have not been
        ' visited yet.
        For i As Integer = SustainList.Count - 1 To 0 Step -1
            Dim msg As ChannelMessage = SustainList(i)
            ' Velocity drops by 5 each tick; for example, 52 goes 47, 42 and so on down to 7 and
            ' then 2, so the note is released on the tenth tick.
            If msg.Data2 > SustainDecreaseSpeed Then msg.Data2 -= SustainDecreaseSpeed
            If SustainList(i).Data2 <= SustainDecreaseSpeed Then
                ' The NoteOff is sent only if no other entry for this note, on the same channel or
                ' on any channel when SingleNoteOff is set, has a velocity of 6 or more; the entry
                ' is removed either way.
                If CanChangeNote(SustainList(i).MidiChannel, SustainList(i).Data1, SustainDecreaseSpeed + 1) Then
                    ' The tracked message is turned into a NoteOff with velocity 0 in place, then
                    ' sent and shown on the piano.
                    SustainList(i).Command = ChannelCommand.NoteOff
                    SustainList(i).Data2 = 0
                    MidiOutDevice.Send(SustainList(i))
                    PianoControl_UpdatePressedKeys(SustainList(i))
                End If
                SustainList.RemoveAt(i)
            End If
        Next
    End Sub

    Private Sub PreselectAllSustainedNotesForNoteOFF()
        For note As Integer = 0 To 127
            For channel As Integer = 0 To 15
                SustainList.Add(New ChannelMessage(ChannelCommand.NoteOn, channel, note, 10))
            Next
        Next
    End Sub

    ''' <summary>
    ''' Refuses when the list holds an entry for the same note with a velocity at or above the
    ''' requested one, on the same channel or on any channel when SingleNoteOff is set. For example,
    ''' with note 60 tracked at 80 on channel 0, a request at 50 is refused and a request at 90 is
    ''' allowed.
    ''' </summary>
    Private Function CanChangeNote(ByVal channel As Integer, ByVal note As Integer, ByVal velocity As Integer) As Boolean
        ' An exception during enumeration is swallowed and falls through to True.
        Try
            For Each m As ChannelMessage In SustainList
                If m.Data1 = note Then
                    If m.Data2 >= velocity Then
                        If m.MidiChannel = channel Or SingleNoteOff = True Then Return False
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
        Return True
    End Function
End Class
