Public Class PlayerTests
    Inherits FormTest

    ' Four notes a beat apart, on channels 0 and 1 of two tracks: 3.6 s at 100 bpm.
    Private Function FourNotes(ByVal name As String) As String
        ' The last note-off lands at tick 1440 + 200 = 1640, the value the position scroll bar's
        ' maximum is later checked against.
        Return WriteSong(name, {0, 0, 60, 90}, {480, 1, 48, 70}, {960, 0, 62, 91}, {1440, 1, 50, 71})
    End Function

    <Fact>
    Public Sub StartFile_PlaysToTheDevice_StopAndContinue()
        FourNotes("t_play.mid")
        Start("StartFileName= t_play.mid", "OutputDeviceID= 0")
        Assert.True(WaitFor(Function() Sent("NoteOn").Count >= 2))
        Control(Of Button)("stopButton").PerformClick()
        ' Stopping right after the second note means the notes at ticks 960 and 1440 must not have
        ' been sent yet.
        Assert.Equal({"NoteOn ch 0 60 90", "NoteOn ch 1 48 70"}, Sent("NoteOn"))
        ' Expects exactly 32 controller messages; the last 16 are controller 123 (all notes off)
        ' on channels 0 to 15.
        Assert.Equal(Enumerable.Range(0, 16).Select(Function(ch) "Controller ch " & ch & " 123 0"), Sent("Controller").Skip(16))
        ' 1640 ticks at 480 ticks and 0.6 s a beat is about 2.05 s, shown as 00:02; the tempo is
        ' read from the tempo track.
        Assert.Equal({"00:02", "100 bpm"}, {Form.Label2.Text, Form.Label3.Text})

        ClearSent()
        ' Continuing resumes after the stop point, so the first notes now sent are the third and
        ' fourth.
        Control(Of Button)("continueButton").PerformClick()
        Assert.True(WaitFor(Function() Sent("NoteOn").Count >= 2))
        Assert.Equal({"NoteOn ch 0 62 91", "NoteOn ch 1 50 71"}, Sent("NoteOn"))
    End Sub

    <Fact>
    Public Sub OpenDialog_PlaysTheFile_AndTheMruListReopensTheOlderOne()
        Dim a As String = FourNotes("t_a.mid")
        Dim b As String = WriteSong("t_b.mid", {0, 2, 70, 80})
        Start("OutputDeviceID= 0")
        OpenThroughDialog(a)
        Assert.True(WaitFor(Function() Sent("NoteOn").Count >= 1))
        ' Both the title and the saved start file keep only the file name, without its folder.
        Assert.Equal({"TalbeRel - V1.0 - t_a.mid", "t_a.mid"}, {Form.Text, IniValue("StartFileName")})
        Assert.Equal(1640, Control(Of HScrollBar)("positionHScrollBar").Maximum)
        OpenThroughDialog(b)
        Assert.True(WaitFor(Function() Sent("NoteOn ch 2").Count >= 1))
        Assert.Equal(200, Control(Of HScrollBar)("positionHScrollBar").Maximum)

        ' The recent files follow the first two File menu items, newest first, with numbered
        ' access keys.
        Dim recent As ToolStripItem() = FileMenu().DropDownItems.OfType(Of ToolStripMenuItem).Skip(2).ToArray()
        Assert.Equal({"&1 " & b, "&2 " & a}, recent.Select(Function(i) i.Text))
        ClearSent()
        recent(1).PerformClick()
        Assert.True(WaitFor(Function() Sent("NoteOn").Count >= 1))
        Assert.Equal({"NoteOn ch 0 60 90", "TalbeRel - V1.0 - t_a.mid"}, {Sent("NoteOn")(0), Form.Text})
        Assert.Equal(1640, Control(Of HScrollBar)("positionHScrollBar").Maximum)
    End Sub

    <Fact>
    Public Sub OpenDialog_AFileThatIsNotMidi_ShowsTheErrorAndGivesTheButtonsBack()
        Dim bad As String = IO.Path.Combine(Folder, "t_bad.mid")
        IO.File.WriteAllText(bad, "not a MIDI file")
        Start()
        Dim errorShown As Boolean
        OpenThroughDialog(bad)
        ' The Open dialog's handler has already fired by now, so this one catches the error
        ' message box and closes it.
        OnNextDialog(Sub(box)
                         errorShown = True
                         box.Close()
                     End Sub)
        Assert.True(WaitFor(Function() errorShown))
        ' Removed here because it was not written through WriteSong, so Dispose would not delete
        ' it.
        IO.File.Delete(bad)
        Assert.True(Control(Of Button)("startButton").Enabled)
        Assert.True(FileMenu().DropDownItems("openToolStripMenuItem").Enabled)
    End Sub

    <Fact>
    Public Sub StartFile_IsFoundInASubfolder_AndAMissingOneIsCleared()
        Dim notFound As Boolean
        ' Registered before Start because the not-found message appears while the form loads,
        ' inside Start's pump.
        OnNextDialog(Sub(box)
                         notFound = True
                         box.Close()
                     End Sub)
        Start("StartFileName= t_missing.mid")
        Assert.True(notFound)
        Form.Close()
        ' Closing saves the INI with the missing start file cleared.
        Assert.Equal("", IniValue("StartFileName"))

        WriteSong("t_sub/t_found.mid", {0, 0, 60, 90})
        ' Only the file name is given, and the player still finds it inside t_sub.
        Start("StartFileName= t_found.mid", "OutputDeviceID= 0")
        Assert.True(WaitFor(Function() Sent("NoteOn").Count >= 1))
        Assert.Equal("TalbeRel - V1.0 - t_found.mid", Form.Text)
        Form.Close()
        ' Dispose deletes only files, so the subfolder is removed here.
        IO.Directory.Delete(IO.Path.Combine(Folder, "t_sub"), True)
    End Sub

    <Fact>
    Public Sub ScrollBar_Seeks_AndPastTheEndPlaybackRestarts()
        FourNotes("t_seek.mid")
        Start("StartFileName= t_seek.mid", "OutputDeviceID= 0")
        Assert.True(WaitFor(Function() Sent("NoteOn").Count >= 1))
        ClearSent()
        ' Seeking to tick 1400 leaves only the note at 1440 ahead. After it the song ends and
        ' restarts, so the tick-0 note follows.
        Raise(Control(Of HScrollBar)("positionHScrollBar"), "OnScroll", New ScrollEventArgs(ScrollEventType.ThumbPosition, 1400))
        Assert.True(WaitFor(Function() Sent("NoteOn").Count >= 2))
        Assert.Equal({"NoteOn ch 1 50 71", "NoteOn ch 0 60 90"}, Sent("NoteOn"))
        ' After the restart the position label is back at the start.
        Assert.Equal("00:00", Form.Label1.Text)
    End Sub

    <Fact>
    Public Sub SingleChannel_TypedPastTheMaximumIsClamped_ArrowsStepIt_AndOnlyThatChannelPlays()
        WriteSong("t_channels.mid", {0, 0, 60, 90}, {100, 14, 61, 91}, {200, 15, 62, 92}, {300, 14, 63, 93})
        Start("StartFileName= t_channels.mid", "OutputDeviceID= 0")
        Dim box As TalbeRel.MyTextBox = Form.txt_SingleChannel
        box.Text = "20"
        Raise(box, "OnLostFocus", EventArgs.Empty)
        ' 20 is above the maximum, so losing focus clamps it to 16 and writes that to the INI.
        Assert.Equal({"16", "16"}, {box.Text, IniValue("SingleChannel")})
        Raise(box, "OnKeyDown", New KeyEventArgs(Keys.Up))
        Assert.Equal("16", box.Text)
        ' Up at the maximum leaves 16, while Down still steps it to 15.
        Raise(box, "OnKeyDown", New KeyEventArgs(Keys.Down))
        Assert.Equal("15", box.Text)

        ClearSent()
        Control(Of Button)("startButton").PerformClick()
        Pump(1000)
        ' A box value of 15 plays MIDI channel 14, so the box counts channels from 1. The song
        ' ends by tick 500, about 0.63 s, so a second of pumping may replay it; Distinct drops the
        ' repeats.
        Assert.Equal({"NoteOn ch 14 61 91", "NoteOn ch 14 63 93"}, Sent("NoteOn").Distinct())
    End Sub
End Class
