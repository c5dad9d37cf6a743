''' <summary>
''' Dialog that collects a start and end distance plus caption text and stores them in the last
''' vacuum entry of the currently selected plate in the shared tank data. The row and plate come
''' from 1-based values in CommonAtt, and the side decides whether the distances go into X or Y
''' fields. Load dismisses the dialog with Cancel when both boxes already hold equal integers.
''' Saving checks the entered range and returns OK only after the entry has been written.
''' </summary>
Public Class VacCaption


    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.BackColor = Common.CommonAtt.Colour_BackColour
        Me.ForeColor = Common.CommonAtt.Colour_ForeColourLight

    End Sub

    Private Sub VacCaption_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' If either box is not a plain integer, the conversion throws, the error is ignored and
        ' the dialog stays open.
        Try
            If Convert.ToInt32(TextBox1.Text) = Convert.ToInt32(TextBox2.Text) Then
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Me.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' cancel
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Dim b As New TankData
        Dim _Dist1 As Integer, _Dist2 As Integer
        Dim LastVacIndex As Integer
        Dim PlateStruct As New SinglePlateStruct

        ' The last element is the target, so the caller must already have added the new vacuum
        ' entry before showing this dialog.
        LastVacIndex = TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum.Length - 1

        Try
            _Dist1 = Forms.FormParent.Measure_ConvertToMM(TextBox1.Text)
        Catch ex As Exception
            MsgBox("Start value not valid")
            ' Setting DialogResult on a modal form dismisses it, so a bad start value closes the
            ' dialog with No rather than letting the user retry.
            Me.DialogResult = Windows.Forms.DialogResult.No
            Exit Sub
        End Try
        Try
            _Dist2 = Forms.FormParent.Measure_ConvertToMM(TextBox2.Text)
        Catch ex As Exception
            MsgBox("End value not valid")
            Me.DialogResult = Windows.Forms.DialogResult.No
            Exit Sub
        End Try
        ' The length check uses millimetres and runs before the direction check. For example,
        ' start 100 and end 130 gives 30, which is rejected; the dialog stays open because
        ' DialogResult is not set.
        If Math.Abs(_Dist2 - _Dist1) < 50 Then
            MsgBox("Length of weld inspection must be more than " & Forms.FormParent.Measure_Display(50) & " " & Common.CommonAtt.UnitTxt, , "")
            Exit Sub
        End If

        Try
            ' This rejects reversed input that passed the length check. For example, start 200 and
            ' end 100 gives an absolute difference of 100 but a difference of -100.
            If _Dist2 - _Dist1 <= 0 Then
                MsgBox("Invalid 'Start' or 'End' measure")
                Exit Sub
            End If

            ' Sides 1 and 3 store into X1/X2, and sides 2 and 4 store into Y1/Y2. For any other
            ' side, no coordinates are written, but the caption is still saved and OK is returned.
            Select Case Common.CommonAtt.CurrentSide
                Case 1
                    TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(LastVacIndex).X1 = Forms.FormParent.Measure_ConvertToMM(TextBox1.Text)
                    TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(LastVacIndex).X2 = Forms.FormParent.Measure_ConvertToMM(TextBox2.Text)
                    TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(LastVacIndex).Side = 1
                Case 2
                    TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(LastVacIndex).Y1 = Forms.FormParent.Measure_ConvertToMM(TextBox1.Text)
                    TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(LastVacIndex).Y2 = Forms.FormParent.Measure_ConvertToMM(TextBox2.Text)
                    TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(LastVacIndex).Side = 2
                Case 3
                    TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(LastVacIndex).X1 = Forms.FormParent.Measure_ConvertToMM(TextBox1.Text)
                    TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(LastVacIndex).X2 = Forms.FormParent.Measure_ConvertToMM(TextBox2.Text)
                    TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(LastVacIndex).Side = 3
                Case 4
                    TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(LastVacIndex).Y1 = Forms.FormParent.Measure_ConvertToMM(TextBox1.Text)
                    TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(LastVacIndex).Y2 = Forms.FormParent.Measure_ConvertToMM(TextBox2.Text)
                    TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(LastVacIndex).Side = 4
            End Select
            TankData.Tank.Row(Common.CommonAtt.CurrentVacRow - 1).Plates(Common.CommonAtt.CurrectVacPlate - 1).Vacuum(LastVacIndex).Caption = TextBox3.Text
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub VacCaption_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Runs the shared closing effect on every close path, whether the result is OK, Cancel or
        ' No.
        Dim c As New Close_Form_effects
        c.close_form(Me)
    End Sub
End Class
