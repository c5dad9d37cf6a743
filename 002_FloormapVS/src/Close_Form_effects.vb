''' <summary>
''' Fades a form out in 0.08 opacity steps, repainting each step; any exception is silently ignored.
''' </summary>
Public Class Close_Form_effects

    Public Sub close_form(ByVal form As Form)
        Try
            form.Opacity = 1


            While form.Opacity > 0

                form.Opacity -= 0.08
                form.Left += 0.5

                form.Update()

            End While

        Catch ex As Exception

        End Try

    End Sub

End Class
