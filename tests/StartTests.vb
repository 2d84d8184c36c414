''' <summary>
''' Starts the form from an INI that sets every box, then checks that the boxes, the form position
''' and the title show those values. It then exits through the File menu and reads the INI back,
''' expecting each value to be saved unchanged. Keys the INI left out are saved with defaults:
''' SyncMode False and OutputDeviceID -1, which matches the output device list showing Unused.
''' </summary>
Public Class StartTests
    Inherits FormTest

    <Fact>
    Public Sub Start_LoadsTheIniIntoTheBoxes_AndExitSavesThem()
        Start("Form1_Left= 40", "SingleChannel= 3", "SyncChannel= 2", "TimeWarping= 20", "SyncSlot= 300",
              "SyncTrigLevel= 120", "VelocityMultiplier= 1.5", "Compander= 0.5", "UseMidiVelocity= True", "SingleNoteOff= True")
        Assert.Equal("TalbeRel - V1.0", Form.Text)
        Assert.Equal(40, Form.Left)
        Assert.Equal("Unused", Form.cmb_OutputDevice.Text)
        Assert.Equal({3, 2, 20, 300, 120}, {Form.txt_SingleChannel, Form.txt_SyncChannel, Form.txt_TimeWarping, Form.txt_SyncSlot, Form.txt_SyncTrigLevel}.Select(Function(t) t.NumericValueInteger))
        Assert.Equal({1.5, 0.5}, {Form.txt_VelocityMultiplier.NumericValue, Form.txt_Compander.NumericValue})

        FileMenu().DropDownItems("exitToolStripMenuItem").PerformClick()
        Pump(100)
        Assert.Equal({"40", "3", "2", "20", "300", "120", "1.5", "0.5", "True", "True", "False", "-1"},
                     {"Form1_Left", "SingleChannel", "SyncChannel", "TimeWarping", "SyncSlot", "SyncTrigLevel", "VelocityMultiplier", "Compander", "UseMidiVelocity", "SingleNoteOff", "SyncMode", "OutputDeviceID"}.Select(AddressOf IniValue))
    End Sub
End Class
