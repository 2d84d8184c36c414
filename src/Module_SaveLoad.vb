' Saves window geometry and a set of Form1 control values to a plain text settings file beside the
' executable, and reads them back; it also offers screen-clamping and combo box helpers. Save_INI
' writes padded "Name=value" lines through TabString, and Load_INI splits each line with
' ExtractParamName and matches on the name. After loading, LimitFormPosition pulls Form1 inside
' the combined bounds of all screens, which GetMaxScreenBounds gathers into module-level fields.
' The combo helpers clear the shared EventsAreEnabled flag while they change a selection, then put
' back its previous value.
Option Explicit On
Option Strict On
Imports VB = Microsoft.VisualBasic
Imports System.IO
' === Module_Load_Save_INI=============================================================================

Module Module_SaveLoad

    ' Flag to ignore events when combo's are loaded
    Friend EventsAreEnabled As Boolean = False

    ''' <summary>
    ''' Numbers are written with the invariant culture so the decimal separator is always a dot,
    ''' which VB.Val can read back on any locale.
    ''' </summary>
    Friend GCI As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture


    '-----------------------------------------------------------------------
    ' Create Form title
    '-----------------------------------------------------------------------
    Friend Function AppTitleAndVersion(Optional ByVal Title As String = "") As String
        If Title = "" Then Title = VB.Replace(My.Application.Info.AssemblyName, "_", " ")
        Dim A() As String = VB.Split(My.Application.Info.Version.ToString, ".")
        Return Title & " - V" & A(0) & "." & A(1)
    End Function

    '---------------------------------------------------------------------------
    '  Exctract extension from file-name
    '---------------------------------------------------------------------------
    Public Function GetExtension(ByVal str As String) As String
        On Error Resume Next
        ' Returns the extension lower-cased with its dot, e.g. "Song.MID" gives ".mid"; if Path
        ' throws, the error is swallowed and the function returns Nothing.
        Return VB.LCase$(Path.GetExtension(str))
    End Function
    Public Function RemoveExtension(ByVal str As String) As String
        On Error Resume Next
        ' Rebuilds the path with a backslash, so "C:\a\b.txt" becomes "C:\a\b" before the platform
        ' adjustment.
        Return Pribevel.PlatformAdjustedFileName(Path.GetDirectoryName(str) & "\" & Path.GetFileNameWithoutExtension(str), "")
    End Function

    '---------------------------------------------------------------------------
    '  Check if a File or a Folder Exists
    '---------------------------------------------------------------------------
    Function FileExists(ByVal fileName As String) As Boolean
        Return My.Computer.FileSystem.FileExists(fileName)
    End Function
    Function FolderExists(ByVal FolderName As String) As Boolean
        If FolderName.Length < 2 Then Return False
        FolderName = VB.LCase$(FolderName)
        Select Case FolderName
            ' Drive roots a: to k: are reported as existing without touching the disk; every other
            ' path is checked on the file system.
            Case "a:\", "b:\", "c:\", "d:\", "e:\", "f:\", "g:\", "h:\", "i:\", "j:\", "k:\" : Return True
            Case Else : Return My.Computer.FileSystem.DirectoryExists(FolderName)
        End Select
    End Function

    '-----------------------------------------------------------------------
    '  Forms position off screen limits
    '-----------------------------------------------------------------------
    Friend Sub LimitFormPosition(ByVal f As System.Windows.Forms.Form)
        ' ---- min max limits ----
        If f.WindowState <> FormWindowState.Normal Then Exit Sub
        ' GetMaxScreenBounds must run first, because EnsureFormVisible reads the sw, sh, sx and sy
        ' fields it fills.
        GetMaxScreenBounds()
        EnsureFormVisible(f)
    End Sub
    ' ---- safe screen limits ----
    Private sw, sh, sx, sy As Integer
    ''' <summary>
    ''' The fields start at zero and are only ever widened, never reset, so sx and sy can never be
    ''' positive. Two 1920x1080 screens side by side give sw=3840, sh=1080, sx=0 and sy=0.
    ''' </summary>
    Private Sub GetMaxScreenBounds()
        Dim src() As Screen = Screen.AllScreens
        For i As Integer = 0 To src.GetUpperBound(0)
            sw = Math.Max(sw, src(i).Bounds.Left + src(i).Bounds.Width)
            sh = Math.Max(sh, src(i).Bounds.Top + src(i).Bounds.Height)
            sx = Math.Min(sx, src(i).Bounds.Left)
            sy = Math.Min(sy, src(i).Bounds.Top)
        Next
    End Sub
    ' ---- ensure the whole form is visible ----
    Private Sub EnsureFormVisible(ByVal frm As Form)
        With frm
            ' Size is clamped between 32x24 and sw x sh, where sw and sh are far edges, not
            ' widths.
            .Width = Math.Min(.Width, sw)
            .Height = Math.Min(.Height, sh)
            .Width = Math.Max(.Width, 32)
            .Height = Math.Max(.Height, 24)
            ' At least 50 px stay on screen: with sw=1920, Left 1900 becomes 1870, and a 400 px
            ' wide form at Left -1000 with sx=0 becomes -350.
            .Left = Math.Min(.Left, sw - 50)
            .Top = Math.Min(.Top, sh - 50)
            .Left = Math.Max(.Left, sx + 50 - .Width)
            ' Top may go 30 px above the topmost screen, so some of the title bar can sit above it.
            .Top = Math.Max(.Top, sy - 30)
        End With
    End Sub
    ''' <summary>
    ''' RestoreBounds gives the normal-state rectangle while the form is maximized or minimized, so
    ''' the saved position is the one to restore to.
    ''' </summary>
    Friend Function GetFormRectangle(ByVal frm As Form) As Rectangle
        If frm.WindowState = FormWindowState.Normal Then Return frm.Bounds
        Return frm.RestoreBounds
    End Function

    '-----------------------------------------------------------------------
    ' Create strings with CRLF and tabbed contents for ini_save
    '-----------------------------------------------------------------------
    Private Function TabString(ByVal Name As String, _
                               Optional ByVal Value As Double = Double.NaN, _
                               Optional ByVal fmt As String = "") As String
        ' Pads values to column 22, so "Form1_Top" (9 chars) gets 13 spaces; names of 22 chars or
        ' more get none.
        Dim nf As Integer = System.Math.Max(0, 22 - Name.Length)
        If Double.IsNaN(Value) Then Return Name
        ' Integer arguments such as r.Top widen to Double and use this overload; an empty fmt
        ' writes 120 as "120".
        Return Name & "=" & VB.StrDup(nf, " ") & Value.ToString(fmt, GCI)
    End Function
    Private Function TabString(ByVal Name As String, ByVal Value As Boolean) As String
        Dim nf As Integer = System.Math.Max(0, 22 - Name.Length)
        ' Boolean.ToString gives "True" or "False", matching the exact (s = "True") tests in
        ' Load_INI.
        Return Name & "=" & VB.StrDup(nf, " ") & Value.ToString
    End Function
    Private Function TabString(ByVal Name As String, ByVal Value As String) As String
        Dim nf As Integer = System.Math.Max(0, 22 - Name.Length)
        Return Name & "=" & VB.StrDup(nf, " ") & Value
    End Function

    ' function of convert numeric lines from ini_load
    Private Function Val_Single(ByVal l As String) As Single
        ' Commas become dots so "1,5" reads as 1.5; Val skips spaces, stops at the first
        ' non-numeric character and gives 0 for text that does not start with a number.
        Return CSng(VB.Val(l.Replace(",", ".")))
    End Function
    Private Function Val_Double(ByVal l As String) As Double
        Return VB.Val(l.Replace(",", "."))
    End Function
    Private Function Val_Int(ByVal l As String) As Integer
        ' There is no comma replacement here, so "1,5" gives 1, and CInt rounds halves to even, so
        ' "2.5" gives 2.
        Return CInt(VB.Val(l))
    End Function

    ' function of extract param-name and param-value from ini_load
    Private Function ExtractParamName(ByRef s As String) As String
        ' s is ByRef. The trimmed name is returned and the trimmed value is left in s, e.g.
        ' "Form1_Top=   120" gives "Form1_Top" and "120". A line of "=====" gives an empty name,
        ' and a line without "=" becomes the name with s set to "".
        Dim i As Integer = VB.InStr(s, "=")
        If i > 0 Then
            ExtractParamName = VB.Trim$(VB.Left$(s, i - 1))
            s = VB.Trim$(VB.Mid$(s, i + 1))
        Else
            ExtractParamName = VB.Trim$(s)
            s = ""
        End If
    End Function
    Friend Function AssemblyName() As String
        Return System.Reflection.Assembly.GetExecutingAssembly.GetName.Name
    End Function
    ' ==================================================================================================
    '   SAVE INI
    ' ==================================================================================================
    Friend Sub Save_INI(Optional ByVal iniFileName As String = "")
        If iniFileName = "" Then iniFileName = Pribevel.PlatformAdjustedFileName(Application.StartupPath & "\" & AssemblyName() & "_INI.txt", "")
        iniFileName = Pribevel.PlatformAdjustedFileName(iniFileName, "")
        ' CreateText overwrites any existing file; this local sw hides the module-level screen
        ' field of the same name.
        Dim sw As IO.StreamWriter = File.CreateText(iniFileName)
        ' The header lines match no Case in Load_INI, so they are skipped on load.
        sw.WriteLine(" Program Params")
        sw.WriteLine("===========================================")



        ' Only Top and Left are saved, taken from the restore rectangle so a maximized window
        ' keeps its normal position; size is not stored.
        Dim r As Rectangle = GetFormRectangle(Form1)
        sw.WriteLine(TabString("Form1_Top", r.Top))
        sw.WriteLine(TabString("Form1_Left", r.Left))
        ' WindowState is stored as its integer value and cast back to the enum on load.
        sw.WriteLine(TabString("Form1_WindowState", CInt(Form1.WindowState)))
        sw.WriteLine("")

        sw.WriteLine(" Params")
        sw.WriteLine("===========================================")

        sw.WriteLine(TabString("StartFileName", Form1.StartFileName))
        sw.WriteLine(TabString("OutputDeviceID", Form1.OutputDeviceID))
        sw.WriteLine(TabString("SingleChannel", Form1.txt_SingleChannel.NumericValueInteger))
        sw.WriteLine(TabString("SyncMode", Form1.chk_SyncMode.Checked))
        sw.WriteLine(TabString("SyncChannel", Form1.txt_SyncChannel.NumericValueInteger))
        sw.WriteLine(TabString("TimeWarping", Form1.txt_TimeWarping.NumericValueInteger))
        sw.WriteLine(TabString("SyncSlot", Form1.txt_SyncSlot.NumericValueInteger))
        sw.WriteLine(TabString("SyncTrigLevel", Form1.txt_SyncTrigLevel.NumericValueInteger))
        sw.WriteLine(TabString("VelocityMultiplier", Form1.txt_VelocityMultiplier.NumericValue))
        sw.WriteLine(TabString("Compander", Form1.txt_Compander.NumericValue))
        sw.WriteLine(TabString("UseMidiVelocity", Form1.chk_UseMidiVelocity.Checked))
        sw.WriteLine(TabString("SingleNoteOff", Form1.chk_SingleNoteOff.Checked))
        sw.Close()
    End Sub

    ' ==================================================================================================
    '   LOAD INI
    ' ==================================================================================================
    Friend Sub Load_INI(Optional ByVal iniFileName As String = "")
        ' Any failing line or assignment is skipped and the loop goes on with the next line.
        On Error Resume Next
        Dim s As String
        Dim mainAppConfig As Boolean = False
        ' Window geometry is applied only for the default file; an explicit file restores just the
        ' parameter values.
        If iniFileName = "" Then
            iniFileName = Application.StartupPath & "\" & AssemblyName() & "_INI.txt"
            mainAppConfig = True
        End If

        iniFileName = Pribevel.PlatformAdjustedFileName(iniFileName, "")

        If My.Computer.FileSystem.FileExists(iniFileName) Then
            Dim F As StreamReader = File.OpenText(iniFileName)
            Do While Not F.EndOfStream
                s = F.ReadLine
                ' Names match case-sensitively; blank lines, headers and unknown names fall
                ' through unchanged.
                Select Case ExtractParamName(s)


                    Case "Form1_Top" : If mainAppConfig Then Form1.Top = Val_Int(s)
                    Case "Form1_Left" : If mainAppConfig Then Form1.Left = Val_Int(s)
                    Case "Form1_WindowState" : If mainAppConfig Then Form1.WindowState = CType(VB.Val(s), FormWindowState)

                    Case "StartFileName" : Form1.StartFileName = s
                    Case "OutputDeviceID" : Form1.OutputDeviceID = Val_Int(s)
                    Case "SingleChannel" : Form1.txt_SingleChannel.NumericValueInteger = Val_Int(s)
                    ' Anything other than exactly "True" unchecks the box.
                    Case "SyncMode" : Form1.chk_SyncMode.Checked = (s = "True")
                    Case "SyncChannel" : Form1.txt_SyncChannel.NumericValueInteger = Val_Int(s)
                    Case "TimeWarping" : Form1.txt_TimeWarping.NumericValueInteger = Val_Int(s)
                    Case "SyncSlot" : Form1.txt_SyncSlot.NumericValueInteger = Val_Int(s)
                    Case "SyncTrigLevel" : Form1.txt_SyncTrigLevel.NumericValueInteger = Val_Int(s)
                    Case "VelocityMultiplier" : Form1.txt_VelocityMultiplier.NumericValue = Val_Single(s)
                    Case "Compander" : Form1.txt_Compander.NumericValue = Val_Single(s)
                    Case "UseMidiVelocity" : Form1.chk_UseMidiVelocity.Checked = (s = "True")
                    Case "SingleNoteOff" : Form1.chk_SingleNoteOff.Checked = (s = "True")
                End Select

            Loop
            F.Close()
        End If
        ' Clamping runs even when no file exists, pulling back a position saved on a screen that
        ' is no longer there; it does nothing unless the window state is Normal.
        LimitFormPosition(Form1)
    End Sub

    '----------------------------------------------------------------------------------------------
    ' Combo Init Clear
    '----------------------------------------------------------------------------------------------
    Friend Sub Combo_Init(ByVal combo As ComboBox, ByVal str As String)
        ' The previous flag value is restored rather than set to True, so nested calls keep the
        ' caller's state.
        Dim oldEventsEnabled As Boolean = EventsAreEnabled
        EventsAreEnabled = False
        If str Is Nothing Then str = ""
        With combo
            ' Leaves exactly one item selected; Nothing becomes an empty item.
            .Items.Clear()
            .Items.Add(str)
            .SelectedIndex = 0
        End With
        EventsAreEnabled = oldEventsEnabled
    End Sub

    '----------------------------------------------------------------------------------------------
    '  a combo must be set by strings (like port names that may disapper and then reappear)
    '----------------------------------------------------------------------------------------------
    Friend Sub Combo_SetIndex_FromString(ByVal combo As ComboBox, ByVal str As String)
        Dim oldEventsEnabled As Boolean = EventsAreEnabled
        EventsAreEnabled = False
        Dim i As Integer
        If str Is Nothing Then str = ""
        With combo
            ' Selects the first exact, case-sensitive match. If none matches, the selection is
            ' left unchanged, so a vanished port name keeps the old choice.
            For i = 0 To .Items.Count - 1
                If .Items(i).ToString = str Then .SelectedIndex = i : Exit For
            Next
        End With
        EventsAreEnabled = oldEventsEnabled
    End Sub

    ' ---  Get values from combo ---
    Friend Function Combo_GetValue(ByVal combo As ComboBox) As String
        With combo
            ' SelectedIndex is -1 when nothing is selected, which returns an empty string.
            If .SelectedIndex < 0 Then Return ""
            Return .Items(.SelectedIndex).ToString
        End With
    End Function

    ' ---  Set values from combo ---
    Friend Sub Combo_SetIndex(ByVal combo As ComboBox, ByVal index As Integer)
        With combo
            ' Clamps into range without touching EventsAreEnabled: with 5 items, 9 becomes 4 and
            ' -3 becomes 0; an empty combo is left alone.
            If .Items.Count < 1 Then Exit Sub
            If index < 0 Then index = 0
            If index > .Items.Count - 1 Then index = .Items.Count - 1
            .SelectedIndex = index
        End With
    End Sub

End Module
