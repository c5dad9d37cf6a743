Partial Class Serial
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ClientFloormapVers As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents ClientCompanyTB As System.Windows.Forms.TextBox
    Friend WithEvents ActivationTB As System.Windows.Forms.TextBox
    Friend WithEvents ClientSerialTB As System.Windows.Forms.TextBox
    Friend WithEvents ClientUserTB As System.Windows.Forms.TextBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents FloormapSerialNumberTB As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Serial))
        Me.ClientFloormapVers = New System.Windows.Forms.ComboBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.ClientCompanyTB = New System.Windows.Forms.TextBox
        Me.ActivationTB = New System.Windows.Forms.TextBox
        Me.ClientSerialTB = New System.Windows.Forms.TextBox
        Me.ClientUserTB = New System.Windows.Forms.TextBox
        Me.Button3 = New System.Windows.Forms.Button
        Me.Label9 = New System.Windows.Forms.Label
        Me.Button2 = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Button4 = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.FloormapSerialNumberTB = New System.Windows.Forms.TextBox
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ClientFloormapVers
        '
        Me.ClientFloormapVers.Items.AddRange(New Object() {"Floormap3D", "FloormapVS", "Floormap 2000 Plus"})
        Me.ClientFloormapVers.Location = New System.Drawing.Point(136, 344)
        Me.ClientFloormapVers.Name = "ClientFloormapVers"
        Me.ClientFloormapVers.Size = New System.Drawing.Size(288, 21)
        Me.ClientFloormapVers.TabIndex = 3
        Me.ClientFloormapVers.Text = "Floormap3D"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(8, 344)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(100, 23)
        Me.Label12.TabIndex = 44
        Me.Label12.Text = "Floormap Version"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(8, 320)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(100, 23)
        Me.Label10.TabIndex = 43
        Me.Label10.Text = "Company"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ClientCompanyTB
        '
        Me.ClientCompanyTB.Location = New System.Drawing.Point(136, 320)
        Me.ClientCompanyTB.Name = "ClientCompanyTB"
        Me.ClientCompanyTB.Size = New System.Drawing.Size(288, 20)
        Me.ClientCompanyTB.TabIndex = 2
        '
        'ActivationTB
        '
        Me.ActivationTB.Location = New System.Drawing.Point(136, 569)
        Me.ActivationTB.Name = "ActivationTB"
        Me.ActivationTB.Size = New System.Drawing.Size(288, 20)
        Me.ActivationTB.TabIndex = 8
        '
        'ClientSerialTB
        '
        Me.ClientSerialTB.Enabled = False
        Me.ClientSerialTB.Location = New System.Drawing.Point(136, 457)
        Me.ClientSerialTB.Name = "ClientSerialTB"
        Me.ClientSerialTB.Size = New System.Drawing.Size(288, 20)
        Me.ClientSerialTB.TabIndex = 6
        '
        'ClientUserTB
        '
        Me.ClientUserTB.Location = New System.Drawing.Point(136, 296)
        Me.ClientUserTB.Name = "ClientUserTB"
        Me.ClientUserTB.Size = New System.Drawing.Size(288, 20)
        Me.ClientUserTB.TabIndex = 1
        '
        'Button3
        '
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button3.Location = New System.Drawing.Point(162, 419)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(239, 32)
        Me.Button3.TabIndex = 5
        Me.Button3.Text = "Generate Serial"
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(136, 605)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(288, 24)
        Me.Label9.TabIndex = 0
        '
        'Button2
        '
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button2.Location = New System.Drawing.Point(83, 632)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(136, 32)
        Me.Button2.TabIndex = 9
        Me.Button2.Text = "Verify"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 555)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(104, 40)
        Me.Label4.TabIndex = 38
        Me.Label4.Text = "Enter provided Activation Key here"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 454)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(100, 23)
        Me.Label5.TabIndex = 36
        Me.Label5.Text = "Serial "
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 296)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(100, 23)
        Me.Label6.TabIndex = 35
        Me.Label6.Text = "User"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button1
        '
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button1.Location = New System.Drawing.Point(227, 632)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(136, 32)
        Me.Button1.TabIndex = 10
        Me.Button1.Text = "Cancel"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 89)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(432, 204)
        Me.Label1.TabIndex = 0
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(70, -1)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(311, 87)
        Me.PictureBox1.TabIndex = 45
        Me.PictureBox1.TabStop = False
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(137, 394)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(287, 23)
        Me.Label2.TabIndex = 46
        Me.Label2.Text = "1"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 394)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(118, 33)
        Me.Label3.TabIndex = 47
        Me.Label3.Text = "Software Version Number"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(162, 483)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(239, 40)
        Me.Button4.TabIndex = 7
        Me.Button4.Text = "Copy information ( paste in email )"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(136, 532)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(288, 23)
        Me.Label7.TabIndex = 49
        Me.Label7.Text = "Now send information to Contoso Instruments to acquire Activation Key"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 370)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(122, 23)
        Me.Label8.TabIndex = 51
        Me.Label8.Text = "Floormap Serial Number"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FloormapSerialNumberTB
        '
        Me.FloormapSerialNumberTB.Location = New System.Drawing.Point(136, 371)
        Me.FloormapSerialNumberTB.Name = "FloormapSerialNumberTB"
        Me.FloormapSerialNumberTB.Size = New System.Drawing.Size(288, 20)
        Me.FloormapSerialNumberTB.TabIndex = 4
        '
        'Serial
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(448, 672)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.FloormapSerialNumberTB)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.ClientFloormapVers)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.ClientCompanyTB)
        Me.Controls.Add(Me.ActivationTB)
        Me.Controls.Add(Me.ClientSerialTB)
        Me.Controls.Add(Me.ClientUserTB)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label6)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Serial"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Floormap Product Activation"
        Me.TopMost = True
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
