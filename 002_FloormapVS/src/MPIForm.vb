''' <summary>
''' Dialog that records an MPI arc on the tank's annular ring from a start angle, an end angle and a
''' comment. While either angle box is edited, a label shows the arc length along the annular inner
''' diameter, converted for display by FormParent.Measure_Display. Clicking Button1 appends a new
''' entry to TankData.Tank.Annular.MPI, and the form then closes. If both boxes hold the same
''' integer at construction or load, the dialog returns Cancel and closes. Closing always runs
''' Close_Form_effects.close_form.
''' </summary>
Public Class MPIForm
    Dim StartAngle As Double = 0.0#
    Dim EndAngle As Double = 1.0#
    Public Sub New()
        InitializeComponent()
        Me.BackColor = Common.CommonAtt.Colour_BackColour
        Try
            ' Convert.ToInt32 throws on empty or non-integer text, and the empty Catch ignores it.
            ' The dialog then stays open.
            If Convert.ToInt32(TextBox1.Text) = Convert.ToInt32(TextBox2.Text) Then
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Me.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim TD As New TankData
        Dim counter As Integer
        Dim startValue, endValue As Double
        If Not Double.TryParse(TextBox1.Text, startValue) OrElse Not Double.TryParse(TextBox2.Text, endValue) Then
            Exit Sub
        End If
        ' Grows the array by one and uses the new last slot. When MPI is Nothing, reading Length
        ' throws, so the Catch creates a one-element array at index 0 instead.
        Try
            counter = TankData.Tank.Annular.MPI.Length
            ReDim Preserve TankData.Tank.Annular.MPI(counter)
        Catch ex As Exception
            ReDim TankData.Tank.Annular.MPI(0)
            counter = 0
        End Try
        TankData.Tank.Annular.MPI(counter).Comment = TextBox3.Text
        TankData.Tank.Annular.MPI(counter).EndAngle = TextBox2.Text
        TankData.Tank.Annular.MPI(counter).StartAngle = TextBox1.Text
        ' Angles wrap through 0. For example, start 350 and end 10 give a sweep of 360 - 350 + 10
        ' = 20 degrees.
        If CDbl(TextBox2.Text) < CDbl(TextBox1.Text) Then
            TankData.Tank.Annular.MPI(counter).SweepAngle = 360 - TextBox1.Text + TextBox2.Text
        Else
            TankData.Tank.Annular.MPI(counter).SweepAngle = TextBox2.Text - TextBox1.Text
        End If

        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub MPIForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            If Convert.ToInt32(TextBox1.Text) = Convert.ToInt32(TextBox2.Text) Then
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Me.Close()
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub MPIForm_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim temp As New Close_Form_effects
        temp.close_form(Me)
    End Sub

    Public Function CalculateDistance_String(angle As Double) As String
        '
        'Returns the arc distance along the inner diameter for the given angle
        '
        Return "Distance: " & CStr(CalculateDistance(angle)) & " " & Common.CommonAtt.UnitTxt
    End Function

    Public Function CalculateDistance(angle As Double) As Double
        ' Arc length is the circumference times angle / 360. For example, an inner diameter of
        ' 3600 and 90 degrees give about 11309.7 / 4 = 2827.4, before the display conversion.
        Return FormParent.Measure_Display((2 * Math.PI * (TankData.Tank.Annular.InnerDiameter / 2)) / 360 * angle)
    End Function

    Private Sub TextBox1_KeyUp(sender As Object, e As Windows.Forms.KeyEventArgs) Handles TextBox1.KeyUp
        ChangeDisplayDistance()
    End Sub

    Private Sub ChangeDisplayDistance()

        Dim angle As Double
        ' If either box fails to parse, the previous StartAngle and EndAngle are kept (initially 0
        ' and 1).
        Try
            StartAngle = Convert.ToDouble(TextBox1.Text)
            EndAngle = Convert.ToDouble(TextBox2.Text)
        Catch ex As Exception
        End Try
        angle = EndAngle - StartAngle
        ' Normalises the sweep into 0 to 360. For example, start 300 and end 30 give -270 + 360 =
        ' 90.
        If angle < 0 Then angle += 360
        If angle > 360.0 Then
            Dim i As Integer = CInt(Math.Floor(angle / 360))
            angle -= (i * 360)
        End If
        Label3.Text = CalculateDistance_String(angle)
    End Sub

    Private Sub TextBox2_KeyUp(sender As Object, e As Windows.Forms.KeyEventArgs) Handles TextBox2.KeyUp
        ChangeDisplayDistance()
    End Sub

End Class
