''' <summary>
''' Asks for the loss, type and surface of a defect area just outlined on an annular or a plate.
''' Form1 reads the answer from CommonAtt after the dialog closes: PolyMessage is OK only when
''' Add was pressed, and then PolyLoss, PolyString and PolySurface hold the values entered. The
''' boxes start from the previous defect's values.
''' </summary>
Public Class Annular_Polygon
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button

    ' Surface choices in the order of ComboBox2, as on the edit tab's surface box.
    Private ReadOnly Surfaces() As SurfaceSetting.SurfaceDataSetting = {SurfaceSetting.SurfaceDataSetting.Top, SurfaceSetting.SurfaceDataSetting.Bottom, SurfaceSetting.SurfaceDataSetting.TopAndBottom}

    Public Sub New()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.Label1.Text = "Loss (%)" : Me.Label1.Location = New System.Drawing.Point(12, 15) : Me.Label1.Size = New System.Drawing.Size(80, 20)
        Me.Label2.Text = "Type" : Me.Label2.Location = New System.Drawing.Point(12, 45) : Me.Label2.Size = New System.Drawing.Size(80, 20)
        Me.Label3.Text = "Surface" : Me.Label3.Location = New System.Drawing.Point(12, 75) : Me.Label3.Size = New System.Drawing.Size(80, 20)
        Me.NumericUpDown1.Location = New System.Drawing.Point(100, 12) : Me.NumericUpDown1.Size = New System.Drawing.Size(140, 20)
        Me.NumericUpDown1.Minimum = 0 : Me.NumericUpDown1.Maximum = 100
        Me.ComboBox1.Location = New System.Drawing.Point(100, 42) : Me.ComboBox1.Size = New System.Drawing.Size(140, 21)
        Me.ComboBox1.Items.AddRange(New Object() {"HandScan", "UT(UltraSonic)", "Visual Inspection"})
        Me.ComboBox2.Location = New System.Drawing.Point(100, 72) : Me.ComboBox2.Size = New System.Drawing.Size(140, 21)
        Me.ComboBox2.DropDownStyle = ComboBoxStyle.DropDownList
        Me.ComboBox2.Items.AddRange(New Object() {"Top", "Bottom", "Both"})
        Me.Button1.Text = "Add" : Me.Button1.Location = New System.Drawing.Point(84, 108) : Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button2.Text = "Cancel" : Me.Button2.Location = New System.Drawing.Point(165, 108) : Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.DialogResult = DialogResult.Cancel
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.Label2, Me.Label3, Me.NumericUpDown1, Me.ComboBox1, Me.ComboBox2, Me.Button1, Me.Button2})
        Me.AcceptButton = Me.Button1
        Me.CancelButton = Me.Button2
        Me.ClientSize = New System.Drawing.Size(252, 142)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.Text = "Defect Area"
        Me.ResumeLayout(False)

        ' Resetting before the dialog shows means closing with Cancel or the title-bar box never
        ' leaves an OK from an earlier defect.
        Common.CommonAtt.PolyMessage = DialogResult.Cancel
        ' For example, a stored 120 shows as 100 and a stored -5 shows as 0.
        NumericUpDown1.Value = Math.Max(0, Math.Min(100, Common.CommonAtt.PolyLoss))
        ' An empty or missing previous type falls back to the first list item.
        ComboBox1.Text = If(String.IsNullOrEmpty(Common.CommonAtt.PolyString), "HandScan", Common.CommonAtt.PolyString)
        ' IndexOf gives -1 for a surface not in Surfaces, which Max turns into 0, so Top is
        ' selected.
        ComboBox2.SelectedIndex = Math.Max(0, Array.IndexOf(Surfaces, Common.CommonAtt.PolySurface))
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        Common.CommonAtt.PolyLoss = CInt(NumericUpDown1.Value)
        Common.CommonAtt.PolyString = ComboBox1.Text
        Common.CommonAtt.PolySurface = Surfaces(ComboBox2.SelectedIndex)
        Common.CommonAtt.PolyMessage = DialogResult.OK
        ' PolyMessage is set before DialogResult, because setting DialogResult closes the modal
        ' dialog and Form1 then reads CommonAtt.
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
