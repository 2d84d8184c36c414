' Stand-in for the LC.Midi library (not available here): MIDI messages, their event
' arguments and the output device. The device is a stand-in for MIDI hardware: it prints
' each message it is sent.

' Other channel commands of a file pass through by their status value.
Public Enum ChannelCommand
    NoteOff = &H80
    NoteOn = &H90
    Controller = &HB0
End Enum

Public Class ChannelMessage
    Public Property Command As ChannelCommand
    Public Property MidiChannel As Integer
    Public Property Data1 As Integer
    Public Property Data2 As Integer

    Public Sub New(ByVal command As ChannelCommand, ByVal midiChannel As Integer, ByVal data1 As Integer, Optional ByVal data2 As Integer = 0)
        Me.Command = command
        Me.MidiChannel = midiChannel
        Me.Data1 = data1
        Me.Data2 = data2
    End Sub
End Class

Public Class SysExMessage
    Public ReadOnly Property Bytes As Byte()

    Public Sub New(ByVal bytes As Byte())
        Me.Bytes = bytes
    End Sub
End Class

Public Class ChannelMessageEventArgs
    Inherits EventArgs
    Public Property Message As ChannelMessage
End Class

Public Class SysExMessageEventArgs
    Inherits EventArgs
    Public Property Message As SysExMessage
End Class

Public Class StoppedEventArgs
    Inherits EventArgs
    Public Property Messages As List(Of ChannelMessage)
End Class

Public Class ChasedEventArgs
    Inherits EventArgs
    Public Property Messages As List(Of ChannelMessage)
End Class

Public Structure MidiOutCaps
    Public name As String
End Structure

Public Class OutputDeviceBase
    Public Shared ReadOnly Property DeviceCount As Integer
        Get
            Return 1
        End Get
    End Property

    Public Shared Function GetDeviceCapabilities(ByVal deviceID As Integer) As MidiOutCaps
        Return New MidiOutCaps With {.name = "Stand-in MIDI out (prints)"}
    End Function
End Class

Public Class OutputDevice
    Inherits OutputDeviceBase

    Public Sub New(ByVal deviceID As Integer)
    End Sub

    Public Sub Send(ByVal message As ChannelMessage)
        Console.WriteLine("MIDI out: {0} ch {1} {2} {3}", message.Command, message.MidiChannel, message.Data1, message.Data2)
    End Sub

    Public Sub Send(ByVal message As SysExMessage)
        Console.WriteLine("MIDI out: SysEx {0}", BitConverter.ToString(message.Bytes))
    End Sub

    Public Sub Close()
    End Sub
End Class
