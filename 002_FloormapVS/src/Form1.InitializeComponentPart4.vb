Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Math
Imports System.IO.Ports
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart4()
        Me.Label64.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Button29.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button29.Location = New System.Drawing.Point(8, 138)
        Me.Button29.Name = "Button29"
        Me.Button29.Size = New System.Drawing.Size(121, 32)
        Me.Button29.TabIndex = 29
        Me.Button29.Text = "Apply discontinuity"
        Me.TextBox10.Location = New System.Drawing.Point(130, 15)
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.Size = New System.Drawing.Size(74, 20)
        Me.TextBox10.TabIndex = 25
        Me.Label61.Location = New System.Drawing.Point(88, 15)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(64, 16)
        Me.Label61.TabIndex = 30
        Me.Label61.Text = "Y"
        Me.Label61.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.GroupBox8.BackColor = System.Drawing.Color.Lavender
        Me.GroupBox8.Controls.Add(Me.ComboBox5)
        Me.GroupBox8.Controls.Add(Me.Label56)
        Me.GroupBox8.Controls.Add(Me.Panel63)
        Me.GroupBox8.Location = New System.Drawing.Point(8, 304)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(216, 176)
        Me.GroupBox8.TabIndex = 9
        Me.GroupBox8.TabStop = False
        Me.ComboBox5.Items.AddRange(New Object() {"Top - Left", "Top - Right", "Bottom - Left", "Bottom - Right"})
        Me.ComboBox5.Location = New System.Drawing.Point(72, 144)
        Me.ComboBox5.Name = "ComboBox5"
        Me.ComboBox5.Size = New System.Drawing.Size(136, 21)
        Me.ComboBox5.TabIndex = 18
        Me.Label56.Location = New System.Drawing.Point(8, 144)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(58, 29)
        Me.Label56.TabIndex = 20
        Me.Label56.Text = "Plate Reference"
        Me.Label56.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Panel63.Controls.Add(Me.TextBox6)
        Me.Panel63.Controls.Add(Me.Label54)
        Me.Panel63.Controls.Add(Me.TextBox7)
        Me.Panel63.Controls.Add(Me.Label55)
        Me.Panel63.Controls.Add(Me.Label58)
        Me.Panel63.Controls.Add(Me.Label57)
        Me.Panel63.Controls.Add(Me.ComboBox3)
        Me.Panel63.Controls.Add(Me.ComboBox4)
        Me.Panel63.Location = New System.Drawing.Point(8, 14)
        Me.Panel63.Name = "Panel63"
        Me.Panel63.Size = New System.Drawing.Size(206, 127)
        Me.Panel63.TabIndex = 21
        Me.TextBox6.Location = New System.Drawing.Point(64, 6)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(136, 20)
        Me.TextBox6.TabIndex = 11
        Me.TextBox6.Text = "0"
        Me.Label54.Location = New System.Drawing.Point(0, 38)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(56, 24)
        Me.Label54.TabIndex = 15
        Me.Label54.Text = "Width"
        Me.Label54.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TextBox7.Location = New System.Drawing.Point(64, 38)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(136, 20)
        Me.TextBox7.TabIndex = 12
        Me.TextBox7.Text = "0"
        Me.Label55.Location = New System.Drawing.Point(0, 6)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(64, 24)
        Me.Label55.TabIndex = 13
        Me.Label55.Text = "Length"
        Me.Label55.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label58.Location = New System.Drawing.Point(0, 70)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(48, 24)
        Me.Label58.TabIndex = 17
        Me.Label58.Text = "Scan Method"
        Me.Label58.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label57.Location = New System.Drawing.Point(0, 102)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(64, 24)
        Me.Label57.TabIndex = 19
        Me.Label57.Text = "Plate Orientation"
        Me.Label57.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ComboBox3.Items.AddRange(New Object() {"Parallel", "Raster"})
        Me.ComboBox3.Location = New System.Drawing.Point(64, 70)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.Size = New System.Drawing.Size(136, 21)
        Me.ComboBox3.TabIndex = 14
        Me.ComboBox4.Items.AddRange(New Object() {"Horizontal", "Vertical"})
        Me.ComboBox4.Location = New System.Drawing.Point(64, 102)
        Me.ComboBox4.Name = "ComboBox4"
        Me.ComboBox4.Size = New System.Drawing.Size(136, 21)
        Me.ComboBox4.TabIndex = 16
        Me.GroupBox26.BackColor = System.Drawing.Color.Lavender
        Me.GroupBox26.Controls.Add(Me.Label175)
        Me.GroupBox26.Controls.Add(Me.Button48)
        Me.GroupBox26.Controls.Add(Me.TextBox30)
        Me.GroupBox26.Location = New System.Drawing.Point(8, 328)
        Me.GroupBox26.Name = "GroupBox26"
        Me.GroupBox26.Size = New System.Drawing.Size(216, 176)
        Me.GroupBox26.TabIndex = 10
        Me.GroupBox26.TabStop = False
        Me.GroupBox26.Visible = False
        Me.Label175.AutoSize = True
        Me.Label175.Location = New System.Drawing.Point(7, 16)
        Me.Label175.Name = "Label175"
        Me.Label175.Size = New System.Drawing.Size(178, 13)
        Me.Label175.TabIndex = 2
        Me.Label175.Text = "All comments displayed in plate view"
        Me.Button48.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button48.Location = New System.Drawing.Point(56, 136)
        Me.Button48.Name = "Button48"
        Me.Button48.Size = New System.Drawing.Size(96, 24)
        Me.Button48.TabIndex = 1
        Me.Button48.Text = "Apply comment"
        Me.TextBox30.Location = New System.Drawing.Point(8, 38)
        Me.TextBox30.Multiline = True
        Me.TextBox30.Name = "TextBox30"
        Me.TextBox30.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox30.Size = New System.Drawing.Size(200, 90)
        Me.TextBox30.TabIndex = 0
        Me.GroupBox49.BackColor = System.Drawing.Color.Lavender
        Me.GroupBox49.Controls.Add(Me.Button53)
        Me.GroupBox49.Controls.Add(Me.GroupBox27)
        Me.GroupBox49.Location = New System.Drawing.Point(4, 314)
        Me.GroupBox49.Name = "GroupBox49"
        Me.GroupBox49.Size = New System.Drawing.Size(216, 176)
        Me.GroupBox49.TabIndex = 9
        Me.GroupBox49.TabStop = False
        Me.Button53.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button53.Location = New System.Drawing.Point(6, 140)
        Me.Button53.Name = "Button53"
        Me.Button53.Size = New System.Drawing.Size(204, 32)
        Me.Button53.TabIndex = 7
        Me.Button53.Text = "Delete ALL manual indications"
        Me.GroupBox27.Controls.Add(Me.TextBox31)
        Me.GroupBox27.Controls.Add(Me.TextBox32)
        Me.GroupBox27.Controls.Add(Me.Label188)
        Me.GroupBox27.Controls.Add(Me.Label67)
        Me.GroupBox27.Controls.Add(Me.Label106)
        Me.GroupBox27.Controls.Add(Me.Panel28)
        Me.GroupBox27.Controls.Add(Me.Label142)
        Me.GroupBox27.Controls.Add(Me.Button51)
        Me.GroupBox27.Controls.Add(Me.Button50)
        Me.GroupBox27.Controls.Add(Me.Button52)
        Me.GroupBox27.Controls.Add(Me.Label143)
        Me.GroupBox27.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox27.Location = New System.Drawing.Point(7, 4)
        Me.GroupBox27.Name = "GroupBox27"
        Me.GroupBox27.Size = New System.Drawing.Size(204, 136)
        Me.GroupBox27.TabIndex = 8
        Me.GroupBox27.TabStop = False
        Me.TextBox31.Location = New System.Drawing.Point(23, 30)
        Me.TextBox31.Name = "TextBox31"
        Me.TextBox31.Size = New System.Drawing.Size(52, 20)
        Me.TextBox31.TabIndex = 0
        Me.TextBox31.Text = "0"
        Me.TextBox32.Location = New System.Drawing.Point(120, 29)
        Me.TextBox32.Name = "TextBox32"
        Me.TextBox32.Size = New System.Drawing.Size(53, 20)
        Me.TextBox32.TabIndex = 1
        Me.TextBox32.Text = "0"
        Me.Label188.Location = New System.Drawing.Point(8, 10)
        Me.Label188.Name = "Label188"
        Me.Label188.Size = New System.Drawing.Size(165, 23)
        Me.Label188.TabIndex = 12
        Me.Label188.Text = "X and Y are at defect centre"
        Me.Label188.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label188.Visible = False
        Me.Label67.Location = New System.Drawing.Point(81, 28)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(24, 23)
        Me.Label67.TabIndex = 10
        Me.Label67.Text = "mm"
        Me.Label67.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label106.Location = New System.Drawing.Point(176, 27)
        Me.Label106.Name = "Label106"
        Me.Label106.Size = New System.Drawing.Size(24, 24)
        Me.Label106.TabIndex = 11
        Me.Label106.Text = "mm"
        Me.Label106.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Panel28.Controls.Add(Me.Panel25)
        Me.Panel28.Controls.Add(Me.Button60)
        Me.Panel28.Controls.Add(Me.Button54)
        Me.Panel28.Location = New System.Drawing.Point(5, 56)
        Me.Panel28.Name = "Panel28"
        Me.Panel28.Size = New System.Drawing.Size(192, 75)
        Me.Panel28.TabIndex = 9
        Me.Panel25.BackColor = System.Drawing.Color.Lavender
        Me.Panel25.Controls.Add(Me.TextBox34)
        Me.Panel25.Controls.Add(Me.TextBox35)
        Me.Panel25.Controls.Add(Me.Button57)
        Me.Panel25.Controls.Add(Me.Button56)
        Me.Panel25.Controls.Add(Me.Label176)
        Me.Panel25.Controls.Add(Me.Label177)
        Me.Panel25.Location = New System.Drawing.Point(5, 1)
        Me.Panel25.Name = "Panel25"
        Me.Panel25.Size = New System.Drawing.Size(184, 74)
        Me.Panel25.TabIndex = 7
        Me.Panel25.Visible = False
        Me.TextBox34.Location = New System.Drawing.Point(14, 19)
        Me.TextBox34.Name = "TextBox34"
        Me.TextBox34.Size = New System.Drawing.Size(51, 20)
        Me.TextBox34.TabIndex = 10
        Me.TextBox34.Text = "50"
        Me.TextBox35.Location = New System.Drawing.Point(110, 20)
        Me.TextBox35.Name = "TextBox35"
        Me.TextBox35.Size = New System.Drawing.Size(53, 20)
        Me.TextBox35.TabIndex = 11
        Me.TextBox35.Text = "50"
        Me.Button57.BackColor = System.Drawing.Color.Lavender
        Me.Button57.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button57.Location = New System.Drawing.Point(104, 40)
        Me.Button57.Name = "Button57"
        Me.Button57.Size = New System.Drawing.Size(80, 32)
        Me.Button57.TabIndex = 1
        Me.Button57.Text = "Cancel"
        Me.Button57.UseVisualStyleBackColor = False
        Me.Button56.BackColor = System.Drawing.Color.Lavender
        Me.Button56.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button56.Location = New System.Drawing.Point(0, 40)
        Me.Button56.Name = "Button56"
        Me.Button56.Size = New System.Drawing.Size(88, 32)
        Me.Button56.TabIndex = 0
        Me.Button56.Text = "Add"
        Me.Button56.UseVisualStyleBackColor = False
        Me.Label176.Location = New System.Drawing.Point(8, 1)
        Me.Label176.Name = "Label176"
        Me.Label176.Size = New System.Drawing.Size(67, 24)
        Me.Label176.TabIndex = 10
        Me.Label176.Text = "Width (mm)"
        Me.Label177.Location = New System.Drawing.Point(104, 2)
        Me.Label177.Name = "Label177"
        Me.Label177.Size = New System.Drawing.Size(67, 24)
        Me.Label177.TabIndex = 11
        Me.Label177.Text = "Height (mm)"
        Me.Button60.BackColor = System.Drawing.Color.Lavender
        Me.Button60.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button60.Location = New System.Drawing.Point(10, 3)
        Me.Button60.Name = "Button60"
        Me.Button60.Size = New System.Drawing.Size(80, 66)
        Me.Button60.TabIndex = 8
        Me.Button60.Text = "Begin Corrosion Area"
        Me.Button60.UseVisualStyleBackColor = False
        Me.Button54.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button54.Location = New System.Drawing.Point(105, 3)
        Me.Button54.Name = "Button54"
        Me.Button54.Size = New System.Drawing.Size(72, 66)
        Me.Button54.TabIndex = 9
        Me.Button54.Text = "Add Single discontinuity"
        Me.Label142.Location = New System.Drawing.Point(8, 29)
        Me.Label142.Name = "Label142"
        Me.Label142.Size = New System.Drawing.Size(24, 23)
        Me.Label142.TabIndex = 3
        Me.Label142.Text = "X"
        Me.Label142.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button51.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button51.Location = New System.Drawing.Point(96, 56)
        Me.Button51.Name = "Button51"
        Me.Button51.Size = New System.Drawing.Size(88, 32)
        Me.Button51.TabIndex = 5
        Me.Button51.Text = "Delete Last Position"
        Me.Button50.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button50.Location = New System.Drawing.Point(8, 56)
        Me.Button50.Name = "Button50"
        Me.Button50.Size = New System.Drawing.Size(88, 32)
        Me.Button50.TabIndex = 2
        Me.Button50.Text = "Add Position"
        Me.Button52.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button52.Location = New System.Drawing.Point(16, 104)
        Me.Button52.Name = "Button52"
        Me.Button52.Size = New System.Drawing.Size(168, 24)
        Me.Button52.TabIndex = 6
        Me.Button52.Text = "Close Area"
        Me.Label143.Location = New System.Drawing.Point(107, 27)
        Me.Label143.Name = "Label143"
        Me.Label143.Size = New System.Drawing.Size(24, 24)
        Me.Label143.TabIndex = 4
        Me.Label143.Text = "Y"
        Me.Label143.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.GroupBox30.BackColor = System.Drawing.Color.Lavender
        Me.GroupBox30.Controls.Add(Me.CheckBox16)
        Me.GroupBox30.Controls.Add(Me.Button63)
        Me.GroupBox30.Location = New System.Drawing.Point(4, 454)
        Me.GroupBox30.Name = "GroupBox30"
        Me.GroupBox30.Size = New System.Drawing.Size(216, 72)
        Me.GroupBox30.TabIndex = 50
        Me.GroupBox30.TabStop = False
        Me.CheckBox16.Checked = True
        Me.CheckBox16.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox16.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox16.Location = New System.Drawing.Point(16, 16)
        Me.CheckBox16.Name = "CheckBox16"
        Me.CheckBox16.Size = New System.Drawing.Size(168, 16)
        Me.CheckBox16.TabIndex = 1
        Me.CheckBox16.Text = "Show Image Markers"
        Me.Button63.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button63.Location = New System.Drawing.Point(16, 40)
        Me.Button63.Name = "Button63"
        Me.Button63.Size = New System.Drawing.Size(192, 24)
        Me.Button63.TabIndex = 0
        Me.Button63.Text = "Set Image Marker"
        Me.Label111.BackColor = System.Drawing.Color.AntiqueWhite
        Me.Label111.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label111.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label111.Location = New System.Drawing.Point(328, 400)
        Me.Label111.Name = "Label111"
        Me.Label111.Size = New System.Drawing.Size(100, 23)
        Me.Label111.TabIndex = 6
        Me.Label111.Visible = False
        Me.PictureBox10.BackColor = System.Drawing.Color.White
        Me.PictureBox10.Location = New System.Drawing.Point(232, 0)
        Me.PictureBox10.Name = "PictureBox10"
        Me.PictureBox10.Size = New System.Drawing.Size(472, 392)
        Me.PictureBox10.TabIndex = 5
        Me.PictureBox10.TabStop = False
        Me.Tank_Comparison.BackColor = System.Drawing.Color.MediumPurple
        Me.Tank_Comparison.Controls.Add(Me.PictureBox14)
        Me.Tank_Comparison.Controls.Add(Me.Panel4)
        Me.Tank_Comparison.Location = New System.Drawing.Point(4, 25)
        Me.Tank_Comparison.Name = "Tank_Comparison"
        Me.Tank_Comparison.Size = New System.Drawing.Size(752, 526)
        Me.Tank_Comparison.TabIndex = 4
        Me.Tank_Comparison.Text = "Tank Comparison"
        Me.Tank_Comparison.ToolTipText = "Compare discontinuity's on a tank by tank basis"
        Me.PictureBox14.BackColor = System.Drawing.Color.White
        Me.PictureBox14.Location = New System.Drawing.Point(232, 0)
        Me.PictureBox14.Name = "PictureBox14"
        Me.PictureBox14.Size = New System.Drawing.Size(360, 256)
        Me.PictureBox14.TabIndex = 5
        Me.PictureBox14.TabStop = False
        Me.Panel4.BackColor = System.Drawing.Color.MediumPurple
        Me.Panel4.Controls.Add(Me.Panel7)
        Me.Panel4.Controls.Add(Me.Button11)
        Me.Panel4.Controls.Add(Me.Button12)
        Me.Panel4.Controls.Add(Me.Button13)
        Me.Panel4.Controls.Add(Me.Label4)
        Me.Panel4.Controls.Add(Me.GroupBox11)
        Me.Panel4.Controls.Add(Me.GroupBox12)
        Me.Panel4.Controls.Add(Me.GroupBox13)
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(232, 520)
        Me.Panel4.TabIndex = 4
        Me.Panel7.Controls.Add(Me.Button20)
        Me.Panel7.Location = New System.Drawing.Point(0, 0)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(232, 80)
        Me.Panel7.TabIndex = 6
        Me.Button20.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button20.Location = New System.Drawing.Point(16, 16)
        Me.Button20.Name = "Button20"
        Me.Button20.Size = New System.Drawing.Size(200, 48)
        Me.Button20.TabIndex = 0
        Me.Button20.Text = "Load Comparison Tank"
        Me.Button11.BackColor = System.Drawing.Color.RoyalBlue
        Me.Button11.Enabled = False
        Me.Button11.ForeColor = System.Drawing.Color.White
        Me.Button11.Location = New System.Drawing.Point(0, 80)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(232, 23)
        Me.Button11.TabIndex = 10
        Me.Button11.Text = "Comparison Control"
        Me.Button11.UseVisualStyleBackColor = False
        Me.Button12.BackColor = System.Drawing.Color.RoyalBlue
        Me.Button12.Enabled = False
        Me.Button12.ForeColor = System.Drawing.Color.White
        Me.Button12.Location = New System.Drawing.Point(0, 112)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(232, 24)
        Me.Button12.TabIndex = 7
        Me.Button12.Text = "Discontinuity Threshold"
        Me.Button12.UseVisualStyleBackColor = False
        Me.Button13.BackColor = System.Drawing.Color.RoyalBlue
        Me.Button13.Enabled = False
        Me.Button13.ForeColor = System.Drawing.Color.White
        Me.Button13.Location = New System.Drawing.Point(0, 144)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(232, 24)
        Me.Button13.TabIndex = 5
        Me.Button13.Text = "Tank Thumbnails"
        Me.Button13.UseVisualStyleBackColor = False
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label4.Location = New System.Drawing.Point(0, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(232, 80)
        Me.Label4.TabIndex = 2
        Me.GroupBox11.BackColor = System.Drawing.Color.Lavender
        Me.GroupBox11.Controls.Add(Me.Label70)
        Me.GroupBox11.Controls.Add(Me.Label23)
        Me.GroupBox11.Controls.Add(Me.TrackBar4)
        Me.GroupBox11.Controls.Add(Me.Panel54)
        Me.GroupBox11.Controls.Add(Me.Button22)
        Me.GroupBox11.Controls.Add(Me.Label21)
        Me.GroupBox11.Location = New System.Drawing.Point(8, 280)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(216, 176)
        Me.GroupBox11.TabIndex = 9
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Visible = False
        Me.Label70.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label70.Location = New System.Drawing.Point(120, 136)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(88, 32)
        Me.Label70.TabIndex = 17
        Me.Label70.Text = "Secondary Tank (Full opacity)"
        Me.Label23.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label23.Location = New System.Drawing.Point(8, 136)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(72, 32)
        Me.Label23.TabIndex = 16
        Me.Label23.Text = "Primary Tank (Full opacity)"
        Me.TrackBar4.LargeChange = 10
        Me.TrackBar4.Location = New System.Drawing.Point(6, 99)
        Me.TrackBar4.Maximum = 100
        Me.TrackBar4.Name = "TrackBar4"
        Me.TrackBar4.Size = New System.Drawing.Size(192, 45)
        Me.TrackBar4.SmallChange = 10
        Me.TrackBar4.TabIndex = 12
        Me.TrackBar4.TickFrequency = 10
        Me.TrackBar4.TickStyle = System.Windows.Forms.TickStyle.Both
        Me.Panel54.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel54.Controls.Add(Me.RadioButton37)
        Me.Panel54.Controls.Add(Me.RadioButton17)
        Me.Panel54.Controls.Add(Me.RadioButton18)
        Me.Panel54.Location = New System.Drawing.Point(8, 11)
        Me.Panel54.Name = "Panel54"
        Me.Panel54.Size = New System.Drawing.Size(202, 64)
        Me.Panel54.TabIndex = 14
        Me.RadioButton37.AutoSize = True
        Me.RadioButton37.Location = New System.Drawing.Point(0, 44)
        Me.RadioButton37.Name = "RadioButton37"
        Me.RadioButton37.Size = New System.Drawing.Size(145, 17)
        Me.RadioButton37.TabIndex = 2
        Me.RadioButton37.TabStop = True
        Me.RadioButton37.Text = "Enhanced Discontinuities"
        Me.RadioButton37.UseVisualStyleBackColor = True
        Me.RadioButton17.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RadioButton17.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton17.Location = New System.Drawing.Point(0, 24)
        Me.RadioButton17.Name = "RadioButton17"
        Me.RadioButton17.Size = New System.Drawing.Size(202, 21)
        Me.RadioButton17.TabIndex = 1
        Me.RadioButton17.Text = " Max Discontinuity Per Track"
        Me.RadioButton18.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RadioButton18.Checked = True
        Me.RadioButton18.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton18.Location = New System.Drawing.Point(0, 3)
        Me.RadioButton18.Name = "RadioButton18"
        Me.RadioButton18.Size = New System.Drawing.Size(202, 25)
        Me.RadioButton18.TabIndex = 0
        Me.RadioButton18.TabStop = True
        Me.RadioButton18.Text = " Discontinuities"
        Me.Button22.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button22.Location = New System.Drawing.Point(200, 104)
        Me.Button22.Name = "Button22"
        Me.Button22.Size = New System.Drawing.Size(16, 40)
        Me.Button22.TabIndex = 13
        Me.Button22.Text = "Identify Differences"
        Me.Button22.Visible = False
        Me.Label21.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label21.Location = New System.Drawing.Point(9, 80)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(191, 23)
        Me.Label21.TabIndex = 15
        Me.Label21.Text = "Opacity Control"
        Me.GroupBox12.BackColor = System.Drawing.Color.Lavender
        Me.GroupBox12.Controls.Add(Me.Label81)
        Me.GroupBox12.Controls.Add(Me.Label80)
        Me.GroupBox12.Controls.Add(Me.TrackBar5)
        Me.GroupBox12.Controls.Add(Me.TrackBar15)
        Me.GroupBox12.Location = New System.Drawing.Point(8, 148)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(216, GB12Height)
        Me.GroupBox12.TabIndex = 8
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Visible = False
        Me.Label81.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label81.Location = New System.Drawing.Point(12, 86)
        Me.Label81.Name = "Label81"
        Me.Label81.Size = New System.Drawing.Size(188, 16)
        Me.Label81.TabIndex = 18
        Me.Label81.Text = "Maximum discontinuity Threshold: 100 %"
        Me.Label81.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label80.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label80.Location = New System.Drawing.Point(12, 22)
        Me.Label80.Name = "Label80"
        Me.Label80.Size = New System.Drawing.Size(188, 16)
        Me.Label80.TabIndex = 17
        Me.Label80.Text = "Minimum discontinuity Threshold: 20 %"
        Me.Label80.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TrackBar5.Location = New System.Drawing.Point(12, 102)
        Me.TrackBar5.Maximum = 100
        Me.TrackBar5.Minimum = 20
        Me.TrackBar5.Name = "TrackBar5"
        Me.TrackBar5.Size = New System.Drawing.Size(192, 45)
        Me.TrackBar5.TabIndex = 16
        Me.TrackBar5.TickFrequency = 10
        Me.TrackBar5.TickStyle = System.Windows.Forms.TickStyle.Both
        Me.TrackBar5.Value = 100
        Me.TrackBar15.AutoSize = False
        Me.TrackBar15.Location = New System.Drawing.Point(12, 38)
        Me.TrackBar15.Maximum = 100
        Me.TrackBar15.Minimum = 20
        Me.TrackBar15.Name = "TrackBar15"
        Me.TrackBar15.Size = New System.Drawing.Size(192, 40)
        Me.TrackBar15.TabIndex = 15
        Me.TrackBar15.TickFrequency = 10
        Me.TrackBar15.TickStyle = System.Windows.Forms.TickStyle.Both
        Me.TrackBar15.Value = 20
        Me.GroupBox13.BackColor = System.Drawing.Color.Lavender
        Me.GroupBox13.Controls.Add(Me.PictureBox12)
        Me.GroupBox13.Controls.Add(Me.Label68)
        Me.GroupBox13.Controls.Add(Me.Label69)
        Me.GroupBox13.Controls.Add(Me.PictureBox13)
        Me.GroupBox13.Location = New System.Drawing.Point(8, 152)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Size = New System.Drawing.Size(216, 432)
        Me.GroupBox13.TabIndex = 4
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Visible = False
        Me.PictureBox12.BackColor = System.Drawing.Color.White
        Me.PictureBox12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox12.Location = New System.Drawing.Point(16, 56)
        Me.PictureBox12.Name = "PictureBox12"
        Me.PictureBox12.Size = New System.Drawing.Size(184, 152)
        Me.PictureBox12.TabIndex = 10
        Me.PictureBox12.TabStop = False
        Me.Label68.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label68.Location = New System.Drawing.Point(24, 16)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(176, 48)
        Me.Label68.TabIndex = 12
        Me.Label68.Text = "Primary Tank"
        Me.Label68.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label69.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label69.Location = New System.Drawing.Point(16, 224)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(184, 40)
        Me.Label69.TabIndex = 13
        Me.Label69.Text = "Comparison Tank"
        Me.Label69.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.PictureBox13.BackColor = System.Drawing.Color.White
        Me.PictureBox13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox13.Location = New System.Drawing.Point(16, 264)
        Me.PictureBox13.Name = "PictureBox13"
        Me.PictureBox13.Size = New System.Drawing.Size(184, 152)
        Me.PictureBox13.TabIndex = 11
        Me.PictureBox13.TabStop = False
        Me.Plate_Comparison.BackColor = System.Drawing.Color.MediumPurple
        Me.Plate_Comparison.Controls.Add(Me.Panel5)
        Me.Plate_Comparison.Controls.Add(Me.VScrollBar3)
        Me.Plate_Comparison.Controls.Add(Me.HScrollBar3)
        Me.Plate_Comparison.Controls.Add(Me.PictureBox15)
        Me.Plate_Comparison.Controls.Add(Me.PictureBox16)
        Me.Plate_Comparison.Location = New System.Drawing.Point(4, 25)
        Me.Plate_Comparison.Name = "Plate_Comparison"
        Me.Plate_Comparison.Size = New System.Drawing.Size(752, 526)
        Me.Plate_Comparison.TabIndex = 5
        Me.Plate_Comparison.Text = "Plate Comparison"
        Me.Plate_Comparison.ToolTipText = "Compare discontinuity on a plate by plate basis"
        Me.Panel5.BackColor = System.Drawing.Color.MediumPurple
        Me.Panel5.Controls.Add(Me.Button14)
        Me.Panel5.Controls.Add(Me.Button15)
        Me.Panel5.Controls.Add(Me.Button16)
        Me.Panel5.Controls.Add(Me.PictureBox5)
        Me.Panel5.Controls.Add(Me.Label5)
        Me.Panel5.Controls.Add(Me.GroupBox14)
        Me.Panel5.Controls.Add(Me.GroupBox15)
        Me.Panel5.Controls.Add(Me.GroupBox16)
        Me.Panel5.Location = New System.Drawing.Point(0, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(232, 496)
        Me.Panel5.TabIndex = 4
        Me.Button14.BackColor = System.Drawing.Color.RoyalBlue
        Me.Button14.Enabled = False
        Me.Button14.ForeColor = System.Drawing.Color.White
        Me.Button14.Location = New System.Drawing.Point(0, 88)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(232, 23)
        Me.Button14.TabIndex = 10
        Me.Button14.Text = "Plate Zoom"
        Me.Button14.UseVisualStyleBackColor = False
        Me.Button15.BackColor = System.Drawing.Color.RoyalBlue
        Me.Button15.Enabled = False
        Me.Button15.ForeColor = System.Drawing.Color.White
        Me.Button15.Location = New System.Drawing.Point(0, 120)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(232, 24)
        Me.Button15.TabIndex = 7
        Me.Button15.Text = "Primary Plate"
        Me.Button15.UseVisualStyleBackColor = False
        Me.Button16.BackColor = System.Drawing.Color.RoyalBlue
        Me.Button16.Enabled = False
        Me.Button16.ForeColor = System.Drawing.Color.White
        Me.Button16.Location = New System.Drawing.Point(0, 152)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(232, 24)
        Me.Button16.TabIndex = 5
        Me.Button16.Text = "Compare Plate"
        Me.Button16.UseVisualStyleBackColor = False
        Me.PictureBox5.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(232, 80)
        Me.PictureBox5.TabIndex = 11
        Me.PictureBox5.TabStop = False
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label5.Location = New System.Drawing.Point(0, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(232, 80)
        Me.Label5.TabIndex = 2
        Me.GroupBox14.BackColor = System.Drawing.Color.Lavender
        Me.GroupBox14.Controls.Add(Me.Label71)
        Me.GroupBox14.Controls.Add(Me.TrackBar16)
        Me.GroupBox14.Location = New System.Drawing.Point(8, 120)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Size = New System.Drawing.Size(216, GB14Height)
        Me.GroupBox14.TabIndex = 9
        Me.GroupBox14.TabStop = False
        Me.GroupBox14.Visible = False
        Me.Label71.Location = New System.Drawing.Point(56, 16)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(88, 23)
        Me.Label71.TabIndex = 18
        Me.Label71.Text = "Zoom scrollbar"
        Me.Label71.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.TrackBar16.LargeChange = 10
        Me.TrackBar16.Location = New System.Drawing.Point(8, 32)
        Me.TrackBar16.Maximum = 67
        Me.TrackBar16.Minimum = 5
        Me.TrackBar16.Name = "TrackBar16"
        Me.TrackBar16.Size = New System.Drawing.Size(200, 45)
        Me.TrackBar16.TabIndex = 10
        Me.TrackBar16.TickFrequency = 10
        Me.TrackBar16.TickStyle = System.Windows.Forms.TickStyle.Both
        Me.TrackBar16.Value = 5
        Me.GroupBox15.BackColor = System.Drawing.Color.Lavender
        Me.GroupBox15.Controls.Add(Me.Label146)
        Me.GroupBox15.Controls.Add(Me.Label89)
        Me.GroupBox15.Controls.Add(Me.Label90)
        Me.GroupBox15.Controls.Add(Me.Label91)
        Me.GroupBox15.Controls.Add(Me.Label92)
        Me.GroupBox15.Controls.Add(Me.Label93)
        Me.GroupBox15.Controls.Add(Me.Label72)
        Me.GroupBox15.Controls.Add(Me.Label76)
        Me.GroupBox15.Controls.Add(Me.Label73)
        Me.GroupBox15.Controls.Add(Me.Label75)
        Me.GroupBox15.Controls.Add(Me.Label74)
        Me.GroupBox15.Location = New System.Drawing.Point(4, 419)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Size = New System.Drawing.Size(216, 202)
        Me.GroupBox15.TabIndex = 8
        Me.GroupBox15.TabStop = False
        Me.GroupBox15.Visible = False
        Me.Label146.BackColor = System.Drawing.Color.Lavender
        Me.Label146.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label146.Location = New System.Drawing.Point(8, 16)
        Me.Label146.Name = "Label146"
        Me.Label146.Size = New System.Drawing.Size(200, 48)
        Me.Label146.TabIndex = 16
        Me.Label89.AutoSize = True
        Me.Label89.Location = New System.Drawing.Point(8, 128)
        Me.Label89.Name = "Label89"
        Me.Label89.Size = New System.Drawing.Size(49, 13)
        Me.Label89.TabIndex = 19
        Me.Label89.Text = "Channel:"
        Me.Label90.AutoSize = True
        Me.Label90.Location = New System.Drawing.Point(8, 112)
        Me.Label90.Name = "Label90"
        Me.Label90.Size = New System.Drawing.Size(32, 13)
        Me.Label90.TabIndex = 18
        Me.Label90.Text = "Loss:"
        Me.Label91.AutoSize = True
        Me.Label91.Location = New System.Drawing.Point(8, 96)
        Me.Label91.Name = "Label91"
        Me.Label91.Size = New System.Drawing.Size(38, 13)
        Me.Label91.TabIndex = 17
        Me.Label91.Text = "Track:"
        Me.Label92.AutoSize = True
        Me.Label92.Location = New System.Drawing.Point(8, 80)
        Me.Label92.Name = "Label92"
        Me.Label92.Size = New System.Drawing.Size(17, 13)
        Me.Label92.TabIndex = 16
        Me.Label92.Text = "Y:"
        Me.Label93.AutoSize = True
        Me.Label93.Location = New System.Drawing.Point(8, 64)
        Me.Label93.Name = "Label93"
        Me.Label93.Size = New System.Drawing.Size(17, 13)
        Me.Label93.TabIndex = 15
        Me.Label93.Text = "X:"
        Me.Label72.AutoSize = True
        Me.Label72.Location = New System.Drawing.Point(64, 64)
        Me.Label72.Name = "Label72"
        Me.Label72.Size = New System.Drawing.Size(0, 13)
        Me.Label72.TabIndex = 0
        Me.Label76.AutoSize = True
        Me.Label76.Location = New System.Drawing.Point(64, 128)
        Me.Label76.Name = "Label76"
        Me.Label76.Size = New System.Drawing.Size(0, 13)
        Me.Label76.TabIndex = 4
        Me.Label73.AutoSize = True
        Me.Label73.Location = New System.Drawing.Point(64, 80)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(0, 13)
        Me.Label73.TabIndex = 1
        Me.Label75.AutoSize = True
        Me.Label75.Location = New System.Drawing.Point(64, 112)
        Me.Label75.Name = "Label75"
        Me.Label75.Size = New System.Drawing.Size(0, 13)
        Me.Label75.TabIndex = 3
        Me.Label74.AutoSize = True
        Me.Label74.Location = New System.Drawing.Point(64, 96)
        Me.Label74.Name = "Label74"
        Me.Label74.Size = New System.Drawing.Size(0, 13)
        Me.Label74.TabIndex = 2
        Me.GroupBox16.BackColor = System.Drawing.Color.Lavender
        Me.GroupBox16.Controls.Add(Me.Label196)
        Me.GroupBox16.Controls.Add(Me.Label195)
        Me.GroupBox16.Controls.Add(Me.Label194)
        Me.GroupBox16.Controls.Add(Me.Label192)
        Me.GroupBox16.Controls.Add(Me.Label193)
        Me.GroupBox16.Controls.Add(Me.Button73)
        Me.GroupBox16.Controls.Add(Me.Label145)
        Me.GroupBox16.Controls.Add(Me.Label88)
        Me.GroupBox16.Controls.Add(Me.Label87)
        Me.GroupBox16.Controls.Add(Me.Label86)
        Me.GroupBox16.Controls.Add(Me.Label85)
        Me.GroupBox16.Controls.Add(Me.Label84)
        Me.GroupBox16.Controls.Add(Me.Label77)
        Me.GroupBox16.Controls.Add(Me.Label78)
        Me.GroupBox16.Controls.Add(Me.Label79)
        Me.GroupBox16.Controls.Add(Me.Label82)
        Me.GroupBox16.Controls.Add(Me.Label83)
        Me.GroupBox16.Controls.Add(Me.TrackBar24)
        Me.GroupBox16.Location = New System.Drawing.Point(8, 224)
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.Size = New System.Drawing.Size(216, GB16Height)
        Me.GroupBox16.TabIndex = 4
        Me.GroupBox16.TabStop = False
        Me.GroupBox16.Visible = False
        Me.Label196.AutoSize = True
        Me.Label196.Location = New System.Drawing.Point(19, 226)
        Me.Label196.Name = "Label196"
        Me.Label196.Size = New System.Drawing.Size(38, 13)
        Me.Label196.TabIndex = 30
        Me.Label196.Text = "50 mm"
        Me.Label195.AutoSize = True
        Me.Label195.Location = New System.Drawing.Point(9, 205)
        Me.Label195.Name = "Label195"
        Me.Label195.Size = New System.Drawing.Size(71, 13)
        Me.Label195.TabIndex = 29
        Me.Label195.Text = "Crosshair size"
        Me.Label194.AutoSize = True
        Me.Label194.Location = New System.Drawing.Point(10, 148)
        Me.Label194.Name = "Label194"
        Me.Label194.Size = New System.Drawing.Size(79, 13)
        Me.Label194.TabIndex = 27
        Me.Label194.Text = "Crosshair offset"
        Me.Label194.Visible = False
        Me.Label192.AutoSize = True
        Me.Label192.Location = New System.Drawing.Point(31, 179)
        Me.Label192.Name = "Label192"
        Me.Label192.Size = New System.Drawing.Size(26, 13)
        Me.Label192.TabIndex = 26
        Me.Label192.Text = "Y: 0"
        Me.Label192.Visible = False
        Me.Label193.AutoSize = True
        Me.Label193.Location = New System.Drawing.Point(31, 163)
        Me.Label193.Name = "Label193"
        Me.Label193.Size = New System.Drawing.Size(26, 13)
        Me.Label193.TabIndex = 25
        Me.Label193.Text = "X: 0"
        Me.Label193.Visible = False
        Me.Button73.Location = New System.Drawing.Point(34, 148)
        Me.Button73.Name = "Button73"
        Me.Button73.Size = New System.Drawing.Size(143, 48)
        Me.Button73.TabIndex = 24
        Me.Button73.Text = "Reset Crosshair offset"
        Me.Button73.UseVisualStyleBackColor = True
        Me.Label145.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label145.Location = New System.Drawing.Point(8, 16)
        Me.Label145.Name = "Label145"
        Me.Label145.Size = New System.Drawing.Size(200, 48)
        Me.Label145.TabIndex = 15
        Me.Label88.AutoSize = True
        Me.Label88.Location = New System.Drawing.Point(8, 128)
        Me.Label88.Name = "Label88"
        Me.Label88.Size = New System.Drawing.Size(49, 13)
        Me.Label88.TabIndex = 14
        Me.Label88.Text = "Channel:"
        Me.Label87.AutoSize = True
        Me.Label87.Location = New System.Drawing.Point(8, 112)
        Me.Label87.Name = "Label87"
        Me.Label87.Size = New System.Drawing.Size(32, 13)
        Me.Label87.TabIndex = 13
        Me.Label87.Text = "Loss:"
        Me.Label86.AutoSize = True
        Me.Label86.Location = New System.Drawing.Point(8, 96)
        Me.Label86.Name = "Label86"
        Me.Label86.Size = New System.Drawing.Size(38, 13)
        Me.Label86.TabIndex = 12
        Me.Label86.Text = "Track:"
        Me.Label85.AutoSize = True
        Me.Label85.Location = New System.Drawing.Point(8, 80)
        Me.Label85.Name = "Label85"
        Me.Label85.Size = New System.Drawing.Size(17, 13)
        Me.Label85.TabIndex = 11
        Me.Label85.Text = "Y:"
        Me.Label84.AutoSize = True
        Me.Label84.Location = New System.Drawing.Point(8, 64)
        Me.Label84.Name = "Label84"
        Me.Label84.Size = New System.Drawing.Size(17, 13)
        Me.Label84.TabIndex = 10
        Me.Label84.Text = "X:"
        Me.Label77.AutoSize = True
        Me.Label77.Location = New System.Drawing.Point(72, 64)
        Me.Label77.Name = "Label77"
        Me.Label77.Size = New System.Drawing.Size(0, 13)
        Me.Label77.TabIndex = 5
        Me.Label78.AutoSize = True
        Me.Label78.Location = New System.Drawing.Point(72, 80)
        Me.Label78.Name = "Label78"
        Me.Label78.Size = New System.Drawing.Size(0, 13)
        Me.Label78.TabIndex = 9
        Me.Label79.AutoSize = True
        Me.Label79.Location = New System.Drawing.Point(72, 96)
        Me.Label79.Name = "Label79"
        Me.Label79.Size = New System.Drawing.Size(0, 13)
        Me.Label79.TabIndex = 6
        Me.Label82.AutoSize = True
        Me.Label82.Location = New System.Drawing.Point(72, 112)
        Me.Label82.Name = "Label82"
        Me.Label82.Size = New System.Drawing.Size(0, 13)
        Me.Label82.TabIndex = 8
        Me.Label83.AutoSize = True
        Me.Label83.Location = New System.Drawing.Point(72, 128)
        Me.Label83.Name = "Label83"
        Me.Label83.Size = New System.Drawing.Size(0, 13)
        Me.Label83.TabIndex = 7
        Me.TrackBar24.LargeChange = 10
        Me.TrackBar24.Location = New System.Drawing.Point(87, 208)
        Me.TrackBar24.Maximum = 300
        Me.TrackBar24.Minimum = 5
        Me.TrackBar24.Name = "TrackBar24"
        Me.TrackBar24.Size = New System.Drawing.Size(125, 45)
        Me.TrackBar24.SmallChange = 10
        Me.TrackBar24.TabIndex = 28
        Me.TrackBar24.TickFrequency = 10
        Me.TrackBar24.TickStyle = System.Windows.Forms.TickStyle.Both
        Me.TrackBar24.Value = 50
        Me.VScrollBar3.BackColor = System.Drawing.Color.CornflowerBlue
        Me.VScrollBar3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VScrollBar3.ForeColor = System.Drawing.Color.White
        Me.VScrollBar3.Location = New System.Drawing.Point(56, 320)
        Me.VScrollBar3.Minimum = -100
        Me.VScrollBar3.Name = "VScrollBar3"
        Me.VScrollBar3.Size = New System.Drawing.Size(17, 136)
        Me.VScrollBar3.TabIndex = 9
        Me.VScrollBar3.Visible = False
        Me.HScrollBar3.BackColor = System.Drawing.Color.CornflowerBlue
        Me.HScrollBar3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HScrollBar3.ForeColor = System.Drawing.Color.White
        Me.HScrollBar3.Location = New System.Drawing.Point(8, 304)
        Me.HScrollBar3.Minimum = -100
        Me.HScrollBar3.Name = "HScrollBar3"
        Me.HScrollBar3.Size = New System.Drawing.Size(128, 17)
        Me.HScrollBar3.TabIndex = 8
        Me.HScrollBar3.Visible = False
        Me.PictureBox15.BackColor = System.Drawing.Color.White
        Me.PictureBox15.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox15.Cursor = System.Windows.Forms.Cursors.AppStarting
        Me.PictureBox15.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PictureBox15.ForeColor = System.Drawing.Color.White
        Me.PictureBox15.Location = New System.Drawing.Point(232, 8)
        Me.PictureBox15.Name = "PictureBox15"
        Me.PictureBox15.Size = New System.Drawing.Size(496, 272)
        Me.PictureBox15.TabIndex = 1
        Me.PictureBox15.TabStop = False
        Me.PictureBox16.BackColor = System.Drawing.Color.White
        Me.PictureBox16.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox16.Location = New System.Drawing.Point(232, 296)
        Me.PictureBox16.Name = "PictureBox16"
        Me.PictureBox16.Size = New System.Drawing.Size(496, 224)
        Me.PictureBox16.TabIndex = 0
        Me.PictureBox16.TabStop = False
        Me.Tank_Customisation.BackColor = System.Drawing.Color.MediumPurple
        Me.Tank_Customisation.Controls.Add(Me.PictureBox17)
        Me.Tank_Customisation.Controls.Add(Me.Panel6)
        Me.Tank_Customisation.Controls.Add(Me.Button21)
        Me.Tank_Customisation.Location = New System.Drawing.Point(4, 25)
        Me.Tank_Customisation.Name = "Tank_Customisation"
        Me.Tank_Customisation.Size = New System.Drawing.Size(752, 526)
        Me.Tank_Customisation.TabIndex = 6
        Me.Tank_Customisation.Text = "Tank Customisation"
        Me.Tank_Customisation.ToolTipText = "Add Symbols to tank"
        Me.PictureBox17.BackColor = System.Drawing.Color.White
        Me.PictureBox17.Location = New System.Drawing.Point(232, 0)
        Me.PictureBox17.Name = "PictureBox17"
        Me.PictureBox17.Size = New System.Drawing.Size(152, 176)
        Me.PictureBox17.TabIndex = 5
        Me.PictureBox17.TabStop = False
        Me.Panel6.BackColor = System.Drawing.Color.MediumPurple
        Me.Panel6.Controls.Add(Me.Button61)
        Me.Panel6.Controls.Add(Me.Button17)
        Me.Panel6.Controls.Add(Me.Button18)
        Me.Panel6.Controls.Add(Me.Button19)
        Me.Panel6.Controls.Add(Me.Label6)
        Me.Panel6.Controls.Add(Me.GroupBox19)
        Me.Panel6.Controls.Add(Me.GroupBox18)
        Me.Panel6.Controls.Add(Me.GroupBox17)
        Me.Panel6.Controls.Add(Me.CheckBox22)
        Me.Panel6.Location = New System.Drawing.Point(0, 0)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(232, 512)
        Me.Panel6.TabIndex = 4
        Me.Button61.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button61.Location = New System.Drawing.Point(8, 75)
        Me.Button61.Name = "Button61"
        Me.Button61.Size = New System.Drawing.Size(104, 24)
        Me.Button61.TabIndex = 11
        Me.Button61.Text = "Refresh view"
        Me.Button17.BackColor = System.Drawing.Color.RoyalBlue
        Me.Button17.ForeColor = System.Drawing.Color.White
        Me.Button17.Location = New System.Drawing.Point(0, 104)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(232, 23)
        Me.Button17.TabIndex = 10
        Me.Button17.Text = "Symbol selector"
        Me.Button17.UseVisualStyleBackColor = False
        Me.Button18.BackColor = System.Drawing.Color.RoyalBlue
        Me.Button18.ForeColor = System.Drawing.Color.White
        Me.Button18.Location = New System.Drawing.Point(0, 136)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(232, 24)
        Me.Button18.TabIndex = 7
        Me.Button18.Text = "Symbol attributes"
        Me.Button18.UseVisualStyleBackColor = False
        Me.Button19.BackColor = System.Drawing.Color.RoyalBlue
        Me.Button19.ForeColor = System.Drawing.Color.White
        Me.Button19.Location = New System.Drawing.Point(0, 160)
        Me.Button19.Name = "Button19"
        Me.Button19.Size = New System.Drawing.Size(232, 24)
        Me.Button19.TabIndex = 5
        Me.Button19.Text = "Button2"
        Me.Button19.UseVisualStyleBackColor = False
        Me.Button19.Visible = False
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(0, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(232, 72)
        Me.Label6.TabIndex = 2
        Me.GroupBox19.BackColor = System.Drawing.Color.Lavender
        Me.GroupBox19.Controls.Add(Me.Label99)
        Me.GroupBox19.Controls.Add(Me.Label96)
        Me.GroupBox19.Controls.Add(Me.Label95)
        Me.GroupBox19.Location = New System.Drawing.Point(8, 456)
        Me.GroupBox19.Name = "GroupBox19"
        Me.GroupBox19.Size = New System.Drawing.Size(216, 200)
        Me.GroupBox19.TabIndex = 4
        Me.GroupBox19.TabStop = False
        Me.Label99.Location = New System.Drawing.Point(16, 24)
        Me.Label99.Name = "Label99"
        Me.Label99.Size = New System.Drawing.Size(184, 96)
        Me.Label99.TabIndex = 2
        Me.Label99.Text = "Label99"
        Me.Label96.Location = New System.Drawing.Point(8, 120)
        Me.Label96.Name = "Label96"
        Me.Label96.Size = New System.Drawing.Size(192, 80)
        Me.Label96.TabIndex = 1
        Me.Label96.Text = "Label96"
        Me.Label95.Location = New System.Drawing.Point(8, 112)
        Me.Label95.Name = "Label95"
        Me.Label95.Size = New System.Drawing.Size(192, 136)
        Me.Label95.TabIndex = 0
        Me.Label95.Text = "Label95"
        Me.GroupBox18.BackColor = System.Drawing.Color.Lavender
        Me.GroupBox18.Controls.Add(Me.Panel31)
        Me.GroupBox18.Controls.Add(Me.Label102)
        Me.GroupBox18.Controls.Add(Me.Panel34)
        Me.GroupBox18.Controls.Add(Me.Panel33)
        Me.GroupBox18.Controls.Add(Me.Label104)
        Me.GroupBox18.Controls.Add(Me.Label103)
        Me.GroupBox18.Controls.Add(Me.TextBox20)
        Me.GroupBox18.Controls.Add(Me.TextBox19)
        Me.GroupBox18.Controls.Add(Me.DomainUpDown1)
        Me.GroupBox18.Controls.Add(Me.Label101)
        Me.GroupBox18.Controls.Add(Me.CheckBox11)
        Me.GroupBox18.Controls.Add(Me.Panel32)
        Me.GroupBox18.Controls.Add(Me.Label100)
        Me.GroupBox18.Controls.Add(Me.Panel30)
        Me.GroupBox18.Location = New System.Drawing.Point(8, 422)
        Me.GroupBox18.Name = "GroupBox18"
        Me.GroupBox18.Size = New System.Drawing.Size(216, 296)
        Me.GroupBox18.TabIndex = 8
        Me.GroupBox18.TabStop = False
        Me.Panel31.BackColor = System.Drawing.Color.White
        Me.Panel31.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel31.Location = New System.Drawing.Point(104, 160)
        Me.Panel31.Name = "Panel31"
        Me.Panel31.Size = New System.Drawing.Size(96, 24)
        Me.Panel31.TabIndex = 5
        Me.Label102.Location = New System.Drawing.Point(16, 96)
        Me.Label102.Name = "Label102"
        Me.Label102.Size = New System.Drawing.Size(56, 23)
        Me.Label102.TabIndex = 14
        Me.Label102.Text = "Radius"
        Me.Panel34.Controls.Add(Me.Label98)
        Me.Panel34.Controls.Add(Me.Label97)
        Me.Panel34.Controls.Add(Me.TextBox18)
        Me.Panel34.Controls.Add(Me.TextBox17)
        Me.Panel34.Location = New System.Drawing.Point(16, 24)
        Me.Panel34.Name = "Panel34"
        Me.Panel34.Size = New System.Drawing.Size(184, 64)
        Me.Panel34.TabIndex = 6
        Me.Label98.Location = New System.Drawing.Point(0, 40)
        Me.Label98.Name = "Label98"
        Me.Label98.Size = New System.Drawing.Size(72, 23)
        Me.Label98.TabIndex = 3
        Me.Label98.Text = "Width"
        Me.Label97.Location = New System.Drawing.Point(0, 8)
        Me.Label97.Name = "Label97"
        Me.Label97.Size = New System.Drawing.Size(72, 23)
        Me.Label97.TabIndex = 2
        Me.Label97.Text = "Length"
        Me.TextBox18.Location = New System.Drawing.Point(88, 40)
        Me.TextBox18.Name = "TextBox18"
        Me.TextBox18.Size = New System.Drawing.Size(96, 20)
        Me.TextBox18.TabIndex = 1
        Me.TextBox18.Text = "1000"
        Me.TextBox17.Location = New System.Drawing.Point(88, 8)
        Me.TextBox17.Name = "TextBox17"
        Me.TextBox17.Size = New System.Drawing.Size(96, 20)
        Me.TextBox17.TabIndex = 0
        Me.TextBox17.Text = "1000"
        Me.Panel33.BackColor = System.Drawing.Color.Black
        Me.Panel33.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel33.Location = New System.Drawing.Point(104, 256)
        Me.Panel33.Name = "Panel33"
        Me.Panel33.Size = New System.Drawing.Size(96, 24)
        Me.Panel33.TabIndex = 18
        Me.Label104.Location = New System.Drawing.Point(16, 256)
        Me.Label104.Name = "Label104"
        Me.Label104.Size = New System.Drawing.Size(64, 23)
        Me.Label104.TabIndex = 19
        Me.Label104.Text = "Text Colour"
        Me.Label104.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label103.Location = New System.Drawing.Point(16, 224)
        Me.Label103.Name = "Label103"
        Me.Label103.Size = New System.Drawing.Size(88, 23)
        Me.Label103.TabIndex = 16
        Me.Label103.Text = "Line Thickness"
        Me.Label103.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TextBox20.Location = New System.Drawing.Point(104, 224)
        Me.TextBox20.Name = "TextBox20"
        Me.TextBox20.Size = New System.Drawing.Size(88, 20)
        Me.TextBox20.TabIndex = 15
        Me.TextBox20.Text = "10"
        Me.TextBox19.Location = New System.Drawing.Point(104, 96)
        Me.TextBox19.Name = "TextBox19"
        Me.TextBox19.Size = New System.Drawing.Size(96, 20)
        Me.TextBox19.TabIndex = 13
        Me.TextBox19.Text = "100"
        Me.DomainUpDown1.Location = New System.Drawing.Point(104, 128)
        Me.DomainUpDown1.Name = "DomainUpDown1"
        Me.DomainUpDown1.Size = New System.Drawing.Size(96, 20)
        Me.DomainUpDown1.TabIndex = 4
        Me.Label101.Location = New System.Drawing.Point(16, 128)
        Me.Label101.Name = "Label101"
        Me.Label101.Size = New System.Drawing.Size(72, 23)
        Me.Label101.TabIndex = 11
        Me.Label101.Text = "Angle"
        Me.CheckBox11.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBox11.Location = New System.Drawing.Point(16, 160)
        Me.CheckBox11.Name = "CheckBox11"
        Me.CheckBox11.Size = New System.Drawing.Size(80, 24)
        Me.CheckBox11.TabIndex = 9
        Me.CheckBox11.Text = "Fill Colour"
        Me.Panel32.BackColor = System.Drawing.Color.Black
        Me.Panel32.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel32.Location = New System.Drawing.Point(104, 192)
        Me.Panel32.Name = "Panel32"
        Me.Panel32.Size = New System.Drawing.Size(96, 24)
        Me.Panel32.TabIndex = 7
        Me.Label100.Location = New System.Drawing.Point(16, 192)
        Me.Label100.Name = "Label100"
        Me.Label100.Size = New System.Drawing.Size(64, 23)
        Me.Label100.TabIndex = 8
        Me.Label100.Text = "Line Colour"
        Me.Label100.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Panel30.Location = New System.Drawing.Point(120, 32)
        Me.Panel30.Name = "Panel30"
        Me.Panel30.Size = New System.Drawing.Size(72, 16)
        Me.Panel30.TabIndex = 3
        Me.GroupBox17.BackColor = System.Drawing.Color.Lavender
        Me.GroupBox17.Controls.Add(Me.Button46)
        Me.GroupBox17.Controls.Add(Me.GroupBox22)
        Me.GroupBox17.Controls.Add(Me.Button37)
        Me.GroupBox17.Controls.Add(Me.Button35)
        Me.GroupBox17.Controls.Add(Me.Button33)
        Me.GroupBox17.Controls.Add(Me.Button32)
        Me.GroupBox17.Location = New System.Drawing.Point(8, 168)
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.Size = New System.Drawing.Size(216, 232)
        Me.GroupBox17.TabIndex = 9
        Me.GroupBox17.TabStop = False
        Me.Button46.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button46.Location = New System.Drawing.Point(16, 200)
        Me.Button46.Name = "Button46"
        Me.Button46.Size = New System.Drawing.Size(184, 24)
        Me.Button46.TabIndex = 19
        Me.Button46.Text = "Delete Previous shape"
        Me.GroupBox22.Controls.Add(Me.Button36)
        Me.GroupBox22.Controls.Add(Me.TextBox21)
        Me.GroupBox22.Controls.Add(Me.Label94)
        Me.GroupBox22.Controls.Add(Me.Button31)
        Me.GroupBox22.Location = New System.Drawing.Point(8, 88)
        Me.GroupBox22.Name = "GroupBox22"
        Me.GroupBox22.Size = New System.Drawing.Size(200, 104)
        Me.GroupBox22.TabIndex = 18
        Me.GroupBox22.TabStop = False
        Me.Button36.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button36.Location = New System.Drawing.Point(8, 16)
        Me.Button36.Name = "Button36"
        Me.Button36.Size = New System.Drawing.Size(88, 24)
        Me.Button36.TabIndex = 7
        Me.Button36.Text = "Text"
        Me.TextBox21.Enabled = False
        Me.TextBox21.Location = New System.Drawing.Point(8, 64)
        Me.TextBox21.Multiline = True
        Me.TextBox21.Name = "TextBox21"
        Me.TextBox21.Size = New System.Drawing.Size(184, 32)
        Me.TextBox21.TabIndex = 2
        Me.Label94.Enabled = False
        Me.Label94.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label94.Location = New System.Drawing.Point(8, 48)
        Me.Label94.Name = "Label94"
        Me.Label94.Size = New System.Drawing.Size(100, 23)
        Me.Label94.TabIndex = 9
        Me.Label94.Text = "Type Text Here"
        Me.Button31.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button31.Location = New System.Drawing.Point(104, 16)
        Me.Button31.Name = "Button31"
        Me.Button31.Size = New System.Drawing.Size(88, 24)
        Me.Button31.TabIndex = 17
        Me.Button31.Text = "Select Font"
        Me.Button37.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button37.Location = New System.Drawing.Point(112, 56)
        Me.Button37.Name = "Button37"
        Me.Button37.Size = New System.Drawing.Size(96, 24)
        Me.Button37.TabIndex = 8
        Me.Button37.Text = "Manway"
        Me.Button35.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button35.Location = New System.Drawing.Point(8, 56)
        Me.Button35.Name = "Button35"
        Me.Button35.Size = New System.Drawing.Size(96, 24)
        Me.Button35.TabIndex = 6
        Me.Button35.Text = "Circle"
        Me.Button33.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button33.Location = New System.Drawing.Point(112, 24)
        Me.Button33.Name = "Button33"
        Me.Button33.Size = New System.Drawing.Size(96, 24)
        Me.Button33.TabIndex = 4
        Me.Button33.Text = "Square"
        Me.Button32.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button32.Location = New System.Drawing.Point(8, 24)
        Me.Button32.Name = "Button32"
        Me.Button32.Size = New System.Drawing.Size(96, 24)
        Me.Button32.TabIndex = 3
        Me.Button32.Text = "Line"
        Me.CheckBox22.ForeColor = System.Drawing.Color.White
        Me.CheckBox22.Location = New System.Drawing.Point(128, 66)
        Me.CheckBox22.Name = "CheckBox22"
        Me.CheckBox22.Size = New System.Drawing.Size(104, 44)
    End Sub
#End Region

End Class
