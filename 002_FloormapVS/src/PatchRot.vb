' Shows a small form with a trackbar for setting the rotation angle of the parent form's selected
' patch plate. The constructor reads the stored angle from either the annular patch list or the
' tank row and plate grid, depending on CommonAtt.DrawAnnularPlate. Each scroll writes the angle
' back to the same store and redraws the patch over the plate bitmap on the parent's PictureBox3.
' Closing clears the parent's patch-editing state and redraws the whole plate.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing
Imports StructLibrary
Public Class PatchRot

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.BackColor = Common.CommonAtt.Colour_BackColour
        Me.ForeColor = Common.CommonAtt.Colour_ForeColourLight

        Dim p As New SinglePlateStruct
        Dim v As New TankData
        If Common.CommonAtt.DrawAnnularPlate = True Then
            TrackBar1.Value = AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(Forms.FormParent.SelectedPatch).Rotaton
        Else
            ' PlateCoor.Row and Plate are 1-based, so Row 3 reads index 2.
            TrackBar1.Value = TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PatchPlate(Forms.FormParent.SelectedPatch).Rotaton
        End If
        Label1.Text = "Angle: " + CStr(TrackBar1.Value)
    End Sub

    Private Sub TrackBar1_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBar1.Scroll
        ' Any exception here is swallowed, so a failed redraw leaves only the label updated.
        Try
            Label1.Text = "Angle: " + CStr(TrackBar1.Value)
            Dim a As New Patch
            Using g As Graphics = Forms.FormParent.PictureBox3.CreateGraphics

            Common.CommonAtt.PatchAngle = TrackBar1.Value
            If Common.CommonAtt.DrawAnnularPlate = True Then
                AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(Forms.FormParent.SelectedPatch).Rotaton = Common.CommonAtt.PatchAngle
                ' Putting back the base bitmap and forcing Update erases the patch drawn at the
                ' previous angle before it is drawn at the new one.
                Forms.FormParent.PictureBox3.Image = Common.CommonAttributes.PLATEBMP
                Forms.FormParent.PictureBox3.Update()
                a.DrawSelectedPatches_Annular(g, 0, 0, AnnularStruct.AnnPlate.PlateViewScale, Forms.FormParent.SelectedPatch, True, False)
            Else
                Dim v As New TankData
                Dim s As New SinglePlateStruct

                ' Values at or below zero become zero before they are copied into CommonAtt.
                If Form1.CurrentPlate <= 0 Then Form1.CurrentPlate = 0
                If Form1.CurrentRow <= 0 Then Form1.CurrentRow = 0

                Common.CommonAtt.CurrPlate = Form1.CurrentPlate
                Common.CommonAtt.CurrRow = Form1.CurrentRow

                Forms.FormParent.PictureBox3.Image = Common.CommonAttributes.PLATEBMP
                Forms.FormParent.PictureBox3.Update()
                a.DrawSelectedPatches(g, Common.CommonAtt.CurrRow - 1, Common.CommonAtt.CurrPlate - 1, SinglePlateStruct.PlateCoor.Scale, Forms.FormParent.SelectedPatch, True, False)

            End If
            End Using
            GC.Collect()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        closePlateRot()
        Me.Close()
    End Sub

    Private Sub closePlateRot()

        Forms.FormParent.ChangingPatch = False



        ' The plate is redrawn without the patch highlight before SelectedPatch is reset to 0.
        If Common.CommonAtt.DrawAnnularPlate = True Then
            Forms.FormParent.DrawAnnularPlate()
        Else
            Dim a As New DrawPlate
            a.OnlyDraw(Forms.FormParent.PictureBox3)
        End If

        Forms.FormParent.SelectedPatch = 0

    End Sub

    ''' <summary>
    ''' The same cleanup runs when the form is closed by any other means.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        closePlateRot()
        MyBase.OnClosing(e)
    End Sub
    Private Sub PatchRot_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim js As New Close_Form_effects
        js.close_form(Me)
    End Sub
End Class
