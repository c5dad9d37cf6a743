''' <summary>
''' A small modeless window that tells the user what a long job (printing, exporting) is doing.
''' </summary>
Public Class InformationForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label

    Public Sub New()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ClientSize = New System.Drawing.Size(300, 80)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
    End Sub
End Class
