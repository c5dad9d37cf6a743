''' <summary>
''' Log viewer form with the shared background colour; its button just closes it.
''' </summary>
Public Class Import_log
    Public Sub New()
        InitializeComponent()
        Me.BackColor = Common.CommonAtt.Colour_BackColour
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
