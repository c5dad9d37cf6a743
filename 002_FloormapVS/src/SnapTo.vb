''' <summary>
''' Asks which edges of the chosen plate the other plates snap to while the layout is modified.
''' Label1, in the middle, stands for the plate (Form1 sets its text and colours); the top or
''' bottom edge and the left or right edge are picked around it. OK stores the choice in
''' CommonAtt.SnapTo_top and CommonAtt.SnapTo_left; Form1 widens the dialog for horizontal plates.
''' </summary>
Public Class SnapTo
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TopRB As System.Windows.Forms.RadioButton
    Friend WithEvents BottomRB As System.Windows.Forms.RadioButton
    Friend WithEvents LeftRB As System.Windows.Forms.RadioButton
    Friend WithEvents RightRB As System.Windows.Forms.RadioButton
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CancelBtn As System.Windows.Forms.Button

    Public Sub New()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TopRB = New System.Windows.Forms.RadioButton()
        Me.BottomRB = New System.Windows.Forms.RadioButton()
        Me.LeftRB = New System.Windows.Forms.RadioButton()
        Me.RightRB = New System.Windows.Forms.RadioButton()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.Label1.Dock = DockStyle.Fill
        Me.Label1.TextAlign = ContentAlignment.MiddleCenter
        Me.Label1.BorderStyle = BorderStyle.FixedSingle
        ' The four edges all sit in the form, so they are paired by hand (AutoCheck off): one of
        ' top/bottom and one of left/right.
        For Each rb In New System.Windows.Forms.RadioButton() {TopRB, BottomRB, LeftRB, RightRB}
            rb.AutoCheck = False
            rb.CheckAlign = ContentAlignment.MiddleCenter
            rb.TextAlign = ContentAlignment.MiddleCenter
            AddHandler rb.Click, AddressOf Edge_Click
        Next
        Me.TopRB.Text = "Top" : Me.TopRB.Dock = DockStyle.Top : Me.TopRB.Height = 36
        Me.BottomRB.Text = "Bottom" : Me.BottomRB.Dock = DockStyle.Bottom : Me.BottomRB.Height = 36
        Me.LeftRB.Text = "Left" : Me.LeftRB.Dock = DockStyle.Left : Me.LeftRB.Width = 50
        Me.RightRB.Text = "Right" : Me.RightRB.Dock = DockStyle.Right : Me.RightRB.Width = 50
        Me.OKButton.Text = "OK"
        Me.OKButton.Location = New System.Drawing.Point(8, 6)
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelBtn.Text = "Cancel"
        Me.CancelBtn.Location = New System.Drawing.Point(90, 6)
        Me.CancelBtn.Size = New System.Drawing.Size(75, 23)
        Me.CancelBtn.DialogResult = DialogResult.Cancel
        Me.ButtonPanel.Dock = DockStyle.Bottom
        Me.ButtonPanel.Height = 35
        Me.ButtonPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.OKButton, Me.CancelBtn})
        ' Docking goes from the last control added to the first, so the plate label fills what is left.
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.RightRB, Me.LeftRB, Me.BottomRB, Me.TopRB, Me.ButtonPanel})
        Me.AcceptButton = Me.OKButton
        Me.CancelButton = Me.CancelBtn
        Me.ClientSize = New System.Drawing.Size(250, 200)
        Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.Manual
        Me.Text = "Snap to plate edges"
        Me.ResumeLayout(False)

        TopRB.Checked = Common.CommonAtt.SnapTo_top
        BottomRB.Checked = Not Common.CommonAtt.SnapTo_top
        LeftRB.Checked = Common.CommonAtt.SnapTo_left
        RightRB.Checked = Not Common.CommonAtt.SnapTo_left
    End Sub

    Private Sub Edge_Click(ByVal sender As Object, ByVal e As EventArgs)
        If sender Is TopRB OrElse sender Is BottomRB Then
            TopRB.Checked = sender Is TopRB
            BottomRB.Checked = sender Is BottomRB
        Else
            LeftRB.Checked = sender Is LeftRB
            RightRB.Checked = sender Is RightRB
        End If
    End Sub

    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OKButton.Click
        Common.CommonAtt.SnapTo_top = TopRB.Checked
        Common.CommonAtt.SnapTo_left = LeftRB.Checked
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
