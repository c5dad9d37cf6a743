Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart5()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.CheckBox22.TabIndex = 14
        Me.CheckBox22.Text = "Transparent Tracks"
        Me.Button21.Location = New System.Drawing.Point(264, 208)
        Me.Button21.Name = "Button21"
        Me.Button21.Size = New System.Drawing.Size(40, 23)
        Me.Button21.TabIndex = 12
        Me.Button21.Text = "Button21"
        Me.Button21.Visible = False
        '
        'Weld_Inspection
        '
        Me.Weld_Inspection.BackColor = System.Drawing.Color.MediumPurple
        Me.Weld_Inspection.Controls.Add(Me.Button58)
        Me.Weld_Inspection.Controls.Add(Me.VacInfoLabel)
        Me.Weld_Inspection.Controls.Add(Me.PictureBox11)
        Me.Weld_Inspection.Location = New System.Drawing.Point(4, 25)
        Me.Weld_Inspection.Name = "Weld_Inspection"
        Me.Weld_Inspection.Size = New System.Drawing.Size(752, 526)
        Me.Weld_Inspection.TabIndex = 7
        Me.Weld_Inspection.Text = "Weld Inspection"
        Me.Weld_Inspection.ToolTipText = "Add Cracks on a plate by plate basis or tank boundry"
        '
        'Button58
        '
        Me.Button58.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button58.Location = New System.Drawing.Point(0, 0)
        Me.Button58.Name = "Button58"
        Me.Button58.Size = New System.Drawing.Size(136, 24)
        Me.Button58.TabIndex = 7
        Me.Button58.Text = "Return to main view"
        Me.Button58.Visible = False
        '
        'VacInfoLabel
        '
        Me.VacInfoLabel.BackColor = System.Drawing.Color.Moccasin
        Me.VacInfoLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.VacInfoLabel.Location = New System.Drawing.Point(-168, 16)
        Me.VacInfoLabel.Name = "VacInfoLabel"
        Me.VacInfoLabel.Size = New System.Drawing.Size(168, 48)
        Me.VacInfoLabel.TabIndex = 6
        Me.VacInfoLabel.Text = "Label68"
        '
        'PictureBox11
        '
        Me.PictureBox11.BackColor = System.Drawing.Color.White
        Me.PictureBox11.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox11.Name = "PictureBox11"
        Me.PictureBox11.Size = New System.Drawing.Size(464, 416)
        Me.PictureBox11.TabIndex = 5
        Me.PictureBox11.TabStop = False
        '
        'Label113
        '
        Me.Label113.BackColor = System.Drawing.Color.AntiqueWhite
        Me.Label113.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label113.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label113.Location = New System.Drawing.Point(738, 1)
        Me.Label113.Name = "Label113"
        Me.Label113.Padding = New System.Windows.Forms.Padding(1)
        Me.Label113.Size = New System.Drawing.Size(100, 23)
        Me.Label113.TabIndex = 8
        Me.Label113.Visible = False
        '
        'Panel8
        '
        Me.Panel8.BackColor = System.Drawing.Color.MediumPurple
        Me.Panel8.Controls.Add(Me.Panel56)
        Me.Panel8.Controls.Add(Me.Panel16)
        Me.Panel8.Controls.Add(Me.Label53)
        Me.Panel8.Controls.Add(Me.Panel35)
        Me.Panel8.Controls.Add(Me.Label107)
        Me.Panel8.Controls.Add(Me.Panel14)
        Me.Panel8.Controls.Add(Me.Panel15)
        Me.Panel8.Controls.Add(Me.Panel12)
        Me.Panel8.Controls.Add(Me.Panel10)
        Me.Panel8.Controls.Add(Me.Panel9)
        Me.Panel8.Controls.Add(Me.Panel11)
        Me.Panel8.Controls.Add(Me.Panel13)
        Me.Panel8.Controls.Add(Me.Label45)
        Me.Panel8.Controls.Add(Me.Panel23)
        Me.Panel8.Controls.Add(Me.Label17)
        Me.Panel8.Controls.Add(Me.Label16)
        Me.Panel8.Controls.Add(Me.Panel18)
        Me.Panel8.Controls.Add(Me.Panel17)
        Me.Panel8.Controls.Add(Me.Label15)
        Me.Panel8.Controls.Add(Me.Label14)
        Me.Panel8.Controls.Add(Me.Label13)
        Me.Panel8.Controls.Add(Me.Label12)
        Me.Panel8.Controls.Add(Me.Label11)
        Me.Panel8.Controls.Add(Me.Label10)
        Me.Panel8.Controls.Add(Me.Label9)
        Me.Panel8.Controls.Add(Me.Label8)
        Me.Panel8.ForeColor = System.Drawing.Color.Black
        Me.Panel8.Location = New System.Drawing.Point(664, 24)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(88, 488)
        Me.Panel8.TabIndex = 5
        Me.Panel8.Visible = False
        '
        'Panel56
        '
        Me.Panel56.Controls.Add(Me.TableLayoutPanel1)
        Me.Panel56.Location = New System.Drawing.Point(2, 228)
        Me.Panel56.Name = "Panel56"
        Me.Panel56.Size = New System.Drawing.Size(86, 257)
        Me.Panel56.TabIndex = 26
        Me.Panel56.Visible = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel61, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel57, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel58, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(86, 257)
        Me.TableLayoutPanel1.TabIndex = 2
        '
        'Panel61
        '
        Me.Panel61.Controls.Add(Me.Panel62)
        Me.Panel61.Controls.Add(Me.Label186)
        Me.Panel61.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel61.Location = New System.Drawing.Point(3, 173)
        Me.Panel61.Name = "Panel61"
        Me.Panel61.Size = New System.Drawing.Size(80, 81)
        Me.Panel61.TabIndex = 3
        '
        'Panel62
        '
        Me.Panel62.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel62.BackColor = System.Drawing.Color.Green
        Me.Panel62.Location = New System.Drawing.Point(4, 20)
        Me.Panel62.Name = "Panel62"
        Me.Panel62.Size = New System.Drawing.Size(72, 58)
        Me.Panel62.TabIndex = 3
        '
        'Label186
        '
        Me.Label186.AutoSize = True
        Me.Label186.ForeColor = System.Drawing.Color.White
        Me.Label186.Location = New System.Drawing.Point(3, 3)
        Me.Label186.Name = "Label186"
        Me.Label186.Size = New System.Drawing.Size(82, 13)
        Me.Label186.TabIndex = 2
        Me.Label186.Text = "Top and bottom"
        '
        'Panel57
        '
        Me.Panel57.Controls.Add(Me.Panel60)
        Me.Panel57.Controls.Add(Me.Label185)
        Me.Panel57.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel57.Location = New System.Drawing.Point(3, 88)
        Me.Panel57.Name = "Panel57"
        Me.Panel57.Size = New System.Drawing.Size(80, 79)
        Me.Panel57.TabIndex = 2
        '
        'Panel60
        '
        Me.Panel60.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel60.BackColor = System.Drawing.Color.MediumBlue
        Me.Panel60.Location = New System.Drawing.Point(4, 20)
        Me.Panel60.Name = "Panel60"
        Me.Panel60.Size = New System.Drawing.Size(72, 56)
        Me.Panel60.TabIndex = 3
        '
        'Label185
        '
        Me.Label185.AutoSize = True
        Me.Label185.ForeColor = System.Drawing.Color.White
        Me.Label185.Location = New System.Drawing.Point(3, 3)
        Me.Label185.Name = "Label185"
        Me.Label185.Size = New System.Drawing.Size(40, 13)
        Me.Label185.TabIndex = 2
        Me.Label185.Text = "Bottom"
        '
        'Panel58
        '
        Me.Panel58.Controls.Add(Me.Panel59)
        Me.Panel58.Controls.Add(Me.Label184)
        Me.Panel58.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel58.Location = New System.Drawing.Point(3, 3)
        Me.Panel58.Name = "Panel58"
        Me.Panel58.Size = New System.Drawing.Size(80, 79)
        Me.Panel58.TabIndex = 1
        '
        'Panel59
        '
        Me.Panel59.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel59.BackColor = System.Drawing.Color.Red
        Me.Panel59.Location = New System.Drawing.Point(4, 20)
        Me.Panel59.Name = "Panel59"
        Me.Panel59.Size = New System.Drawing.Size(72, 56)
        Me.Panel59.TabIndex = 3
        '
        'Label184
        '
        Me.Label184.AutoSize = True
        Me.Label184.ForeColor = System.Drawing.Color.White
        Me.Label184.Location = New System.Drawing.Point(3, 3)
        Me.Label184.Name = "Label184"
        Me.Label184.Size = New System.Drawing.Size(26, 13)
        Me.Label184.TabIndex = 2
        Me.Label184.Text = "Top"
        '
        'Panel16
        '
        Me.Panel16.BackColor = System.Drawing.Color.Red
        Me.Panel16.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel16.ForeColor = System.Drawing.Color.Gray
        Me.Panel16.Location = New System.Drawing.Point(56, 192)
        Me.Panel16.Name = "Panel16"
        Me.Panel16.Size = New System.Drawing.Size(32, 24)
        Me.Panel16.TabIndex = 4
        '
        'Label53
        '
        Me.Label53.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label53.ForeColor = System.Drawing.Color.White
        Me.Label53.Location = New System.Drawing.Point(0, 200)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(56, 32)
        Me.Label53.TabIndex = 21
        Me.Label53.Text = " 100% "
        '
        'Panel35
        '
        Me.Panel35.BackColor = System.Drawing.Color.Orange
        Me.Panel35.ForeColor = System.Drawing.Color.White
        Me.Panel35.Location = New System.Drawing.Point(56, 384)
        Me.Panel35.Name = "Panel35"
        Me.Panel35.Size = New System.Drawing.Size(32, 24)
        Me.Panel35.TabIndex = 24
        Me.Panel35.Visible = False
        '
        'Label107
        '
        Me.Label107.ForeColor = System.Drawing.Color.White
        Me.Label107.Location = New System.Drawing.Point(8, 384)
        Me.Label107.Name = "Label107"
        Me.Label107.Size = New System.Drawing.Size(32, 32)
        Me.Label107.TabIndex = 25
        Me.Label107.Text = "Plate Ref"
        Me.Label107.Visible = False
        '
        'Panel14
        '
        Me.Panel14.BackColor = System.Drawing.Color.Fuchsia
        Me.Panel14.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel14.ForeColor = System.Drawing.Color.Gray
        Me.Panel14.Location = New System.Drawing.Point(56, 144)
        Me.Panel14.Name = "Panel14"
        Me.Panel14.Size = New System.Drawing.Size(32, 24)
        Me.Panel14.TabIndex = 6
        '
        'Panel15
        '
        Me.Panel15.BackColor = System.Drawing.Color.Red
        Me.Panel15.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel15.ForeColor = System.Drawing.Color.Gray
        Me.Panel15.Location = New System.Drawing.Point(56, 168)
        Me.Panel15.Name = "Panel15"
        Me.Panel15.Size = New System.Drawing.Size(32, 24)
        Me.Panel15.TabIndex = 3
        '
        'Panel12
        '
        Me.Panel12.BackColor = System.Drawing.Color.Aqua
        Me.Panel12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel12.ForeColor = System.Drawing.Color.Gray
        Me.Panel12.Location = New System.Drawing.Point(56, 96)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(32, 24)
        Me.Panel12.TabIndex = 2
        '
        'Panel10
        '
        Me.Panel10.BackColor = System.Drawing.Color.Orange
        Me.Panel10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel10.ForeColor = System.Drawing.Color.Gray
        Me.Panel10.Location = New System.Drawing.Point(56, 48)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(32, 24)
        Me.Panel10.TabIndex = 1
        '
        'Panel9
        '
        Me.Panel9.BackColor = System.Drawing.Color.Yellow
        Me.Panel9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel9.ForeColor = System.Drawing.Color.Gray
        Me.Panel9.Location = New System.Drawing.Point(56, 24)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(32, 24)
        Me.Panel9.TabIndex = 0
        '
        'Panel11
        '
        Me.Panel11.BackColor = System.Drawing.Color.Lime
        Me.Panel11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel11.ForeColor = System.Drawing.Color.Gray
        Me.Panel11.Location = New System.Drawing.Point(56, 72)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(32, 24)
        Me.Panel11.TabIndex = 1
        '
        'Panel13
        '
        Me.Panel13.BackColor = System.Drawing.Color.DodgerBlue
        Me.Panel13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel13.ForeColor = System.Drawing.Color.Gray
        Me.Panel13.Location = New System.Drawing.Point(56, 120)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(32, 24)
        Me.Panel13.TabIndex = 1
        '
        'Label45
        '
        Me.Label45.ForeColor = System.Drawing.Color.White
        Me.Label45.Location = New System.Drawing.Point(8, 336)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(32, 16)
        Me.Label45.TabIndex = 20
        Me.Label45.Text = "Text"
        '
        'Panel23
        '
        Me.Panel23.BackColor = System.Drawing.Color.DeepPink
        Me.Panel23.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel23.ForeColor = System.Drawing.Color.Gray
        Me.Panel23.Location = New System.Drawing.Point(56, 336)
        Me.Panel23.Name = "Panel23"
        Me.Panel23.Size = New System.Drawing.Size(32, 24)
        Me.Panel23.TabIndex = 19
        '
        'Label17
        '
        Me.Label17.ForeColor = System.Drawing.Color.White
        Me.Label17.Location = New System.Drawing.Point(8, 288)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(32, 16)
        Me.Label17.TabIndex = 18
        Me.Label17.Text = "Track"
        '
        'Label16
        '
        Me.Label16.ForeColor = System.Drawing.Color.White
        Me.Label16.Location = New System.Drawing.Point(8, 240)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(32, 16)
        Me.Label16.TabIndex = 17
        Me.Label16.Text = "Plate"
        '
        'Panel18
        '
        Me.Panel18.BackColor = System.Drawing.Color.LightGray
        Me.Panel18.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel18.ForeColor = System.Drawing.Color.Gray
        Me.Panel18.Location = New System.Drawing.Point(56, 288)
        Me.Panel18.Name = "Panel18"
        Me.Panel18.Size = New System.Drawing.Size(32, 24)
        Me.Panel18.TabIndex = 16
        '
        'Panel17
        '
        Me.Panel17.BackColor = System.Drawing.Color.White
        Me.Panel17.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel17.ForeColor = System.Drawing.Color.Gray
        Me.Panel17.Location = New System.Drawing.Point(56, 240)
        Me.Panel17.Name = "Panel17"
        Me.Panel17.Size = New System.Drawing.Size(32, 24)
        Me.Panel17.TabIndex = 15
        '
        'Label15
        '
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.White
        Me.Label15.Location = New System.Drawing.Point(8, 176)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(56, 48)
        Me.Label15.TabIndex = 14
        Me.Label15.Text = "90% "
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.White
        Me.Label14.Location = New System.Drawing.Point(8, 152)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(56, 48)
        Me.Label14.TabIndex = 13
        Me.Label14.Text = "80% "
        '
        'Label13
        '
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.White
        Me.Label13.Location = New System.Drawing.Point(8, 128)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(56, 48)
        Me.Label13.TabIndex = 12
        Me.Label13.Text = "70% "
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.White
        Me.Label12.Location = New System.Drawing.Point(8, 104)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(56, 48)
        Me.Label12.TabIndex = 11
        Me.Label12.Text = "60%"
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.White
        Me.Label11.Location = New System.Drawing.Point(8, 80)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(56, 40)
        Me.Label11.TabIndex = 10
        Me.Label11.Text = "50%"
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.White
        Me.Label10.Location = New System.Drawing.Point(8, 56)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(56, 48)
        Me.Label10.TabIndex = 9
        Me.Label10.Text = "40%"
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.White
        Me.Label9.Location = New System.Drawing.Point(8, 40)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(56, 48)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "30%"
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.White
        Me.Label8.Location = New System.Drawing.Point(8, 16)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(56, 48)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "20%"
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem53, Me.MenuItem11})
        Me.MainMenu1.RightToLeft = System.Windows.Forms.RightToLeft.No
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem34, Me.MenuItem4, Me.MenuItem37, Me.MenuItem5, Me.MenuItem23, Me.MenuItem9, Me.MenuItem8, Me.MenuItem20, Me.MenuItem17, Me.MenuItem18, Me.MenuItem19, Me.MenuItem2})
        Me.MenuItem1.Text = "File"
        '
        'MenuItem34
        '
        Me.MenuItem34.Index = 0
        Me.MenuItem34.Text = "Create new tank"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 1
        Me.MenuItem4.Text = "Load"
        '
        'MenuItem37
        '
        Me.MenuItem37.Index = 2
        Me.MenuItem37.Text = "Load Demo Tank"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 3
        Me.MenuItem5.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem76, Me.MenuItem98, Me.MenuItem99, Me.MenuItem6, Me.MenuItem61, Me.MenuItem62, Me.MenuItem7, Me.MenuItem63, Me.MenuItem50})
        Me.MenuItem5.Text = "Import"
        '
        'MenuItem76
        '
        Me.MenuItem76.Index = 0
        Me.MenuItem76.Text = "Floormap 3D data"
        '
        'MenuItem98
        '
        Me.MenuItem98.Index = 1
        Me.MenuItem98.Text = "Additional Floormap 3D data"
        '
        'MenuItem99
        '
        Me.MenuItem99.Index = 2
        Me.MenuItem99.Text = "-"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 3
        Me.MenuItem6.Text = "Floormap VS data"
        '
        'MenuItem61
        '
        Me.MenuItem61.Index = 4
        Me.MenuItem61.Text = "Additional Floormap VS data"
        '
        'MenuItem62
        '
        Me.MenuItem62.Index = 5
        Me.MenuItem62.Text = "-"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 6
        Me.MenuItem7.Text = "Floormap 2000 data"
        '
        'MenuItem63
        '
        Me.MenuItem63.Index = 7
        Me.MenuItem63.Text = "-"
        Me.MenuItem63.Visible = False
        '
        'MenuItem50
        '
        Me.MenuItem50.Checked = True
        Me.MenuItem50.Index = 8
        Me.MenuItem50.Text = "Filter"
        Me.MenuItem50.Visible = False
        '
        'MenuItem23
        '
        Me.MenuItem23.Index = 4
        Me.MenuItem23.Text = "Open Wizard"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 5
        Me.MenuItem9.Text = "-"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 6
        Me.MenuItem8.Text = "Save"
        '
        'MenuItem20
        '
        Me.MenuItem20.Index = 7
        Me.MenuItem20.Text = "-"
        '
        'MenuItem17
        '
        Me.MenuItem17.Index = 8
        Me.MenuItem17.Text = "Print Report"
        '
        'MenuItem18
        '
        Me.MenuItem18.Enabled = False
        Me.MenuItem18.Index = 9
        Me.MenuItem18.Text = "Print Current Plate"
        '
        'MenuItem19
        '
        Me.MenuItem19.Index = 10
        Me.MenuItem19.Text = "-"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 11
        Me.MenuItem2.Text = "Exit"
        '
        'MenuItem53
        '
        Me.MenuItem53.Index = 1
        Me.MenuItem53.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem54})
        Me.MenuItem53.Text = "Global options"
        Me.MenuItem53.Visible = False
        '
        'MenuItem54
        '
        Me.MenuItem54.Index = 0
        Me.MenuItem54.Text = "Nominal Plate Thickness"
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 2
        Me.MenuItem11.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem12, Me.MenuItem13, Me.MenuItem36})
        Me.MenuItem11.Text = "Help"
        '
        'MenuItem12
        '
        Me.MenuItem12.Index = 0
        Me.MenuItem12.Text = "About"
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 1
        Me.MenuItem13.Text = "Floormap Documentation"
        '
        'MenuItem36
        '
        Me.MenuItem36.Index = 2
        Me.MenuItem36.Text = "Visit Milabex (UK) LTD Website"
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 577)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1, Me.StatusBarPanel2, Me.StatusBarPanel3})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(1153, 24)
        Me.StatusBar1.TabIndex = 1
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StatusBarPanel1.BorderStyle = System.Windows.Forms.StatusBarPanelBorderStyle.Raised
        Me.StatusBarPanel1.Name = "StatusBarPanel1"
        Me.StatusBarPanel1.Width = 378
        '
        'StatusBarPanel2
        '
        Me.StatusBarPanel2.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StatusBarPanel2.BorderStyle = System.Windows.Forms.StatusBarPanelBorderStyle.Raised
        Me.StatusBarPanel2.Name = "StatusBarPanel2"
        Me.StatusBarPanel2.Width = 378
        '
        'StatusBarPanel3
        '
        Me.StatusBarPanel3.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StatusBarPanel3.BorderStyle = System.Windows.Forms.StatusBarPanelBorderStyle.Raised
        Me.StatusBarPanel3.Name = "StatusBarPanel3"
        Me.StatusBarPanel3.Width = 378
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.CheckPathExists = False
        Me.SaveFileDialog1.OverwritePrompt = False
        Me.SaveFileDialog1.Title = "Save Tank"
        '
        'TankMenu
        '
        Me.TankMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem81, Me.MenuItem82, Me.MenuItem83, Me.MenuItem95, Me.MenuItem10, Me.MenuItem27})
        '
        'MenuItem81
        '
        Me.MenuItem81.Checked = True
        Me.MenuItem81.Index = 0
        Me.MenuItem81.Text = "Show Top and Bottom"
        '
        'MenuItem82
        '
        Me.MenuItem82.Index = 1
        Me.MenuItem82.Text = "Show Top"
        '
        'MenuItem83
        '
        Me.MenuItem83.Index = 2
        Me.MenuItem83.Text = "Show Bottom"
        '
        'MenuItem95
        '
        Me.MenuItem95.Index = 3
        Me.MenuItem95.Text = "Identify Top and Bottom"
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 4
        Me.MenuItem10.Text = "FullScreen Mode"
        Me.MenuItem10.Visible = False
        '
        'MenuItem27
        '
        Me.MenuItem27.Enabled = False
        Me.MenuItem27.Index = 5
        Me.MenuItem27.Text = "Annular Condition"
        Me.MenuItem27.Visible = False
        '
        'Button28
        '
        Me.Button28.Enabled = False
        Me.Button28.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button28.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button28.ForeColor = System.Drawing.Color.MediumPurple
        Me.Button28.Location = New System.Drawing.Point(760, 24)
        Me.Button28.Name = "Button28"
        Me.Button28.Size = New System.Drawing.Size(32, 512)
        Me.Button28.TabIndex = 4
        Me.Button28.Text = "L    e    g    e    n    d "
        Me.Button28.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button28.UseMnemonic = False
        '
        'ContextEditMenu
        '
        Me.ContextEditMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem84, Me.MenuItem85, Me.MenuItem86, Me.MenuItem96, Me.MenuItem87, Me.MenuItem14, Me.MenuItem15, Me.MenuItem101, Me.MenuItem16, Me.MenuItem48, Me.MenuItem47, Me.MenuItem49, Me.MenuItem51, Me.MenuItem52, Me.MenuItem55, Me.MenuItem56, Me.MenuItem57, Me.MenuItem75, Me.MenuItem64, Me.MenuItem71, Me.MenuItem72, Me.MenuItem73, Me.MenuItem74, Me.MenuItem88, Me.MenuItem89, Me.MenuItem92, Me.MenuItem94, Me.MenuItem109, Me.MenuItem111, Me.MenuItem112, Me.MenuItem113})
        '
        'MenuItem84
        '
        Me.MenuItem84.Checked = True
        Me.MenuItem84.Index = 0
        Me.MenuItem84.Text = "Show Top and Bottom"
        '
        'MenuItem85
        '
        Me.MenuItem85.Index = 1
        Me.MenuItem85.Text = "Show Top"
        '
        'MenuItem86
        '
        Me.MenuItem86.Index = 2
        Me.MenuItem86.Text = "Show Bottom"
        '
        'MenuItem96
        '
        Me.MenuItem96.Index = 3
        Me.MenuItem96.Text = "Identify Top and Bottom"
        '
        'MenuItem87
        '
        Me.MenuItem87.Index = 4
        Me.MenuItem87.Text = "-"
        '
        'MenuItem14
        '
        Me.MenuItem14.Index = 5
        Me.MenuItem14.Text = "Add Discontinuity"
        '
        'MenuItem15
        '
        Me.MenuItem15.Index = 6
        Me.MenuItem15.Text = "Edit Discontinuity"
        '
        'MenuItem101
        '
        Me.MenuItem101.Index = 7
        Me.MenuItem101.Text = "-"
        '
        'MenuItem16
        '
        Me.MenuItem16.Index = 8
        Me.MenuItem16.Text = "Delete Discontinuity"
        '
        'MenuItem48
        '
        Me.MenuItem48.Index = 9
        Me.MenuItem48.Text = "-"
        '
        'MenuItem47
        '
        Me.MenuItem47.Checked = True
        Me.MenuItem47.Index = 10
        Me.MenuItem47.Text = "Show Transverse Tracks"
        '
        'MenuItem49
        '
        Me.MenuItem49.Index = 11
        Me.MenuItem49.Text = "Send Last Track to Back"
        '
        'MenuItem51
        '
        Me.MenuItem51.Index = 12
        Me.MenuItem51.Text = "-"
        '
        'MenuItem52
        '
        Me.MenuItem52.Index = 13
        Me.MenuItem52.Text = "Add Comment"
        '
        'MenuItem55
        '
        Me.MenuItem55.Index = 14
        Me.MenuItem55.Text = "-"
        '
        'MenuItem56
        '
        Me.MenuItem56.Index = 15
        Me.MenuItem56.Text = "Add Image Marker"
        '
        'MenuItem57
        '
        Me.MenuItem57.Index = 16
        Me.MenuItem57.Text = "Delete Image Marker"
        '
        'MenuItem75
        '
        Me.MenuItem75.Index = 17
        Me.MenuItem75.Text = "-"
        '
        'MenuItem64
        '
        Me.MenuItem64.Index = 18
        Me.MenuItem64.Text = "Begin Corrosion Area"
        '
        'MenuItem71
        '
        Me.MenuItem71.Enabled = False
        Me.MenuItem71.Index = 19
        Me.MenuItem71.Text = "Close Corrosion Area"
        '
        'MenuItem72
        '
        Me.MenuItem72.Index = 20
        Me.MenuItem72.Text = "Add single discontinuity"
        '
        'MenuItem73
        '
        Me.MenuItem73.Index = 21
        Me.MenuItem73.Text = "Delete Previous Point"
        '
        'MenuItem74
        '
        Me.MenuItem74.Index = 22
        Me.MenuItem74.Text = "Delete Area"
        '
        'MenuItem88
        '
        Me.MenuItem88.Index = 23
        Me.MenuItem88.Text = "-"
        '
        'MenuItem89
        '
        Me.MenuItem89.Index = 24
        Me.MenuItem89.Text = "Delete UT Verification"
        '
        'MenuItem92
        '
        Me.MenuItem92.Index = 25
        Me.MenuItem92.Text = "Validate UT Verification"
        '
        'MenuItem94
        '
        Me.MenuItem94.Index = 26
        Me.MenuItem94.Text = "Edit Comment"
        '
        'MenuItem109
        '
        Me.MenuItem109.Index = 27
        Me.MenuItem109.Text = "Show UT Verifications"
        '
        'MenuItem111
        '
        Me.MenuItem111.Index = 28
        Me.MenuItem111.Text = "-"
        '
        'MenuItem112
        '
        Me.MenuItem112.Index = 29
        Me.MenuItem112.Text = "+ track number"
        '
        'MenuItem113
        '
        Me.MenuItem113.Index = 30
        Me.MenuItem113.Text = "- track number"
        '
        'VacMenu
        '
        Me.VacMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem3, Me.MenuItem21, Me.MenuItem22})
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 0
        Me.MenuItem3.Text = "Delete weld discontinuity"
        '
        'MenuItem21
        '
        Me.MenuItem21.Index = 1
        Me.MenuItem21.Text = "-"
        '
        'MenuItem22
        '
        Me.MenuItem22.Index = 2
        Me.MenuItem22.Text = "Return to main view"
        '
        '_3DMenu
        '
        Me._3DMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem24})
        '
        'MenuItem24
        '
        Me.MenuItem24.Index = 0
        Me.MenuItem24.Text = "Full Screen 3D view"
        '
        'ColorDialog1
        '
        Me.ColorDialog1.AnyColor = True
        '
        'DrawMenu
        '
        Me.DrawMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem25})
        '
        'MenuItem25
        '
        Me.MenuItem25.Index = 0
        Me.MenuItem25.Text = "Delete Object"
        '
        'FontDialog1
        '
        Me.FontDialog1.Color = System.Drawing.SystemColors.ControlText
        '
        'PlateMenu
        '
        Me.PlateMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem77, Me.MenuItem78, Me.MenuItem79, Me.MenuItem97, Me.MenuItem80, Me.MenuItem26, Me.MenuItem41, Me.MenuItem107, Me.MenuItem39, Me.MenuItem38, Me.MenuItem42, Me.MenuItem43, Me.MenuItem45, Me.MenuItem44, Me.MenuItem46, Me.MenuItem32, Me.MenuItem110})
        '
        'MenuItem77
        '
        Me.MenuItem77.Checked = True
        Me.MenuItem77.Index = 0
        Me.MenuItem77.Text = "Show Top and Bottom"
        '
        'MenuItem78
        '
        Me.MenuItem78.Index = 1
        Me.MenuItem78.Text = "Show Top"
        '
        'MenuItem79
        '
        Me.MenuItem79.Index = 2
        Me.MenuItem79.Text = "Show Bottom"
        '
        'MenuItem97
        '
        Me.MenuItem97.Index = 3
        Me.MenuItem97.Text = "Identify Top and Bottom"
        '
        'MenuItem80
        '
        Me.MenuItem80.Index = 4
        Me.MenuItem80.Text = "-"
        '
        'MenuItem26
        '
        Me.MenuItem26.Index = 5
        Me.MenuItem26.Text = "Edit Plate"
        '
        'MenuItem41
        '
        Me.MenuItem41.Index = 6
        Me.MenuItem41.Text = "-"
        '
        'MenuItem107
        '
        Me.MenuItem107.Index = 7
        Me.MenuItem107.Text = "Copy Patch"
        '
        'MenuItem39
        '
        Me.MenuItem39.Enabled = False
        Me.MenuItem39.Index = 8
        Me.MenuItem39.Text = "Rotate Patch"
        '
        'MenuItem38
        '
        Me.MenuItem38.Index = 9
        Me.MenuItem38.Text = "Delete Patch"
        '
        'MenuItem42
        '
        Me.MenuItem42.Index = 10
        Me.MenuItem42.Text = "-"
        '
        'MenuItem43
        '
        Me.MenuItem43.Checked = True
        Me.MenuItem43.Index = 11
        Me.MenuItem43.Text = "Show Tracks"
        '
        'MenuItem45
        '
        Me.MenuItem45.Checked = True
        Me.MenuItem45.Index = 12
        Me.MenuItem45.Text = "Show Transverse Tracks"
        '
        'MenuItem44
        '
        Me.MenuItem44.Index = 13
        Me.MenuItem44.Text = "Send Last Track to Back"
        '
        'MenuItem46
        '
        Me.MenuItem46.Index = 14
        Me.MenuItem46.Text = "Transparent Tracks"
        '
        'MenuItem32
        '
        Me.MenuItem32.Checked = True
        Me.MenuItem32.Index = 15
        Me.MenuItem32.Text = "Show all discontinuities"
        '
        'MenuItem110
        '
        Me.MenuItem110.Index = 16
        Me.MenuItem110.Text = "Show UT Verifications"
        '
        'ContextEditAnnular
        '
        Me.ContextEditAnnular.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem103, Me.MenuItem104, Me.MenuItem105, Me.MenuItem106, Me.MenuItem70, Me.MenuItem67, Me.MenuItem66, Me.MenuItem100, Me.MenuItem65, Me.MenuItem33, Me.MenuItem28, Me.MenuItem29, Me.MenuItem35, Me.MenuItem30, Me.MenuItem31, Me.MenuItem58, Me.MenuItem59, Me.MenuItem60, Me.MenuItem69, Me.MenuItem68, Me.MenuItem90, Me.MenuItem91, Me.MenuItem93, Me.MenuItem102, Me.MenuItem108})
        '
        'MenuItem103
        '
        Me.MenuItem103.Index = 0
        Me.MenuItem103.Text = "Show Top and Bottom"
        '
        'MenuItem104
        '
        Me.MenuItem104.Index = 1
        Me.MenuItem104.Text = "Show Top"
        '
        'MenuItem105
        '
        Me.MenuItem105.Index = 2
        Me.MenuItem105.Text = "Show Bottom"
        '
        'MenuItem106
        '
        Me.MenuItem106.Index = 3
        Me.MenuItem106.Text = "Identify Top and Bottom"
        '
        'MenuItem70
        '
        Me.MenuItem70.Index = 4
        Me.MenuItem70.Text = "-"
        '
        'MenuItem67
        '
        Me.MenuItem67.Index = 5
        Me.MenuItem67.Text = "Add Discontinuity"
        '
        'MenuItem66
        '
        Me.MenuItem66.Index = 6
        Me.MenuItem66.Text = "Edit Discontinuity"
        '
        'MenuItem100
        '
        Me.MenuItem100.Index = 7
        Me.MenuItem100.Text = "-"
        '
        'MenuItem65
        '
        Me.MenuItem65.Index = 8
        Me.MenuItem65.Text = "Delete Discontinuity"
        '
        'MenuItem33
        '
        Me.MenuItem33.Index = 9
        Me.MenuItem33.Text = "-"
        '
        'MenuItem28
        '
        Me.MenuItem28.Index = 10
        Me.MenuItem28.Text = "Begin Corrosion Area"
        '
        'MenuItem29
        '
        Me.MenuItem29.Enabled = False
        Me.MenuItem29.Index = 11
        Me.MenuItem29.Text = "Close Corrosion Area"
        '
        'MenuItem35
        '
        Me.MenuItem35.Index = 12
        Me.MenuItem35.Text = "Add single discontinuity"
        '
        'MenuItem30
        '
        Me.MenuItem30.Index = 13
        Me.MenuItem30.Text = "Delete Previous Point"
        '
        'MenuItem31
        '
        Me.MenuItem31.Index = 14
        Me.MenuItem31.Text = "Delete Area"
        '
        'MenuItem58
        '
        Me.MenuItem58.Index = 15
        Me.MenuItem58.Text = "-"
        '
        'MenuItem59
        '
        Me.MenuItem59.Index = 16
        Me.MenuItem59.Text = "Add Image Marker"
        '
        'MenuItem60
        '
        Me.MenuItem60.Index = 17
        Me.MenuItem60.Text = "Delete Image Marker"
        '
        'MenuItem69
        '
        Me.MenuItem69.Index = 18
        Me.MenuItem69.Text = "-"
        '
        'MenuItem68
        '
        Me.MenuItem68.Index = 19
        Me.MenuItem68.Text = "Add Comment"
        Me.MenuItem68.Visible = False
        '
        'MenuItem90
        '
        Me.MenuItem90.Index = 20
        Me.MenuItem90.Text = "-"
        '
        'MenuItem91
        '
        Me.MenuItem91.Index = 21
        Me.MenuItem91.Text = "Delete UT Verification"
        '
        'MenuItem93
        '
        Me.MenuItem93.Index = 22
        Me.MenuItem93.Text = "Validate UT Verification"
        '
        'MenuItem102
        '
        Me.MenuItem102.Index = 23
        Me.MenuItem102.Text = "Edit Comment"
        '
        'MenuItem108
        '
        Me.MenuItem108.Index = 24
        Me.MenuItem108.Text = "Show UT Verifications"
        '
        'ActivationPanel
        '
        Me.ActivationPanel.Location = New System.Drawing.Point(0, 0)
        Me.ActivationPanel.Name = "ActivationPanel"
        Me.ActivationPanel.Size = New System.Drawing.Size(32, 16)
        Me.ActivationPanel.TabIndex = 6
        '
        'MPIMenu
        '
        Me.MPIMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem40})
        '
        'MenuItem40
        '
        Me.MenuItem40.Index = 0
        Me.MenuItem40.Text = "Delete previous 'Floor to Shell weld'"
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 5000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.ReshowDelay = 1
        Me.ToolTip1.ShowAlways = True
        '
        'PictureBox18
        '
        Me.PictureBox18.Location = New System.Drawing.Point(720, 8)
        Me.PictureBox18.Name = "PictureBox18"
        Me.PictureBox18.Size = New System.Drawing.Size(24, 8)
        Me.PictureBox18.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox18.TabIndex = 7
        Me.PictureBox18.TabStop = False
        Me.PictureBox18.Visible = False
        '
        'PictureBox9
        '
        Me.PictureBox9.BackColor = System.Drawing.Color.White
        Me.PictureBox9.Location = New System.Drawing.Point(3, 49)
        Me.PictureBox9.Name = "PictureBox9"
        Me.PictureBox9.Size = New System.Drawing.Size(11, 464)
        Me.PictureBox9.TabIndex = 2
        Me.PictureBox9.TabStop = False
        '
        'TimerPlateView
        '
        Me.TimerPlateView.Interval = 10
        '
        'TimerEditPlateView
        '
        Me.TimerEditPlateView.Interval = 10
        '
        'ContextMenuPlateCompare
        '
        Me.ContextMenuPlateCompare.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowTopAndBottomToolStripMenuItem, Me.ShowTopToolStripMenuItem, Me.ShowBottomToolStripMenuItem, Me.IdentifyTopAndBottomToolStripMenuItem})
        Me.ContextMenuPlateCompare.Name = "ContextMenuPlateCompare"
        Me.ContextMenuPlateCompare.Size = New System.Drawing.Size(203, 92)
        '
        'ShowTopAndBottomToolStripMenuItem
        '
        Me.ShowTopAndBottomToolStripMenuItem.Name = "ShowTopAndBottomToolStripMenuItem"
        Me.ShowTopAndBottomToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.ShowTopAndBottomToolStripMenuItem.Text = "Show Top and Bottom"
        '
        'ShowTopToolStripMenuItem
        '
        Me.ShowTopToolStripMenuItem.Name = "ShowTopToolStripMenuItem"
        Me.ShowTopToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.ShowTopToolStripMenuItem.Text = "Show Top"
        '
        'ShowBottomToolStripMenuItem
        '
        Me.ShowBottomToolStripMenuItem.Name = "ShowBottomToolStripMenuItem"
        Me.ShowBottomToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.ShowBottomToolStripMenuItem.Text = "Show Bottom"
        '
        'IdentifyTopAndBottomToolStripMenuItem
        '
        Me.IdentifyTopAndBottomToolStripMenuItem.Name = "IdentifyTopAndBottomToolStripMenuItem"
        Me.IdentifyTopAndBottomToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.IdentifyTopAndBottomToolStripMenuItem.Text = "Identify Top and Bottom"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.OptionsToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.MenuStrip1.Size = New System.Drawing.Size(1153, 24)
        Me.MenuStrip1.TabIndex = 9
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CreateNewTankToolStripMenuItem, Me.ToolStripSeparator4, Me.ImportToolStripMenuItem, Me.ToolStripSeparator9, Me.LoadTankToolStripMenuItem, Me.LoadTestExampleToolStripMenuItem, Me.ToolStripSeparator5, Me.SaveToolStripMenuItem, Me.ToolStripSeparator2, Me.OpenWizardToolStripMenuItem, Me.ToolStripSeparator3, Me.PrintReportToolStripMenuItem, Me.PrintCurrentPlateToolStripMenuItem, Me.ToolStripSeparator1, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'CreateNewTankToolStripMenuItem
        '
        Me.CreateNewTankToolStripMenuItem.Name = "CreateNewTankToolStripMenuItem"
        Me.CreateNewTankToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.CreateNewTankToolStripMenuItem.Text = "Create New Tank"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(168, 6)
        '
        'ImportToolStripMenuItem
        '
        Me.ImportToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Floormap3DDataToolStripMenuItem, Me.AdditionalFloormap3DDataToolStripMenuItem, Me.RecoverImportedFloormap3DDataToolStripMenuItem, Me.ToolStripSeparator6, Me.FloormapVSDataToolStripMenuItem, Me.AdditionalFloormapVSDataToolStripMenuItem, Me.ToolStripSeparator7, Me.Floormap2000DataToolStripMenuItem, Me.ToolStripSeparator8, Me.FilterToolStripMenuItem})
        Me.ImportToolStripMenuItem.Name = "ImportToolStripMenuItem"
        Me.ImportToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.ImportToolStripMenuItem.Text = "Import"
        '
        'Floormap3DDataToolStripMenuItem
        '
        Me.Floormap3DDataToolStripMenuItem.Name = "Floormap3DDataToolStripMenuItem"
        Me.Floormap3DDataToolStripMenuItem.Size = New System.Drawing.Size(265, 22)
        Me.Floormap3DDataToolStripMenuItem.Text = "Floormap 3D data"
        '
        'AdditionalFloormap3DDataToolStripMenuItem
        '
        Me.AdditionalFloormap3DDataToolStripMenuItem.Name = "AdditionalFloormap3DDataToolStripMenuItem"
        Me.AdditionalFloormap3DDataToolStripMenuItem.Size = New System.Drawing.Size(265, 22)
        Me.AdditionalFloormap3DDataToolStripMenuItem.Text = "Additional Floormap 3D data"
        '
        'RecoverImportedFloormap3DDataToolStripMenuItem
        '
        Me.RecoverImportedFloormap3DDataToolStripMenuItem.Name = "RecoverImportedFloormap3DDataToolStripMenuItem"
        Me.RecoverImportedFloormap3DDataToolStripMenuItem.Size = New System.Drawing.Size(265, 22)
        Me.RecoverImportedFloormap3DDataToolStripMenuItem.Text = "Recover imported Floormap 3D data"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(262, 6)
        '
        'FloormapVSDataToolStripMenuItem
        '
        Me.FloormapVSDataToolStripMenuItem.Name = "FloormapVSDataToolStripMenuItem"
        Me.FloormapVSDataToolStripMenuItem.Size = New System.Drawing.Size(265, 22)
        Me.FloormapVSDataToolStripMenuItem.Text = "Floormap VS data"
        '
        'AdditionalFloormapVSDataToolStripMenuItem
        '
        Me.AdditionalFloormapVSDataToolStripMenuItem.Name = "AdditionalFloormapVSDataToolStripMenuItem"
        Me.AdditionalFloormapVSDataToolStripMenuItem.Size = New System.Drawing.Size(265, 22)
        Me.AdditionalFloormapVSDataToolStripMenuItem.Text = "Additional Floormap VS data"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(262, 6)
        '
        'Floormap2000DataToolStripMenuItem
        '
        Me.Floormap2000DataToolStripMenuItem.Name = "Floormap2000DataToolStripMenuItem"
        Me.Floormap2000DataToolStripMenuItem.Size = New System.Drawing.Size(265, 22)
        Me.Floormap2000DataToolStripMenuItem.Text = "Floormap 2000 data"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(262, 6)
        '
        'FilterToolStripMenuItem
        '
        Me.FilterToolStripMenuItem.Checked = True
        Me.FilterToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.FilterToolStripMenuItem.Name = "FilterToolStripMenuItem"
        Me.FilterToolStripMenuItem.Size = New System.Drawing.Size(265, 22)
        Me.FilterToolStripMenuItem.Text = "Filter"
        Me.FilterToolStripMenuItem.Visible = False
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(168, 6)
        '
        'LoadTankToolStripMenuItem
        '
        Me.LoadTankToolStripMenuItem.Name = "LoadTankToolStripMenuItem"
        Me.LoadTankToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.LoadTankToolStripMenuItem.Text = "Load Tank"
        '
        'LoadTestExampleToolStripMenuItem
        '
        Me.LoadTestExampleToolStripMenuItem.Name = "LoadTestExampleToolStripMenuItem"
        Me.LoadTestExampleToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.LoadTestExampleToolStripMenuItem.Text = "Load Demo Tank"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(168, 6)
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.SaveToolStripMenuItem.Text = "Save"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(168, 6)
        '
        'OpenWizardToolStripMenuItem
        '
        Me.OpenWizardToolStripMenuItem.Name = "OpenWizardToolStripMenuItem"
        Me.OpenWizardToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.OpenWizardToolStripMenuItem.Text = "Open Wizard"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(168, 6)
        '
        'PrintReportToolStripMenuItem
        '
        Me.PrintReportToolStripMenuItem.Name = "PrintReportToolStripMenuItem"
        Me.PrintReportToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.PrintReportToolStripMenuItem.Text = "Print Report"
        '
        'PrintCurrentPlateToolStripMenuItem
        '
        Me.PrintCurrentPlateToolStripMenuItem.Enabled = False
        Me.PrintCurrentPlateToolStripMenuItem.Name = "PrintCurrentPlateToolStripMenuItem"
        Me.PrintCurrentPlateToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.PrintCurrentPlateToolStripMenuItem.Text = "Print Current Plate"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(168, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NominalPlateThicknessToolStripMenuItem, Me.UnitsToolStripMenuItem, Me.DiscontinuityListExportAllToolStripMenuItem})
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(61, 20)
        Me.OptionsToolStripMenuItem.Text = "Options"
        '
        'NominalPlateThicknessToolStripMenuItem
        '
        Me.NominalPlateThicknessToolStripMenuItem.Name = "NominalPlateThicknessToolStripMenuItem"
        Me.NominalPlateThicknessToolStripMenuItem.Size = New System.Drawing.Size(227, 22)
        Me.NominalPlateThicknessToolStripMenuItem.Text = "Nominal Plate Thickness"
        Me.NominalPlateThicknessToolStripMenuItem.Visible = False
        '
        'UnitsToolStripMenuItem
        '
        Me.UnitsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MillimetersToolStripMenuItem, Me.ImperialToolStripMenuItem, Me.ImperialftToolStripMenuItem})
        Me.UnitsToolStripMenuItem.Name = "UnitsToolStripMenuItem"
        Me.UnitsToolStripMenuItem.Size = New System.Drawing.Size(227, 22)
        Me.UnitsToolStripMenuItem.Text = "Units"
        '
        'MillimetersToolStripMenuItem
        '
        Me.MillimetersToolStripMenuItem.Checked = True
        Me.MillimetersToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.MillimetersToolStripMenuItem.Name = "MillimetersToolStripMenuItem"
        Me.MillimetersToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.MillimetersToolStripMenuItem.Text = "Metric"
        '
        'ImperialToolStripMenuItem
        '
        Me.ImperialToolStripMenuItem.Name = "ImperialToolStripMenuItem"
        Me.ImperialToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.ImperialToolStripMenuItem.Text = "Imperial"
        '
        'ImperialftToolStripMenuItem
        '
        Me.ImperialftToolStripMenuItem.Name = "ImperialftToolStripMenuItem"
        Me.ImperialftToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.ImperialftToolStripMenuItem.Text = "Imperial (ft)"
        Me.ImperialftToolStripMenuItem.Visible = False
        '
        'DiscontinuityListExportAllToolStripMenuItem
        '
        Me.DiscontinuityListExportAllToolStripMenuItem.Name = "DiscontinuityListExportAllToolStripMenuItem"
        Me.DiscontinuityListExportAllToolStripMenuItem.Size = New System.Drawing.Size(227, 22)
        Me.DiscontinuityListExportAllToolStripMenuItem.Text = "Discontinuity List - Export All"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem, Me.FloormapDocumentationToolStripMenuItem, Me.VisitMilabexUKLTDWebsiteVisitMilabexUKLTDWebsiteToolStripMenuItem, Me.UnregisterThisSoftwareToolStripMenuItem, Me.ActivateThisSoftwareToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(372, 22)
        Me.AboutToolStripMenuItem.Text = "About and Serial Information"
        '
        'FloormapDocumentationToolStripMenuItem
        '
        Me.FloormapDocumentationToolStripMenuItem.Name = "FloormapDocumentationToolStripMenuItem"
        Me.FloormapDocumentationToolStripMenuItem.Size = New System.Drawing.Size(372, 22)
        Me.FloormapDocumentationToolStripMenuItem.Text = "Milabex Inspection Mapping Software Documentation"
        '
        'VisitMilabexUKLTDWebsiteVisitMilabexUKLTDWebsiteToolStripMenuItem
        '
        Me.VisitMilabexUKLTDWebsiteVisitMilabexUKLTDWebsiteToolStripMenuItem.Name = "VisitMilabexUKLTDWebsiteVisitMilabexUKLTDWebsiteToolStripMenuItem"
        Me.VisitMilabexUKLTDWebsiteVisitMilabexUKLTDWebsiteToolStripMenuItem.Size = New System.Drawing.Size(372, 22)
        Me.VisitMilabexUKLTDWebsiteVisitMilabexUKLTDWebsiteToolStripMenuItem.Text = "Visit Selrodex Technologies Website"
        '
        'UnregisterThisSoftwareToolStripMenuItem
        '
        Me.UnregisterThisSoftwareToolStripMenuItem.Name = "UnregisterThisSoftwareToolStripMenuItem"
        Me.UnregisterThisSoftwareToolStripMenuItem.Size = New System.Drawing.Size(372, 22)
        Me.UnregisterThisSoftwareToolStripMenuItem.Text = "Deactivate this software"
        '
        'ActivateThisSoftwareToolStripMenuItem
        '
        Me.ActivateThisSoftwareToolStripMenuItem.Name = "ActivateThisSoftwareToolStripMenuItem"
        Me.ActivateThisSoftwareToolStripMenuItem.Size = New System.Drawing.Size(372, 22)
        Me.ActivateThisSoftwareToolStripMenuItem.Text = "Activate this software"
        '
        'Label66
        '
        Me.Label66.BackColor = System.Drawing.Color.SeaShell
        Me.Label66.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label66.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label66.Location = New System.Drawing.Point(844, 1)
        Me.Label66.Name = "Label66"
        Me.Label66.Padding = New System.Windows.Forms.Padding(1)
        Me.Label66.Size = New System.Drawing.Size(100, 23)
        Me.Label66.TabIndex = 10
        Me.Label66.Visible = False
        '
        'Label191
        '
        Me.Label191.BackColor = System.Drawing.Color.AntiqueWhite
        Me.Label191.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label191.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label191.Location = New System.Drawing.Point(632, 0)
        Me.Label191.Name = "Label191"
        Me.Label191.Padding = New System.Windows.Forms.Padding(1)
        Me.Label191.Size = New System.Drawing.Size(100, 23)
        Me.Label191.TabIndex = 11
        Me.Label191.Visible = False
        '
        'Timer_MouseHover
        '
        Me.Timer_MouseHover.Interval = 10
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.MediumPurple
        Me.ClientSize = New System.Drawing.Size(1153, 601)
        Me.Controls.Add(Me.Label191)
        Me.Controls.Add(Me.Label113)
        Me.Controls.Add(Me.Label66)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.PictureBox18)
        Me.Controls.Add(Me.ActivationPanel)
        Me.Controls.Add(Me.Button28)
        Me.Controls.Add(Me.Panel8)
        Me.Controls.Add(Me.PictureBox9)
        Me.Controls.Add(Me.TabControl1)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "Form1"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.TabControl1.ResumeLayout(False)
        Me.Tank_View.ResumeLayout(False)
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.Panel42.ResumeLayout(False)
        Me.Panel42.PerformLayout()
        CType(Me.TrackBar13, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBar14, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel24.ResumeLayout(False)
        Me.Panel24.PerformLayout()
        CType(Me.TrackBar6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel41.ResumeLayout(False)
        Me.Panel41.PerformLayout()
        Me.Panel46.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel22.ResumeLayout(False)
        CType(Me.TrackBar19, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel19.ResumeLayout(False)
        Me.Panel19.PerformLayout()
        CType(Me.TrackBar23, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.TrackBar3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBar2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Plate_View.ResumeLayout(False)
        Me.Panel_DefectList.ResumeLayout(False)
        Me.TableLayoutPanel_ExportDefectList.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.GroupBox20.ResumeLayout(False)
        Me.GroupBox20.PerformLayout()
        CType(Me.TrackBar21, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel45.ResumeLayout(False)
        Me.GroupBox21.ResumeLayout(False)
        Me.Panel52.ResumeLayout(False)
        Me.Panel52.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        CType(Me.TrackBar17, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBar11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBar10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBar9, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        CType(Me.TrackBar7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBar8, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.Panel40.ResumeLayout(False)
        Me.GroupBox31.ResumeLayout(False)
        Me.Panel39.ResumeLayout(False)
        Me.GroupBox25.ResumeLayout(False)
        Me.GroupBox23.ResumeLayout(False)
        Me.GroupBox23.PerformLayout()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBar12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HorScaleBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VerScaleBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Statistics.ResumeLayout(False)
        Me.GroupBox24.ResumeLayout(False)
        Me.Panel51.ResumeLayout(False)
        Me.Panel26.ResumeLayout(False)
        Me.Panel27.ResumeLayout(False)
        Me.Panel53.ResumeLayout(False)
        Me.Panel29.ResumeLayout(False)
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Edit_Data.ResumeLayout(False)
        CType(Me.LayoutPic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel43.ResumeLayout(False)
        Me.Panel43.PerformLayout()
        Me.Panel47.ResumeLayout(False)
        CType(Me.TrackBar18, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel50.ResumeLayout(False)
        Me.Panel64.ResumeLayout(False)
        Me.GroupBox28.ResumeLayout(False)
        Me.Panel38.ResumeLayout(False)
        CType(Me.TrackBar22, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel37.ResumeLayout(False)
        Me.Panel36.ResumeLayout(False)
        Me.GroupBox29.ResumeLayout(False)
        Me.Panel55.ResumeLayout(False)
        CType(Me.TrackBar20, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.Panel65.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.Panel63.ResumeLayout(False)
        Me.Panel63.PerformLayout()
        Me.GroupBox26.ResumeLayout(False)
        Me.GroupBox26.PerformLayout()
        Me.GroupBox49.ResumeLayout(False)
        Me.GroupBox27.ResumeLayout(False)
        Me.GroupBox27.PerformLayout()
        Me.Panel28.ResumeLayout(False)
        Me.Panel25.ResumeLayout(False)
        Me.Panel25.PerformLayout()
        Me.GroupBox30.ResumeLayout(False)
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Tank_Comparison.ResumeLayout(False)
        CType(Me.PictureBox14, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel4.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        CType(Me.TrackBar4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel54.ResumeLayout(False)
        Me.Panel54.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        CType(Me.TrackBar5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBar15, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox13.ResumeLayout(False)
        CType(Me.PictureBox12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox13, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Plate_Comparison.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox14.PerformLayout()
        CType(Me.TrackBar16, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox15.PerformLayout()
        Me.GroupBox16.ResumeLayout(False)
        Me.GroupBox16.PerformLayout()
        CType(Me.TrackBar24, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox15, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox16, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Tank_Customisation.ResumeLayout(False)
        CType(Me.PictureBox17, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel6.ResumeLayout(False)
        Me.GroupBox19.ResumeLayout(False)
        Me.GroupBox18.ResumeLayout(False)
        Me.GroupBox18.PerformLayout()
        Me.Panel34.ResumeLayout(False)
        Me.Panel34.PerformLayout()
        Me.GroupBox17.ResumeLayout(False)
        Me.GroupBox22.ResumeLayout(False)
        Me.GroupBox22.PerformLayout()
        Me.Weld_Inspection.ResumeLayout(False)
        CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel8.ResumeLayout(False)
        Me.Panel56.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel61.ResumeLayout(False)
        Me.Panel61.PerformLayout()
        Me.Panel57.ResumeLayout(False)
        Me.Panel57.PerformLayout()
        Me.Panel58.ResumeLayout(False)
        Me.Panel58.PerformLayout()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox18, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuPlateCompare.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
