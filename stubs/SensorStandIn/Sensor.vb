' Stand-in for the sensor program, which these machines lack: it writes one hit to a slot,
' as a piezo sensor would. Usage: SensorStandIn <slot> <peak>
Imports System.IO.MemoryMappedFiles

Public Module Sensor

    Sub Main(ByVal args() As String)
        Hit(CInt(args(0)), CSng(Val(args(1))))
    End Sub

    ' Rises to the peak in 10 ms, stays there 10 ms, then falls back to 0 in about 20 ms.
    Public Sub Hit(ByVal slot As Integer, ByVal peak As Single)
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "Pribevel_Slots.bin")
        Using map As MemoryMappedFile = MemoryMappedFile.CreateFromFile(file, IO.FileMode.OpenOrCreate, Nothing, 1000 * 4),
              view As MemoryMappedViewAccessor = map.CreateViewAccessor()
            Dim levels As New List(Of Single)
            For i As Integer = 1 To 5
                levels.Add(peak * i / 5)
                levels.Add(peak * i / 5)
            Next
            levels.AddRange(Enumerable.Repeat(peak, 10))
            Do While levels.Last() >= 1
                levels.Add(levels.Last() / 2)
                levels.Add(levels.Last())
            Loop
            levels.Add(0)
            For Each level As Single In levels
                view.Write(slot * 4, level)
                Threading.Thread.Sleep(1)
            Next
        End Using
    End Sub

End Module
