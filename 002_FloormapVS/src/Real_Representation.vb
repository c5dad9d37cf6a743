''' <summary>
''' Shows the picture of a marker on a plate or annular with its comment in TextBox1.
''' To add a marker (Real_Representation_tool.Add) Show_Save_button is set: Button1 reads "Add
''' Marker" and clears Cancel before closing, so the caller adds it; closing any other way leaves
''' Cancel as the caller set it. To view a marker of the edit view, current_index is the marker's
''' index, and Button1 saves the edited comment into that marker of the plate or annular open when
''' the picture was shown.
''' </summary>
Public Class Real_Representation
    Inherits System.Windows.Forms.Form

    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button

    Public Cancel As Boolean
    Public Show_Save_button As Boolean
    Public current_index As Integer = -1

    Private IsAnnular As Boolean
    Private RingIndex As Integer
    Private AnnularIndex As Integer
    Private RowIndex As Integer
    Private PlateIndex As Integer

    Public Sub New()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Size = New System.Drawing.Size(400, 360)
        Me.PictureBox1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.TextBox1.Location = New System.Drawing.Point(8, 368)
        Me.TextBox1.Size = New System.Drawing.Size(290, 20)
        Me.TextBox1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.TextBox1.Text = "Comment"
        Me.Button1.Location = New System.Drawing.Point(306, 366)
        Me.Button1.Size = New System.Drawing.Size(86, 23)
        Me.Button1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.Button1.Text = "Save Comment"
        Me.ClientSize = New System.Drawing.Size(400, 396)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.PictureBox1, Me.TextBox1, Me.Button1})
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ResumeLayout(False)
    End Sub

    Private Sub Real_Representation_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Show_Save_button Then
            Button1.Text = "Add Marker"
        Else
            ' The marker belongs to the plate or annular open in the edit view at this moment; the
            ' viewer may stay open while another one is opened.
            IsAnnular = Common.CommonAtt.DrawAnnularPlate
            RingIndex = Common.CommonAtt.annular_ring_number
            AnnularIndex = Common.CommonAtt.AnnularIndex
            RowIndex = SinglePlateStruct.EditPlate.Row
            PlateIndex = SinglePlateStruct.EditPlate.Plate
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Show_Save_button Then
            Cancel = False
            Me.Close()
            Exit Sub
        End If
        If current_index < 0 Then Exit Sub
        If IsAnnular Then
            TankData.Real_Pictures.Ring(RingIndex).Annular(AnnularIndex).Real_Representation(current_index).comment = TextBox1.Text
        Else
            Dim tool As New Real_Representation_tool
            tool.update_text(RowIndex, PlateIndex, current_index, TextBox1.Text)
        End If
        Me.Close()
    End Sub

End Class
