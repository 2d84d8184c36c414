<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DesignerRectTracker1 As TalbeRel.DesignerRectTracker = New TalbeRel.DesignerRectTracker()
        Dim ColorFillBlend1 As TalbeRel.cBlendItems = New TalbeRel.cBlendItems()
        Dim ColorFillBlendChecked1 As TalbeRel.cBlendItems = New TalbeRel.cBlendItems()
        Dim DesignerRectTracker2 As TalbeRel.DesignerRectTracker = New TalbeRel.DesignerRectTracker()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.positionHScrollBar = New System.Windows.Forms.HScrollBar()
        Me.continueButton = New System.Windows.Forms.Button()
        Me.startButton = New System.Windows.Forms.Button()
        Me.stopButton = New System.Windows.Forms.Button()
        Me.openMidiFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.menuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.menu_File = New System.Windows.Forms.ToolStripMenuItem()
        Me.openToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.exitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmb_OutputDevice = New TalbeRel.MyComboBox()
        Me.lbl_OutDevice = New System.Windows.Forms.Label()
        Me.lbl_SingleChannel = New System.Windows.Forms.Label()
        Me.txt_SingleChannel = New TalbeRel.MyTextBox()
        Me.txt_SyncSlot = New TalbeRel.MyTextBox()
        Me.lbl_SyncSlot = New System.Windows.Forms.Label()
        Me.txt_SyncTrigLevel = New TalbeRel.MyTextBox()
        Me.lbl_SyncTrigLevel = New System.Windows.Forms.Label()
        Me.txt_SyncChannel = New TalbeRel.MyTextBox()
        Me.lbl_SyncChannel = New System.Windows.Forms.Label()
        Me.txt_Compander = New TalbeRel.MyTextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txt_VelocityMultiplier = New TalbeRel.MyTextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lbl_SyncBpm = New System.Windows.Forms.Label()
        Me.txt_TimeWarping = New TalbeRel.MyTextBox()
        Me.chk_SyncMode = New TalbeRel.MyButton()
        Me.pianoControl1 = New LC.Midi.UI.PianoControl()
        Me.sequence1 = New LC.Midi.Sequence()
        Me.sequencer1 = New LC.Midi.Sequencer()
        Me.chk_UseMidiVelocity = New System.Windows.Forms.CheckBox()
        Me.chk_SingleNoteOff = New System.Windows.Forms.CheckBox()
        Me.menuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'positionHScrollBar
        '
        Me.positionHScrollBar.Enabled = False
        Me.positionHScrollBar.LargeChange = 5
        Me.positionHScrollBar.Location = New System.Drawing.Point(11, 34)
        Me.positionHScrollBar.Name = "positionHScrollBar"
        Me.positionHScrollBar.Size = New System.Drawing.Size(515, 23)
        Me.positionHScrollBar.TabIndex = 9
        '
        'continueButton
        '
        Me.continueButton.Enabled = False
        Me.continueButton.Location = New System.Drawing.Point(173, 68)
        Me.continueButton.Name = "continueButton"
        Me.continueButton.Size = New System.Drawing.Size(75, 23)
        Me.continueButton.TabIndex = 3
        Me.continueButton.Text = "Continue"
        Me.continueButton.UseVisualStyleBackColor = True
        '
        'startButton
        '
        Me.startButton.Enabled = False
        Me.startButton.Location = New System.Drawing.Point(11, 68)
        Me.startButton.Name = "startButton"
        Me.startButton.Size = New System.Drawing.Size(75, 23)
        Me.startButton.TabIndex = 1
        Me.startButton.Text = "Start"
        Me.startButton.UseVisualStyleBackColor = True
        '
        'stopButton
        '
        Me.stopButton.Enabled = False
        Me.stopButton.Location = New System.Drawing.Point(92, 68)
        Me.stopButton.Name = "stopButton"
        Me.stopButton.Size = New System.Drawing.Size(75, 23)
        Me.stopButton.TabIndex = 2
        Me.stopButton.Text = "Stop"
        Me.stopButton.UseVisualStyleBackColor = True
        '
        'openMidiFileDialog
        '
        Me.openMidiFileDialog.DefaultExt = "mid"
        Me.openMidiFileDialog.Filter = "MIDI files|*.mid|All files|*.*"
        Me.openMidiFileDialog.Title = "Open MIDI file"
        '
        'menuStrip1
        '
        Me.menuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menu_File})
        Me.menuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.menuStrip1.Name = "menuStrip1"
        Me.menuStrip1.Size = New System.Drawing.Size(651, 24)
        Me.menuStrip1.TabIndex = 11
        Me.menuStrip1.Text = "menuStrip1"
        '
        'menu_File
        '
        Me.menu_File.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.openToolStripMenuItem, Me.toolStripSeparator1, Me.exitToolStripMenuItem})
        Me.menu_File.Name = "menu_File"
        Me.menu_File.Size = New System.Drawing.Size(37, 20)
        Me.menu_File.Text = "&File"
        '
        'openToolStripMenuItem
        '
        Me.openToolStripMenuItem.Name = "openToolStripMenuItem"
        Me.openToolStripMenuItem.Size = New System.Drawing.Size(112, 22)
        Me.openToolStripMenuItem.Text = "&Open..."
        '
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        Me.toolStripSeparator1.Size = New System.Drawing.Size(109, 6)
        '
        'exitToolStripMenuItem
        '
        Me.exitToolStripMenuItem.Name = "exitToolStripMenuItem"
        Me.exitToolStripMenuItem.Size = New System.Drawing.Size(112, 22)
        Me.exitToolStripMenuItem.Text = "E&xit"
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(299, 68)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 23)
        Me.Label1.TabIndex = 13
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(377, 68)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 23)
        Me.Label2.TabIndex = 14
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(454, 68)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 23)
        Me.Label3.TabIndex = 15
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmb_OutputDevice
        '
        Me.cmb_OutputDevice.ArrowButtonColor = System.Drawing.Color.Transparent
        Me.cmb_OutputDevice.ArrowColor = System.Drawing.Color.Transparent
        Me.cmb_OutputDevice.BackColor = System.Drawing.Color.Azure
        Me.cmb_OutputDevice.BackColor_Focused = System.Drawing.Color.MintCream
        Me.cmb_OutputDevice.BackColor_Over = System.Drawing.Color.Moccasin
        Me.cmb_OutputDevice.BorderColor = System.Drawing.Color.PowderBlue
        Me.cmb_OutputDevice.BorderSize = 1
        Me.cmb_OutputDevice.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmb_OutputDevice.DropDown_BackColor = System.Drawing.Color.AliceBlue
        Me.cmb_OutputDevice.DropDown_BackSelected = System.Drawing.Color.LightBlue
        Me.cmb_OutputDevice.DropDown_BorderColor = System.Drawing.Color.Gainsboro
        Me.cmb_OutputDevice.DropDown_ForeColor = System.Drawing.Color.Black
        Me.cmb_OutputDevice.DropDown_ForeSelected = System.Drawing.Color.Black
        Me.cmb_OutputDevice.DropDownHeight = 500
        Me.cmb_OutputDevice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_OutputDevice.DropDownWidth = 220
        Me.cmb_OutputDevice.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmb_OutputDevice.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmb_OutputDevice.ForeColor = System.Drawing.Color.Black
        Me.cmb_OutputDevice.IntegralHeight = False
        Me.cmb_OutputDevice.ItemHeight = 10
        Me.cmb_OutputDevice.Location = New System.Drawing.Point(154, 4)
        Me.cmb_OutputDevice.MaxDropDownItems = 99
        Me.cmb_OutputDevice.Name = "cmb_OutputDevice"
        Me.cmb_OutputDevice.ShadowColor = System.Drawing.Color.Transparent
        Me.cmb_OutputDevice.Size = New System.Drawing.Size(169, 16)
        Me.cmb_OutputDevice.TabIndex = 201
        Me.cmb_OutputDevice.TabStop = False
        Me.cmb_OutputDevice.TextPosition = TalbeRel.HorizontalAlign.Center
        '
        'lbl_OutDevice
        '
        Me.lbl_OutDevice.AutoSize = True
        Me.lbl_OutDevice.BackColor = System.Drawing.Color.Transparent
        Me.lbl_OutDevice.Location = New System.Drawing.Point(52, 6)
        Me.lbl_OutDevice.Name = "lbl_OutDevice"
        Me.lbl_OutDevice.Size = New System.Drawing.Size(100, 13)
        Me.lbl_OutDevice.TabIndex = 202
        Me.lbl_OutDevice.Text = "Output MIDI device"
        Me.lbl_OutDevice.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_SingleChannel
        '
        Me.lbl_SingleChannel.AutoSize = True
        Me.lbl_SingleChannel.BackColor = System.Drawing.Color.Transparent
        Me.lbl_SingleChannel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_SingleChannel.ForeColor = System.Drawing.Color.Black
        Me.lbl_SingleChannel.Location = New System.Drawing.Point(333, 6)
        Me.lbl_SingleChannel.Name = "lbl_SingleChannel"
        Me.lbl_SingleChannel.Size = New System.Drawing.Size(75, 13)
        Me.lbl_SingleChannel.TabIndex = 203
        Me.lbl_SingleChannel.Text = "Single channel"
        Me.lbl_SingleChannel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_SingleChannel
        '
        Me.txt_SingleChannel.ArrowsIncrement = 1.0R
        Me.txt_SingleChannel.BackColor = System.Drawing.Color.MintCream
        Me.txt_SingleChannel.BackColor_Over = System.Drawing.Color.Moccasin
        Me.txt_SingleChannel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_SingleChannel.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_SingleChannel.Increment = 0.2R
        Me.txt_SingleChannel.Location = New System.Drawing.Point(410, 5)
        Me.txt_SingleChannel.MaxValue = 16.0R
        Me.txt_SingleChannel.MinValue = 0.0R
        Me.txt_SingleChannel.Multiline = True
        Me.txt_SingleChannel.Name = "txt_SingleChannel"
        Me.txt_SingleChannel.NumericValue = 0.0R
        Me.txt_SingleChannel.RectangleColor = System.Drawing.Color.PowderBlue
        Me.txt_SingleChannel.RectangleStyle = System.Windows.Forms.ButtonBorderStyle.Dashed
        Me.txt_SingleChannel.RoundingStep = 0.0R
        Me.txt_SingleChannel.ShadowColor = System.Drawing.Color.LightGray
        Me.txt_SingleChannel.Size = New System.Drawing.Size(29, 15)
        Me.txt_SingleChannel.SuppressZeros = True
        Me.txt_SingleChannel.TabIndex = 100
        Me.txt_SingleChannel.Text = "0"
        Me.txt_SingleChannel.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_SyncSlot
        '
        Me.txt_SyncSlot.ArrowsIncrement = 1.0R
        Me.txt_SyncSlot.BackColor = System.Drawing.Color.MintCream
        Me.txt_SyncSlot.BackColor_Over = System.Drawing.Color.Moccasin
        Me.txt_SyncSlot.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_SyncSlot.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_SyncSlot.Increment = 0.2R
        Me.txt_SyncSlot.Location = New System.Drawing.Point(617, 62)
        Me.txt_SyncSlot.MaxValue = 999.0R
        Me.txt_SyncSlot.MinValue = 0.0R
        Me.txt_SyncSlot.Multiline = True
        Me.txt_SyncSlot.Name = "txt_SyncSlot"
        Me.txt_SyncSlot.NumericValue = 200.0R
        Me.txt_SyncSlot.NumericValueInteger = 200
        Me.txt_SyncSlot.RectangleColor = System.Drawing.Color.PowderBlue
        Me.txt_SyncSlot.RectangleStyle = System.Windows.Forms.ButtonBorderStyle.Dashed
        Me.txt_SyncSlot.RoundingStep = 0.0R
        Me.txt_SyncSlot.ShadowColor = System.Drawing.Color.LightGray
        Me.txt_SyncSlot.Size = New System.Drawing.Size(29, 15)
        Me.txt_SyncSlot.SuppressZeros = True
        Me.txt_SyncSlot.TabIndex = 104
        Me.txt_SyncSlot.Text = "200"
        Me.txt_SyncSlot.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_SyncSlot
        '
        Me.lbl_SyncSlot.BackColor = System.Drawing.Color.Transparent
        Me.lbl_SyncSlot.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_SyncSlot.ForeColor = System.Drawing.Color.Black
        Me.lbl_SyncSlot.Location = New System.Drawing.Point(536, 63)
        Me.lbl_SyncSlot.Name = "lbl_SyncSlot"
        Me.lbl_SyncSlot.Size = New System.Drawing.Size(80, 13)
        Me.lbl_SyncSlot.TabIndex = 205
        Me.lbl_SyncSlot.Text = "Sync slot"
        Me.lbl_SyncSlot.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txt_SyncTrigLevel
        '
        Me.txt_SyncTrigLevel.ArrowsIncrement = 1.0R
        Me.txt_SyncTrigLevel.BackColor = System.Drawing.Color.MintCream
        Me.txt_SyncTrigLevel.BackColor_Over = System.Drawing.Color.Moccasin
        Me.txt_SyncTrigLevel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_SyncTrigLevel.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_SyncTrigLevel.Increment = 0.2R
        Me.txt_SyncTrigLevel.Location = New System.Drawing.Point(617, 78)
        Me.txt_SyncTrigLevel.MaxValue = 900.0R
        Me.txt_SyncTrigLevel.MinValue = 1.0R
        Me.txt_SyncTrigLevel.Multiline = True
        Me.txt_SyncTrigLevel.Name = "txt_SyncTrigLevel"
        Me.txt_SyncTrigLevel.NumericValue = 150.0R
        Me.txt_SyncTrigLevel.NumericValueInteger = 150
        Me.txt_SyncTrigLevel.RectangleColor = System.Drawing.Color.PowderBlue
        Me.txt_SyncTrigLevel.RectangleStyle = System.Windows.Forms.ButtonBorderStyle.Dashed
        Me.txt_SyncTrigLevel.RoundingStep = 0.0R
        Me.txt_SyncTrigLevel.ShadowColor = System.Drawing.Color.LightGray
        Me.txt_SyncTrigLevel.Size = New System.Drawing.Size(29, 15)
        Me.txt_SyncTrigLevel.SuppressZeros = True
        Me.txt_SyncTrigLevel.TabIndex = 105
        Me.txt_SyncTrigLevel.Text = "150"
        Me.txt_SyncTrigLevel.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_SyncTrigLevel
        '
        Me.lbl_SyncTrigLevel.BackColor = System.Drawing.Color.Transparent
        Me.lbl_SyncTrigLevel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_SyncTrigLevel.ForeColor = System.Drawing.Color.Black
        Me.lbl_SyncTrigLevel.Location = New System.Drawing.Point(535, 79)
        Me.lbl_SyncTrigLevel.Name = "lbl_SyncTrigLevel"
        Me.lbl_SyncTrigLevel.Size = New System.Drawing.Size(80, 13)
        Me.lbl_SyncTrigLevel.TabIndex = 207
        Me.lbl_SyncTrigLevel.Text = "Sync trig level"
        Me.lbl_SyncTrigLevel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txt_SyncChannel
        '
        Me.txt_SyncChannel.ArrowsIncrement = 1.0R
        Me.txt_SyncChannel.BackColor = System.Drawing.Color.MintCream
        Me.txt_SyncChannel.BackColor_Over = System.Drawing.Color.Moccasin
        Me.txt_SyncChannel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_SyncChannel.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_SyncChannel.Increment = 0.2R
        Me.txt_SyncChannel.Location = New System.Drawing.Point(617, 29)
        Me.txt_SyncChannel.MaxValue = 16.0R
        Me.txt_SyncChannel.MinValue = 0.0R
        Me.txt_SyncChannel.Multiline = True
        Me.txt_SyncChannel.Name = "txt_SyncChannel"
        Me.txt_SyncChannel.NumericValue = 0.0R
        Me.txt_SyncChannel.RectangleColor = System.Drawing.Color.PowderBlue
        Me.txt_SyncChannel.RectangleStyle = System.Windows.Forms.ButtonBorderStyle.Dashed
        Me.txt_SyncChannel.RoundingStep = 0.0R
        Me.txt_SyncChannel.ShadowColor = System.Drawing.Color.LightGray
        Me.txt_SyncChannel.Size = New System.Drawing.Size(29, 15)
        Me.txt_SyncChannel.SuppressZeros = True
        Me.txt_SyncChannel.TabIndex = 102
        Me.txt_SyncChannel.Text = "0"
        Me.txt_SyncChannel.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_SyncChannel
        '
        Me.lbl_SyncChannel.BackColor = System.Drawing.Color.Transparent
        Me.lbl_SyncChannel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_SyncChannel.ForeColor = System.Drawing.Color.Black
        Me.lbl_SyncChannel.Location = New System.Drawing.Point(535, 30)
        Me.lbl_SyncChannel.Name = "lbl_SyncChannel"
        Me.lbl_SyncChannel.Size = New System.Drawing.Size(80, 13)
        Me.lbl_SyncChannel.TabIndex = 209
        Me.lbl_SyncChannel.Text = "Sync channel"
        Me.lbl_SyncChannel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txt_Compander
        '
        Me.txt_Compander.ArrowsIncrement = 0.1R
        Me.txt_Compander.BackColor = System.Drawing.Color.MintCream
        Me.txt_Compander.BackColor_Over = System.Drawing.Color.Moccasin
        Me.txt_Compander.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_Compander.Decimals = 1
        Me.txt_Compander.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Compander.Increment = 0.02R
        Me.txt_Compander.Location = New System.Drawing.Point(617, 111)
        Me.txt_Compander.MaxValue = 5.0R
        Me.txt_Compander.MinValue = 0.2R
        Me.txt_Compander.Multiline = True
        Me.txt_Compander.Name = "txt_Compander"
        Me.txt_Compander.NumericValue = 1.0R
        Me.txt_Compander.NumericValueInteger = 1
        Me.txt_Compander.RectangleColor = System.Drawing.Color.PowderBlue
        Me.txt_Compander.RectangleStyle = System.Windows.Forms.ButtonBorderStyle.Dashed
        Me.txt_Compander.RoundingStep = 0.0R
        Me.txt_Compander.ShadowColor = System.Drawing.Color.LightGray
        Me.txt_Compander.Size = New System.Drawing.Size(29, 15)
        Me.txt_Compander.TabIndex = 107
        Me.txt_Compander.Text = "1"
        Me.txt_Compander.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(535, 112)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 13)
        Me.Label5.TabIndex = 215
        Me.Label5.Text = "Compander"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txt_VelocityMultiplier
        '
        Me.txt_VelocityMultiplier.ArrowsIncrement = 0.1R
        Me.txt_VelocityMultiplier.BackColor = System.Drawing.Color.MintCream
        Me.txt_VelocityMultiplier.BackColor_Over = System.Drawing.Color.Moccasin
        Me.txt_VelocityMultiplier.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_VelocityMultiplier.Decimals = 1
        Me.txt_VelocityMultiplier.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_VelocityMultiplier.Increment = 0.02R
        Me.txt_VelocityMultiplier.Location = New System.Drawing.Point(617, 95)
        Me.txt_VelocityMultiplier.MaxValue = 5.0R
        Me.txt_VelocityMultiplier.MinValue = 0.2R
        Me.txt_VelocityMultiplier.Multiline = True
        Me.txt_VelocityMultiplier.Name = "txt_VelocityMultiplier"
        Me.txt_VelocityMultiplier.NumericValue = 1.0R
        Me.txt_VelocityMultiplier.NumericValueInteger = 1
        Me.txt_VelocityMultiplier.RectangleColor = System.Drawing.Color.PowderBlue
        Me.txt_VelocityMultiplier.RectangleStyle = System.Windows.Forms.ButtonBorderStyle.Dashed
        Me.txt_VelocityMultiplier.RoundingStep = 0.0R
        Me.txt_VelocityMultiplier.ShadowColor = System.Drawing.Color.LightGray
        Me.txt_VelocityMultiplier.Size = New System.Drawing.Size(29, 15)
        Me.txt_VelocityMultiplier.TabIndex = 106
        Me.txt_VelocityMultiplier.Text = "1"
        Me.txt_VelocityMultiplier.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(535, 96)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 13)
        Me.Label4.TabIndex = 213
        Me.Label4.Text = "Vel. multiplier"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl_SyncBpm
        '
        Me.lbl_SyncBpm.BackColor = System.Drawing.Color.Transparent
        Me.lbl_SyncBpm.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_SyncBpm.ForeColor = System.Drawing.Color.Black
        Me.lbl_SyncBpm.Location = New System.Drawing.Point(536, 47)
        Me.lbl_SyncBpm.Name = "lbl_SyncBpm"
        Me.lbl_SyncBpm.Size = New System.Drawing.Size(80, 13)
        Me.lbl_SyncBpm.TabIndex = 211
        Me.lbl_SyncBpm.Text = "Time warping"
        Me.lbl_SyncBpm.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txt_TimeWarping
        '
        Me.txt_TimeWarping.ArrowsIncrement = 1.0R
        Me.txt_TimeWarping.BackColor = System.Drawing.Color.MintCream
        Me.txt_TimeWarping.BackColor_Over = System.Drawing.Color.Moccasin
        Me.txt_TimeWarping.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_TimeWarping.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_TimeWarping.Increment = 0.2R
        Me.txt_TimeWarping.Location = New System.Drawing.Point(617, 46)
        Me.txt_TimeWarping.MaxValue = 100.0R
        Me.txt_TimeWarping.MinValue = 1.0R
        Me.txt_TimeWarping.Multiline = True
        Me.txt_TimeWarping.Name = "txt_TimeWarping"
        Me.txt_TimeWarping.NumericValue = 10.0R
        Me.txt_TimeWarping.NumericValueInteger = 10
        Me.txt_TimeWarping.RectangleColor = System.Drawing.Color.PowderBlue
        Me.txt_TimeWarping.RectangleStyle = System.Windows.Forms.ButtonBorderStyle.Dashed
        Me.txt_TimeWarping.RoundingStep = 0.0R
        Me.txt_TimeWarping.ShadowColor = System.Drawing.Color.LightGray
        Me.txt_TimeWarping.Size = New System.Drawing.Size(29, 15)
        Me.txt_TimeWarping.SuppressZeros = True
        Me.txt_TimeWarping.TabIndex = 103
        Me.txt_TimeWarping.Text = "10"
        Me.txt_TimeWarping.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'chk_SyncMode
        '
        Me.chk_SyncMode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chk_SyncMode.BorderColor = System.Drawing.Color.DarkGray
        DesignerRectTracker1.IsActive = False
        DesignerRectTracker1.TrackerRectangle = CType(resources.GetObject("DesignerRectTracker1.TrackerRectangle"), System.Drawing.RectangleF)
        Me.chk_SyncMode.CenterPtTracker = DesignerRectTracker1
        Me.chk_SyncMode.CheckButton = True
        ColorFillBlend1.iColor = New System.Drawing.Color() {System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(192, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(140, Byte), Integer))}
        ColorFillBlend1.iPoint = New Single() {0.0!, 0.8683274!, 1.0!}
        Me.chk_SyncMode.ColorFillBlend = ColorFillBlend1
        ColorFillBlendChecked1.iColor = New System.Drawing.Color() {System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(0, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer))}
        ColorFillBlendChecked1.iPoint = New Single() {0.0!, 0.2491103!, 1.0!}
        Me.chk_SyncMode.ColorFillBlendChecked = ColorFillBlendChecked1
        Me.chk_SyncMode.ColorFillSolid = System.Drawing.SystemColors.Control
        Me.chk_SyncMode.ColorFillSolidChecked = System.Drawing.SystemColors.Control
        Me.chk_SyncMode.Corners.All = CType(2, Short)
        Me.chk_SyncMode.Corners.LowerLeft = CType(2, Short)
        Me.chk_SyncMode.Corners.LowerRight = CType(2, Short)
        Me.chk_SyncMode.Corners.UpperLeft = CType(2, Short)
        Me.chk_SyncMode.Corners.UpperRight = CType(2, Short)
        Me.chk_SyncMode.DimFactorOver = 30
        Me.chk_SyncMode.FillType = TalbeRel.MyButton.eFillType.LinearVertical
        Me.chk_SyncMode.FillTypeChecked = TalbeRel.MyButton.eFillType.LinearVertical
        Me.chk_SyncMode.FocalPoints.CenterPtX = 1.0!
        Me.chk_SyncMode.FocalPoints.CenterPtY = 1.0!
        Me.chk_SyncMode.FocalPoints.FocusPtX = 0.0!
        Me.chk_SyncMode.FocalPoints.FocusPtY = 0.0!
        Me.chk_SyncMode.FocalPointsChecked.CenterPtX = 0.0!
        Me.chk_SyncMode.FocalPointsChecked.CenterPtY = 0.0!
        Me.chk_SyncMode.FocalPointsChecked.FocusPtX = 0.0!
        Me.chk_SyncMode.FocalPointsChecked.FocusPtY = 0.0!
        DesignerRectTracker2.IsActive = False
        DesignerRectTracker2.TrackerRectangle = CType(resources.GetObject("DesignerRectTracker2.TrackerRectangle"), System.Drawing.RectangleF)
        Me.chk_SyncMode.FocusPtTracker = DesignerRectTracker2
        Me.chk_SyncMode.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk_SyncMode.Image = Nothing
        Me.chk_SyncMode.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chk_SyncMode.ImageIndex = 0
        Me.chk_SyncMode.ImageSize = New System.Drawing.Size(16, 16)
        Me.chk_SyncMode.Location = New System.Drawing.Point(577, 3)
        Me.chk_SyncMode.Name = "chk_SyncMode"
        Me.chk_SyncMode.Shape = TalbeRel.MyButton.eShape.Rectangle
        Me.chk_SyncMode.SideImage = Nothing
        Me.chk_SyncMode.SideImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chk_SyncMode.SideImageSize = New System.Drawing.Size(32, 32)
        Me.chk_SyncMode.Size = New System.Drawing.Size(70, 18)
        Me.chk_SyncMode.TabIndex = 101
        Me.chk_SyncMode.Text = "Sync mode"
        Me.chk_SyncMode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chk_SyncMode.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.chk_SyncMode.TextMargin = New System.Windows.Forms.Padding(0)
        Me.chk_SyncMode.TextShadow = System.Drawing.Color.Transparent
        '
        'pianoControl1
        '
        Me.pianoControl1.HighNoteID = 108
        Me.pianoControl1.Location = New System.Drawing.Point(7, 103)
        Me.pianoControl1.LowNoteID = 21
        Me.pianoControl1.Name = "pianoControl1"
        Me.pianoControl1.NoteBlackOnColor = System.Drawing.Color.DarkGreen
        Me.pianoControl1.NoteOnColor = System.Drawing.Color.GreenYellow
        Me.pianoControl1.Size = New System.Drawing.Size(525, 54)
        Me.pianoControl1.TabIndex = 10
        Me.pianoControl1.TabStop = False
        Me.pianoControl1.Text = "pianoControl1"
        '
        'sequence1
        '
        Me.sequence1.Format = 1
        '
        'sequencer1
        '
        Me.sequencer1.BPM = 120.0R
        Me.sequencer1.Position = 0
        Me.sequencer1.Sequence = Me.sequence1
        Me.sequencer1.TimeWarping = 1.0!
        '
        'chk_UseMidiVelocity
        '
        Me.chk_UseMidiVelocity.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chk_UseMidiVelocity.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk_UseMidiVelocity.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk_UseMidiVelocity.Location = New System.Drawing.Point(528, 129)
        Me.chk_UseMidiVelocity.Name = "chk_UseMidiVelocity"
        Me.chk_UseMidiVelocity.Size = New System.Drawing.Size(115, 13)
        Me.chk_UseMidiVelocity.TabIndex = 108
        Me.chk_UseMidiVelocity.Text = "Use MIDI velocity"
        Me.chk_UseMidiVelocity.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chk_UseMidiVelocity.UseVisualStyleBackColor = True
        '
        'chk_SingleNoteOff
        '
        Me.chk_SingleNoteOff.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chk_SingleNoteOff.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chk_SingleNoteOff.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk_SingleNoteOff.Location = New System.Drawing.Point(528, 145)
        Me.chk_SingleNoteOff.Name = "chk_SingleNoteOff"
        Me.chk_SingleNoteOff.Size = New System.Drawing.Size(115, 13)
        Me.chk_SingleNoteOff.TabIndex = 216
        Me.chk_SingleNoteOff.Text = "Single NoteOff"
        Me.chk_SingleNoteOff.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chk_SingleNoteOff.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightGray
        Me.ClientSize = New System.Drawing.Size(651, 161)
        Me.Controls.Add(Me.txt_Compander)
        Me.Controls.Add(Me.chk_SyncMode)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txt_VelocityMultiplier)
        Me.Controls.Add(Me.lbl_OutDevice)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmb_OutputDevice)
        Me.Controls.Add(Me.lbl_SyncBpm)
        Me.Controls.Add(Me.txt_TimeWarping)
        Me.Controls.Add(Me.lbl_SingleChannel)
        Me.Controls.Add(Me.lbl_SyncSlot)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txt_SyncChannel)
        Me.Controls.Add(Me.txt_SingleChannel)
        Me.Controls.Add(Me.lbl_SyncChannel)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txt_SyncTrigLevel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txt_SyncSlot)
        Me.Controls.Add(Me.menuStrip1)
        Me.Controls.Add(Me.lbl_SyncTrigLevel)
        Me.Controls.Add(Me.pianoControl1)
        Me.Controls.Add(Me.positionHScrollBar)
        Me.Controls.Add(Me.continueButton)
        Me.Controls.Add(Me.startButton)
        Me.Controls.Add(Me.stopButton)
        Me.Controls.Add(Me.chk_UseMidiVelocity)
        Me.Controls.Add(Me.chk_SingleNoteOff)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Opacity = 0.0R
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Midi Player"
        Me.menuStrip1.ResumeLayout(False)
        Me.menuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents pianoControl1 As LC.Midi.UI.PianoControl
    Private WithEvents positionHScrollBar As System.Windows.Forms.HScrollBar
    Private WithEvents continueButton As System.Windows.Forms.Button
    Private WithEvents startButton As System.Windows.Forms.Button
    Private WithEvents stopButton As System.Windows.Forms.Button
    Private WithEvents sequence1 As LC.Midi.Sequence
    Private WithEvents sequencer1 As LC.Midi.Sequencer
    Private WithEvents openMidiFileDialog As System.Windows.Forms.OpenFileDialog
    Private WithEvents timer1 As System.Windows.Forms.Timer
    Private WithEvents menuStrip1 As System.Windows.Forms.MenuStrip
    Private WithEvents menu_File As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents openToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents exitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmb_OutputDevice As TalbeRel.MyComboBox
    Private WithEvents lbl_OutDevice As System.Windows.Forms.Label
    Private WithEvents lbl_SingleChannel As System.Windows.Forms.Label
    Friend WithEvents txt_SingleChannel As TalbeRel.MyTextBox
    Friend WithEvents txt_SyncSlot As TalbeRel.MyTextBox
    Private WithEvents lbl_SyncSlot As System.Windows.Forms.Label
    Friend WithEvents txt_SyncTrigLevel As TalbeRel.MyTextBox
    Private WithEvents lbl_SyncTrigLevel As System.Windows.Forms.Label
    Friend WithEvents txt_SyncChannel As TalbeRel.MyTextBox
    Private WithEvents lbl_SyncChannel As System.Windows.Forms.Label
    Friend WithEvents chk_SyncMode As TalbeRel.MyButton
    Private WithEvents lbl_SyncBpm As System.Windows.Forms.Label
    Friend WithEvents txt_TimeWarping As TalbeRel.MyTextBox
    Friend WithEvents txt_Compander As TalbeRel.MyTextBox
    Private WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txt_VelocityMultiplier As TalbeRel.MyTextBox
    Private WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chk_UseMidiVelocity As System.Windows.Forms.CheckBox
    Friend WithEvents chk_SingleNoteOff As System.Windows.Forms.CheckBox

End Class
