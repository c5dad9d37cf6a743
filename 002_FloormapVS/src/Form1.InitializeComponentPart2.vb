Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart2()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Label26.Location = New System.Drawing.Point(0, 96)
        Label26.Name = "Label26"
        Label26.Size = New System.Drawing.Size(112, 23)
        Label26.TabIndex = 4
        Label26.Tag = ""
        Label26.Text = "Annular Angle Offset"
        Panel41.Controls.Add(TextBox33)
        Panel41.Controls.Add(Label28)
        Panel41.Controls.Add(Label27)
        Panel41.Controls.Add(TextBox3)
        Panel41.Controls.Add(TextBox2)
        Panel41.Controls.Add(Label25)
        Panel41.Controls.Add(TextBox1)
        Panel41.Location = New System.Drawing.Point(0, 0)
        Panel41.Name = "Panel41"
        Panel41.Size = New System.Drawing.Size(200, 104)
        Panel41.TabIndex = 19
        TextBox33.Location = New System.Drawing.Point(8, 8)
        TextBox33.Name = "TextBox33"
        TextBox33.Size = New System.Drawing.Size(184, 20)
        TextBox33.TabIndex = 9
        TextBox33.Text = "1"
        TextBox33.Visible = False
        Label28.Location = New System.Drawing.Point(0, 80)
        Label28.Name = "Label28"
        Label28.Size = New System.Drawing.Size(120, 32)
        Label28.TabIndex = 8
        Label28.Text = "Tank diameter (mm)"
        Label27.Location = New System.Drawing.Point(0, 56)
        Label27.Name = "Label27"
        Label27.Size = New System.Drawing.Size(112, 32)
        Label27.TabIndex = 6
        Label27.Text = "Annular Width (mm)"
        TextBox3.Location = New System.Drawing.Point(136, 80)
        TextBox3.Name = "TextBox3"
        TextBox3.Size = New System.Drawing.Size(64, 20)
        TextBox3.TabIndex = 7
        TextBox3.Text = "0"
        TextBox2.Location = New System.Drawing.Point(136, 56)
        TextBox2.Name = "TextBox2"
        TextBox2.Size = New System.Drawing.Size(64, 20)
        TextBox2.TabIndex = 5
        TextBox2.Text = "0"
        Label25.Location = New System.Drawing.Point(0, 32)
        Label25.Name = "Label25"
        Label25.Size = New System.Drawing.Size(136, 32)
        Label25.TabIndex = 2
        Label25.Text = "Number of Annular plates"
        TextBox1.Location = New System.Drawing.Point(136, 32)
        TextBox1.Name = "TextBox1"
        TextBox1.Size = New System.Drawing.Size(64, 20)
        TextBox1.TabIndex = 1
        TextBox1.Text = "0"
        Panel46.Controls.Add(ComboBox10)
        Panel46.Controls.Add(Label139)
        Panel46.Location = New System.Drawing.Point(0, 160)
        Panel46.Name = "Panel46"
        Panel46.Size = New System.Drawing.Size(200, 48)
        Panel46.TabIndex = 21
        ComboBox10.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        ComboBox10.Items.AddRange(New Object() {"Straight Edge", "Parallel Edge"})
        ComboBox10.Location = New System.Drawing.Point(8, 24)
        ComboBox10.Name = "ComboBox10"
        ComboBox10.Size = New System.Drawing.Size(184, 21)
        ComboBox10.TabIndex = 0
        Label139.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label139.Location = New System.Drawing.Point(0, 8)
        Label139.Name = "Label139"
        Label139.Size = New System.Drawing.Size(176, 16)
        Label139.TabIndex = 1
        Label139.Text = "Annular Shape"
        GroupBox1.BackColor = System.Drawing.Color.Lavender
        GroupBox1.Controls.Add(CheckBox18)
        GroupBox1.Controls.Add(Panel22)
        GroupBox1.Controls.Add(CheckBox25)
        GroupBox1.Controls.Add(TrackBar19)
        GroupBox1.Controls.Add(Label140)
        GroupBox1.Controls.Add(Label20)
        GroupBox1.Controls.Add(CheckBox8)
        GroupBox1.Controls.Add(CheckBox14)
        GroupBox1.Controls.Add(CheckBox13)
        GroupBox1.Controls.Add(CheckBox12)
        GroupBox1.Controls.Add(CheckBox7)
        GroupBox1.Controls.Add(Panel19)
        GroupBox1.Controls.Add(CheckBox2)
        GroupBox1.Controls.Add(CheckBox1)
        GroupBox1.Controls.Add(CheckBox3)
        GroupBox1.Location = New System.Drawing.Point(8, 177)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New System.Drawing.Size(216, 336)
        GroupBox1.TabIndex = 4
        GroupBox1.TabStop = False
        CheckBox18.Checked = True
        CheckBox18.CheckState = System.Windows.Forms.CheckState.Checked
        CheckBox18.FlatStyle = System.Windows.Forms.FlatStyle.System
        CheckBox18.Location = New System.Drawing.Point(8, 149)
        CheckBox18.Name = "CheckBox18"
        CheckBox18.Size = New System.Drawing.Size(168, 16)
        CheckBox18.TabIndex = 18
        CheckBox18.Text = "Show Image Markers"
        Panel22.Controls.Add(RadioButton38)
        Panel22.Controls.Add(RadioButton33)
        Panel22.Controls.Add(RadioButton2)
        Panel22.Controls.Add(RadioButton1)
        Panel22.Location = New System.Drawing.Point(17, 111)
        Panel22.Name = "Panel22"
        Panel22.Size = New System.Drawing.Size(176, 42)
        Panel22.TabIndex = 12
        RadioButton38.FlatStyle = System.Windows.Forms.FlatStyle.System
        RadioButton38.Location = New System.Drawing.Point(8, 16)
        RadioButton38.Name = "RadioButton38"
        RadioButton38.Size = New System.Drawing.Size(64, 24)
        RadioButton38.TabIndex = 5
        RadioButton38.Text = "Custom"
        RadioButton33.FlatStyle = System.Windows.Forms.FlatStyle.System
        RadioButton33.Location = New System.Drawing.Point(80, 16)
        RadioButton33.Name = "RadioButton33"
        RadioButton33.Size = New System.Drawing.Size(104, 24)
        RadioButton33.TabIndex = 4
        RadioButton33.Text = "Raster Numbers"
        RadioButton2.FlatStyle = System.Windows.Forms.FlatStyle.System
        RadioButton2.Location = New System.Drawing.Point(80, -3)
        RadioButton2.Name = "RadioButton2"
        RadioButton2.Size = New System.Drawing.Size(104, 24)
        RadioButton2.TabIndex = 3
        RadioButton2.Text = "Plate Numbers"
        RadioButton1.Checked = True
        RadioButton1.FlatStyle = System.Windows.Forms.FlatStyle.System
        RadioButton1.Location = New System.Drawing.Point(8, -3)
        RadioButton1.Name = "RadioButton1"
        RadioButton1.Size = New System.Drawing.Size(104, 24)
        RadioButton1.TabIndex = 2
        RadioButton1.TabStop = True
        RadioButton1.Text = "Row/Plate"
        CheckBox25.Checked = True
        CheckBox25.CheckState = System.Windows.Forms.CheckState.Checked
        CheckBox25.FlatStyle = System.Windows.Forms.FlatStyle.System
        CheckBox25.Location = New System.Drawing.Point(8, 80)
        CheckBox25.Name = "CheckBox25"
        CheckBox25.Size = New System.Drawing.Size(144, 16)
        CheckBox25.TabIndex = 19
        CheckBox25.Text = "Show UT Verifications"
        TrackBar19.Location = New System.Drawing.Point(6, 302)
        TrackBar19.Maximum = 360
        TrackBar19.Name = "TrackBar19"
        TrackBar19.Size = New System.Drawing.Size(205, 45)
        TrackBar19.TabIndex = 14
        TrackBar19.TickFrequency = 10
        TrackBar19.Value = 180
        Label140.Location = New System.Drawing.Point(50, 289)
        Label140.Name = "Label140"
        Label140.Size = New System.Drawing.Size(200, 16)
        Label140.TabIndex = 15
        Label140.Text = "North Direction: "
        Label20.Location = New System.Drawing.Point(14, 184)
        Label20.Name = "Label20"
        Label20.Size = New System.Drawing.Size(100, 16)
        Label20.TabIndex = 5
        Label20.Text = "Discontinuity view"
        CheckBox8.Checked = True
        CheckBox8.CheckState = System.Windows.Forms.CheckState.Checked
        CheckBox8.FlatStyle = System.Windows.Forms.FlatStyle.System
        CheckBox8.Location = New System.Drawing.Point(123, 64)
        CheckBox8.Name = "CheckBox8"
        CheckBox8.Size = New System.Drawing.Size(104, 16)
        CheckBox8.TabIndex = 8
        CheckBox8.Text = "Show Annulars"
        CheckBox8.Visible = False
        CheckBox14.Checked = True
        CheckBox14.CheckState = System.Windows.Forms.CheckState.Checked
        CheckBox14.FlatStyle = System.Windows.Forms.FlatStyle.System
        CheckBox14.Location = New System.Drawing.Point(8, 64)
        CheckBox14.Name = "CheckBox14"
        CheckBox14.Size = New System.Drawing.Size(144, 16)
        CheckBox14.TabIndex = 17
        CheckBox14.Text = "Show Patch Plates"
        CheckBox13.Checked = True
        CheckBox13.CheckState = System.Windows.Forms.CheckState.Checked
        CheckBox13.FlatStyle = System.Windows.Forms.FlatStyle.System
        CheckBox13.Location = New System.Drawing.Point(7, 288)
        CheckBox13.Name = "CheckBox13"
        CheckBox13.Size = New System.Drawing.Size(48, 16)
        CheckBox13.TabIndex = 16
        CheckBox13.Text = "Show"
        CheckBox12.FlatStyle = System.Windows.Forms.FlatStyle.System
        CheckBox12.Location = New System.Drawing.Point(8, 32)
        CheckBox12.Name = "CheckBox12"
        CheckBox12.Size = New System.Drawing.Size(152, 16)
        CheckBox12.TabIndex = 13
        CheckBox12.Text = "Transparent Tracks"
        CheckBox7.Checked = True
        CheckBox7.CheckState = System.Windows.Forms.CheckState.Checked
        CheckBox7.FlatStyle = System.Windows.Forms.FlatStyle.System
        CheckBox7.Location = New System.Drawing.Point(8, 48)
        CheckBox7.Name = "CheckBox7"
        CheckBox7.Size = New System.Drawing.Size(152, 16)
        CheckBox7.TabIndex = 7
        CheckBox7.Text = "Show Plate Reference"
        Panel19.Controls.Add(Label183)
        Panel19.Controls.Add(TrackBar23)
        Panel19.Controls.Add(RadioButton36)
        Panel19.Controls.Add(RadioButton4)
        Panel19.Controls.Add(RadioButton3)
        Panel19.Location = New System.Drawing.Point(14, 187)
        Panel19.Name = "Panel19"
        Panel19.Size = New System.Drawing.Size(200, 98)
        Panel19.TabIndex = 6
        Label183.AutoSize = True
        Label183.Location = New System.Drawing.Point(125, 80)
        Label183.Name = "Label183"
        Label183.Size = New System.Drawing.Size(58, 13)
        Label183.TabIndex = 4
        Label183.Text = "Setting: 10"
        TrackBar23.Enabled = False
        TrackBar23.Location = New System.Drawing.Point(96, 51)
        TrackBar23.Maximum = 20
        TrackBar23.Minimum = 5
        TrackBar23.Name = "TrackBar23"
        TrackBar23.Size = New System.Drawing.Size(104, 45)
        TrackBar23.TabIndex = 3
        TrackBar23.Value = 10
        RadioButton36.FlatStyle = System.Windows.Forms.FlatStyle.System
        RadioButton36.Location = New System.Drawing.Point(9, 49)
        RadioButton36.Name = "RadioButton36"
        RadioButton36.Size = New System.Drawing.Size(104, 24)
        RadioButton36.TabIndex = 2
        RadioButton36.Text = "Enhanced Discontinuities"
        RadioButton4.FlatStyle = System.Windows.Forms.FlatStyle.System
        RadioButton4.Location = New System.Drawing.Point(9, 28)
        RadioButton4.Name = "RadioButton4"
        RadioButton4.Size = New System.Drawing.Size(176, 24)
        RadioButton4.TabIndex = 1
        RadioButton4.Text = "Max Discontinuity Per Track"
        RadioButton3.Checked = True
        RadioButton3.FlatStyle = System.Windows.Forms.FlatStyle.System
        RadioButton3.Location = New System.Drawing.Point(9, 10)
        RadioButton3.Name = "RadioButton3"
        RadioButton3.Size = New System.Drawing.Size(104, 24)
        RadioButton3.TabIndex = 0
        RadioButton3.TabStop = True
        RadioButton3.Text = "Discontinuities"
        CheckBox2.Checked = True
        CheckBox2.CheckState = System.Windows.Forms.CheckState.Checked
        CheckBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        CheckBox2.Location = New System.Drawing.Point(8, 93)
        CheckBox2.Name = "CheckBox2"
        CheckBox2.Size = New System.Drawing.Size(160, 24)
        CheckBox2.TabIndex = 1
        CheckBox2.Text = "Show Numbering system"
        CheckBox1.Checked = True
        CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
        CheckBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        CheckBox1.Location = New System.Drawing.Point(8, 16)
        CheckBox1.Name = "CheckBox1"
        CheckBox1.Size = New System.Drawing.Size(160, 16)
        CheckBox1.TabIndex = 0
        CheckBox1.Text = "Show Tracks"
        CheckBox3.Checked = True
        CheckBox3.CheckState = System.Windows.Forms.CheckState.Checked
        CheckBox3.FlatStyle = System.Windows.Forms.FlatStyle.System
        CheckBox3.Location = New System.Drawing.Point(8, 163)
        CheckBox3.Name = "CheckBox3"
        CheckBox3.Size = New System.Drawing.Size(184, 24)
        CheckBox3.TabIndex = 4
        CheckBox3.Text = "Show Discontinuities"
        GroupBox2.BackColor = System.Drawing.Color.Lavender
        GroupBox2.Controls.Add(Button26)
        GroupBox2.Controls.Add(PictureBox2)
        GroupBox2.Controls.Add(TrackBar1)
        GroupBox2.Controls.Add(Label22)
        GroupBox2.Controls.Add(CheckBox23)
        GroupBox2.Controls.Add(Label7)
        GroupBox2.Location = New System.Drawing.Point(8, 184)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New System.Drawing.Size(216, GB2Height)
        GroupBox2.TabIndex = 8
        GroupBox2.TabStop = False
        Button26.FlatStyle = System.Windows.Forms.FlatStyle.System
        Button26.Location = New System.Drawing.Point(122, 40)
        Button26.Name = "Button26"
        Button26.Size = New System.Drawing.Size(88, 20)
        Button26.TabIndex = 7
        Button26.Text = "Reset View"
        PictureBox2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        PictureBox2.Location = New System.Drawing.Point(8, 101)
        PictureBox2.Name = "PictureBox2"
        PictureBox2.Size = New System.Drawing.Size(200, 163)
        PictureBox2.TabIndex = 1
        PictureBox2.TabStop = False
        TrackBar1.CausesValidation = False
        TrackBar1.Location = New System.Drawing.Point(3, 58)
        TrackBar1.Maximum = 100
        TrackBar1.Minimum = 1
        TrackBar1.Name = "TrackBar1"
        TrackBar1.Size = New System.Drawing.Size(205, 45)
        TrackBar1.TabIndex = 0
        TrackBar1.TickFrequency = 10
        TrackBar1.TickStyle = System.Windows.Forms.TickStyle.Both
        TrackBar1.Value = 8
        Label22.Location = New System.Drawing.Point(6, 43)
        Label22.Name = "Label22"
        Label22.Size = New System.Drawing.Size(100, 14)
        Label22.TabIndex = 2
        Label22.Text = "Zoom Factor: 0.8"
        Label22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        CheckBox23.AutoSize = True
        CheckBox23.Checked = True
        CheckBox23.CheckState = System.Windows.Forms.CheckState.Checked
        CheckBox23.Location = New System.Drawing.Point(8, 17)
        CheckBox23.Name = "CheckBox23"
        CheckBox23.Size = New System.Drawing.Size(135, 17)
        CheckBox23.TabIndex = 9
        CheckBox23.Text = "Show all discontinuities"
        CheckBox23.UseVisualStyleBackColor = True
        CheckBox23.Visible = False
        Label7.Location = New System.Drawing.Point(8, 208)
        Label7.Name = "Label7"
        Label7.Size = New System.Drawing.Size(200, 56)
        Label7.TabIndex = 8
        Label7.Text = "Label7"
        Label7.Visible = False
        GroupBox3.BackColor = System.Drawing.Color.Lavender
        GroupBox3.Controls.Add(Label153)
        GroupBox3.Controls.Add(TrackBar3)
        GroupBox3.Controls.Add(Label19)
        GroupBox3.Controls.Add(TrackBar2)
        GroupBox3.Controls.Add(Label18)
        GroupBox3.Location = New System.Drawing.Point(8, 255)
        GroupBox3.Name = "GroupBox3"
        GroupBox3.Size = New System.Drawing.Size(216, 152)
        GroupBox3.TabIndex = 9
        GroupBox3.TabStop = False
        Label153.Location = New System.Drawing.Point(8, 16)
        Label153.Name = "Label153"
        Label153.Size = New System.Drawing.Size(176, 16)
        Label153.TabIndex = 4
        Label153.Text = "Import Threshold: "
        TrackBar3.Location = New System.Drawing.Point(16, 104)
        TrackBar3.Maximum = 100
        TrackBar3.Minimum = 20
        TrackBar3.Name = "TrackBar3"
        TrackBar3.Size = New System.Drawing.Size(184, 45)
        TrackBar3.TabIndex = 2
        TrackBar3.TickFrequency = 5
        TrackBar3.Value = 100
        Label19.Location = New System.Drawing.Point(16, 88)
        Label19.Name = "Label19"
        Label19.Size = New System.Drawing.Size(192, 23)
        Label19.TabIndex = 3
        Label19.Text = "Maximum Threshold Value: 100 %"
        TrackBar2.Location = New System.Drawing.Point(16, 48)
        TrackBar2.Maximum = 100
        TrackBar2.Minimum = 20
        TrackBar2.Name = "TrackBar2"
        TrackBar2.Size = New System.Drawing.Size(184, 45)
        TrackBar2.TabIndex = 0
        TrackBar2.TickFrequency = 5
        TrackBar2.Value = 20
        Label18.Location = New System.Drawing.Point(16, 32)
        Label18.Name = "Label18"
        Label18.Size = New System.Drawing.Size(192, 23)
        Label18.TabIndex = 1
        Label18.Text = "Minimum Threshold Value: 20 %"
        PictureBox1.BackColor = System.Drawing.Color.White
        PictureBox1.ErrorImage = Nothing
        PictureBox1.Location = New System.Drawing.Point(230, 0)
        PictureBox1.Name = "PictureBox1"
        PictureBox1.Size = New System.Drawing.Size(264, 216)
        PictureBox1.TabIndex = 0
        PictureBox1.TabStop = False
        Plate_View.BackColor = System.Drawing.Color.MediumPurple
        Plate_View.Controls.Add(Panel_DefectList)
        Plate_View.Controls.Add(Panel21)
        Plate_View.Controls.Add(Panel2)
        Plate_View.Controls.Add(PictureBox3)
        Plate_View.Controls.Add(HorScaleBox)
        Plate_View.Controls.Add(VerScaleBox)
        Plate_View.Controls.Add(PictureBox4)
        Plate_View.Controls.Add(DataGrid2)
        Plate_View.Location = New System.Drawing.Point(4, 25)
        Plate_View.Name = "Plate_View"
        Plate_View.Size = New System.Drawing.Size(752, 526)
        Plate_View.TabIndex = 1
        Plate_View.Text = "Plate View"
        Plate_View.ToolTipText = "View discontinuity of a single plate"
        Panel_DefectList.Controls.Add(TableLayoutPanel_ExportDefectList)
        Panel_DefectList.Controls.Add(DataGridView1)
        Panel_DefectList.Location = New System.Drawing.Point(278, 168)
        Panel_DefectList.Name = "Panel_DefectList"
        Panel_DefectList.Size = New System.Drawing.Size(460, 346)
        Panel_DefectList.TabIndex = 15
        Panel_DefectList.Visible = False
        TableLayoutPanel_ExportDefectList.ColumnCount = 3
        TableLayoutPanel_ExportDefectList.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        TableLayoutPanel_ExportDefectList.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        TableLayoutPanel_ExportDefectList.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        TableLayoutPanel_ExportDefectList.Controls.Add(Button_Export_List, 0, 0)
        TableLayoutPanel_ExportDefectList.Controls.Add(Button_Export_JSON, 2, 0)
        TableLayoutPanel_ExportDefectList.Controls.Add(Button_Export_Excel, 1, 0)
        TableLayoutPanel_ExportDefectList.Location = New System.Drawing.Point(3, 273)
        TableLayoutPanel_ExportDefectList.Name = "TableLayoutPanel_ExportDefectList"
        TableLayoutPanel_ExportDefectList.RowCount = 1
        TableLayoutPanel_ExportDefectList.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        TableLayoutPanel_ExportDefectList.Size = New System.Drawing.Size(447, 66)
        TableLayoutPanel_ExportDefectList.TabIndex = 16
        Button_Export_List.BackColor = System.Drawing.Color.Lavender
        Button_Export_List.Dock = System.Windows.Forms.DockStyle.Fill
        Button_Export_List.Location = New System.Drawing.Point(10, 10)
        Button_Export_List.Margin = New System.Windows.Forms.Padding(10)
        Button_Export_List.Name = "Button_Export_List"
        Button_Export_List.Size = New System.Drawing.Size(129, 46)
        Button_Export_List.TabIndex = 15
        Button_Export_List.Text = "Export to CSV"
        Button_Export_List.UseVisualStyleBackColor = False
        Button_Export_JSON.BackColor = System.Drawing.Color.Lavender
        Button_Export_JSON.Dock = System.Windows.Forms.DockStyle.Fill
        Button_Export_JSON.Location = New System.Drawing.Point(308, 10)
        Button_Export_JSON.Margin = New System.Windows.Forms.Padding(10)
        Button_Export_JSON.Name = "Button_Export_JSON"
        Button_Export_JSON.Size = New System.Drawing.Size(129, 46)
        Button_Export_JSON.TabIndex = 16
        Button_Export_JSON.Text = "Export to JSON"
        Button_Export_JSON.UseVisualStyleBackColor = False
        Button_Export_Excel.BackColor = System.Drawing.Color.Lavender
        Button_Export_Excel.Dock = System.Windows.Forms.DockStyle.Fill
        Button_Export_Excel.Location = New System.Drawing.Point(159, 10)
        Button_Export_Excel.Margin = New System.Windows.Forms.Padding(10)
        Button_Export_Excel.Name = "Button_Export_Excel"
        Button_Export_Excel.Size = New System.Drawing.Size(129, 46)
        Button_Export_Excel.TabIndex = 17
        Button_Export_Excel.Text = "Export to Excel"
        Button_Export_Excel.UseVisualStyleBackColor = False
        DataGridView1.AllowUserToAddRows = False
        DataGridView1.AllowUserToDeleteRows = False
        DataGridView1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        DataGridView1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle12
        DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Row, Me.Plate, DefectID, Max, DefectImage})
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        DataGridView1.DefaultCellStyle = DataGridViewCellStyle13
        DataGridView1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        DataGridView1.Location = New System.Drawing.Point(0, 1)
        DataGridView1.Name = "DataGridView1"
        DataGridView1.RowHeadersVisible = False
        DataGridView1.RowHeadersWidth = 10
        DataGridView1.RowTemplate.Height = 40
        DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        DataGridView1.Size = New System.Drawing.Size(413, 266)
        DataGridView1.TabIndex = 14
        DataGridView1.Visible = False
        Row.FillWeight = 50.0!
        Row.HeaderText = "Row"
        Row.Name = "Row"
        Me.Plate.FillWeight = 50.0!
        Me.Plate.HeaderText = "Plate"
        Me.Plate.Name = "Plate"
        DefectID.FillWeight = 50.0!
        DefectID.HeaderText = "Discontinuity ID"
        DefectID.Name = "DefectID"
        Max.FillWeight = 50.0!
        Max.HeaderText = "Maximum value"
        Max.Name = "Max"
        DefectImage.HeaderText = "Image"
        DefectImage.ImageLayout = System.Windows.Forms.DataGridViewImageCellLayout.Zoom
        DefectImage.Name = "DefectImage"
        Panel21.BackColor = System.Drawing.Color.White
        Panel21.Location = New System.Drawing.Point(680, 184)
        Panel21.Name = "Panel21"
        Panel21.Size = New System.Drawing.Size(24, 24)
        Panel21.TabIndex = 7
        Panel2.BackColor = System.Drawing.Color.MediumPurple
        Panel2.Controls.Add(Button69)
        Panel2.Controls.Add(Button68)
        Panel2.Controls.Add(Button39)
        Panel2.Controls.Add(CheckBox4)
        Panel2.Controls.Add(Button25)
        Panel2.Controls.Add(Button6)
        Panel2.Controls.Add(Button5)
        Panel2.Controls.Add(Button7)
        Panel2.Controls.Add(RadioButton6)
        Panel2.Controls.Add(RadioButton5)
        Panel2.Controls.Add(Label2)
        Panel2.Controls.Add(GroupBox20)
        Panel2.Controls.Add(GroupBox7)
        Panel2.Controls.Add(GroupBox6)
        Panel2.Controls.Add(GroupBox5)
        Panel2.Controls.Add(GroupBox23)
        Panel2.Location = New System.Drawing.Point(0, 0)
        Panel2.Name = "Panel2"
        Panel2.Size = New System.Drawing.Size(232, 736)
        Panel2.TabIndex = 2
        Button69.Location = New System.Drawing.Point(157, 27)
        Button69.Name = "Button69"
        Button69.Size = New System.Drawing.Size(75, 36)
        Button69.TabIndex = 18
        Button69.Text = "Draw Blobs current plate"
        Button69.UseVisualStyleBackColor = True
        Button69.Visible = False
        Button68.Location = New System.Drawing.Point(157, 3)
        Button68.Name = "Button68"
        Button68.Size = New System.Drawing.Size(75, 23)
        Button68.TabIndex = 14
        Button68.Text = "Draw Blobs"
        Button68.UseVisualStyleBackColor = True
        Button68.Visible = False
        Button39.BackColor = System.Drawing.Color.RoyalBlue
        Button39.ForeColor = System.Drawing.Color.White
        Button39.Location = New System.Drawing.Point(0, 160)
        Button39.Name = "Button39"
        Button39.Size = New System.Drawing.Size(232, 23)
        Button39.TabIndex = 16
        Button39.Text = "Patch Plate"
        Button39.UseVisualStyleBackColor = False
        CheckBox4.Location = New System.Drawing.Point(128, 56)
        CheckBox4.Name = "CheckBox4"
        CheckBox4.Size = New System.Drawing.Size(104, 24)
        CheckBox4.TabIndex = 15
        CheckBox4.Text = "FullScreen"
        CheckBox4.Visible = False
        Button25.BackColor = System.Drawing.Color.RoyalBlue
        Button25.Enabled = False
        Button25.ForeColor = System.Drawing.Color.White
        Button25.Location = New System.Drawing.Point(0, 224)
        Button25.Name = "Button25"
        Button25.Size = New System.Drawing.Size(232, 23)
        Button25.TabIndex = 13
        Button25.Text = "3D Plate View Control"
        Button25.UseVisualStyleBackColor = False
        Button25.Visible = False
        Button6.BackColor = System.Drawing.Color.RoyalBlue
        Button6.ForeColor = System.Drawing.Color.White
        Button6.Location = New System.Drawing.Point(0, 128)
        Button6.Name = "Button6"
        Button6.Size = New System.Drawing.Size(232, 23)
        Button6.TabIndex = 10
        Button6.Text = "Threshold Adjust"
        Button6.UseVisualStyleBackColor = False
        Button5.BackColor = System.Drawing.Color.RoyalBlue
        Button5.ForeColor = System.Drawing.Color.White
        Button5.Location = New System.Drawing.Point(0, 96)
        Button5.Name = "Button5"
        Button5.Size = New System.Drawing.Size(232, 24)
        Button5.TabIndex = 7
        Button5.Text = "Plate Details"
        Button5.UseVisualStyleBackColor = False
        Button7.BackColor = System.Drawing.Color.RoyalBlue
        Button7.ForeColor = System.Drawing.Color.White
        Button7.Location = New System.Drawing.Point(0, 192)
        Button7.Name = "Button7"
        Button7.Size = New System.Drawing.Size(232, 24)
        Button7.TabIndex = 5
        Button7.Text = "2D Plate View Control"
        Button7.UseVisualStyleBackColor = False
        RadioButton6.FlatStyle = System.Windows.Forms.FlatStyle.System
        RadioButton6.Location = New System.Drawing.Point(144, 72)
        RadioButton6.Name = "RadioButton6"
        RadioButton6.Size = New System.Drawing.Size(104, 24)
        RadioButton6.TabIndex = 12
        RadioButton6.Text = "3D view"
        RadioButton6.Visible = False
        RadioButton5.Checked = True
        RadioButton5.FlatStyle = System.Windows.Forms.FlatStyle.System
        RadioButton5.Location = New System.Drawing.Point(24, 72)
        RadioButton5.Name = "RadioButton5"
        RadioButton5.Size = New System.Drawing.Size(64, 24)
        RadioButton5.TabIndex = 11
        RadioButton5.TabStop = True
        RadioButton5.Text = "2D view"
        RadioButton5.Visible = False
        Label2.ForeColor = System.Drawing.Color.White
        Label2.Location = New System.Drawing.Point(0, 0)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(232, 72)
        Label2.TabIndex = 2
        GroupBox20.BackColor = System.Drawing.Color.Lavender
        GroupBox20.Controls.Add(ComboBox17)
        GroupBox20.Controls.Add(Label190)
        GroupBox20.Controls.Add(Button71)
        GroupBox20.Controls.Add(Label189)
        GroupBox20.Controls.Add(Label123)
        GroupBox20.Controls.Add(RadioButton34)
        GroupBox20.Controls.Add(CheckBox10)
        GroupBox20.Controls.Add(Label180)
        GroupBox20.Controls.Add(RadioButton35)
        GroupBox20.Controls.Add(Button40)
        GroupBox20.Controls.Add(Label147)
        GroupBox20.Controls.Add(TrackBar21)
        GroupBox20.Controls.Add(Panel45)
        GroupBox20.Controls.Add(Button44)
        GroupBox20.Controls.Add(Label141)
        GroupBox20.Controls.Add(RadioButton27)
        GroupBox20.Controls.Add(RadioButton26)
        GroupBox20.Controls.Add(Label129)
        GroupBox20.Controls.Add(Label128)
        GroupBox20.Controls.Add(TextBox22)
        GroupBox20.Controls.Add(Label122)
        GroupBox20.Controls.Add(Button43)
        GroupBox20.Controls.Add(Panel52)
        GroupBox20.Location = New System.Drawing.Point(6, 173)
        GroupBox20.Name = "GroupBox20"
        GroupBox20.Size = New System.Drawing.Size(216, 310)
        GroupBox20.TabIndex = 17
        GroupBox20.TabStop = False
        ComboBox17.FormattingEnabled = True
        ComboBox17.Location = New System.Drawing.Point(8, 214)
        ComboBox17.Name = "ComboBox17"
        ComboBox17.Size = New System.Drawing.Size(200, 21)
        ComboBox17.TabIndex = 62
        Label190.AutoSize = True
        Label190.Location = New System.Drawing.Point(144, 185)
        Label190.Name = "Label190"
        Label190.Size = New System.Drawing.Size(0, 13)
        Label190.TabIndex = 61
        Button71.FlatStyle = System.Windows.Forms.FlatStyle.System
        Button71.Location = New System.Drawing.Point(111, 237)
        Button71.Name = "Button71"
        Button71.Size = New System.Drawing.Size(99, 32)
        Button71.TabIndex = 60
        Button71.Text = "Copy Selected Patch Plate"
        Label189.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label189.Location = New System.Drawing.Point(190, 184)
        Label189.Name = "Label189"
        Label189.Size = New System.Drawing.Size(22, 24)
        Label189.TabIndex = 59
        Label189.Text = "mm"
        Label189.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Label123.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label123.Location = New System.Drawing.Point(184, 99)
        Label123.Name = "Label123"
        Label123.Size = New System.Drawing.Size(25, 24)
        Label123.TabIndex = 2
        Label123.Text = "mm"
        Label123.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        RadioButton34.AutoSize = True
        RadioButton34.Checked = True
        RadioButton34.ForeColor = System.Drawing.Color.Blue
        RadioButton34.Location = New System.Drawing.Point(84, 67)
        RadioButton34.Name = "RadioButton34"
        RadioButton34.Size = New System.Drawing.Size(65, 17)
        RadioButton34.TabIndex = 54
        RadioButton34.TabStop = True
        RadioButton34.Text = "Top-Left"
        RadioButton34.UseVisualStyleBackColor = True
        CheckBox10.AutoSize = True
        CheckBox10.Checked = True
        CheckBox10.CheckState = System.Windows.Forms.CheckState.Checked
        CheckBox10.Location = New System.Drawing.Point(8, 39)
        CheckBox10.Name = "CheckBox10"
        CheckBox10.Size = New System.Drawing.Size(95, 17)
        CheckBox10.TabIndex = 57
        CheckBox10.Text = "Show Patches"
        CheckBox10.UseVisualStyleBackColor = True
        Label180.Location = New System.Drawing.Point(5, 62)
        Label180.Name = "Label180"
        Label180.Size = New System.Drawing.Size(85, 34)
        Label180.TabIndex = 56
        Label180.Text = "Measurement reference"
        RadioButton35.AutoSize = True
        RadioButton35.ForeColor = System.Drawing.Color.Red
        RadioButton35.Location = New System.Drawing.Point(153, 67)
        RadioButton35.Name = "RadioButton35"
        RadioButton35.Size = New System.Drawing.Size(56, 17)
        RadioButton35.TabIndex = 55
        RadioButton35.Text = "Centre"
        RadioButton35.UseVisualStyleBackColor = True
        Button40.FlatStyle = System.Windows.Forms.FlatStyle.System
        Button40.Location = New System.Drawing.Point(8, 237)
        Button40.Name = "Button40"
        Button40.Size = New System.Drawing.Size(103, 32)
        Button40.TabIndex = 9
        Button40.Text = "Add Patch Plate"
        Label147.Enabled = False
        Label147.Location = New System.Drawing.Point(7, 168)
        Label147.Name = "Label147"
        Label147.Size = New System.Drawing.Size(176, 16)
        Label147.TabIndex = 3
        Label147.Text = "Patch corner radius"
        TrackBar21.Enabled = False
        TrackBar21.LargeChange = 50
        TrackBar21.Location = New System.Drawing.Point(8, 182)
        TrackBar21.Maximum = 10000
        TrackBar21.Minimum = 1
        TrackBar21.Name = "TrackBar21"
        TrackBar21.Size = New System.Drawing.Size(132, 45)
        TrackBar21.TabIndex = 3
        TrackBar21.TickFrequency = 1000
        TrackBar21.Value = 1
        Panel45.Controls.Add(GroupBox21)
        Panel45.Location = New System.Drawing.Point(47, 152)
        Panel45.Name = "Panel45"
        Panel45.Size = New System.Drawing.Size(160, 10)
        Panel45.TabIndex = 49
        Panel45.Visible = False
        GroupBox21.Controls.Add(RadioButton24)
        GroupBox21.Controls.Add(RadioButton25)
        GroupBox21.FlatStyle = System.Windows.Forms.FlatStyle.System
        GroupBox21.Location = New System.Drawing.Point(5, 7)
        GroupBox21.Name = "GroupBox21"
        GroupBox21.Size = New System.Drawing.Size(129, 69)
        GroupBox21.TabIndex = 3
        GroupBox21.TabStop = False
        GroupBox21.Text = "List dimensions"
        RadioButton24.Checked = True
        RadioButton24.FlatStyle = System.Windows.Forms.FlatStyle.System
        RadioButton24.Location = New System.Drawing.Point(24, 16)
        RadioButton24.Name = "RadioButton24"
        RadioButton24.Size = New System.Drawing.Size(104, 24)
        RadioButton24.TabIndex = 1
        RadioButton24.TabStop = True
        RadioButton24.Text = "Millimeters"
        RadioButton25.FlatStyle = System.Windows.Forms.FlatStyle.System
        RadioButton25.Location = New System.Drawing.Point(24, 40)
        RadioButton25.Name = "RadioButton25"
        RadioButton25.Size = New System.Drawing.Size(104, 24)
        RadioButton25.TabIndex = 2
        RadioButton25.Text = "Inches"
        Button44.FlatStyle = System.Windows.Forms.FlatStyle.System
        Button44.Location = New System.Drawing.Point(7, 273)
        Button44.Name = "Button44"
        Button44.Size = New System.Drawing.Size(203, 32)
        Button44.TabIndex = 0
        Button44.Text = "Print Preview Patch List"
        Label141.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label141.Location = New System.Drawing.Point(7, 17)
        Label141.Name = "Label141"
        Label141.Size = New System.Drawing.Size(205, 16)
        Label141.TabIndex = 52
        RadioButton27.FlatStyle = System.Windows.Forms.FlatStyle.System
        RadioButton27.Location = New System.Drawing.Point(190, 110)
        RadioButton27.Name = "RadioButton27"
        RadioButton27.Size = New System.Drawing.Size(96, 16)
        RadioButton27.TabIndex = 51
        RadioButton27.Text = "Restrict Width"
        RadioButton27.Visible = False
        RadioButton26.FlatStyle = System.Windows.Forms.FlatStyle.System
        RadioButton26.Location = New System.Drawing.Point(190, 13)
        RadioButton26.Name = "RadioButton26"
        RadioButton26.Size = New System.Drawing.Size(112, 16)
        RadioButton26.TabIndex = 50
        RadioButton26.Text = "Restrict Height"
        RadioButton26.Visible = False
        Label129.Location = New System.Drawing.Point(8, 184)
        Label129.Name = "Label129"
        Label129.Size = New System.Drawing.Size(216, 16)
        Label129.TabIndex = 11
        Label129.Text = "Label129"
        Label129.Visible = False
        Label128.Location = New System.Drawing.Point(8, 149)
        Label128.Name = "Label128"
        Label128.Size = New System.Drawing.Size(160, 16)
        Label128.TabIndex = 10
        Label128.Text = "Label128"
        Label128.Visible = False
        TextBox22.Location = New System.Drawing.Point(105, 98)
        TextBox22.Name = "TextBox22"
        TextBox22.Size = New System.Drawing.Size(64, 20)
        TextBox22.TabIndex = 0
        TextBox22.Text = "1000"
        Label122.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label122.Location = New System.Drawing.Point(9, 99)
        Label122.Name = "Label122"
        Label122.Size = New System.Drawing.Size(96, 24)
        Label122.TabIndex = 1
        Label122.Text = "Manway Diameter"
        Label122.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Button43.FlatStyle = System.Windows.Forms.FlatStyle.System
        Button43.Location = New System.Drawing.Point(147, 226)
        Button43.Name = "Button43"
        Button43.Size = New System.Drawing.Size(87, 23)
        Button43.TabIndex = 48
        Button43.Text = "Show Patch List"
        Button43.Visible = False
        Panel52.Controls.Add(TextBox26)
        Panel52.Controls.Add(TextBox29)
        Panel52.Controls.Add(Label125)
        Panel52.Controls.Add(Label124)
        Panel52.Controls.Add(Label127)
        Panel52.Controls.Add(Label126)
        Panel52.Enabled = False
        Panel52.Location = New System.Drawing.Point(5, 115)
        Panel52.Name = "Panel52"
        Panel52.Size = New System.Drawing.Size(201, 61)
        Panel52.TabIndex = 53
        TextBox26.Location = New System.Drawing.Point(100, 7)
        TextBox26.Name = "TextBox26"
        TextBox26.Size = New System.Drawing.Size(64, 20)
        TextBox26.TabIndex = 3
        TextBox29.Location = New System.Drawing.Point(100, 31)
        TextBox29.Name = "TextBox29"
        TextBox29.Size = New System.Drawing.Size(64, 20)
        TextBox29.TabIndex = 6
        Label125.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label125.Location = New System.Drawing.Point(4, 7)
        Label125.Name = "Label125"
        Label125.Size = New System.Drawing.Size(100, 16)
        Label125.TabIndex = 4
        Label125.Text = "Width"
        Label125.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Label124.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label124.Location = New System.Drawing.Point(179, 11)
        Label124.Name = "Label124"
        Label124.Size = New System.Drawing.Size(24, 24)
        Label124.TabIndex = 5
        Label124.Text = "mm"
        Label124.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Label127.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label127.Location = New System.Drawing.Point(4, 31)
        Label127.Name = "Label127"
        Label127.Size = New System.Drawing.Size(100, 16)
        Label127.TabIndex = 7
        Label127.Text = "Height"
        Label127.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Label126.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label126.Location = New System.Drawing.Point(177, 37)
        Label126.Name = "Label126"
        Label126.Size = New System.Drawing.Size(29, 24)
        Label126.TabIndex = 8
        Label126.Text = "mm"
        Label126.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        GroupBox7.BackColor = System.Drawing.Color.Lavender
        GroupBox7.Controls.Add(TrackBar17)
        GroupBox7.Controls.Add(TrackBar11)
        GroupBox7.Controls.Add(TrackBar10)
        GroupBox7.Controls.Add(Button24)
        GroupBox7.Controls.Add(TrackBar9)
        GroupBox7.Controls.Add(CheckBox5)
        GroupBox7.Controls.Add(Panel20)
        GroupBox7.Location = New System.Drawing.Point(8, 296)
        GroupBox7.Name = "GroupBox7"
        GroupBox7.Size = New System.Drawing.Size(216, 232)
        GroupBox7.TabIndex = 4
        GroupBox7.TabStop = False
        TrackBar17.Location = New System.Drawing.Point(168, 24)
        TrackBar17.Maximum = 100
        TrackBar17.Minimum = 1
        TrackBar17.Name = "TrackBar17"
        TrackBar17.Orientation = System.Windows.Forms.Orientation.Vertical
        TrackBar17.Size = New System.Drawing.Size(45, 120)
        TrackBar17.TabIndex = 6
        TrackBar17.TickFrequency = 10
        TrackBar17.TickStyle = System.Windows.Forms.TickStyle.Both
        TrackBar17.Value = 1
        TrackBar11.Location = New System.Drawing.Point(120, 184)
        TrackBar11.Maximum = 100
        TrackBar11.Minimum = 1
        TrackBar11.Name = "TrackBar11"
        TrackBar11.Size = New System.Drawing.Size(80, 45)
        TrackBar11.TabIndex = 5
        TrackBar11.TickFrequency = 10
        TrackBar11.Value = 2
        TrackBar10.Location = New System.Drawing.Point(8, 184)
        TrackBar10.Maximum = 100
        TrackBar10.Minimum = 1
        TrackBar10.Name = "TrackBar10"
        TrackBar10.Size = New System.Drawing.Size(80, 45)
        TrackBar10.TabIndex = 4
        TrackBar10.TickFrequency = 10
        TrackBar10.Value = 2
        Button24.FlatStyle = System.Windows.Forms.FlatStyle.System
        Button24.Location = New System.Drawing.Point(80, 144)
        Button24.Name = "Button24"
        Button24.Size = New System.Drawing.Size(75, 23)
        Button24.TabIndex = 3
        Button24.Text = "Reset View"
        TrackBar9.Location = New System.Drawing.Point(120, 16)
        TrackBar9.Maximum = 100
        TrackBar9.Minimum = 1
        TrackBar9.Name = "TrackBar9"
        TrackBar9.Orientation = System.Windows.Forms.Orientation.Vertical
        TrackBar9.Size = New System.Drawing.Size(45, 120)
        TrackBar9.TabIndex = 2
        TrackBar9.TickFrequency = 10
        TrackBar9.TickStyle = System.Windows.Forms.TickStyle.Both
        TrackBar9.Value = 1
        CheckBox5.FlatStyle = System.Windows.Forms.FlatStyle.System
        CheckBox5.Location = New System.Drawing.Point(8, 144)
        CheckBox5.Name = "CheckBox5"
        CheckBox5.Size = New System.Drawing.Size(72, 24)
        CheckBox5.TabIndex = 1
        CheckBox5.Text = "Rotate"
        Panel20.Location = New System.Drawing.Point(8, 16)
        Panel20.Name = "Panel20"
        Panel20.Size = New System.Drawing.Size(104, 96)
        Panel20.TabIndex = 0
        GroupBox6.BackColor = System.Drawing.Color.Lavender
        GroupBox6.Controls.Add(Label154)
        GroupBox6.Controls.Add(TrackBar7)
        GroupBox6.Controls.Add(Label43)
        GroupBox6.Controls.Add(TrackBar8)
        GroupBox6.Controls.Add(Label44)
        GroupBox6.Location = New System.Drawing.Point(8, 261)
        GroupBox6.Name = "GroupBox6"
        GroupBox6.Size = New System.Drawing.Size(216, 160)
        GroupBox6.TabIndex = 8
        GroupBox6.TabStop = False
        Label154.Location = New System.Drawing.Point(8, 24)
        Label154.Name = "Label154"
        Label154.Size = New System.Drawing.Size(176, 16)
        Label154.TabIndex = 8
        Label154.Text = "Import Threshold: "
        TrackBar7.Location = New System.Drawing.Point(16, 112)
        TrackBar7.Maximum = 100
        TrackBar7.Minimum = 20
        TrackBar7.Name = "TrackBar7"
        TrackBar7.Size = New System.Drawing.Size(184, 45)
        TrackBar7.TabIndex = 6
        TrackBar7.TickFrequency = 5
        TrackBar7.Value = 100
        Label43.Location = New System.Drawing.Point(24, 96)
        Label43.Name = "Label43"
        Label43.Size = New System.Drawing.Size(184, 23)
        Label43.TabIndex = 7
        Label43.Text = "Maximum Threshold Value: 100 %"
        TrackBar8.Location = New System.Drawing.Point(16, 56)
        TrackBar8.Maximum = 100
        TrackBar8.Minimum = 20
        TrackBar8.Name = "TrackBar8"
        TrackBar8.Size = New System.Drawing.Size(184, 45)
        TrackBar8.TabIndex = 4
        TrackBar8.TickFrequency = 5
        TrackBar8.Value = 20
        Label44.Location = New System.Drawing.Point(24, 40)
        Label44.Name = "Label44"
        Label44.Size = New System.Drawing.Size(176, 23)
        Label44.TabIndex = 5
        Label44.Text = "Minimum Threshold Value: 20 %"
        GroupBox5.BackColor = System.Drawing.Color.Lavender
        GroupBox5.Controls.Add(Label197)
        GroupBox5.Controls.Add(Button70)
        GroupBox5.Controls.Add(Panel40)
        GroupBox5.Controls.Add(Panel39)
        GroupBox5.Location = New System.Drawing.Point(8, 153)
        GroupBox5.Name = "GroupBox5"
        GroupBox5.Size = New System.Drawing.Size(216, 353)
        GroupBox5.TabIndex = 9
        GroupBox5.TabStop = False
        Label197.AutoSize = True
        Label197.Location = New System.Drawing.Point(19, 267)
        Label197.Name = "Label197"
        Label197.Size = New System.Drawing.Size(0, 13)
        Label197.TabIndex = 58
        Button70.Location = New System.Drawing.Point(7, 317)
        Button70.Name = "Button70"
        Button70.Size = New System.Drawing.Size(201, 36)
        Button70.TabIndex = 19
        Button70.Text = "List Discontinuities"
        Button70.UseVisualStyleBackColor = True
        Panel40.Controls.Add(Label170)
        Panel40.Controls.Add(Label182)
        Panel40.Controls.Add(Label181)
        Panel40.Controls.Add(GroupBox31)
        Panel40.Controls.Add(Label171)
        Panel40.Controls.Add(Label172)
        Panel40.Controls.Add(Label173)
        Panel40.Controls.Add(Label157)
        Panel40.Controls.Add(Label158)
        Panel40.Controls.Add(Label155)
        Panel40.Controls.Add(Label156)
        Panel40.Controls.Add(Label118)
        Panel40.Controls.Add(Label117)
        Panel40.Controls.Add(Label115)
        Panel40.Controls.Add(Label116)
        Panel40.Controls.Add(Label114)
        Panel40.Location = New System.Drawing.Point(7, 8)
        Panel40.Name = "Panel40"
        Panel40.Size = New System.Drawing.Size(200, 248)
        Panel40.TabIndex = 57
        Label170.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label170.ForeColor = System.Drawing.SystemColors.Highlight
        Label170.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Label170.Location = New System.Drawing.Point(65, 160)
        Label170.Name = "Label170"
        Label170.Size = New System.Drawing.Size(127, 27)
        Label170.TabIndex = 71
        Label182.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label182.ForeColor = System.Drawing.SystemColors.Highlight
        Label182.Location = New System.Drawing.Point(92, 80)
        Label182.Name = "Label182"
        Label182.Size = New System.Drawing.Size(88, 16)
        Label182.TabIndex = 73
        Label181.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label181.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Label181.Location = New System.Drawing.Point(8, 81)
        Label181.Name = "Label181"
        Label181.Size = New System.Drawing.Size(48, 16)
        Label181.TabIndex = 72
        Label181.Text = "Type"
        GroupBox31.Controls.Add(Label164)
        GroupBox31.Controls.Add(Label165)
        GroupBox31.Controls.Add(Label166)
        GroupBox31.Controls.Add(Label167)
        GroupBox31.Controls.Add(Label168)
        GroupBox31.Controls.Add(Label169)
        GroupBox31.Location = New System.Drawing.Point(3, 207)
        GroupBox31.Name = "GroupBox31"
        GroupBox31.Size = New System.Drawing.Size(192, 40)
        GroupBox31.TabIndex = 67
        GroupBox31.TabStop = False
        GroupBox31.Text = "Maximum Discontinuity On Plate"
        Label164.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label164.ForeColor = System.Drawing.SystemColors.Highlight
        Label164.Location = New System.Drawing.Point(112, 16)
        Label164.Name = "Label164"
        Label164.Size = New System.Drawing.Size(72, 16)
        Label164.TabIndex = 57
        Label165.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label165.Location = New System.Drawing.Point(96, 32)
        Label165.Name = "Label165"
        Label165.Size = New System.Drawing.Size(88, 16)
        Label165.TabIndex = 61
        Label165.Text = "Label165"
        Label165.Visible = False
        Label166.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label166.Location = New System.Drawing.Point(96, 48)
        Label166.Name = "Label166"
        Label166.Size = New System.Drawing.Size(88, 16)
        Label166.TabIndex = 60
        Label166.Text = "Label166"
        Label166.Visible = False
        Label167.Location = New System.Drawing.Point(8, 48)
        Label167.Name = "Label167"
        Label167.Size = New System.Drawing.Size(96, 16)
        Label167.TabIndex = 59
        Label167.Text = "Y Distance (mm)"
        Label167.Visible = False
        Label168.Location = New System.Drawing.Point(8, 48)
        Label168.Name = "Label168"
        Label168.Size = New System.Drawing.Size(100, 16)
        Label168.TabIndex = 58
        Label168.Text = "X Distance (mm)"
        Label168.Visible = False
        Label169.Location = New System.Drawing.Point(8, 16)
        Label169.Name = "Label169"
        Label169.Size = New System.Drawing.Size(96, 16)
        Label169.TabIndex = 56
        Label169.Text = "Max Discontinuity"
        Label171.AutoEllipsis = True
        Label171.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label171.ForeColor = System.Drawing.SystemColors.Highlight
        Label171.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Label171.Location = New System.Drawing.Point(99, 142)
        Label171.Name = "Label171"
        Label171.Size = New System.Drawing.Size(96, 18)
        Label171.TabIndex = 70
        Label172.Location = New System.Drawing.Point(6, 161)
        Label172.Name = "Label172"
        Label172.Size = New System.Drawing.Size(80, 24)
        Label172.TabIndex = 69
        Label172.Text = "Equipment Serial"
        Label173.Location = New System.Drawing.Point(6, 143)
        Label173.Name = "Label173"
        Label173.Size = New System.Drawing.Size(80, 16)
        Label173.TabIndex = 68
        Label173.Text = "Operator"
        Label157.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label157.ForeColor = System.Drawing.SystemColors.Highlight
        Label157.Location = New System.Drawing.Point(92, 96)
        Label157.Name = "Label157"
        Label157.Size = New System.Drawing.Size(88, 16)
        Label157.TabIndex = 51
        Label158.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label158.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Label158.Location = New System.Drawing.Point(8, 97)
        Label158.Name = "Label158"
        Label158.Size = New System.Drawing.Size(80, 16)
        Label158.TabIndex = 50
        Label158.Text = "% Loss"
        Label155.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label155.ForeColor = System.Drawing.SystemColors.Highlight
        Label155.Location = New System.Drawing.Point(96, 66)
        Label155.Name = "Label155"
        Label155.Size = New System.Drawing.Size(88, 16)
        Label155.TabIndex = 49
        Label156.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label156.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Label156.Location = New System.Drawing.Point(8, 66)
        Label156.Name = "Label156"
        Label156.Size = New System.Drawing.Size(80, 16)
        Label156.TabIndex = 48
        Label156.Text = "Track"
        Label118.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label118.ForeColor = System.Drawing.SystemColors.Highlight
        Label118.Location = New System.Drawing.Point(96, 49)
        Label118.Name = "Label118"
        Label118.Size = New System.Drawing.Size(88, 16)
        Label118.TabIndex = 47
        Label117.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label117.ForeColor = System.Drawing.SystemColors.Highlight
        Label117.Location = New System.Drawing.Point(96, 32)
        Label117.Name = "Label117"
        Label117.Size = New System.Drawing.Size(88, 16)
        Label117.TabIndex = 46
        Label115.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label115.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Label115.Location = New System.Drawing.Point(8, 49)
        Label115.Name = "Label115"
        Label115.Size = New System.Drawing.Size(80, 16)
        Label115.TabIndex = 45
        Label115.Text = "Y Distance (mm)"
        Label116.FlatStyle = System.Windows.Forms.FlatStyle.System
        Label116.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Label116.Location = New System.Drawing.Point(8, 32)
        Label116.Name = "Label116"
        Label116.Size = New System.Drawing.Size(80, 16)
        Label116.TabIndex = 44
        Label116.Text = "X Distance (mm)"
        Label114.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label114.Location = New System.Drawing.Point(8, 8)
        Label114.Name = "Label114"
        Label114.Size = New System.Drawing.Size(176, 24)
        Label114.TabIndex = 0
        Label114.Text = "Annular Number"
        Panel39.Controls.Add(GroupBox25)
        Panel39.Controls.Add(CheckBox17)
        Panel39.Controls.Add(Label162)
        Panel39.Controls.Add(Label161)
        Panel39.Controls.Add(Label160)
        Panel39.Controls.Add(Label159)
        Panel39.Controls.Add(Label149)
        Panel39.Controls.Add(Label148)
        Panel39.Controls.Add(Label41)
        Panel39.Controls.Add(Label31)
        Panel39.Controls.Add(Label30)
        Panel39.Controls.Add(Label29)
        Panel39.Controls.Add(Label39)
        Panel39.Controls.Add(Label36)
    End Sub

#End Region

End Class
