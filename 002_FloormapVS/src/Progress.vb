''' <summary>
''' The progress window shown by every load, import, save and export. The caller fills
''' ProgressBar1, Label1 and Label2 while its worker runs; Button1 asks the running job to stop
''' through Form1.cancelled.
''' </summary>
Public Class Progress
    Inherits System.Windows.Forms.Form

    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button

    Public Sub New()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        ' SuspendLayout holds back layout while the controls are placed and sized; the matching
        ' ResumeLayout(False) ends it without forcing an immediate layout pass.
        Me.SuspendLayout()
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Size = New System.Drawing.Size(376, 20)
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 32)
        Me.ProgressBar1.Size = New System.Drawing.Size(376, 23)
        Me.Label2.Location = New System.Drawing.Point(12, 60)
        Me.Label2.Size = New System.Drawing.Size(376, 20)
        Me.Button1.Location = New System.Drawing.Point(313, 85)
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.Text = "Cancel"
        Me.ClientSize = New System.Drawing.Size(400, 118)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.ProgressBar1, Me.Label2, Me.Button1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        ' With no control box the title bar offers no close button, so Button1 is the window's own
        ' way for the user to stop a job.
        Me.ControlBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Progress"
        Me.ResumeLayout(False)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' This only raises the flag and does not close the window; the running job has to read
        ' cancelled and stop itself.
        Forms.FormParent.cancelled = True
        ' Once pressed, the button stays disabled, because nothing in this class enables it again.
        Button1.Enabled = False
    End Sub
End Class
