' Handles mouse presses on the plate view picture box, either starting a new patch on the current
' plate or picking the existing patch under the cursor. In add mode a press grows the patch array
' of the current tank plate or annular plate by one slot, stores the start point in millimetres,
' and records the pixel start in PPStartPt and PatchPlateMouseDown. Otherwise the patches are
' hit-tested from the last index down, each rotated as it is drawn, and the first hit fills the
' selection fields, edit controls and CopiedPatchPlate. PlateXPos and PlateYPos convert a mouse
' position into plate coordinates measured from the plate's reference corner, and
' CopyCurrentPatchPlate repeats the copy step for a given index.
Option Explicit On
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Xml.Serialization
Imports System.Data.Odbc
Imports System.Runtime.Serialization.Formatters.Binary
Imports Microsoft.Win32
Imports Newtonsoft.Json

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to True on every press that reaches the end of the handler without an exception,
    ''' whichever mouse button was used.
    ''' </summary>
    Private PlateMouseDown As Boolean
    ''' <summary>
    ''' Raw pixel position of the most recent press; being Shared, it is one value for all Form1
    ''' instances and is written even when the handler's body failed.
    ''' </summary>
    Public Shared plateMouseX As Integer
    Public Shared plateMouseY As Integer
    ''' <summary>
    ''' True makes a left click create a new patch; False makes it select an existing one.
    ''' </summary>
    Public Shared AddPatch As Boolean
    Private PatchPlateMouseDown As Boolean
    ''' <summary>
    ''' Index into the active PatchPlate array. Slot 0 is filler that the add code creates and the
    ''' hit test skips, so real patches start at 1.
    ''' </summary>
    Private CurrentPatch As Integer
    ''' <summary>
    ''' Pixel position where the current new patch was started.
    ''' </summary>
    Private PPStartPt As Point
    Public SelectedPatch As Integer
    ''' <summary>
    ''' Pixel position of the press that selected a patch.
    ''' </summary>
    Private prevPatchX As Integer
    Private prevPatchY As Integer
    ''' <summary>
    ''' Armed only when a patch is hit while ShowPatches is True.
    ''' </summary>
    Private PatchMove As Boolean
    ''' <summary>
    ''' Width and height of the selected patch as stored in the patch, before Measure_Display
    ''' formats them.
    ''' </summary>
    Private currValW As Single
    Private currValH As Single
    ''' <summary>
    ''' Filled from the selected patch on every successful hit and by CopyCurrentPatchPlate.
    ''' </summary>
    Private CopiedPatchPlate As DataStruct.Patch


    ''' <summary>
    ''' Converts a pixel X into plate units, rounded to 2 decimals, and stores the result in
    ''' CommonAtt.PlateMouseX too. Left-referenced plates measure from the left edge;
    ''' right-referenced ones subtract the width and negate. With Scale 2, Left 10, Width 100 and X
    ''' 50, TL gives 25-5 = 20 and BR gives -(25-5-50) = 30. An unknown PlateRef leaves the default
    ''' 0.
    ''' </summary>
    Private Function PlateXPos(e As MouseEventArgs) As Single

        Try
            Select Case SinglePlateStruct.PlateCoor.PlateRef
                Case "BR"
                    Common.CommonAtt.PlateMouseX = -Math.Round(e.X / SinglePlateStruct.PlateCoor.Scale - (SinglePlateStruct.PlateCoor.PlateDimens.Left / SinglePlateStruct.PlateCoor.Scale) - SinglePlateStruct.PlateCoor.PlateDimens.Width / SinglePlateStruct.PlateCoor.Scale, 2)
                    PlateXPos = Common.CommonAtt.PlateMouseX
                Case "TR"
                    Common.CommonAtt.PlateMouseX = -Math.Round(e.X / SinglePlateStruct.PlateCoor.Scale - (SinglePlateStruct.PlateCoor.PlateDimens.Left / SinglePlateStruct.PlateCoor.Scale) - SinglePlateStruct.PlateCoor.PlateDimens.Width / SinglePlateStruct.PlateCoor.Scale, 2)
                    PlateXPos = Common.CommonAtt.PlateMouseX
                Case "BL"
                    Common.CommonAtt.PlateMouseX = Math.Round(e.X / SinglePlateStruct.PlateCoor.Scale - (SinglePlateStruct.PlateCoor.PlateDimens.Left / SinglePlateStruct.PlateCoor.Scale), 2)
                    PlateXPos = Common.CommonAtt.PlateMouseX
                Case "TL"
                    Common.CommonAtt.PlateMouseX = Math.Round(e.X / SinglePlateStruct.PlateCoor.Scale - (SinglePlateStruct.PlateCoor.PlateDimens.Left / SinglePlateStruct.PlateCoor.Scale), 2)
                    PlateXPos = Common.CommonAtt.PlateMouseX
            End Select
        Catch ex As Exception
            Return 0.0
        End Try
    End Function

    ''' <summary>
    ''' Y counterpart of PlateXPos: top-referenced plates measure down from the top edge,
    ''' bottom-referenced ones from the bottom. With Scale 2, Top 20, Height 200 and Y 60, TL gives
    ''' 30-10 = 20 and BL gives -(30-10-100) = 80.
    ''' </summary>
    Private Function PlateYPos(e As MouseEventArgs) As Single

        Try
            Select Case SinglePlateStruct.PlateCoor.PlateRef
                Case "BR"
                    Common.CommonAtt.PlateMouseY = -Math.Round(e.Y / SinglePlateStruct.PlateCoor.Scale - SinglePlateStruct.PlateCoor.PlateDimens.Top / SinglePlateStruct.PlateCoor.Scale - SinglePlateStruct.PlateCoor.PlateDimens.Height / SinglePlateStruct.PlateCoor.Scale, 2)
                    PlateYPos = Common.CommonAtt.PlateMouseY
                Case "BL"
                    Common.CommonAtt.PlateMouseY = -Math.Round(e.Y / SinglePlateStruct.PlateCoor.Scale - SinglePlateStruct.PlateCoor.PlateDimens.Top / SinglePlateStruct.PlateCoor.Scale - SinglePlateStruct.PlateCoor.PlateDimens.Height / SinglePlateStruct.PlateCoor.Scale, 2)
                    PlateYPos = Common.CommonAtt.PlateMouseY
                Case "TR"
                    Common.CommonAtt.PlateMouseY = Math.Round(e.Y / SinglePlateStruct.PlateCoor.Scale - (SinglePlateStruct.PlateCoor.PlateDimens.Top / SinglePlateStruct.PlateCoor.Scale), 2)
                    PlateYPos = Common.CommonAtt.PlateMouseY
                Case "TL"
                    Common.CommonAtt.PlateMouseY = Math.Round(e.Y / SinglePlateStruct.PlateCoor.Scale - (SinglePlateStruct.PlateCoor.PlateDimens.Top / SinglePlateStruct.PlateCoor.Scale), 2)
                    PlateYPos = Common.CommonAtt.PlateMouseY
            End Select
        Catch ex As Exception
            Return 0.0
        End Try
    End Function
    Private Sub PictureBox3_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox3.MouseDown
        Dim mx As New Matrix
        Dim MyPath As New GraphicsPath
        Dim i As Integer

        Try
            ' Only the left button creates or selects patches; other buttons just fall through to
            ' the bookkeeping at the end.
            If e.Button = System.Windows.Forms.MouseButtons.Left Then
                If AddPatch Then
                    If CommonAtt.DrawAnnularPlate Then

                        Try
                            ' Makes sure Annular_Patch has a slot at AnnularIndex. When the array
                            ' is Nothing, reading Length throws and the Catch creates it with
                            ' ReDim Preserve.
                            If AnnularIndex >= AnnularPatches.Annular_Patch.Length Then
                                ReDim Preserve AnnularPatches.Annular_Patch(AnnularIndex + 1)
                            End If
                        Catch ex As Exception
                            ReDim Preserve AnnularPatches.Annular_Patch(AnnularIndex + 1)
                        End Try

                        ' A Nothing PatchPlate array makes Length throw; the Catch creates one
                        ' filler slot, so the first real patch lands at index 1.
                        Try
                            CurrentPatch = AnnularPatches.Annular_Patch(AnnularIndex).PatchPlate.Length
                        Catch aex As Exception
                            ReDim AnnularPatches.Annular_Patch(AnnularIndex).PatchPlate(0)
                            CurrentPatch = AnnularPatches.Annular_Patch(AnnularIndex).PatchPlate.Length
                        End Try

                        ' Grows the array by one so that CurrentPatch, the old length, becomes a
                        ' valid index for the new patch.
                        ReDim Preserve AnnularPatches.Annular_Patch(AnnularIndex).PatchPlate(CurrentPatch)
                        ' The trackbar value is saved as the patch's Comment; selection later
                        ' reads it back into the trackbar.
                        AnnularPatches.Annular_Patch(AnnularIndex).PatchPlate(CurrentPatch).Comment = TrackBar21.Value

                        Dim pnt As New Patch
                        Dim StartPt As New PointF
                        StartPt = pnt.Get_Point_In_MM_Annular(e)
                        AnnularPatches.Annular_Patch(AnnularIndex).PatchPlate(CurrentPatch).StartPt = StartPt

                        PPStartPt.X = e.X
                        PPStartPt.Y = e.Y
                        PatchPlateMouseDown = True

                        Dim DestBounds As Rectangle
                        Dim DestBounds_2 As RectangleF

                        DestBounds = PictureBox3.RectangleToScreen(PictureBox3.ClientRectangle)

                        ' In annular mode PlateDimens is reset to the picture box's client size at
                        ' origin 0,0, replacing whatever the tank plate view left there.
                        PlateCoor.PlateDimens.X = 0
                        PlateCoor.PlateDimens.Y = 0
                        PlateCoor.PlateDimens.Width = DestBounds.Width
                        PlateCoor.PlateDimens.Height = DestBounds.Height

                        DestBounds_2 = PlateCoor.PlateDimens

                        DestBounds_2.X = DestBounds_2.X + DestBounds.X
                        DestBounds_2.Y = DestBounds_2.Y + DestBounds.Y

                    Else
                        MyPath.Reset()
                        MyPath.AddRectangle(PlateCoor.PlateDimens)

                        ' Same filler-slot handling as the annular branch, applied to the selected
                        ' tank plate, whose Row and Plate numbers are 1-based.
                        Try
                            CurrentPatch = Tank.Row(PlateCoor.Row - 1).Plates(PlateCoor.Plate - 1).PatchPlate.Length
                        Catch aex As Exception
                            ReDim Tank.Row(PlateCoor.Row - 1).Plates(PlateCoor.Plate - 1).PatchPlate(0)
                            CurrentPatch = Tank.Row(PlateCoor.Row - 1).Plates(PlateCoor.Plate - 1).PatchPlate.Length
                        End Try

                        ' Grows the tank plate's patch array by one; CurrentPatch, the old length,
                        ' indexes the new slot.
                        ReDim Preserve Tank.Row(PlateCoor.Row - 1).Plates(PlateCoor.Plate - 1).PatchPlate(CurrentPatch)
                        Tank.Row(PlateCoor.Row - 1).Plates(PlateCoor.Plate - 1).PatchPlate(CurrentPatch).Comment = TrackBar21.Value

                        Dim pnt As New Patch
                        Dim StartPt As New PointF
                        ' Tank plates take their start point from Get_Point_In_MM, annular plates
                        ' from Get_Point_In_MM_Annular.
                        StartPt = pnt.Get_Point_In_MM(e)
                        Tank.Row(PlateCoor.Row - 1).Plates(PlateCoor.Plate - 1).PatchPlate(CurrentPatch).StartPt = StartPt

                        PPStartPt.X = e.X
                        PPStartPt.Y = e.Y
                        PatchPlateMouseDown = True

                        Dim PlateDimenOffset As RectangleF
                        Dim DestBounds As Rectangle

                        PlateDimenOffset = PlateCoor.PlateDimens
                        DestBounds = PictureBox3.RectangleToScreen(PictureBox3.ClientRectangle)
                        PlateDimenOffset.X = PlateDimenOffset.X + DestBounds.X
                        PlateDimenOffset.Y = PlateDimenOffset.Y + DestBounds.Y

                    End If
                Else
                    Dim recPatch As Rectangle = New Rectangle

                    Try
                        If CommonAtt.DrawAnnularPlate Then
                            ' Walks down from the last patch so that the most recently added patch
                            ' wins where patches overlap; index 0 is skipped as filler.
                            For i = AnnularPatches.Annular_Patch(AnnularIndex).PatchPlate.Length - 1 To 1 Step -1

                                ' Annular patches are stored with Y measured up from the plate's
                                ' bottom edge, so the pixel top is bottom minus height minus the
                                ' scaled Y. recPatch is an integer Rectangle, so the scaled values
                                ' are rounded to whole pixels.
                                recPatch.Width = AnnularPatches.Annular_Patch(AnnularIndex).PatchPlate(i).Width * AnnularStruct.AnnPlate.PlateViewScale
                                recPatch.Height = AnnularPatches.Annular_Patch(AnnularIndex).PatchPlate(i).Height * AnnularStruct.AnnPlate.PlateViewScale
                                recPatch.X = AnnularStruct.AnnPlate.innerLeft + AnnularPatches.Annular_Patch(AnnularIndex).PatchPlate(i).X * AnnularStruct.AnnPlate.PlateViewScale
                                recPatch.Y = AnnularStruct.AnnPlate.bottom - recPatch.Height - AnnularPatches.Annular_Patch(AnnularIndex).PatchPlate(i).Y * AnnularStruct.AnnPlate.PlateViewScale


                                ' Runs for every patch tested, hit or not. The Comment is clamped
                                ' to the trackbar maximum, and any other failure, such as a value
                                ' below the minimum, sets the trackbar to 1.
                                Try
                                    Dim tempCom As Integer
                                    tempCom = AnnularPatches.Annular_Patch(AnnularIndex).PatchPlate(i).Comment
                                    If tempCom > TrackBar21.Maximum Then
                                        tempCom = TrackBar21.Maximum
                                    End If
                                    TrackBar21.Value = tempCom
                                Catch ex As Exception
                                    TrackBar21.Value = 1
                                End Try

                                MyPath.AddRectangle(recPatch)
                                ' The path is rotated about the rectangle's centre by the patch's
                                ' Rotaton in degrees, so the hit test follows the tilted outline
                                ' rather than the upright rectangle.
                                Dim pt As New PointF((recPatch.X + recPatch.Width / 2), (recPatch.Y + recPatch.Height / 2))
                                mx.Reset()
                                mx.RotateAt(AnnularPatches.Annular_Patch(AnnularIndex).PatchPlate(i).Rotaton, pt)
                                MyPath.Transform(mx)

                                ' IsVisible tests the mouse point against the rotated outline held
                                ' in MyPath.
                                If MyPath.IsVisible(e.X, e.Y) Then
                                    SelectedPatch = i
                                    PatchAngle = AnnularPatches.Annular_Patch(AnnularIndex).PatchPlate(i).Rotaton
                                    currValH = AnnularPatches.Annular_Patch(AnnularIndex).PatchPlate(SelectedPatch).Height
                                    currValW = AnnularPatches.Annular_Patch(AnnularIndex).PatchPlate(SelectedPatch).Width
                                    CurrentPatch = SelectedPatch
                                    ' Runs after CurrentPatch is set to the hit index.
                                    Update_PatChRadius()
                                    TextBox26.Text = Measure_Display(currValW)
                                    TextBox29.Text = Measure_Display(currValH)

                                    TextBox26.Update()
                                    TextBox29.Update()
                                    Label141.Text = "Selected Patch: " & CurrentPatch

                                    CopiedPatchPlate = AnnularPatches.Annular_Patch(AnnularIndex).PatchPlate(SelectedPatch)

                                    ' Moving is enabled only while patches are shown, but the
                                    ' patch is selected either way.
                                    If ShowPatches Then
                                        PatchMove = True
                                    End If

                                    prevPatchX = e.X
                                    prevPatchY = e.Y

                                    Exit For
                                Else
                                    ' The path is emptied on a miss so the next patch's rectangle
                                    ' is tested alone; the label is cleared and is only set again
                                    ' if a later patch is hit.
                                    Label141.Text = ""
                                    MyPath.Reset()
                                End If
                            Next
                        Else
                            ' Same top-down hit test for a tank plate. Here patch X and Y are
                            ' offsets from the plate's top-left corner, with no vertical flip.
                            For i = Tank.Row(PlateCoor.Row - 1).Plates(PlateCoor.Plate - 1).PatchPlate.Length - 1 To 1 Step -1
                                recPatch.X = PlateCoor.PlateDimens.X + Tank.Row(PlateCoor.Row - 1).Plates(PlateCoor.Plate - 1).PatchPlate(i).X * PlateCoor.Scale
                                recPatch.Y = PlateCoor.PlateDimens.Y + Tank.Row(PlateCoor.Row - 1).Plates(PlateCoor.Plate - 1).PatchPlate(i).Y * PlateCoor.Scale
                                recPatch.Width = Tank.Row(PlateCoor.Row - 1).Plates(PlateCoor.Plate - 1).PatchPlate(i).Width * PlateCoor.Scale
                                recPatch.Height = Tank.Row(PlateCoor.Row - 1).Plates(PlateCoor.Plate - 1).PatchPlate(i).Height * PlateCoor.Scale

                                ' Errors in the Comment-to-trackbar step are absorbed here so the
                                ' hit test still runs.
                                Try

                                    Try
                                        Dim tempCom As Integer
                                        tempCom = Tank.Row(PlateCoor.Row - 1).Plates(PlateCoor.Plate - 1).PatchPlate(i).Comment
                                        If tempCom > TrackBar21.Maximum Then
                                            tempCom = TrackBar21.Maximum
                                        End If
                                        TrackBar21.Value = tempCom
                                    Catch ex As Exception
                                        TrackBar21.Value = 1
                                    End Try

                                Catch ex As Exception

                                End Try

                                ' This loop empties the path before each rectangle rather than
                                ' only after a miss.
                                MyPath.Reset()
                                MyPath.AddRectangle(recPatch)
                                Dim pt As New PointF((recPatch.X + recPatch.Width / 2), (recPatch.Y + recPatch.Height / 2))

                                mx.Reset()
                                mx.RotateAt(Tank.Row(PlateCoor.Row - 1).Plates(PlateCoor.Plate - 1).PatchPlate(i).Rotaton, pt)
                                MyPath.Transform(mx)

                                If MyPath.IsVisible(e.X, e.Y) Then
                                    SelectedPatch = i
                                    PatchAngle = Tank.Row(PlateCoor.Row - 1).Plates(PlateCoor.Plate - 1).PatchPlate(SelectedPatch).Rotaton
                                    currValH = Tank.Row(PlateCoor.Row - 1).Plates(PlateCoor.Plate - 1).PatchPlate(SelectedPatch).Height
                                    currValW = Tank.Row(PlateCoor.Row - 1).Plates(PlateCoor.Plate - 1).PatchPlate(SelectedPatch).Width

                                    CurrentPatch = SelectedPatch
                                    Update_PatChRadius()

                                    TextBox26.Text = Measure_Display(currValW)
                                    TextBox29.Text = Measure_Display(currValH)

                                    TextBox26.Update()
                                    TextBox29.Update()
                                    Label141.Text = "Selected Patch: " & CurrentPatch

                                    ' A shape index outside the combo box's range is ignored and
                                    ' leaves the previous selection in place.
                                    Try
                                        ComboBox17.SelectedIndex = Tank.Row(PlateCoor.Row - 1).Plates(PlateCoor.Plate - 1).PatchPlate(SelectedPatch).PatchShape
                                    Catch aex As Exception

                                    End Try

                                    CopiedPatchPlate = Tank.Row(PlateCoor.Row - 1).Plates(PlateCoor.Plate - 1).PatchPlate(SelectedPatch)

                                    If ShowPatches Then
                                        PatchMove = True
                                    End If

                                    prevPatchX = e.X
                                    prevPatchY = e.Y

                                    ' The first hit ends the search, so a patch lower in the array
                                    ' under the same point is never selected.
                                    Exit For

                                Else
                                    MyPath.Reset()
                                End If
                            Next i
                        End If

                    Catch ex As Exception

                    End Try
                    ' In select mode the cursor becomes a hand and is confined to the picture
                    ' box's screen rectangle, whether or not a patch was hit.
                    PictureBox3.Cursor = Cursors.Hand
                    Cursor.Clip = PictureBox3.RectangleToScreen(PictureBox3.ClientRectangle)

                End If

            End If
            PlateMouseDown = True

        Catch ex As Exception

        End Try

        ' Recorded for every button and even after an exception inside the handler.
        plateMouseX = e.X
        plateMouseY = e.Y
    End Sub
    ''' <summary>
    ''' The parameter hides the CurrentPatch field, and the field is left unchanged. An index
    ''' outside the active PatchPlate array throws to the caller, since nothing here catches it.
    ''' </summary>
    Public Sub CopyCurrentPatchPlate(CurrentPatch As Integer)
        If CommonAtt.DrawAnnularPlate Then
            Label141.Text = "Selected Patch: " & CurrentPatch
            CopiedPatchPlate = AnnularPatches.Annular_Patch(AnnularIndex).PatchPlate(CurrentPatch)
        Else
            Label141.Text = "Selected Patch: " & CurrentPatch
            CopiedPatchPlate = Tank.Row(PlateCoor.Row - 1).Plates(PlateCoor.Plate - 1).PatchPlate(CurrentPatch)
        End If
    End Sub

End Class
