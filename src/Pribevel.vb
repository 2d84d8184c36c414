Imports System.IO.MemoryMappedFiles

Friend Module Pribevel

    ' A path written with backslashes, in the form of the platform it runs on.
    Friend Function PlatformAdjustedFileName(ByVal fileName As String, ByVal extension As String) As String
        Return fileName.Replace("\"c, IO.Path.DirectorySeparatorChar) & extension
    End Function

    ''' <summary>
    ''' The sensor levels that the sensor program writes: one Single a slot, slots 0 to 999, in a
    ''' file in the temp folder that every program maps (a named map is private to one process
    ''' under Mono).
    ''' </summary>
    Friend Class Slots
        Friend Const Count As Integer = 1000
        Private Shared m_View As MemoryMappedViewAccessor

        Friend Shared Function ReadSlot_NoNan(ByVal slot As Integer) As Single
            If slot < 0 Or slot >= Count Then Return 0
            If m_View Is Nothing Then
                Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "Pribevel_Slots.bin")
                m_View = MemoryMappedFile.CreateFromFile(file, IO.FileMode.OpenOrCreate, Nothing, Count * 4).CreateViewAccessor()
            End If
            Dim value As Single = m_View.ReadSingle(slot * 4)
            If Single.IsNaN(value) Then Return 0
            Return value
        End Function
    End Class

End Module
