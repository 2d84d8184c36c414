Public Class ControlTests
    Inherits FormTest

    <Fact>
    Public Sub DeviceCombo_ChoosingTheDeviceOpensIt_AndStoresItsId()
        Start()
        Dim combo As TalbeRel.MyComboBox = Form.cmb_OutputDevice
        Raise(combo, "OnDropDown", EventArgs.Empty)
        ' "Unused" comes first, so index 1 is device 0, and "0" is the id expected to be stored.
        Assert.Equal({"Unused", "Stand-in MIDI out (prints)"}, combo.Items.Cast(Of Object).Select(Function(i) i.ToString()))
        combo.SelectedIndex = 1
        Raise(combo, "OnSelectionChangeCommitted", EventArgs.Empty)
        Raise(combo, "OnDropDownClosed", EventArgs.Empty)
        Assert.Equal("0", IniValue("OutputDeviceID"))
        ' A is the first of the mapped computer keys, which sends middle C, note 60, at velocity
        ' 100.
        Raise(Form, "OnKeyDown", New KeyEventArgs(Keys.A))
        Assert.Equal({"NoteOn ch 0 60 100"}, Sent("NoteOn"))
    End Sub

    <Fact>
    Public Sub Piano_MouseAndMappedKeysPlayTheDevice_OtherKeysDoNot()
        Start("OutputDeviceID= 0")
        Dim piano As Control = Control(Of Control)("pianoControl1")
        ' The point sits near the bottom of the leftmost key, below the black keys' two-thirds
        ' height, so it hits the lowest white key, note 21.
        Dim lowestKey As New MouseEventArgs(MouseButtons.Left, 1, 2, piano.Height - 2, 0)
        Raise(piano, "OnMouseDown", lowestKey)
        Raise(piano, "OnMouseUp", lowestKey)
        Raise(Form, "OnKeyDown", New KeyEventArgs(Keys.W))
        ' The second press of an already held key sends nothing, so only one NoteOn for 61 is
        ' expected.
        Raise(Form, "OnKeyDown", New KeyEventArgs(Keys.W))
        Raise(Form, "OnKeyUp", New KeyEventArgs(Keys.W))
        ' Z is not a mapped key, so no note follows.
        Raise(Form, "OnKeyDown", New KeyEventArgs(Keys.Z))
        Assert.Equal({"NoteOn ch 0 21 100", "NoteOff ch 0 21 0", "NoteOn ch 0 61 100", "NoteOff ch 0 61 0"}, Sent("Note"))
    End Sub

    <Fact>
    Public Sub SyncModeButton_WidensTheForm_AndTurnsSyncModeOnAndOff()
        Start()
        Dim narrow As Integer = Form.Width
        Form.chk_SyncMode.PerformClick()
        ' Widened, the form ends 12 pixels past txt_TimeWarping's right edge.
        Assert.Equal(Form.txt_TimeWarping.Right + 12, Form.Width)
        Raise(Form.chk_SyncMode, "OnLostFocus", EventArgs.Empty)
        Assert.Equal("True", IniValue("SyncMode"))
        Form.chk_SyncMode.PerformClick()
        Assert.Equal(narrow, Form.Width)
    End Sub

    <Fact>
    Public Sub SyncMode_HoldsAtEachNoteUntilTheSyncSlotIsHit_FadesIt_AndTheNextSlotReplaysIt()
        WriteSong("t_sync.mid", {0, 0, 60, 100}, {480, 0, 62, 100}, {960, 0, 64, 100})
        Start("StartFileName= t_sync.mid", "OutputDeviceID= 0", "SyncMode= True", "SyncSlot= 500", "SyncTrigLevel= 150", "VelocityMultiplier= 1")
        Pump(500)
        ' In sync mode nothing plays while the sync slot stays unhit.
        Assert.Empty(Sent("Note"))
        SensorStandIn.Sensor.Hit(500, 575)
        Assert.True(WaitFor(Function() Sent("NoteOn").Any()))
        ' The velocity comes out as 60, not the file's 100.
        Assert.Equal({"NoteOn ch 0 60 60"}, Sent("NoteOn"))
        Assert.True(WaitFor(Function() Sent("NoteOff").Any()))
        ' The note is released with no further hit.
        Assert.Equal({"NoteOff ch 0 60 0"}, Sent("NoteOff"))
        ' The slot after SyncSlot plays note 60 again instead of moving on to 62.
        SensorStandIn.Sensor.Hit(501, 575)
        Assert.True(WaitFor(Function() Sent("NoteOn").Count = 2))
        Assert.Equal("NoteOn ch 0 60 60", Sent("NoteOn")(1))
    End Sub

    <Fact>
    Public Sub SyncMode_ReplaySlotsReachBackPastTheWrapOfTheRecentNotesRing()
        ' 61 notes on channel 1, which is not synced, fill the ring of 61 recent notes and wrap
        ' it; the note on channel 0 then holds. They start at tick 4000, 0.5 s at the time warping
        ' of 10, after Start has stopped pumping, and nothing pumps while they play: a timer tick
        ' that fades notes between two of them makes the program drop the second.
        WriteSong("t_ring.mid", Enumerable.Range(0, 61).Select(Function(i) {4000 + i * 10, 1, 30 + i, 100}).Concat({New Integer() {5000, 0, 100, 100}}).ToArray())
        Start("StartFileName= t_ring.mid", "OutputDeviceID= 0", "SyncMode= True", "SyncChannel= 1", "SyncSlot= 600", "SyncTrigLevel= 150")
        Assert.True(WaitFor(Function() Control(Of Button)("startButton").Enabled))
        Threading.Thread.Sleep(1000)
        Assert.Equal(61, Sent("NoteOn").Count)
        ' The third slot replays the note before the newest: the 60th, note 89.
        SensorStandIn.Sensor.Hit(602, 575)
        Assert.True(WaitFor(Function() Sent("NoteOn").Count = 62))
        ' The replayed note keeps its channel 1 and is sent at velocity 60.
        Assert.Equal("NoteOn ch 1 89 60", Sent("NoteOn").Last())
    End Sub
End Class
