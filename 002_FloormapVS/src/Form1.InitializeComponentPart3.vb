Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart3()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        'Can add controls to Panel39
        Panel39.Controls.Add(Label38)
        Panel39.Controls.Add(Label37)
        Panel39.Controls.Add(Label42)
        Panel39.Controls.Add(Label40)
        Panel39.Controls.Add(Label34)
        Panel39.Controls.Add(Label33)
        Panel39.Controls.Add(Label32)
        Panel39.Controls.Add(Label35)

        Panel39.Location = New System.Drawing.Point(8, 8)
        Panel39.Name = "Panel39"
        Panel39.Size = New System.Drawing.Size(200, 248)
        Panel39.TabIndex = 56
        '
        'GroupBox25
        '
        'Can add controls to GroupBox25
        GroupBox25.Controls.Add(Label134)
        GroupBox25.Controls.Add(Label137)
        GroupBox25.Controls.Add(Label138)
        GroupBox25.Controls.Add(Label136)
        GroupBox25.Controls.Add(Label135)
        GroupBox25.Controls.Add(Label133)


        GroupBox25.Location = New System.Drawing.Point(3, 207)
        GroupBox25.Name = "GroupBox25"
        GroupBox25.Size = New System.Drawing.Size(192, 40)
        GroupBox25.TabIndex = 58
        GroupBox25.TabStop = False
        GroupBox25.Text = "Maximum Discontinuity On Plate"
        '
        'Label134
        '
        Label134.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label134.ForeColor = System.Drawing.SystemColors.Highlight
        Label134.Location = New System.Drawing.Point(112, 16)
        Label134.Name = "Label134"
        Label134.Size = New System.Drawing.Size(72, 16)
        Label134.TabIndex = 57
        '
        'Label137
        '
        Label137.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label137.Location = New System.Drawing.Point(96, 32)
        Label137.Name = "Label137"
        Label137.Size = New System.Drawing.Size(88, 16)
        Label137.TabIndex = 61
        Label137.Text = "Label137"
        Label137.Visible = False
        '
        'Label138
        '
        Label138.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label138.Location = New System.Drawing.Point(96, 48)
        Label138.Name = "Label138"
        Label138.Size = New System.Drawing.Size(88, 16)
        Label138.TabIndex = 60
        Label138.Text = "Label138"
        Label138.Visible = False
        '
        'Label136
        '
        Label136.Location = New System.Drawing.Point(8, 48)
        Label136.Name = "Label136"
        Label136.Size = New System.Drawing.Size(96, 16)
        Label136.TabIndex = 59
        Label136.Text = "Y Distance (mm)"
        Label136.Visible = False
        '
        'Label135
        '
        Label135.Location = New System.Drawing.Point(8, 48)
        Label135.Name = "Label135"
        Label135.Size = New System.Drawing.Size(100, 16)
        Label135.TabIndex = 58
        Label135.Text = "X Distance (mm)"
        Label135.Visible = False
        '
        'Label133
        '
        Label133.Location = New System.Drawing.Point(7, 19)
        Label133.Name = "Label133"
        Label133.Size = New System.Drawing.Size(96, 16)
        Label133.TabIndex = 56
        Label133.Text = "Max Discontinuity"

        '
        'CheckBox17
        '
        CheckBox17.Checked = True
        CheckBox17.CheckState = System.Windows.Forms.CheckState.Checked
        CheckBox17.FlatStyle = System.Windows.Forms.FlatStyle.System
        CheckBox17.Location = New System.Drawing.Point(8, 187)
        CheckBox17.Name = "CheckBox17"
        CheckBox17.Size = New System.Drawing.Size(168, 16)
        CheckBox17.TabIndex = 58
        CheckBox17.Text = "Show Image Markers"
        '
        'Label162
        '
        Label162.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label162.ForeColor = System.Drawing.SystemColors.Highlight
        Label162.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Label162.Location = New System.Drawing.Point(67, 160)
        Label162.Name = "Label162"
        Label162.Size = New System.Drawing.Size(131, 25)
        Label162.TabIndex = 66
        '
        'Label161
        '
        Label161.AutoEllipsis = True
        Label161.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label161.ForeColor = System.Drawing.SystemColors.Highlight
        Label161.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Label161.Location = New System.Drawing.Point(93, 138)
        Label161.Name = "Label161"
        Label161.Size = New System.Drawing.Size(102, 16)
        Label161.TabIndex = 65
        '
        'Label160
        '
        Label160.Location = New System.Drawing.Point(5, 158)
        Label160.Name = "Label160"
        Label160.Size = New System.Drawing.Size(80, 24)
        Label160.TabIndex = 64
        Label160.Text = "Equipment Serial"
        '
        'Label159
        '
        Label159.Location = New System.Drawing.Point(5, 137)
        Label159.Name = "Label159"
        Label159.Size = New System.Drawing.Size(80, 16)
        Label159.TabIndex = 63
        Label159.Text = "Operator"
        '
        'Label149
        '
        Label149.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label149.ForeColor = System.Drawing.SystemColors.Highlight
        Label149.Location = New System.Drawing.Point(96, 112)
        Label149.Name = "Label149"
        Label149.Size = New System.Drawing.Size(96, 32)
        Label149.TabIndex = 62
        Label149.Visible = False
        '
        'Label148
        '
        Label148.Location = New System.Drawing.Point(5, 114)
        Label148.Name = "Label148"
        Label148.Size = New System.Drawing.Size(88, 24)
        Label148.TabIndex = 61
        Label148.Text = "Remaining thickness"
        Label148.Visible = False
        '
        'Label41
        '
        Label41.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label41.ForeColor = System.Drawing.SystemColors.Highlight
        Label41.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Label41.Location = New System.Drawing.Point(96, 96)
        Label41.Name = "Label41"
        Label41.Size = New System.Drawing.Size(96, 16)
        Label41.TabIndex = 55
        '
        'Label31
        '
        Label31.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label31.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Label31.Location = New System.Drawing.Point(8, 8)
        Label31.Name = "Label31"
        Label31.Size = New System.Drawing.Size(27, 16)
        Label31.TabIndex = 45
        Label31.Text = "Row"
        '
        'Label30
        '
        Label30.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label30.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Label30.Location = New System.Drawing.Point(8, 64)
        Label30.Name = "Label30"
        Label30.Size = New System.Drawing.Size(40, 16)
        Label30.TabIndex = 44
        Label30.Text = "Track"
        '
        'Label29
        '
        Label29.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label29.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Label29.Location = New System.Drawing.Point(8, 48)
        Label29.Name = "Label29"
        Label29.Size = New System.Drawing.Size(80, 16)
        Label29.TabIndex = 43
        Label29.Text = "Y Distance (mm)"
        '
        'Label39
        '
        Label39.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label39.ForeColor = System.Drawing.SystemColors.Highlight
        Label39.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Label39.Location = New System.Drawing.Point(96, 64)
        Label39.Name = "Label39"
        Label39.Size = New System.Drawing.Size(100, 16)
        Label39.TabIndex = 53
        '
        'Label36
        '
        Label36.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label36.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Label36.Location = New System.Drawing.Point(8, 32)
        Label36.Name = "Label36"
        Label36.Size = New System.Drawing.Size(80, 16)
        Label36.TabIndex = 42
        Label36.Text = "X Distance (mm)"
        '
        'Label38
        '
        Label38.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label38.ForeColor = System.Drawing.SystemColors.Highlight
        Label38.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Label38.Location = New System.Drawing.Point(96, 48)
        Label38.Name = "Label38"
        Label38.Size = New System.Drawing.Size(104, 16)
        Label38.TabIndex = 52
        '
        'Label37
        '
        Label37.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label37.ForeColor = System.Drawing.SystemColors.Highlight
        Label37.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Label37.Location = New System.Drawing.Point(96, 32)
        Label37.Name = "Label37"
        Label37.Size = New System.Drawing.Size(100, 16)
        Label37.TabIndex = 51
        '
        'Label42
        '
        Label42.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label42.ForeColor = System.Drawing.SystemColors.Highlight
        Label42.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Label42.Location = New System.Drawing.Point(96, 80)
        Label42.Name = "Label42"
        Label42.Size = New System.Drawing.Size(104, 16)
        Label42.TabIndex = 50
        '
        'Label40
        '
        Label40.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label40.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Label40.Location = New System.Drawing.Point(8, 80)
        Label40.Name = "Label40"
        Label40.Size = New System.Drawing.Size(48, 16)
        Label40.TabIndex = 54
        Label40.Text = "Type"
        '
        'Label34
        '
        Label34.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label34.ForeColor = System.Drawing.SystemColors.Highlight
        Label34.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Label34.Location = New System.Drawing.Point(48, 8)
        Label34.Name = "Label34"
        Label34.Size = New System.Drawing.Size(40, 16)
        Label34.TabIndex = 48
        '
        'Label33
        '
        Label33.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label33.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Label33.Location = New System.Drawing.Point(8, 96)
        Label33.Name = "Label33"
        Label33.Size = New System.Drawing.Size(72, 24)
        Label33.TabIndex = 47
        Label33.Text = "% Loss"
        '
        'Label32
        '
        Label32.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label32.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Label32.Location = New System.Drawing.Point(96, 8)
        Label32.Name = "Label32"
        Label32.Size = New System.Drawing.Size(30, 16)
        Label32.TabIndex = 46
        Label32.Text = "Plate"
        '
        'Label35
        '
        Label35.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label35.ForeColor = System.Drawing.SystemColors.Highlight
        Label35.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Label35.Location = New System.Drawing.Point(136, 8)
        Label35.Name = "Label35"
        Label35.Size = New System.Drawing.Size(48, 16)
        Label35.TabIndex = 49
        '
        'GroupBox23
        '
        GroupBox23.BackColor = System.Drawing.Color.Lavender
        'Can add controls to GroupBox23
        GroupBox23.Controls.Add(PictureBox6)
        GroupBox23.Controls.Add(CheckBox6)
        GroupBox23.Controls.Add(Label174)
        GroupBox23.Controls.Add(ComboBox13)
        GroupBox23.Controls.Add(Label47)
        GroupBox23.Controls.Add(TrackBar12)
        GroupBox23.Controls.Add(Label46)
        GroupBox23.Location = New System.Drawing.Point(8, 223)
        GroupBox23.Name = "GroupBox23"
        GroupBox23.Size = New System.Drawing.Size(216, 312)
        GroupBox23.TabIndex = 14
        GroupBox23.TabStop = False
        '
        'PictureBox6
        '
        PictureBox6.Location = New System.Drawing.Point(11, 96)
        PictureBox6.Name = "PictureBox6"
        PictureBox6.Size = New System.Drawing.Size(194, 158)
        PictureBox6.TabIndex = 3
        PictureBox6.TabStop = False
        '
        'CheckBox6
        '
        CheckBox6.FlatStyle = System.Windows.Forms.FlatStyle.System
        CheckBox6.Location = New System.Drawing.Point(8, 72)
        CheckBox6.Name = "CheckBox6"
        CheckBox6.Size = New System.Drawing.Size(184, 24)
        CheckBox6.TabIndex = 1
        CheckBox6.Text = "Show Tank Datum"
        '
        'Label174
        '
        Label174.AutoSize = True
        Label174.Location = New System.Drawing.Point(13, 289)
        Label174.Name = "Label174"
        Label174.Size = New System.Drawing.Size(73, 13)
        Label174.TabIndex = 6
        Label174.Text = "Show Annular"
        '
        'ComboBox13
        '
        ComboBox13.FormattingEnabled = True
        ComboBox13.Location = New System.Drawing.Point(104, 285)
        ComboBox13.Name = "ComboBox13"
        ComboBox13.Size = New System.Drawing.Size(104, 21)
        ComboBox13.TabIndex = 5
        '
        'Label47
        '
        Label47.Location = New System.Drawing.Point(11, 254)
        Label47.Name = "Label47"
        Label47.Size = New System.Drawing.Size(199, 29)
        Label47.TabIndex = 4
        Label47.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TrackBar12
        '
        TrackBar12.Location = New System.Drawing.Point(8, 32)
        TrackBar12.Maximum = 50
        TrackBar12.Minimum = 1
        TrackBar12.Name = "TrackBar12"
        TrackBar12.Size = New System.Drawing.Size(200, 45)
        TrackBar12.TabIndex = 0
        TrackBar12.Value = 8
        '
        'Label46
        '
        Label46.Location = New System.Drawing.Point(16, 16)
        Label46.Name = "Label46"
        Label46.Size = New System.Drawing.Size(100, 23)
        Label46.TabIndex = 2
        Label46.Text = "Zoom Control"
        '
        'PictureBox3
        '
        PictureBox3.BackColor = System.Drawing.Color.White
        PictureBox3.Location = New System.Drawing.Point(232, 200)
        PictureBox3.Name = "PictureBox3"
        PictureBox3.Size = New System.Drawing.Size(448, 288)
        PictureBox3.TabIndex = 3
        PictureBox3.TabStop = False
        '
        'HorScaleBox
        '
        HorScaleBox.BackColor = System.Drawing.Color.White
        HorScaleBox.Location = New System.Drawing.Point(232, 184)
        HorScaleBox.Name = "HorScaleBox"
        HorScaleBox.Size = New System.Drawing.Size(448, 24)
        HorScaleBox.TabIndex = 5
        HorScaleBox.TabStop = False
        '
        'VerScaleBox
        '
        VerScaleBox.BackColor = System.Drawing.Color.White
        VerScaleBox.Location = New System.Drawing.Point(680, 208)
        VerScaleBox.Name = "VerScaleBox"
        VerScaleBox.Size = New System.Drawing.Size(24, 304)
        VerScaleBox.TabIndex = 6
        VerScaleBox.TabStop = False
        '
        'PictureBox4
        '
        PictureBox4.BackColor = System.Drawing.Color.White
        PictureBox4.Location = New System.Drawing.Point(232, 0)
        PictureBox4.Name = "PictureBox4"
        PictureBox4.Size = New System.Drawing.Size(344, 160)
        PictureBox4.TabIndex = 4
        PictureBox4.TabStop = False
        PictureBox4.Visible = False
        '
        'DataGrid2
        '
        DataGrid2.AllowNavigation = False
        DataGrid2.BackgroundImage = CType(resources.GetObject("DataGrid2.BackgroundImage"), System.Drawing.Image)
        DataGrid2.DataMember = ""
        DataGrid2.Enabled = False
        DataGrid2.FlatMode = True
        DataGrid2.HeaderForeColor = System.Drawing.SystemColors.ControlText
        DataGrid2.Location = New System.Drawing.Point(232, 0)
        DataGrid2.Name = "DataGrid2"
        DataGrid2.Size = New System.Drawing.Size(168, 120)
        DataGrid2.TabIndex = 13
        DataGrid2.Visible = False
        '
        'Statistics
        '
        Me.Statistics.BackColor = System.Drawing.Color.MediumPurple
        'Can add controls to Statistics
        Me.Statistics.Controls.Add(Button27)
        Me.Statistics.Controls.Add(GroupBox24)
        Me.Statistics.Controls.Add(DataGrid1)
        Me.Statistics.Controls.Add(PictureBox8)
        Me.Statistics.Location = New System.Drawing.Point(4, 25)
        Me.Statistics.Name = "Statistics"
        Me.Statistics.Size = New System.Drawing.Size(752, 526)
        Me.Statistics.TabIndex = 2
        Me.Statistics.Text = "Statistics"
        Me.Statistics.ToolTipText = "Statistical analysis of discontinuity on a plate or tank basis"
        '
        'Button27
        '
        Button27.FlatStyle = System.Windows.Forms.FlatStyle.System
        Button27.ForeColor = System.Drawing.Color.White
        Button27.Location = New System.Drawing.Point(516, 0)
        Button27.Name = "Button27"
        Button27.Size = New System.Drawing.Size(188, 23)
        Button27.TabIndex = 2
        Button27.Text = "Select Statistics"
        '
        'GroupBox24
        '
        GroupBox24.BackColor = System.Drawing.Color.Lavender
        'Can add controls to GroupBox24
        GroupBox24.Controls.Add(Panel51)
        GroupBox24.Controls.Add(Panel26)
        GroupBox24.Controls.Add(Panel27)
        GroupBox24.Controls.Add(CheckBox9)
        GroupBox24.Controls.Add(Panel29)


        GroupBox24.Location = New System.Drawing.Point(355, 24)
        GroupBox24.Name = "GroupBox24"
        GroupBox24.Size = New System.Drawing.Size(188, 239)
        GroupBox24.TabIndex = 3
        GroupBox24.TabStop = False
        GroupBox24.Visible = False
        '
        'Panel51
        '
        'Can add controls to Panel51
        Panel51.Controls.Add(ComboBox12)
        Panel51.Controls.Add(Label163)
        Panel51.Enabled = False
        Panel51.Location = New System.Drawing.Point(8, 182)
        Panel51.Name = "Panel51"
        Panel51.Size = New System.Drawing.Size(171, 49)
        Panel51.TabIndex = 5
        '
        'ComboBox12
        '
        ComboBox12.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        ComboBox12.Location = New System.Drawing.Point(24, 19)
        ComboBox12.Name = "ComboBox12"
        ComboBox12.Size = New System.Drawing.Size(121, 21)
        ComboBox12.TabIndex = 4
        '
        'Label163
        '
        Label163.Location = New System.Drawing.Point(24, 2)
        Label163.Name = "Label163"
        Label163.Size = New System.Drawing.Size(100, 23)
        Label163.TabIndex = 4
        Label163.Text = "Annular"
        '
        'Panel26
        '
        'Can add controls to Panel26
        Panel26.Controls.Add(RadioButton8)
        Panel26.Controls.Add(RadioButton32)
        Panel26.Controls.Add(RadioButton7)
        Panel26.Location = New System.Drawing.Point(8, 16)
        Panel26.Name = "Panel26"
        Panel26.Size = New System.Drawing.Size(174, 74)
        Panel26.TabIndex = 0
        '
        'RadioButton8
        '
        RadioButton8.FlatStyle = System.Windows.Forms.FlatStyle.System
        RadioButton8.Location = New System.Drawing.Point(8, 24)
        RadioButton8.Name = "RadioButton8"
        RadioButton8.Size = New System.Drawing.Size(104, 24)
        RadioButton8.TabIndex = 3
        RadioButton8.Text = "Plate by Plate"
        '
        'RadioButton32
        '
        RadioButton32.FlatStyle = System.Windows.Forms.FlatStyle.System
        RadioButton32.Location = New System.Drawing.Point(8, 47)
        RadioButton32.Name = "RadioButton32"
        RadioButton32.Size = New System.Drawing.Size(104, 24)
        RadioButton32.TabIndex = 4
        RadioButton32.Text = "Annular"
        '
        'RadioButton7
        '
        RadioButton7.Checked = True
        RadioButton7.FlatStyle = System.Windows.Forms.FlatStyle.System
        RadioButton7.Location = New System.Drawing.Point(8, 0)
        RadioButton7.Name = "RadioButton7"
        RadioButton7.Size = New System.Drawing.Size(104, 24)
        RadioButton7.TabIndex = 2
        RadioButton7.TabStop = True
        RadioButton7.Text = "Tank"
        '
        'Panel27
        '
        'Can add controls to Panel27
        Panel27.Controls.Add(Panel53)
        Panel27.Controls.Add(ComboBox2)
        Panel27.Controls.Add(Label52)
        Panel27.Controls.Add(ComboBox1)
        Panel27.Controls.Add(Label51)
        Panel27.Enabled = False
        Panel27.Location = New System.Drawing.Point(8, 85)
        Panel27.Name = "Panel27"
        Panel27.Size = New System.Drawing.Size(171, 96)
        Panel27.TabIndex = 1
        '
        'Panel53
        '
        'Can add controls to Panel53
        Panel53.Controls.Add(Label178)
        Panel53.Controls.Add(ComboBox14)
        Panel53.Location = New System.Drawing.Point(1, 4)
        Panel53.Name = "Panel53"
        Panel53.Size = New System.Drawing.Size(173, 93)
        Panel53.TabIndex = 4
        '
        'Label178
        '
        Label178.Location = New System.Drawing.Point(18, 8)
        Label178.Name = "Label178"
        Label178.Size = New System.Drawing.Size(100, 23)
        Label178.TabIndex = 4
        Label178.Text = "Plate"
        '
        'ComboBox14
        '
        ComboBox14.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        ComboBox14.Location = New System.Drawing.Point(26, 36)
        ComboBox14.Name = "ComboBox14"
        ComboBox14.Size = New System.Drawing.Size(121, 21)
        ComboBox14.TabIndex = 1
        '
        'ComboBox2
        '
        ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        ComboBox2.Location = New System.Drawing.Point(24, 69)
        ComboBox2.Name = "ComboBox2"
        ComboBox2.Size = New System.Drawing.Size(121, 21)
        ComboBox2.TabIndex = 1
        '
        'Label52
        '
        Label52.Location = New System.Drawing.Point(24, 53)
        Label52.Name = "Label52"
        Label52.Size = New System.Drawing.Size(100, 23)
        Label52.TabIndex = 3
        Label52.Text = "Plate"
        '
        'ComboBox1
        '
        ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        ComboBox1.Location = New System.Drawing.Point(24, 24)
        ComboBox1.Name = "ComboBox1"
        ComboBox1.Size = New System.Drawing.Size(121, 21)
        ComboBox1.TabIndex = 0
        '
        'Label51
        '
        Label51.Location = New System.Drawing.Point(24, 8)
        Label51.Name = "Label51"
        Label51.Size = New System.Drawing.Size(100, 23)
        Label51.TabIndex = 2
        Label51.Text = "Row"
        '
        'CheckBox9
        '
        CheckBox9.FlatStyle = System.Windows.Forms.FlatStyle.System
        CheckBox9.Location = New System.Drawing.Point(16, 168)
        CheckBox9.Name = "CheckBox9"
        CheckBox9.Size = New System.Drawing.Size(104, 24)
        CheckBox9.TabIndex = 4
        CheckBox9.Text = "Show Data"
        CheckBox9.Visible = False
        '
        'Panel29
        '
        'Can add controls to Panel29
        Panel29.Controls.Add(RadioButton16)
        Panel29.Controls.Add(RadioButton15)
        Panel29.Controls.Add(RadioButton14)
        Panel29.Controls.Add(RadioButton13)
        Panel29.Controls.Add(RadioButton12)
        Panel29.Controls.Add(RadioButton11)
        Panel29.Controls.Add(RadioButton10)
        Panel29.Controls.Add(RadioButton9)
        Panel29.Enabled = False
        Panel29.Location = New System.Drawing.Point(133, 16)
        Panel29.Name = "Panel29"
        Panel29.Size = New System.Drawing.Size(152, 192)
        Panel29.TabIndex = 2
        Panel29.Visible = False
        '
        'RadioButton16
        '
        RadioButton16.Location = New System.Drawing.Point(24, 168)
        RadioButton16.Name = "RadioButton16"
        RadioButton16.Size = New System.Drawing.Size(136, 24)
        RadioButton16.TabIndex = 7
        RadioButton16.Text = "90% - 100%"
        '
        'RadioButton15
        '
        RadioButton15.Location = New System.Drawing.Point(24, 144)
        RadioButton15.Name = "RadioButton15"
        RadioButton15.Size = New System.Drawing.Size(136, 24)
        RadioButton15.TabIndex = 6
        RadioButton15.Text = "80% - 89%"
        '
        'RadioButton14
        '
        RadioButton14.Location = New System.Drawing.Point(24, 120)
        RadioButton14.Name = "RadioButton14"
        RadioButton14.Size = New System.Drawing.Size(136, 24)
        RadioButton14.TabIndex = 5
        RadioButton14.Text = "70% - 79%"
        '
        'RadioButton13
        '
        RadioButton13.Location = New System.Drawing.Point(24, 96)
        RadioButton13.Name = "RadioButton13"
        RadioButton13.Size = New System.Drawing.Size(136, 24)
        RadioButton13.TabIndex = 4
        RadioButton13.Text = "60% - 69%"
        '
        'RadioButton12
        '
        RadioButton12.Location = New System.Drawing.Point(24, 72)
        RadioButton12.Name = "RadioButton12"
        RadioButton12.Size = New System.Drawing.Size(136, 24)
        RadioButton12.TabIndex = 3
        RadioButton12.Text = "50% - 59%"
        '
        'RadioButton11
        '
        RadioButton11.Location = New System.Drawing.Point(24, 48)
        RadioButton11.Name = "RadioButton11"
        RadioButton11.Size = New System.Drawing.Size(136, 24)
        RadioButton11.TabIndex = 2
        RadioButton11.Text = "40% - 49%"
        '
        'RadioButton10
        '
        RadioButton10.Location = New System.Drawing.Point(24, 24)
        RadioButton10.Name = "RadioButton10"
        RadioButton10.Size = New System.Drawing.Size(136, 24)
        RadioButton10.TabIndex = 1
        RadioButton10.Text = "30% - 39%"
        '
        'RadioButton9
        '
        RadioButton9.Checked = True
        RadioButton9.Location = New System.Drawing.Point(24, 0)
        RadioButton9.Name = "RadioButton9"
        RadioButton9.Size = New System.Drawing.Size(136, 24)
        RadioButton9.TabIndex = 0
        RadioButton9.TabStop = True
        RadioButton9.Text = "20% - 29%"
        '
        'DataGrid1
        '
        DataGrid1.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGrid1.DataMember = ""
        DataGrid1.FlatMode = True
        DataGrid1.HeaderForeColor = System.Drawing.SystemColors.ControlText
        DataGrid1.Location = New System.Drawing.Point(0, 0)
        DataGrid1.Name = "DataGrid1"
        DataGrid1.PreferredColumnWidth = 70
        DataGrid1.ReadOnly = True
        DataGrid1.RowHeadersVisible = False
        DataGrid1.Size = New System.Drawing.Size(272, 504)
        DataGrid1.TabIndex = 4
        '
        'PictureBox8
        '
        PictureBox8.BackColor = System.Drawing.Color.White
        PictureBox8.Location = New System.Drawing.Point(0, 0)
        PictureBox8.Name = "PictureBox8"
        PictureBox8.Size = New System.Drawing.Size(696, 432)
        PictureBox8.TabIndex = 0
        PictureBox8.TabStop = False
        '
        'Edit_Data
        '
        Edit_Data.BackColor = System.Drawing.Color.MediumPurple
        'Can add controls to Edit_Data
        Edit_Data.Controls.Add(LayoutPic)
        Edit_Data.Controls.Add(Panel44)
        Edit_Data.Controls.Add(Panel3)
        Edit_Data.Controls.Add(Label111)
        Edit_Data.Controls.Add(PictureBox10)
        Edit_Data.Location = New System.Drawing.Point(4, 25)
        Edit_Data.Name = "Edit_Data"
        Edit_Data.Size = New System.Drawing.Size(752, 526)
        Edit_Data.TabIndex = 3
        Edit_Data.Text = "Edit Data"
        Edit_Data.ToolTipText = "Add and modify discontinuity on a plate by plate basis"
        '
        'LayoutPic
        '
        LayoutPic.Location = New System.Drawing.Point(240, 0)
        LayoutPic.Name = "LayoutPic"
        LayoutPic.Size = New System.Drawing.Size(424, 264)
        LayoutPic.TabIndex = 7
        LayoutPic.TabStop = False
        LayoutPic.Visible = False
        '
        'Panel44
        '
        Panel44.Location = New System.Drawing.Point(0, 0)
        Panel44.Name = "Panel44"
        Panel44.Size = New System.Drawing.Size(24, 16)
        Panel44.TabIndex = 8
        '
        'Panel3
        '
        Panel3.BackColor = System.Drawing.Color.MediumPurple
        'Can add Controls to Panel3
        Panel3.Controls.Add(Panel43)

        Panel3.Controls.Add(Button49)

        Panel3.Controls.Add(Button62)
        Panel3.Controls.Add(RadioButton20)
        Panel3.Controls.Add(GroupBox28)
        Panel3.Controls.Add(RadioButton19)
        Panel3.Controls.Add(Button47)
        Panel3.Controls.Add(Button41)
        Panel3.Controls.Add(Panel37)
        Panel3.Controls.Add(Button8)
        Panel3.Controls.Add(Button9)
        Panel3.Controls.Add(Button10)
        Panel3.Controls.Add(Label3)
        Panel3.Controls.Add(TextBox14)
        Panel3.Controls.Add(TextBox16)
        Panel3.Controls.Add(TextBox15)
        Panel3.Controls.Add(Button59)
        Panel3.Controls.Add(GroupBox10)
        Panel3.Controls.Add(GroupBox9)
        Panel3.Controls.Add(GroupBox8)


        Panel3.Controls.Add(GroupBox49)
        Panel3.Controls.Add(GroupBox30)
        Panel3.Controls.Add(GroupBox26)
        Panel3.Location = New System.Drawing.Point(0, 0)
        Panel3.Name = "Panel3"
        Panel3.Size = New System.Drawing.Size(235, 672)
        Panel3.TabIndex = 4
        '
        'Panel43
        '
        'Can add controls to Panel43
        Panel43.Controls.Add(Panel47)
        Panel43.Controls.Add(Panel49)
        Panel43.Controls.Add(Panel48)
        Panel43.Controls.Add(Button45)
        Panel43.Controls.Add(Button42)
        Panel43.Controls.Add(TrackBar18)
        Panel43.Controls.Add(Label132)
        Panel43.Controls.Add(Label131)
        Panel43.Controls.Add(Label130)
        Panel43.Controls.Add(Panel50)
        Panel43.Location = New System.Drawing.Point(227, 32)
        Panel43.Name = "Panel43"
        Panel43.Size = New System.Drawing.Size(231, 585)
        Panel43.TabIndex = 49
        Panel43.Visible = False
        '
        'Panel47
        '
        'Can add controls to Panel47
        Panel47.BackColor = System.Drawing.Color.Lavender
        Panel47.Controls.Add(CheckBox21)
        Panel47.Controls.Add(CheckBox20)
        Panel47.Controls.Add(Button64)
        Panel47.Controls.Add(CheckBox19)
        Panel47.Location = New System.Drawing.Point(8, 280)
        Panel47.Name = "Panel47"
        Panel47.Size = New System.Drawing.Size(211, 128)
        Panel47.TabIndex = 56
        '
        'CheckBox21
        '
        CheckBox21.Checked = True
        CheckBox21.CheckState = System.Windows.Forms.CheckState.Checked
        CheckBox21.FlatStyle = System.Windows.Forms.FlatStyle.System
        CheckBox21.Location = New System.Drawing.Point(48, 104)
        CheckBox21.Name = "CheckBox21"
        CheckBox21.Size = New System.Drawing.Size(136, 16)
        CheckBox21.TabIndex = 57
        CheckBox21.Text = "Snap Left/Right"
        CheckBox21.Visible = False
        '
        'CheckBox20
        '
        CheckBox20.Checked = True
        CheckBox20.CheckState = System.Windows.Forms.CheckState.Checked
        CheckBox20.FlatStyle = System.Windows.Forms.FlatStyle.System
        CheckBox20.Location = New System.Drawing.Point(48, 88)
        CheckBox20.Name = "CheckBox20"
        CheckBox20.Size = New System.Drawing.Size(112, 16)
        CheckBox20.TabIndex = 56
        CheckBox20.Text = "Snap Top/Bottom"
        CheckBox20.Visible = False
        '
        'Button64
        '
        Button64.FlatStyle = System.Windows.Forms.FlatStyle.System
        Button64.Location = New System.Drawing.Point(12, 30)
        Button64.Name = "Button64"
        Button64.Size = New System.Drawing.Size(184, 48)
        Button64.TabIndex = 54
        Button64.Text = "Select plate to align/snap to"
        '
        'CheckBox19
        '
        CheckBox19.Checked = True
        CheckBox19.CheckState = System.Windows.Forms.CheckState.Checked
        CheckBox19.FlatStyle = System.Windows.Forms.FlatStyle.System
        CheckBox19.Location = New System.Drawing.Point(8, 8)
        CheckBox19.Name = "CheckBox19"
        CheckBox19.Size = New System.Drawing.Size(152, 24)
        CheckBox19.TabIndex = 55
        CheckBox19.Text = "Snap to object"
        '
        'Panel49
        '
        Panel49.BackColor = System.Drawing.Color.GhostWhite
        Panel49.Location = New System.Drawing.Point(-4, 128)
        Panel49.Name = "Panel49"
        Panel49.Size = New System.Drawing.Size(240, 1)
        Panel49.TabIndex = 52
        '
        'Panel48
        '
        Panel48.BackColor = System.Drawing.Color.GhostWhite
        Panel48.Location = New System.Drawing.Point(-4, 80)
        Panel48.Name = "Panel48"
        Panel48.Size = New System.Drawing.Size(240, 1)
        Panel48.TabIndex = 51
        '
        'Button45
        '
        Button45.FlatStyle = System.Windows.Forms.FlatStyle.System
        Button45.Location = New System.Drawing.Point(120, 88)
        Button45.Name = "Button45"
        Button45.Size = New System.Drawing.Size(99, 32)
        Button45.TabIndex = 7
        Button45.Text = "Reset view"
        '
        'Button42
        '
        Button42.FlatStyle = System.Windows.Forms.FlatStyle.System
        Button42.Location = New System.Drawing.Point(8, 88)
        Button42.Name = "Button42"
        Button42.Size = New System.Drawing.Size(104, 32)
        Button42.TabIndex = 1
        Button42.Text = "Reset Plate Positions"
        '
        'TrackBar18
        '
        TrackBar18.Location = New System.Drawing.Point(24, 32)
        TrackBar18.Maximum = 70
        TrackBar18.Minimum = 5
        TrackBar18.Name = "TrackBar18"
        TrackBar18.Size = New System.Drawing.Size(192, 45)
        TrackBar18.TabIndex = 0
        TrackBar18.TickFrequency = 10
        TrackBar18.Value = 8
        '
        'Label132
        '
        Label132.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label132.ForeColor = System.Drawing.Color.White
        Label132.Location = New System.Drawing.Point(24, 8)
        Label132.Name = "Label132"
        Label132.Size = New System.Drawing.Size(100, 23)
        Label132.TabIndex = 6
        Label132.Text = "Zoom"
        '
        'Label131
        '
        Label131.Location = New System.Drawing.Point(16, 368)
        Label131.Name = "Label131"
        Label131.Size = New System.Drawing.Size(216, 80)
        Label131.TabIndex = 5
        Label131.Visible = False
        '
        'Label130
        '
        Label130.Location = New System.Drawing.Point(8, 272)
        Label130.Name = "Label130"
        Label130.Size = New System.Drawing.Size(216, 216)
        Label130.TabIndex = 4
        Label130.Visible = False
        '
        'Panel50
        '
        'Can add controls to Panel50
        Panel50.BackColor = System.Drawing.Color.Lavender
        Panel50.Controls.Add(Panel64)
        Panel50.Controls.Add(CheckBox24)
        Panel50.Controls.Add(Label152)
        Panel50.Controls.Add(CheckBox15)
        Panel50.Location = New System.Drawing.Point(8, 135)
        Panel50.Name = "Panel50"
        Panel50.Size = New System.Drawing.Size(211, 137)
        Panel50.TabIndex = 57
        '
        'Panel64
        '
        'Can add controls to Panel64
        Panel64.Controls.Add(RadioButton29)
        Panel64.Controls.Add(RadioButton28)
        Panel64.Controls.Add(RadioButton30)
        Panel64.Controls.Add(RadioButton31)
        Panel64.Location = New System.Drawing.Point(9, 58)
        Panel64.Name = "Panel64"
        Panel64.Size = New System.Drawing.Size(200, 76)
        Panel64.TabIndex = 56
        '
        'RadioButton29
        '
        RadioButton29.Checked = True
        RadioButton29.FlatStyle = System.Windows.Forms.FlatStyle.System
        RadioButton29.Location = New System.Drawing.Point(6, 6)
        RadioButton29.Name = "RadioButton29"
        RadioButton29.Size = New System.Drawing.Size(136, 16)
        RadioButton29.TabIndex = 1
        RadioButton29.TabStop = True
        RadioButton29.Text = "Select SINGLE Plate"
        '
        'RadioButton28
        '
        RadioButton28.FlatStyle = System.Windows.Forms.FlatStyle.System
        RadioButton28.Location = New System.Drawing.Point(6, 22)
        RadioButton28.Name = "RadioButton28"
        RadioButton28.Size = New System.Drawing.Size(120, 16)
        RadioButton28.TabIndex = 0
        RadioButton28.Text = "Select All ABOVE"
        '
        'RadioButton30
        '
        RadioButton30.FlatStyle = System.Windows.Forms.FlatStyle.System
        RadioButton30.Location = New System.Drawing.Point(6, 54)
        RadioButton30.Name = "RadioButton30"
        RadioButton30.Size = New System.Drawing.Size(128, 16)
        RadioButton30.TabIndex = 2
        RadioButton30.Text = "Select All BELOW"
        '
        'RadioButton31
        '
        RadioButton31.FlatStyle = System.Windows.Forms.FlatStyle.System
        RadioButton31.Location = New System.Drawing.Point(6, 38)
        RadioButton31.Name = "RadioButton31"
        RadioButton31.Size = New System.Drawing.Size(160, 16)
        RadioButton31.TabIndex = 3
        RadioButton31.Text = "Select SINGLE ROW"
        '
        'CheckBox24
        '
        CheckBox24.BackColor = System.Drawing.Color.Lavender
        CheckBox24.FlatStyle = System.Windows.Forms.FlatStyle.System
        CheckBox24.ForeColor = System.Drawing.SystemColors.ControlText
        CheckBox24.Location = New System.Drawing.Point(6, 28)
        CheckBox24.Name = "CheckBox24"
        CheckBox24.Size = New System.Drawing.Size(152, 16)
        CheckBox24.TabIndex = 55
        CheckBox24.Text = "Customise plate numbering"
        CheckBox24.UseVisualStyleBackColor = False
        '
        'Label152
        '
        Label152.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label152.Location = New System.Drawing.Point(5, 45)
        Label152.Name = "Label152"
        Label152.Size = New System.Drawing.Size(200, 16)
        Label152.TabIndex = 54
        Label152.Text = "Multiple Plate Selection"
        '
        'CheckBox15
        '
        CheckBox15.BackColor = System.Drawing.Color.Lavender
        CheckBox15.FlatStyle = System.Windows.Forms.FlatStyle.System
        CheckBox15.ForeColor = System.Drawing.SystemColors.ControlText
        CheckBox15.Location = New System.Drawing.Point(6, 8)
        CheckBox15.Name = "CheckBox15"
        CheckBox15.Size = New System.Drawing.Size(152, 16)
        CheckBox15.TabIndex = 53
        CheckBox15.Text = "Show Centre Axis"
        CheckBox15.UseVisualStyleBackColor = False
        '
        'Button49
        '
        Button49.BackColor = System.Drawing.Color.RoyalBlue
        Button49.ForeColor = System.Drawing.Color.White
        Button49.Location = New System.Drawing.Point(0, 400)
        Button49.Name = "Button49"
        Button49.Size = New System.Drawing.Size(232, 24)
        Button49.TabIndex = 9
        Button49.Text = "Add Manual Findings"
        Button49.UseVisualStyleBackColor = False
        '
        'Button62
        '
        Button62.BackColor = System.Drawing.Color.RoyalBlue
        Button62.ForeColor = System.Drawing.Color.White
        Button62.Location = New System.Drawing.Point(0, 432)
        Button62.Name = "Button62"
        Button62.Size = New System.Drawing.Size(232, 24)
        Button62.TabIndex = 9
        Button62.Text = "Add Picture Information"
        Button62.UseVisualStyleBackColor = False
        '
        'RadioButton20
        '
        RadioButton20.ForeColor = System.Drawing.Color.White
        RadioButton20.Location = New System.Drawing.Point(8, 144)
        RadioButton20.Name = "RadioButton20"
        RadioButton20.Size = New System.Drawing.Size(155, 21)
        RadioButton20.TabIndex = 43
        RadioButton20.Text = "Show Annulars"
        '
        'GroupBox28
        '
        'Can add controls to GroupBox28
        GroupBox28.Controls.Add(Panel38)
        GroupBox28.FlatStyle = System.Windows.Forms.FlatStyle.System
        GroupBox28.Location = New System.Drawing.Point(8, 152)
        GroupBox28.Name = "GroupBox28"
        GroupBox28.Size = New System.Drawing.Size(216, 80)
        GroupBox28.TabIndex = 9
        GroupBox28.TabStop = False
        '
        'Panel38
        '
        'Can add controls to Panel38
        Panel38.BackColor = System.Drawing.Color.Transparent
        Panel38.Controls.Add(Label110)
        Panel38.Controls.Add(TrackBar22)
        Panel38.Controls.Add(Label151)
        Panel38.Controls.Add(ComboBox11)
        Panel38.Controls.Add(Label150)
        Panel38.Controls.Add(ComboBox9)
        Panel38.Location = New System.Drawing.Point(8, 16)
        Panel38.Name = "Panel38"
        Panel38.Size = New System.Drawing.Size(200, 56)
        Panel38.TabIndex = 47
        '
        'Label110
        '
        Label110.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label110.ForeColor = System.Drawing.Color.White
        Label110.Location = New System.Drawing.Point(120, 0)
        Label110.Name = "Label110"
        Label110.Size = New System.Drawing.Size(64, 24)
        Label110.TabIndex = 45
        Label110.Text = "Number"
        Label110.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TrackBar22
        '
        TrackBar22.AutoSize = False
        TrackBar22.Location = New System.Drawing.Point(0, 24)
        TrackBar22.Maximum = 30
        TrackBar22.Minimum = 5
        TrackBar22.Name = "TrackBar22"
        TrackBar22.Size = New System.Drawing.Size(136, 45)
        TrackBar22.TabIndex = 48
        TrackBar22.TickFrequency = 2
        TrackBar22.Value = 7
        '
        'Label151
        '
        Label151.ForeColor = System.Drawing.Color.White
        Label151.Location = New System.Drawing.Point(0, 0)
        Label151.Name = "Label151"
        Label151.Size = New System.Drawing.Size(88, 23)
        Label151.TabIndex = 48
        Label151.Text = "Zoom Control"
        '
        'ComboBox11
        '
        ComboBox11.Location = New System.Drawing.Point(144, 0)
        ComboBox11.Name = "ComboBox11"
        ComboBox11.Size = New System.Drawing.Size(56, 21)
        ComboBox11.TabIndex = 47
        ComboBox11.Text = "0"
        ComboBox11.Visible = False
        '
        'Label150
        '
        Label150.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label150.ForeColor = System.Drawing.Color.White
        Label150.Location = New System.Drawing.Point(16, 0)
        Label150.Name = "Label150"
        Label150.Size = New System.Drawing.Size(112, 24)
        Label150.TabIndex = 46
        Label150.Text = "Annular Ring"
        Label150.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Label150.Visible = False
        '
        'ComboBox9
        '
        ComboBox9.Location = New System.Drawing.Point(144, 24)
        ComboBox9.Name = "ComboBox9"
        ComboBox9.Size = New System.Drawing.Size(56, 21)
        ComboBox9.TabIndex = 41
        ComboBox9.Text = "0"
        '
        'RadioButton19
        '
        RadioButton19.Checked = True
        RadioButton19.ForeColor = System.Drawing.Color.White
        RadioButton19.Location = New System.Drawing.Point(8, 32)
        RadioButton19.Name = "RadioButton19"
        RadioButton19.Size = New System.Drawing.Size(155, 15)
        RadioButton19.TabIndex = 42
        RadioButton19.TabStop = True
        RadioButton19.Text = "Show Inner Plates"
        '
        'Button47
        '
        Button47.BackColor = System.Drawing.Color.RoyalBlue
        Button47.Enabled = False
        Button47.ForeColor = System.Drawing.Color.White
        Button47.Location = New System.Drawing.Point(0, 368)
        Button47.Name = "Button47"
        Button47.Size = New System.Drawing.Size(232, 24)
        Button47.TabIndex = 11
        Button47.Text = "Non-scanned Area Comment"
        Button47.UseVisualStyleBackColor = False

        '
        'Button41
        '
        Button41.FlatStyle = System.Windows.Forms.FlatStyle.System
        Button41.Location = New System.Drawing.Point(8, 8)
        Button41.Name = "Button41"
        Button41.Size = New System.Drawing.Size(216, 24)
        Button41.TabIndex = 48
        Button41.Text = "Tank Layout Modification Tool"
        '
        'Panel37
        '
        Panel37.BackColor = System.Drawing.Color.Transparent
        'Can add controls to Panel37
        Panel37.Controls.Add(Panel36)

        Panel37.Location = New System.Drawing.Point(8, 32)
        Panel37.Name = "Panel37"
        Panel37.Size = New System.Drawing.Size(216, 208)
        Panel37.TabIndex = 46
        '
        'Panel36
        '
        Panel36.BackColor = System.Drawing.Color.Transparent
        Panel36.Controls.Add(GroupBox29)

        Panel36.Location = New System.Drawing.Point(0, -16)
        Panel36.Name = "Panel36"
        Panel36.Size = New System.Drawing.Size(216, 192)
        Panel36.TabIndex = 44
        '
        'GroupBox29
        '
        'Can add controls to GroupBox29
        GroupBox29.Controls.Add(Panel55)

        GroupBox29.Controls.Add(TrackBar20)
        GroupBox29.Controls.Add(ComboBox7)
        GroupBox29.Controls.Add(Label59)
        GroupBox29.Controls.Add(ComboBox6)
        GroupBox29.Controls.Add(Label60)
        GroupBox29.Controls.Add(Button55)
        GroupBox29.Controls.Add(Label144)
        GroupBox29.FlatStyle = System.Windows.Forms.FlatStyle.System
        GroupBox29.Location = New System.Drawing.Point(0, 16)
        GroupBox29.Name = "GroupBox29"
        GroupBox29.Size = New System.Drawing.Size(216, 112)
        GroupBox29.TabIndex = 10
        GroupBox29.TabStop = False
        '
        'Panel55
        '
        'Can add controls to Panel55
        Panel55.Controls.Add(ComboBox15)
        Panel55.Controls.Add(Label179)

        Panel55.Location = New System.Drawing.Point(112, 15)
        Panel55.Name = "Panel55"
        Panel55.Size = New System.Drawing.Size(106, 54)
        Panel55.TabIndex = 52
        '
        'ComboBox15
        '
        ComboBox15.Location = New System.Drawing.Point(53, 15)
        ComboBox15.Name = "ComboBox15"
        ComboBox15.Size = New System.Drawing.Size(48, 21)
        ComboBox15.TabIndex = 15
        ComboBox15.Text = "1"
        '
        'Label179
        '
        Label179.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label179.ForeColor = System.Drawing.Color.White
        Label179.Location = New System.Drawing.Point(5, 15)
        Label179.Name = "Label179"
        Label179.Size = New System.Drawing.Size(48, 24)
        Label179.TabIndex = 16
        Label179.Text = "Plate"
        Label179.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TrackBar20
        '
        TrackBar20.AutoSize = False
        TrackBar20.Location = New System.Drawing.Point(8, 40)
        TrackBar20.Maximum = 40
        TrackBar20.Minimum = 4
        TrackBar20.Name = "TrackBar20"
        TrackBar20.Size = New System.Drawing.Size(96, 30)
        TrackBar20.TabIndex = 9
        TrackBar20.TickFrequency = 2
        TrackBar20.Value = 6
        '
        'ComboBox7
        '
        ComboBox7.Location = New System.Drawing.Point(160, 16)
        ComboBox7.Name = "ComboBox7"
        ComboBox7.Size = New System.Drawing.Size(48, 21)
        ComboBox7.TabIndex = 11
        ComboBox7.Text = "1"
        '
        'Label59
        '
        Label59.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label59.ForeColor = System.Drawing.Color.White
        Label59.Location = New System.Drawing.Point(112, 16)
        Label59.Name = "Label59"
        Label59.Size = New System.Drawing.Size(48, 24)
        Label59.TabIndex = 13
        Label59.Text = "Row"
        Label59.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ComboBox6
        '
        ComboBox6.Location = New System.Drawing.Point(160, 40)
        ComboBox6.Name = "ComboBox6"
        ComboBox6.Size = New System.Drawing.Size(48, 21)
        ComboBox6.TabIndex = 12
        ComboBox6.Text = "1"
        '
        'Label60
        '
        Label60.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label60.ForeColor = System.Drawing.Color.White
        Label60.Location = New System.Drawing.Point(112, 40)
        Label60.Name = "Label60"
        Label60.Size = New System.Drawing.Size(48, 24)
        Label60.TabIndex = 14
        Label60.Text = "Plate"
        Label60.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button55
        '
        Button55.FlatStyle = System.Windows.Forms.FlatStyle.System
        Button55.Location = New System.Drawing.Point(32, 80)
        Button55.Name = "Button55"
        Button55.Size = New System.Drawing.Size(152, 24)
        Button55.TabIndex = 45
        Button55.Text = "Replace plate (with raw data)"
        '
        'Label144
        '
        Label144.ForeColor = System.Drawing.Color.White
        Label144.Location = New System.Drawing.Point(8, 24)
        Label144.Name = "Label144"
        Label144.Size = New System.Drawing.Size(88, 23)
        Label144.TabIndex = 9
        Label144.Text = "Zoom Control"
        '
        'Button8
        '
        Button8.BackColor = System.Drawing.Color.RoyalBlue
        Button8.ForeColor = System.Drawing.Color.White
        Button8.Location = New System.Drawing.Point(0, 272)
        Button8.Name = "Button8"
        Button8.Size = New System.Drawing.Size(232, 23)
        Button8.TabIndex = 10
        Button8.Text = "Plate Attributes"
        Button8.UseVisualStyleBackColor = False
        '
        'Button9
        '
        Button9.BackColor = System.Drawing.Color.RoyalBlue
        Button9.ForeColor = System.Drawing.Color.White
        Button9.Location = New System.Drawing.Point(0, 304)
        Button9.Name = "Button9"
        Button9.Size = New System.Drawing.Size(232, 24)
        Button9.TabIndex = 7
        Button9.Text = "Discontinuity Attributes"
        Button9.UseVisualStyleBackColor = False

        '
        'Button10
        '
        Button10.BackColor = System.Drawing.Color.RoyalBlue
        Button10.ForeColor = System.Drawing.Color.White
        Button10.Location = New System.Drawing.Point(0, 336)
        Button10.Name = "Button10"
        Button10.Size = New System.Drawing.Size(232, 24)
        Button10.TabIndex = 5
        Button10.Text = "Tank Details"
        Button10.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Label3.ForeColor = System.Drawing.Color.White
        Label3.Location = New System.Drawing.Point(176, 16)
        Label3.Name = "Label3"
        Label3.Size = New System.Drawing.Size(104, 48)
        Label3.TabIndex = 2
        Label3.Visible = False
        '
        'TextBox14
        '
        TextBox14.Enabled = False
        TextBox14.Location = New System.Drawing.Point(152, 456)
        TextBox14.Name = "TextBox14"
        TextBox14.Size = New System.Drawing.Size(72, 20)
        TextBox14.TabIndex = 38
        TextBox14.Visible = False
        '
        'TextBox16
        '
        TextBox16.Enabled = False
        TextBox16.Location = New System.Drawing.Point(152, 504)
        TextBox16.Name = "TextBox16"
        TextBox16.Size = New System.Drawing.Size(72, 20)
        TextBox16.TabIndex = 40
        TextBox16.Visible = False
        '
        'TextBox15
        '
        TextBox15.Enabled = False
        TextBox15.Location = New System.Drawing.Point(152, 480)
        TextBox15.Name = "TextBox15"
        TextBox15.Size = New System.Drawing.Size(72, 20)
        TextBox15.TabIndex = 39
        TextBox15.Visible = False
        '
        'Button59
        '
        Button59.FlatStyle = System.Windows.Forms.FlatStyle.System
        Button59.Location = New System.Drawing.Point(14, 239)
        Button59.Name = "Button59"
        Button59.Size = New System.Drawing.Size(98, 24)
        Button59.TabIndex = 48
        Button59.Text = "Reset View"
        '
        'GroupBox10
        '
        GroupBox10.BackColor = System.Drawing.Color.Lavender

        'Can add controls to GroupBox10
        GroupBox10.Controls.Add(TextBox28)
        GroupBox10.Controls.Add(TextBox27)
        GroupBox10.Controls.Add(TextBox25)
        GroupBox10.Controls.Add(TextBox24)
        GroupBox10.Controls.Add(TextBox23)
        GroupBox10.Controls.Add(Label120)
        GroupBox10.Controls.Add(Label119)
        GroupBox10.Controls.Add(Label112)
        GroupBox10.Controls.Add(Label109)
        GroupBox10.Controls.Add(Label108)
        GroupBox10.Location = New System.Drawing.Point(8, 288)
        GroupBox10.Name = "GroupBox10"
        GroupBox10.Size = New System.Drawing.Size(216, 149)
        GroupBox10.TabIndex = 4
        GroupBox10.TabStop = False
        '
        'TextBox28
        '
        TextBox28.Location = New System.Drawing.Point(64, 112)
        TextBox28.Name = "TextBox28"
        TextBox28.Size = New System.Drawing.Size(144, 20)
        TextBox28.TabIndex = 19
        TextBox28.Text = "Not Available"
        '
        'TextBox27
        '
        TextBox27.Location = New System.Drawing.Point(64, 88)
        TextBox27.Name = "TextBox27"
        TextBox27.Size = New System.Drawing.Size(144, 20)
        TextBox27.TabIndex = 18
        TextBox27.Text = "Not Available"
        '
        'TextBox25
        '
        TextBox25.Location = New System.Drawing.Point(64, 64)
        TextBox25.Name = "TextBox25"
        TextBox25.Size = New System.Drawing.Size(144, 20)
        TextBox25.TabIndex = 17
        TextBox25.Text = "Not Available"
        '
        'TextBox24
        '
        TextBox24.Location = New System.Drawing.Point(64, 40)
        TextBox24.Name = "TextBox24"
        TextBox24.Size = New System.Drawing.Size(144, 20)
        TextBox24.TabIndex = 16
        TextBox24.Text = "Not Available"
        '
        'TextBox23
        '
        TextBox23.Location = New System.Drawing.Point(64, 16)
        TextBox23.Name = "TextBox23"
        TextBox23.Size = New System.Drawing.Size(144, 20)
        TextBox23.TabIndex = 15
        TextBox23.Text = "Not Available"
        '
        'Label120
        '
        Label120.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label120.Location = New System.Drawing.Point(8, 112)
        Label120.Name = "Label120"
        Label120.Size = New System.Drawing.Size(48, 24)
        Label120.TabIndex = 14
        Label120.Text = "Date of first scan"
        Label120.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label119
        '
        Label119.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label119.Location = New System.Drawing.Point(8, 88)
        Label119.Name = "Label119"
        Label119.Size = New System.Drawing.Size(64, 24)
        Label119.TabIndex = 13
        Label119.Text = "Company"
        Label119.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label112
        '
        Label112.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label112.Location = New System.Drawing.Point(8, 64)
        Label112.Name = "Label112"
        Label112.Size = New System.Drawing.Size(64, 24)
        Label112.TabIndex = 12
        Label112.Text = "Client"
        Label112.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label109
        '
        Label109.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label109.Location = New System.Drawing.Point(8, 40)
        Label109.Name = "Label109"
        Label109.Size = New System.Drawing.Size(64, 24)
        Label109.TabIndex = 11
        Label109.Text = "Location"
        Label109.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label108
        '
        Label108.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label108.Location = New System.Drawing.Point(8, 16)
        Label108.Name = "Label108"
        Label108.Size = New System.Drawing.Size(64, 24)
        Label108.TabIndex = 10
        Label108.Text = "Tank ID"
        Label108.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox9
        '
        GroupBox9.BackColor = System.Drawing.Color.Lavender
        'Can add controls to GroupBox9
        GroupBox9.Controls.Add(Panel65)
        GroupBox9.Controls.Add(Button38)
        GroupBox9.Controls.Add(Label65)
        GroupBox9.Controls.Add(Label187)
        GroupBox9.Controls.Add(ComboBox16)
        GroupBox9.Controls.Add(TextBox8)
        GroupBox9.Controls.Add(TextBox9)
        GroupBox9.Controls.Add(Button67)
        GroupBox9.Controls.Add(Button66)
        GroupBox9.Controls.Add(Button30)
        GroupBox9.Controls.Add(ComboBox8)
        GroupBox9.Controls.Add(Button65)
        GroupBox9.Controls.Add(Label62)
        GroupBox9.Controls.Add(Label63)
        GroupBox9.Controls.Add(Label64)
        GroupBox9.Controls.Add(Button29)
        GroupBox9.Controls.Add(TextBox10)
        GroupBox9.Controls.Add(Label61)
        GroupBox9.Enabled = False
        GroupBox9.Location = New System.Drawing.Point(11, 162)
        GroupBox9.Name = "GroupBox9"
        GroupBox9.Size = New System.Drawing.Size(216, GB9Height)
        GroupBox9.TabIndex = 8
        GroupBox9.TabStop = False
        '
        'Panel65
        '
        'Can add controls to Panel65
        Panel65.Controls.Add(Button72)
        Panel65.Location = New System.Drawing.Point(4, 10)
        Panel65.Name = "Panel65"
        Panel65.Size = New System.Drawing.Size(204, 164)
        Panel65.TabIndex = 55
        '
        'Button72
        '
        Button72.Location = New System.Drawing.Point(46, 57)
        Button72.Name = "Button72"
        Button72.Size = New System.Drawing.Size(118, 46)
        Button72.TabIndex = 0
        Button72.Text = "Add discontinuity"
        Button72.UseVisualStyleBackColor = True
        '
        'Button38
        '
        Button38.Location = New System.Drawing.Point(4, 264)
        Button38.Name = "Button38"
        Button38.Size = New System.Drawing.Size(206, 25)
        Button38.TabIndex = 21
        Button38.Text = "Percentage modification tool"
        '
        'Label65
        '
        Label65.Location = New System.Drawing.Point(3, 91)
        Label65.Name = "Label65"
        Label65.Size = New System.Drawing.Size(78, 21)
        Label65.TabIndex = 54
        Label65.Text = "Surface origin"
        Label65.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label187
        '
        Label187.AutoSize = True
        Label187.BackColor = System.Drawing.Color.Transparent
        Label187.Location = New System.Drawing.Point(7, 122)
        Label187.Name = "Label187"
        Label187.Size = New System.Drawing.Size(88, 13)
        Label187.TabIndex = 9
        Label187.Text = "Track/Chan/Dist"
        '
        'ComboBox16
        '
        ComboBox16.Items.AddRange(New Object() {"Top", "Bottom", "Both"})
        ComboBox16.Location = New System.Drawing.Point(85, 91)
        ComboBox16.Name = "ComboBox16"
        ComboBox16.Size = New System.Drawing.Size(119, 21)
        ComboBox16.TabIndex = 28
        ComboBox16.Text = "Top"
        '
        'TextBox8
        '
        TextBox8.Location = New System.Drawing.Point(85, 43)
        TextBox8.Name = "TextBox8"
        TextBox8.Size = New System.Drawing.Size(119, 20)
        TextBox8.TabIndex = 26
        '
        'TextBox9
        '
        TextBox9.Location = New System.Drawing.Point(23, 14)
        TextBox9.Name = "TextBox9"
        TextBox9.Size = New System.Drawing.Size(73, 20)
        TextBox9.TabIndex = 24
        '
        'Button67
        '
        Button67.Location = New System.Drawing.Point(4, 234)
        Button67.Name = "Button67"
        Button67.Size = New System.Drawing.Size(206, 26)
        Button67.TabIndex = 33
        Button67.Text = "Select area for manual verification"
        Button67.UseVisualStyleBackColor = True
        '
        'Button66
        '
        Button66.Location = New System.Drawing.Point(4, 202)
        Button66.Name = "Button66"
        Button66.Size = New System.Drawing.Size(206, 26)
        Button66.TabIndex = 32
        Button66.Text = "Select area to set surface origin"
        Button66.UseVisualStyleBackColor = True
        '
        'Button30
        '
        Button30.FlatStyle = System.Windows.Forms.FlatStyle.System
        Button30.Location = New System.Drawing.Point(135, 139)
        Button30.Name = "Button30"
        Button30.Size = New System.Drawing.Size(72, 32)
        Button30.TabIndex = 30
        Button30.Text = "Cancel"
        '
        'ComboBox8
        '
        ComboBox8.Items.AddRange(New Object() {"HandScan", "UT(UltraSonic)", "Visual Inspection"})
        ComboBox8.Location = New System.Drawing.Point(85, 66)
        ComboBox8.Name = "ComboBox8"
        ComboBox8.Size = New System.Drawing.Size(119, 21)
        ComboBox8.TabIndex = 27
        ComboBox8.Text = "HandScan"

        '
        'Button65
        '
        Button65.Location = New System.Drawing.Point(4, 175)
        Button65.Name = "Button65"
        Button65.Size = New System.Drawing.Size(206, 24)
        Button65.TabIndex = 31
        Button65.Text = "Select an area to delete"
        Button65.UseVisualStyleBackColor = True
        '
        'Label62
        '
        Label62.Location = New System.Drawing.Point(-3, 68)
        Label62.Name = "Label62"
        Label62.Size = New System.Drawing.Size(48, 21)
        Label62.TabIndex = 32
        Label62.Text = "Type"
        Label62.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label63
        '
        Label63.Location = New System.Drawing.Point(-3, 46)
        Label63.Name = "Label63"
        Label63.Size = New System.Drawing.Size(56, 16)
        Label63.TabIndex = 31
        Label63.Text = "% Loss"
        Label63.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label64
        '
        Label64.BackColor = System.Drawing.Color.Transparent
        Label64.Location = New System.Drawing.Point(-5, 15)
        Label64.Name = "Label64"
        Label64.Size = New System.Drawing.Size(36, 19)
        Label64.TabIndex = 29
        Label64.Text = "X"
    End Sub

#End Region

End Class
