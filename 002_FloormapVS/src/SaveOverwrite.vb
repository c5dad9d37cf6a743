''' <summary>
''' Yes/No prompt form: Button1 closes it with DialogResult.Yes, Button2 closes it with
''' DialogResult.No, Panel1 paints the system exclamation icon at its corner, and every close runs
''' Close_Form_effects.close_form on the form.
''' </summary>
Public Class SaveOverwrite


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' DialogResult is set before Close so the caller can read the answer once the form is
        ' gone.
        Me.DialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Me.DialogResult = Windows.Forms.DialogResult.No
        Me.Close()

    End Sub

    Private Sub Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint

        e.Graphics.DrawIcon(SystemIcons.Exclamation, 0, 0)

    End Sub

    Private Sub SaveOverwrite_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        Dim cfe As New Close_Form_effects()
        cfe.close_form(Me)

    End Sub

End Class
