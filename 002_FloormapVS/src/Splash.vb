''' <summary>
''' The window shown while the program starts (Form1's timer fades it out) and, with
''' CommonAtt.AboutSplash set, the About box, which closes on a click.
''' </summary>
Public Class Splash
    Inherits System.Windows.Forms.Form

    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label

    Public Sub New()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        ' CenterImage draws the logo at its own size in the middle of the picture, so a logo
        ' larger than the picture area is clipped rather than scaled.
        Me.PictureBox1.Image = Common.CommonAtt.ProgressLOGO
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label1.Size = New System.Drawing.Size(400, 40)
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label1.Text = Common.CommonAtt.Title & " | Version: " & Common.CommonAtt.VERSION_NUMBER
        Me.ClientSize = New System.Drawing.Size(400, 240)
        Me.Controls.Add(Me.PictureBox1)
        ' Docking runs from the last control added to the first, so Label1 takes the bottom 40
        ' pixels and the picture fills the remaining 400 x 200.
        Me.Controls.Add(Me.Label1)
        Me.BackColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Clicks on the picture or the label do not reach the form's own Click, so all three are
    ''' handled here; without AboutSplash a click does nothing.
    ''' </summary>
    Private Sub Splash_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Click, PictureBox1.Click, Label1.Click
        If Common.CommonAtt.AboutSplash Then
            ' The flag is cleared before closing, so a later Splash closes on click only if the
            ' flag is set again.
            Common.CommonAtt.AboutSplash = False
            Me.Close()
        End If
    End Sub
End Class
