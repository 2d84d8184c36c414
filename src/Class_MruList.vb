''' <summary>
''' The most recently used files, newest first, shown as items of a menu after its own items.
''' Choosing one raises OpenFile with its path.
''' </summary>
Public Class Class_MruList
    Public Event OpenFile(ByVal filename As String)

    Private m_Menu As ToolStripMenuItem
    Private m_MaxFiles As Integer
    Private m_Files As New List(Of String)
    Private m_Items As New List(Of ToolStripItem)

    Public Sub New(ByVal menu As ToolStripMenuItem, ByVal maxFiles As Integer)
        m_Menu = menu
        m_MaxFiles = maxFiles
    End Sub

    Public Sub Add(ByVal filename As String)
        m_Files.Remove(filename)
        m_Files.Insert(0, filename)
        If m_Files.Count > m_MaxFiles Then m_Files.RemoveAt(m_MaxFiles)

        For Each item As ToolStripItem In m_Items
            m_Menu.DropDownItems.Remove(item)
        Next
        m_Items.Clear()
        m_Items.Add(New ToolStripSeparator)
        For i As Integer = 0 To m_Files.Count - 1
            Dim file As String = m_Files(i)
            m_Items.Add(New ToolStripMenuItem("&" & (i + 1) & " " & file, Nothing, Sub() RaiseEvent OpenFile(file)))
        Next
        m_Menu.DropDownItems.AddRange(m_Items.ToArray())
    End Sub
End Class
