' Converts pointer positions on plate and annular views into plate units, normalises dragged patch
' rectangles, draws UT prove-up patches as semi-transparent rounded shapes, and builds a table of
' them with distances from each plate's datum corner. Every draw method builds its shape with
' RectangePath near the origin and picks the fill from the patch's validation state. Tank-plate
' views place the shape through the Graphics transform, while annular views transform the path
' itself. Shared module state drives the work: Tank and Annular_tracks hold the patches, and flags
' such as DrawUTProveUps, MeasurePatchPlateCentre, MeasureUTProveUpCentre and ToInches switch
' drawing and measuring modes. CreateList calls DistanceFromRefX and DistanceFromRefY, which call
' RotationDistance and GetAngle for rotated patches. Tank-plate patch arrays are read from index
' 1, annular ones from index 0.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Drawing.Drawing2D
Imports FloormapVS.Common

Public Class UTProveUP
    ''' <summary>
    ''' Outline colour for every patch shape; each draw method combines it with BorderWidth to make
    ''' its pen.
    ''' </summary>
    Private BorderColour As Color = Color.Black
    ''' <summary>
    ''' Fill used when a patch's Validate is anything other than DataStruct.Validation.Validated;
    ''' the alpha of 80 out of 255 lets the plate drawing show through.
    ''' </summary>
    Private FillColour_Unvalidated As Color = Color.FromArgb(80, 250, 0, 0)
    ''' <summary>
    ''' Fill for patches whose Validate equals Validated, with the same partial transparency.
    ''' </summary>
    Private FillColour_Validated As Color = Color.FromArgb(80, 40, 250, 40)
    Private UpperRefColour As Color = Color.FromArgb(80, 255, 250, 40)
    ''' <summary>
    ''' A GDI+ pen of width 0 draws a one-pixel line, so outlines keep the same thickness whatever
    ''' scale or rotation the transform applies.
    ''' </summary>
    Private BorderWidth As Integer = 0
    ''' <summary>
    ''' Shared brush used only by DrawUTProveUP_Plate, which overwrites its Color for each patch;
    ''' the other draw methods create their own brush.
    ''' </summary>
    Private bru As SolidBrush
    ''' <summary>
    ''' Assigned at the end of CreateList from FormParent.DataView1.Table.
    ''' </summary>
    Dim CommonDT As DataTable

    ''' <summary>
    ''' Creates the shared brush once; DrawUTProveUP_Plate replaces its aqua colour before every
    ''' fill.
    ''' </summary>
    Public Sub New()

        bru = New SolidBrush(Color.Aqua)

    End Sub

    ''' <summary>
    ''' Converts a pixel position on the drawn plate into plate units relative to the plate's
    ''' top-left corner. It removes the plate's pixel offset, divides by the pixels-per-unit scale,
    ''' and rounds to two decimals. Example: Scale 0.5, PlateDimens.Left 100 and e.X 350 give
    ''' 350/0.5 - 100/0.5 = 700 - 200 = 500.
    ''' </summary>
    Public Function Get_Point_In_MM(ByVal e As System.Drawing.PointF, ByVal Plate As SinglePlateStruct.SinglePlate) As System.Drawing.PointF
        Dim SP As New SinglePlateStruct
        Dim DPF As New PointF

        DPF.X = System.Math.Round(e.X / Plate.Scale - Plate.PlateDimens.Left / Plate.Scale, 2)
        DPF.Y = System.Math.Round(e.Y / Plate.Scale - Plate.PlateDimens.Top / Plate.Scale, 2)

        Return DPF

    End Function
    ''' <summary>
    ''' Converts a pixel position on an annular view into annular-plate units. X runs from the inner
    ''' left edge, or back from the inner right edge when the track starts at corner 3. Y is flipped
    ''' so it grows upward from the bottom edge.
    ''' </summary>
    Public Function Get_Point_In_MM_Annular(ByVal e As System.Drawing.PointF, ByVal AnnularNumber As Integer, ByVal Annular As AnnularStruct.Annular) As System.Drawing.PointF
        Dim DPF As New PointF

        Dim SP As New SinglePlateStruct
        ' Declared as Object, so the divisions below are late-bound under Option Strict Off.
        Dim PShViewScale As Object = Annular.PlateViewScale
        Dim AnnularOD As Integer = (Annular.innerRight - Annular.innerLeft) / PShViewScale
        ' An AnnularNumber past the end of Annular_tracks.Annular falls back to measuring from the
        ' inner left edge, the same as every corner other than 3.
        If AnnularNumber < Annular_tracks.Annular.Length Then
            Select Case Annular_tracks.Annular(AnnularNumber).StartCorner
                Case 2
                    DPF.X = Math.Round((e.X / PShViewScale) - (Annular.innerLeft / PShViewScale), 2)
                Case 3
                    ' The right edge is read from the shared AnnularStruct.AnnPlate rather than
                    ' from the Annular argument. Example: scale 2, innerRight 800 and e.X 700 give
                    ' 400 - 350 = 50.
                    DPF.X = Math.Round((AnnularStruct.AnnPlate.innerRight / PShViewScale) - (e.X / PShViewScale), 2)
                Case Else
                    DPF.X = Math.Round((e.X / PShViewScale) - (Annular.innerLeft / PShViewScale), 2)
            End Select
        Else
            DPF.X = Math.Round((e.X / PShViewScale) - (Annular.innerLeft / PShViewScale), 2)
        End If
        ' Screen Y grows downward, so the sign flip turns the result into a height above the
        ' bottom edge. Example: scale 2, bottom 400 and e.Y 300 give -(150 - 200) = 50.
        DPF.Y = -Math.Round((e.Y / PShViewScale) - (Annular.bottom / PShViewScale), 2)

        Return DPF

    End Function

    ''' <summary>
    ''' Turns the two drag corners of patch CurrentPatch into a top-left point plus a positive width
    ''' and height. The plate is chosen by SinglePlateStruct's PlateCoor, whose Row and Plate are
    ''' 1-based, hence the -1 on each index.
    ''' </summary>
    Public Function FinalizeDimensions(ByVal CurrentPatch As Integer) As Boolean
        Dim SP As New SinglePlateStruct
        Dim StartPoint As PointF = Tank.Row(SP.PlateCoor.Row - 1).Plates(SP.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).StartPt
        Dim EndPoint As PointF = Tank.Row(SP.PlateCoor.Row - 1).Plates(SP.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).EndPt
        Dim SPF As New PointF
        Dim LPF As New PointF


        ' Each axis is sorted on its own, so a drag in any direction yields the same rectangle.
        ' Example: StartPt (50,80) and EndPt (20,30) give X 20, Y 30, Width 30, Height 50.
        If StartPoint.X <= EndPoint.X Then
            SPF.X = StartPoint.X
            LPF.X = EndPoint.X
        Else
            SPF.X = EndPoint.X
            LPF.X = StartPoint.X

        End If

        If StartPoint.Y <= EndPoint.Y Then
            SPF.Y = StartPoint.Y
            LPF.Y = EndPoint.Y
        Else
            SPF.Y = EndPoint.Y
            LPF.Y = StartPoint.Y

        End If

        ' A drag with no extent on either axis is not stored as a patch: the array shrinks by one
        ' and False tells the caller nothing was written.
        If (LPF.X - SPF.X <= 0) Or (LPF.Y - SPF.Y <= 0) Then

            Try
                ' Using Length - 2 as the new upper bound drops the array's last element and keeps
                ' the rest. On an already empty array the ReDim throws and the error is swallowed.
                ReDim Preserve Tank.Row(SP.PlateCoor.Row - 1).Plates(SP.PlateCoor.Plate - 1).PatchPlate(Tank.Row(SP.PlateCoor.Row - 1).Plates(SP.PlateCoor.Plate - 1).PatchPlate.Length - 2)


            Catch
            End Try
            Return False

        End If

        FinalizeDimensions = True
        Tank.Row(SP.PlateCoor.Row - 1).Plates(SP.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).X = SPF.X
        Tank.Row(SP.PlateCoor.Row - 1).Plates(SP.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).Y = SPF.Y
        Tank.Row(SP.PlateCoor.Row - 1).Plates(SP.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).Width = LPF.X - SPF.X
        Tank.Row(SP.PlateCoor.Row - 1).Plates(SP.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).Height = LPF.Y - SPF.Y
        ' Both drag corners are cleared to (0,0) once X, Y, Width and Height hold the normalised
        ' rectangle.
        Tank.Row(SP.PlateCoor.Row - 1).Plates(SP.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).StartPt = New System.Drawing.PointF
        Tank.Row(SP.PlateCoor.Row - 1).Plates(SP.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).EndPt = New System.Drawing.PointF


    End Function
    ''' <summary>
    ''' Same normalising as FinalizeDimensions, for the annular patch list chosen by
    ''' Common.CommonAtt.AnnularIndex.
    ''' </summary>
    Public Function FinalizeAnnularDimensions(ByVal CurrentPatch As Integer) As Boolean
        Dim SP As New SinglePlateStruct

        ' Both corners come from the patch list at Common.CommonAtt.AnnularIndex. CurrentPatch
        ' must index an existing PatchPlate entry, because nothing in this method catches an
        ' out-of-range read.
        Dim StartPoint As PointF = AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).StartPt
        Dim EndPoint As PointF = AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).EndPt
        Dim SPF As New PointF
        Dim LPF As New PointF


        If StartPoint.X <= EndPoint.X Then
            SPF.X = StartPoint.X
            LPF.X = EndPoint.X
        Else
            SPF.X = EndPoint.X
            LPF.X = StartPoint.X

        End If

        If StartPoint.Y <= EndPoint.Y Then
            SPF.Y = StartPoint.Y
            LPF.Y = EndPoint.Y
        Else
            SPF.Y = EndPoint.Y
            LPF.Y = StartPoint.Y

        End If

        If (LPF.X - SPF.X <= 0) Or (LPF.Y - SPF.Y <= 0) Then

            Try
                ' As in FinalizeDimensions, a zero-extent drag removes the last PatchPlate
                ' element, and on an empty list the failing ReDim has no effect.
                ReDim Preserve AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate.Length - 2)
            Catch
            End Try
            Return False

        End If
        FinalizeAnnularDimensions = True
        AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).X = SPF.X
        AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).Y = SPF.Y
        AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).Width = LPF.X - SPF.X
        AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).Height = LPF.Y - SPF.Y
        AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).StartPt = New System.Drawing.PointF
        AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).EndPt = New System.Drawing.PointF


    End Function
    ''' <summary>
    ''' Draws each tank-plate patch by building its rounded path at the origin with RectangePath and
    ''' moving it into place through the Graphics transform. When printing a vertical plate, a
    ''' 90-degree turn about the plate's top-right corner is built into the same matrix first.
    ''' </summary>
    Public Sub DrawUTProveUP_Plate(ByVal g As Graphics, ByVal PlateCoor As SinglePlateStruct.SinglePlate, ByVal Row As Integer, ByVal Plate As Integer, ByVal ShowNumber As Boolean, ByVal Printing As Boolean)
        ' Nothing is drawn unless the global DrawUTProveUps switch is on.
        If DrawUTProveUps = True Then
            Try
                Dim dblScale As Double

                dblScale = PlateCoor.Scale

                If Tank.Row(Row).Plates(Plate).UTProveUp Is Nothing Then Exit Sub

                Dim LP As Integer = Tank.Row(Row).Plates(Plate).UTProveUp.Length - 1
                ' Element 0 of UTProveUp is never drawn, so an array holding only that element has
                ' nothing to show; the loop below starts at 1.
                If LP = 0 Then Exit Sub


                Dim ShpSP As New SinglePlateStruct
                Dim ShpGD As New GraphicsData


                Dim hb As New Drawing2D.HatchBrush(RefHatchStyle, RefColour, Color.White)

                Dim ShapePen As New Pen(BorderColour, BorderWidth)

                For Index As Integer = 1 To LP

                    ' A patch is skipped only when both its width and its height are zero; a patch
                    ' with one zero side still gets a path.
                    If Tank.Row(Row).Plates(Plate).UTProveUp(Index).Rect.Width = 0 And Tank.Row(Row).Plates(Plate).UTProveUp(Index).Rect.Height = 0 Then Continue For

                    Dim ShapeMatrix As New System.Drawing.Drawing2D.Matrix
                    ShapeMatrix.Reset()

                    If Printing = True Then

                        ' When printing, any transform left on the Graphics is cleared before the
                        ' per-patch matrix is set.
                        g.ResetTransform()


                        ' For vertical plates the matrix first shifts right by the plate width,
                        ' then turns 90 degrees (appended) about the plate's top-right corner.
                        ' That corner comes from the shared SinglePlateStruct.PlateCoor, not from
                        ' the PlateCoor argument.
                        If Tank.Row(Row).Plates(Plate).PlateOrientation.ToUpper = "V" Then

                            ShapeMatrix.Dispose()
                            ShapeMatrix = g.Transform
                            ShapeMatrix.Reset()


                            ShapeMatrix.Translate(SinglePlateStruct.PlateCoor.PlateDimens.Right - SinglePlateStruct.PlateCoor.PlateDimens.X, 0)
                            Dim CP As New PointF
                            CP = New PointF
                            CP.X = SinglePlateStruct.PlateCoor.PlateDimens.Right
                            CP.Y = SinglePlateStruct.PlateCoor.PlateDimens.Y
                            ShapeMatrix.RotateAt(90, CP, MatrixOrder.Append)

                            g.Transform = ShapeMatrix
                        End If
                    End If


                    Dim PlateRectangle As New RectangleF

                    PlateRectangle.Width = PlateCoor.PlateDimens.Width
                    PlateRectangle.Height = PlateCoor.PlateDimens.Height
                    PlateRectangle.X = PlateCoor.PlateDimens.X
                    PlateRectangle.Y = PlateCoor.PlateDimens.Y


                    Dim RotateCentre_NOT_USED_AsOnePoint As New PointF

                    ' Centre of the patch in pixels, used as the pivot for the patch's own
                    ' rotation. Example: plate X 100, Rect.X 40, Rect.Width 20 and scale 2 give
                    ' 100 + 80 + 20 = 200.
                    RotateCentre_NOT_USED_AsOnePoint.X = CSng(PlateRectangle.X + (Tank.Row(Row).Plates(Plate).UTProveUp(Index).Rect.X * dblScale) + Tank.Row(Row).Plates(Plate).UTProveUp(Index).Rect.Width * dblScale / 2)
                    RotateCentre_NOT_USED_AsOnePoint.Y = CSng(PlateRectangle.Y + (Tank.Row(Row).Plates(Plate).UTProveUp(Index).Rect.Y * dblScale) + Tank.Row(Row).Plates(Plate).UTProveUp(Index).Rect.Height * dblScale / 2)

                    Dim tempPatchPlateRect As New Rectangle
                    Dim NewtempPatchPlateRect As Rectangle = tempPatchPlateRect

                    NewtempPatchPlateRect.X = NewtempPatchPlateRect.X + 1
                    NewtempPatchPlateRect.Y = NewtempPatchPlateRect.Y + 1
                    NewtempPatchPlateRect.Width = CInt(Math.Round(PlateRectangle.Width / 100, MidpointRounding.ToEven))
                    NewtempPatchPlateRect.Height = CInt(Math.Round(PlateRectangle.Height / 100, MidpointRounding.ToEven))

                    ' The path rectangle stays at (0,0) with only its size scaled, and the matrix
                    ' carries the position. MidpointRounding.ToEven sends a scaled 12.5 to 12 and
                    ' 13.5 to 14.
                    tempPatchPlateRect.Width = Math.Round(Tank.Row(Row).Plates(Plate).UTProveUp(Index).Rect.Width * dblScale, MidpointRounding.ToEven)
                    tempPatchPlateRect.Height = Math.Round(Tank.Row(Row).Plates(Plate).UTProveUp(Index).Rect.Height * dblScale, MidpointRounding.ToEven)

                    ' Matrix.Translate prepends by default, so the patch offset applies to the
                    ' path before any print rotation already in the matrix. The RotateAt below is
                    ' appended, so it turns the placed shape about
                    ' RotateCentre_NOT_USED_AsOnePoint last.
                    ShapeMatrix.Translate(CSng(PlateRectangle.X + Tank.Row(Row).Plates(Plate).UTProveUp(Index).Rect.X * dblScale), CSng(PlateRectangle.Y + Tank.Row(Row).Plates(Plate).UTProveUp(Index).Rect.Y * dblScale))
                    ShapeMatrix.RotateAt(Tank.Row(Row).Plates(Plate).UTProveUp(Index).Rotaton, RotateCentre_NOT_USED_AsOnePoint, MatrixOrder.Append)

                    g.Transform = ShapeMatrix


                    Dim HatchWidth As Integer = 1
                    Dim cutShapePath As New Drawing2D.GraphicsPath()

                    'drawing the text has problems, especially for the 80 mm patch plates

                    cutShapePath.Dispose()
                    ' Asks for a corner radius of 1 plate unit. RectangePath scales it by dblScale
                    ' and adds the patch number when ShowNumber is set.
                    cutShapePath = RectangePath(tempPatchPlateRect, HatchWidth, dblScale, Index, ShowNumber, Printing)

                    If Tank.Row(Row).Plates(Plate).UTProveUp(Index).Validate = DataStruct.Validation.Validated Then
                        bru.Color = FillColour_Validated

                    Else
                        bru.Color = FillColour_Unvalidated

                    End If

                    ' Fill and outline use the same path, so the border lies exactly on the filled
                    ' edge.
                    g.FillPath(bru, cutShapePath)


                    g.DrawPath(ShapePen, cutShapePath)


                    ' Resetting after each patch stops its matrix from carrying over to the next
                    ' patch or to later drawing on the same Graphics.
                    g.ResetTransform()
                    cutShapePath.Dispose()
                    ShapeMatrix.Dispose()

                Next
                hb.Dispose()
                ShapePen.Dispose()


            Catch ex As Exception
                ' Any failure ends the whole loop, and the transform is reset so later drawing by
                ' the caller is not shifted.
                g.ResetTransform()
            End Try
        End If


    End Sub
    ''' <summary>
    ''' Draws an annular track's patches into a view where the whole track is rotated. Each path is
    ''' built centred on the origin, placed relative to the track baseline point (BX, BY), then
    ''' turned about that point by InitialAngle + AngleDeg. All of this transforms the path itself
    ''' rather than the Graphics. This method does not test DrawUTProveUps.
    ''' </summary>
    Public Sub DrawUTProveUP_Annular_Tank(ByVal g As Graphics, ByVal AnnularNumber As Integer, ByVal Scale As Double, ByVal Printing As Boolean, ByVal ShowNumber As Boolean, ByVal TranslateAndRotate As Boolean, ByVal TranslateAndRotateMatrix As Drawing2D.Matrix, ByVal AnnularBL As PointF, ByVal BX As Integer, ByVal BY As Integer, ByVal CX As Integer, ByVal CY As Integer, ByVal InitialAngle As Double, ByVal AngleDeg As Double)
        Dim Index As Integer
        Dim tempPatchPlateRect As New Rectangle


        Try

            ' Missing track data or an out-of-range AnnularNumber exits quietly with nothing
            ' drawn; annular patches are drawn from index 0.
            If Annular_tracks.Annular Is Nothing Then Exit Sub
            If AnnularNumber >= Annular_tracks.Annular.Length Then Exit Sub
            If Annular_tracks.Annular(AnnularNumber).UTProveUp Is Nothing Then Exit Sub
            Dim LP As Integer = Annular_tracks.Annular(AnnularNumber).UTProveUp.Length - 1


            Dim ShpSP As New SinglePlateStruct
            Dim ShpGD As New GraphicsData


            Dim SB As New SolidBrush(Color.Aqua)
            Dim hb As New Drawing2D.HatchBrush(RefHatchStyle, RefColour, Color.White)

            Dim ShapePen As New Pen(BorderColour, BorderWidth)

            ' Each patch has its own Try, so one bad entry is skipped and the rest still draw.
            For Index = 0 To LP
                Try
                    g.ResetTransform()
                    Dim RotationAngle As Integer = 360 - Annular_tracks.Annular(AnnularNumber).Theta


                    tempPatchPlateRect.Width = CInt(Annular_tracks.Annular(AnnularNumber).UTProveUp(Index).Rect.Width * Scale)
                    tempPatchPlateRect.Height = CInt(Annular_tracks.Annular(AnnularNumber).UTProveUp(Index).Rect.Height * Scale)

                    ' Centring the rectangle on the origin makes the later translation place the
                    ' patch's centre. CInt rounds half to even, so a width of 21 gives X =
                    ' CInt(-10.5) = -10.
                    tempPatchPlateRect.X = CInt(-tempPatchPlateRect.Width / 2)
                    tempPatchPlateRect.Y = CInt(-tempPatchPlateRect.Height / 2)


                    Dim NewtempPatchPlateRect As Rectangle = tempPatchPlateRect


                    'Check if centre checkbox is enabled or disabled
                    If MeasurePatchPlateCentre Then
                        NewtempPatchPlateRect.Width = CInt(tempPatchPlateRect.Width / 86 / 12)
                        NewtempPatchPlateRect.Height = CInt(tempPatchPlateRect.Height / 86 / 12)
                    Else
                        NewtempPatchPlateRect.Width = CInt(tempPatchPlateRect.Width / 2)
                        NewtempPatchPlateRect.Height = CInt(tempPatchPlateRect.Height / 2)
                        If NewtempPatchPlateRect.Width < 2 Or NewtempPatchPlateRect.Width < 2 Then
                            NewtempPatchPlateRect.Width = CInt(tempPatchPlateRect.Width / 1)
                            NewtempPatchPlateRect.Height = CInt(tempPatchPlateRect.Height / 1)
                        End If
                    End If


                    Dim HatchWidth As Integer = 1
                    Dim cutShapePath As New Drawing2D.GraphicsPath()
                    cutShapePath.Reset()
                    'drawing the text has problems, especially for the 80 mm patch plates
                    cutShapePath.Dispose()
                    cutShapePath = RectangePath(tempPatchPlateRect, HatchWidth, Scale, Index, ShowNumber, Printing)

                    Dim ShapeMatrix As New System.Drawing.Drawing2D.Matrix
                    ShapeMatrix.Reset()


                    Dim RotaionX As Single = Annular_tracks.Annular(AnnularNumber).Theta - (AnnularStruct.AnnPlate.innerRight - AnnularStruct.AnnPlate.innerLeft)

                    Dim EndPoint = CSng(((AnnularStruct.AnnPlate.innerRight - AnnularStruct.AnnPlate.innerLeft) * Scale) / 2)
                    Dim SCen_NOT_USED As New Point(AnnularBL.X + EndPoint, AnnularBL.Y - EndPoint)
                    Dim ptc As New PointF

                    Try
                        ' For most corners X runs right from BX. For corner 3 it runs back from
                        ' the far end, at the baseline length between (BX,BY) and (CX,CY). Y is
                        ' subtracted from BY, so a positive Rect.Y moves up the screen. Example:
                        ' BX 100, BY 500, Rect (30,10), Scale 2 and size 20x10 give (170, 475).
                        Select Case Annular_tracks.Annular(AnnularNumber).StartCorner
                            Case 2
                                ptc = New PointF(CSng((BX) + ((Annular_tracks.Annular(AnnularNumber).UTProveUp(Index).Rect.X * Scale) + tempPatchPlateRect.Width / 2)), CSng((BY) - ((Annular_tracks.Annular(AnnularNumber).UTProveUp(Index).Rect.Y * Scale) + tempPatchPlateRect.Height / 2)))
                            Case 3
                                ptc = New PointF(CSng(Forms.FormParent.VectorDistance2D(New Point(BX, BY), New Point(CX, CY)) + (BX) - ((Annular_tracks.Annular(AnnularNumber).UTProveUp(Index).Rect.X * Scale) + tempPatchPlateRect.Width / 2)), CSng((BY) - ((Annular_tracks.Annular(AnnularNumber).UTProveUp(Index).Rect.Y * Scale) + tempPatchPlateRect.Height / 2)))
                            Case Else
                                ptc = New PointF(CSng((BX) + ((Annular_tracks.Annular(AnnularNumber).UTProveUp(Index).Rect.X * Scale) + tempPatchPlateRect.Width / 2)), CSng((BY) - ((Annular_tracks.Annular(AnnularNumber).UTProveUp(Index).Rect.Y * Scale) + tempPatchPlateRect.Height / 2)))
                        End Select
                    Catch ex As Exception
                        ' If the corner lookup throws, the patch is placed as for the default
                        ' corner.
                        ptc = New PointF(CSng((BX) + ((Annular_tracks.Annular(AnnularNumber).UTProveUp(Index).Rect.X * Scale) + tempPatchPlateRect.Width / 2)), CSng((BY) - ((Annular_tracks.Annular(AnnularNumber).UTProveUp(Index).Rect.Y * Scale) + tempPatchPlateRect.Height / 2)))
                    End Try
                    Dim rotationCentre As New PointF(CSng((BX)), CSng(BY))


                    Dim patchCentre As New PointF(tempPatchPlateRect.X + tempPatchPlateRect.Width / 2, tempPatchPlateRect.Y + tempPatchPlateRect.Height / 2)

                    ShapeMatrix.Dispose()
                    ShapeMatrix = New System.Drawing.Drawing2D.Matrix

                    ' RotateAt is set first and the Translate is prepended, so the path moves to
                    ' ptc before being turned about (BX,BY) along with the track. The patch's own
                    ' Rotaton is not applied in this view.
                    ShapeMatrix.RotateAt(InitialAngle + AngleDeg, rotationCentre)
                    ShapeMatrix.Translate(ptc.X, ptc.Y)

                    ' Transforming the path's points directly leaves g untouched, so the brush and
                    ' pen work in plain device space.
                    cutShapePath.Transform(ShapeMatrix)

                    If Annular_tracks.Annular(AnnularNumber).UTProveUp(Index).Validate = DataStruct.Validation.Validated Then
                        SB.Color = FillColour_Validated

                    Else
                        SB.Color = FillColour_Unvalidated

                    End If


                    ' Fill and outline errors are swallowed separately, so a failed fill still
                    ' lets the outline draw.
                    Try
                        g.FillPath(SB, cutShapePath)
                    Catch ex As Exception

                    End Try

                    Try
                        g.DrawPath(ShapePen, cutShapePath)
                    Catch ex As Exception

                    End Try
                    g.ResetTransform()
                    cutShapePath.Dispose()
                    ShapeMatrix.Dispose()

                Catch ex As Exception

                End Try
            Next
            SB.Dispose()
            hb.Dispose()
            ShapePen.Dispose()


        Catch ex As Exception
            g.ResetTransform()
        End Try


    End Sub
    ''' <summary>
    ''' Draws the patches of one annular plate in its flat view. Each path is centred on the origin,
    ''' rotated by the patch's own Rotaton, then moved into place from the edges of
    ''' AnnularStruct.AnnPlate. X is mirrored for start corner 3, and Y is measured up from the
    ''' bottom edge.
    ''' </summary>
    Public Sub DrawUTProveUP_Annular(ByVal g As Graphics, ByVal AnnularNumber As Integer, ByVal Scale As Double, ByVal Printing As Boolean, ByVal ShowNumber As Boolean, ByVal TranslateAndRotate As Boolean, ByVal TranslateAndRotateMatrix As Drawing2D.Matrix)
        Dim Index As Integer
        Dim tempPatchPlateRect As New Rectangle

        If DrawUTProveUps = True Then


            Try
                ' These guards test the entry at the shared AnnularIndex, while the loop reads the
                ' entry at AnnularNumber. A Nothing Annular array throws here and ends in the
                ' outer Catch.
                If AnnularIndex >= Annular_tracks.Annular.Length Then Exit Sub
                If Annular_tracks.Annular(AnnularIndex).UTProveUp Is Nothing Then Exit Sub
                Dim LP As Integer = Annular_tracks.Annular(AnnularIndex).UTProveUp.Length - 1


                Dim ShpSP As New SinglePlateStruct
                Dim ShpGD As New GraphicsData


                Dim SB As New SolidBrush(Color.Aqua)
                Dim hb As New Drawing2D.HatchBrush(RefHatchStyle, RefColour, Color.White)

                Dim ShapePen As New Pen(BorderColour, BorderWidth)

                For Index = 0 To LP
                    Try
                        g.ResetTransform()


                        ' Scaled size in pixels, rounded half to even by CInt; X and Y then centre
                        ' the rectangle on the origin.
                        tempPatchPlateRect.Width = CInt(Annular_tracks.Annular(AnnularNumber).UTProveUp(Index).Rect.Width * Scale)
                        tempPatchPlateRect.Height = CInt(Annular_tracks.Annular(AnnularNumber).UTProveUp(Index).Rect.Height * Scale)

                        tempPatchPlateRect.X = CInt(-tempPatchPlateRect.Width / 2)
                        tempPatchPlateRect.Y = CInt(-tempPatchPlateRect.Height / 2)


                        Dim NewtempPatchPlateRect As Rectangle = tempPatchPlateRect
                        'Reduce the plate rectangle
                        NewtempPatchPlateRect.X += 1
                        NewtempPatchPlateRect.Y += 1


                        'Check if centre checkbox is enabled or disabled
                        If Common.CommonAtt.MeasureUTProveUpCentre Then
                            NewtempPatchPlateRect.Width = CInt(tempPatchPlateRect.Width * 10 / 24 / 86)
                            NewtempPatchPlateRect.Height = CInt(tempPatchPlateRect.Height * 10 / 24 / 86)

                            NewtempPatchPlateRect.Width = CInt(tempPatchPlateRect.Width / 84)
                            NewtempPatchPlateRect.Height = CInt(tempPatchPlateRect.Height / 84)
                            NewtempPatchPlateRect.Width = CInt(tempPatchPlateRect.Width / 90)
                            NewtempPatchPlateRect.Height = CInt(tempPatchPlateRect.Height / 90)

                            NewtempPatchPlateRect.Width = CInt(tempPatchPlateRect.Width / 200)
                            NewtempPatchPlateRect.Height = CInt(tempPatchPlateRect.Height / 200)
                            NewtempPatchPlateRect.Width = CInt(tempPatchPlateRect.Width / 2000)
                            NewtempPatchPlateRect.Height = CInt(tempPatchPlateRect.Height / 2000)

                        Else
                            NewtempPatchPlateRect.Width = CInt(tempPatchPlateRect.Width / 20)
                            NewtempPatchPlateRect.Height = CInt(tempPatchPlateRect.Height / 20)
                            If NewtempPatchPlateRect.Width < 2 Or NewtempPatchPlateRect.Width < 2 Then
                                NewtempPatchPlateRect.Width = CInt(tempPatchPlateRect.Width / 10)
                                NewtempPatchPlateRect.Height = CInt(tempPatchPlateRect.Height / 10)
                            End If
                        End If

                        Dim HatchWidth As Integer
                        Dim cutShapePath As New Drawing2D.GraphicsPath()
                        HatchWidth = 1
                        cutShapePath.Reset()
                        'drawing the text has problems, especially for the 80 mm patch plates
                        cutShapePath = RectangePath(tempPatchPlateRect, HatchWidth, Scale, Index, ShowNumber, Printing)

                        Dim ShapeMatrix As New System.Drawing.Drawing2D.Matrix

                        Try
                            Select Case Annular_tracks.Annular(AnnularNumber).StartCorner
                                Case 2
                                    ' Corner 2 and the default both measure X to the right from
                                    ' innerLeft; corner 3 measures it to the left from innerRight.
                                    ' Example: innerLeft 50, bottom 600, Rect (40,20), Scale 2 and
                                    ' size 30x10 move the path to (50+80+15, 600-(40+5)) = (145,
                                    ' 555).
                                    ShapeMatrix.Translate(CSng(AnnularStruct.AnnPlate.innerLeft + ((Annular_tracks.Annular(AnnularNumber).UTProveUp(Index).Rect.X * Scale) + tempPatchPlateRect.Width / 2)), CSng(AnnularStruct.AnnPlate.bottom - ((Annular_tracks.Annular(AnnularNumber).UTProveUp(Index).Rect.Y * Scale) + tempPatchPlateRect.Height / 2)))
                                Case 3
                                    ShapeMatrix.Translate(CSng(AnnularStruct.AnnPlate.innerRight - ((Annular_tracks.Annular(AnnularNumber).UTProveUp(Index).Rect.X * Scale) + tempPatchPlateRect.Width / 2)), CSng(AnnularStruct.AnnPlate.bottom - ((Annular_tracks.Annular(AnnularNumber).UTProveUp(Index).Rect.Y * Scale) + tempPatchPlateRect.Height / 2)))
                                Case Else
                                    ShapeMatrix.Translate(CSng(AnnularStruct.AnnPlate.innerLeft + ((Annular_tracks.Annular(AnnularNumber).UTProveUp(Index).Rect.X * Scale) + tempPatchPlateRect.Width / 2)), CSng(AnnularStruct.AnnPlate.bottom - ((Annular_tracks.Annular(AnnularNumber).UTProveUp(Index).Rect.Y * Scale) + tempPatchPlateRect.Height / 2)))

                            End Select
                        Catch ex As Exception
                            ShapeMatrix.Translate(CSng(AnnularStruct.AnnPlate.innerLeft + ((Annular_tracks.Annular(AnnularNumber).UTProveUp(Index).Rect.X * Scale) + tempPatchPlateRect.Width / 2)), CSng(AnnularStruct.AnnPlate.bottom - ((Annular_tracks.Annular(AnnularNumber).UTProveUp(Index).Rect.Y * Scale) + tempPatchPlateRect.Height / 2)))
                        End Try


                        ' The pivot is the centre of the origin-centred rectangle, so rounding
                        ' leaves it at 0 or half a pixel off. Example: width 21 gives X -10 and
                        ' centre -10 + 10.5 = 0.5.
                        Dim RotateCentre_NOT_USED_AsOnePoint As New PointF(CSng((tempPatchPlateRect.X) + (tempPatchPlateRect.Width / 2)), CSng((tempPatchPlateRect.Y) + (tempPatchPlateRect.Height / 2)))

                        ' RotateAt prepends by default, so the path turns about its own centre
                        ' first and only then takes the translation set above.
                        ShapeMatrix.RotateAt(Annular_tracks.Annular(AnnularNumber).UTProveUp(Index).Rotaton, RotateCentre_NOT_USED_AsOnePoint)
                        cutShapePath.Transform(ShapeMatrix)

                        If Annular_tracks.Annular(AnnularNumber).UTProveUp(Index).Validate = DataStruct.Validation.Validated Then
                            SB.Color = FillColour_Validated

                        Else
                            SB.Color = FillColour_Unvalidated

                        End If


                        Try
                            g.FillPath(SB, cutShapePath)
                        Catch ex As Exception

                        End Try

                        Try
                            g.DrawPath(ShapePen, cutShapePath)
                        Catch ex As Exception

                        End Try
                        g.ResetTransform()

                    Catch ex As Exception

                    End Try
                Next


            Catch ex As Exception
                g.ResetTransform()
            End Try
        End If


    End Sub
    ''' <summary>
    ''' Draws tank-plate patches in the full-tank view. It moves the Graphics origin to each patch
    ''' centre, taken from the plate rectangle in GraphicsData.DrawData, rotates there by the
    ''' patch's Rotaton, then draws the origin-centred path.
    ''' </summary>
    Public Sub DrawUTProveUP_Tank(ByVal g As Graphics, ByVal Row As Integer, ByVal Plate As Integer, ByVal Scale As Double, ByVal Printing As Boolean, ByVal ShowNumber As Boolean)


        Dim Index As Integer
        Dim tempPatchPlateRect As New Rectangle


        If DrawUTProveUps = True Then
            ' This check runs before the Try, so a Nothing UTProveUp leaves the Graphics
            ' untouched. Index 0 is skipped, as in DrawUTProveUP_Plate.
            If Tank.Row(Row).Plates(Plate).UTProveUp Is Nothing Then Exit Sub
            Try
                Dim LP As Integer = Tank.Row(Row).Plates(Plate).UTProveUp.Length - 1


                Dim ShpSP As New SinglePlateStruct


                Dim SB As New SolidBrush(Color.Aqua)
                Dim hb As New Drawing2D.HatchBrush(RefHatchStyle, RefColour, Color.White)

                Dim ShapePen As New Pen(BorderColour, BorderWidth)
                For Index = 1 To LP
                    Try

                        tempPatchPlateRect.Width = CInt(Tank.Row(Row).Plates(Plate).UTProveUp(Index).Rect.Width * Scale)
                        tempPatchPlateRect.Height = CInt(Tank.Row(Row).Plates(Plate).UTProveUp(Index).Rect.Height * Scale)

                        tempPatchPlateRect.X = CInt(-tempPatchPlateRect.Width / 2)
                        tempPatchPlateRect.Y = CInt(-tempPatchPlateRect.Height / 2)

                        ' Example: PlateRect.Left 50, Rect.X 100, Scale 0.5 and Rect.Width 40 give
                        ' a width of 20 and an origin X of 50 + 50 + 10 = 110. RotateTransform
                        ' prepends, so the rotation happens about this new origin, which is the
                        ' patch centre.
                        g.TranslateTransform(CSng(GraphicsData.DrawData.Row(Row).PlateArr(Plate).PlateRect.Left + Tank.Row(Row).Plates(Plate).UTProveUp(Index).Rect.X * Scale + tempPatchPlateRect.Width / 2), CSng(GraphicsData.DrawData.Row(Row).PlateArr(Plate).PlateRect.Top + Tank.Row(Row).Plates(Plate).UTProveUp(Index).Rect.Y * Scale + tempPatchPlateRect.Height / 2))
                        g.RotateTransform(Tank.Row(Row).Plates(Plate).UTProveUp(Index).Rotaton)


                        Dim NewtempPatchPlateRect As Rectangle = tempPatchPlateRect
                        'Reduce the plate rectangle
                        NewtempPatchPlateRect.X += 1
                        NewtempPatchPlateRect.Y += 1
                        NewtempPatchPlateRect.Width = CInt(tempPatchPlateRect.Width / 2000)
                        NewtempPatchPlateRect.Height = CInt(tempPatchPlateRect.Height / 2000)


                        Dim HatchWidth As Integer = 1
                        Dim cutShapePath As New Drawing2D.GraphicsPath()
                        'drawing the text has problems, especially for the 80 mm patch plates
                        cutShapePath.Dispose()
                        ' The radius and number text are sized with the shared
                        ' SinglePlateStruct.PlateCoor.Scale, not with the Scale argument used for
                        ' the rectangle.
                        cutShapePath = RectangePath(tempPatchPlateRect, HatchWidth, SinglePlateStruct.PlateCoor.Scale, Index, ShowNumber, Printing)

                        If Tank.Row(Row).Plates(Plate).UTProveUp(Index).Validate = DataStruct.Validation.Validated Then
                            SB.Color = FillColour_Validated

                        Else
                            SB.Color = FillColour_Unvalidated

                        End If
                        Try
                            g.FillPath(SB, cutShapePath)
                            g.DrawPath(ShapePen, cutShapePath)


                        Catch ex As Exception

                        End Try
                        ' Resetting after each patch undoes the TranslateTransform and
                        ' RotateTransform, which would otherwise build up from one patch to the
                        ' next.
                        g.ResetTransform()
                        cutShapePath.Dispose()

                    Catch

                    End Try
                Next
                SB.Dispose()
                hb.Dispose()
                ShapePen.Dispose()

            Catch
                g.ResetTransform()
            End Try

        End If


    End Sub
    ''' <summary>
    ''' Builds one closed figure: a rectangle with quarter-circle corners of radius rad (given in
    ''' plate units), plus a mark at the top-left corner unless MeasurePatchPlateCentre is set. It
    ''' can also add the patch number as text glyphs in the same path. A negative rad returns an
    ''' empty path.
    ''' </summary>
    Public Function RectangePath(ByVal plateRect As Rectangle, ByVal rad As Integer, ByVal scale As Double, ByVal PatchNumber As Integer, ByVal ShowNumber As Boolean, ByVal Printing As Boolean) As Drawing2D.GraphicsPath
        Dim buildPath As New Drawing2D.GraphicsPath()


        If rad < 0 Then GoTo FinishedProcess


        Dim SP As New SinglePlateStruct

        ' The radius is clamped in plate units to half the shorter side so opposite arcs fit, then
        ' converted to pixels with a floor of 1. Example: width 1 pixel and scale 2 give 0.5 < 2,
        ' so rad = CInt(0.25) = 0, which becomes 0 pixels and is raised to 1.
        If (plateRect.Width / scale) < (rad * 2) Then
            rad = CInt((plateRect.Width / scale) / 2)
        End If
        If (plateRect.Height / scale) < (rad * 2) Then
            rad = CInt((plateRect.Height / scale) / 2)
        End If

        rad = CInt(rad * scale)
        If rad = 0 Then rad = 1
        ' Create the Rounded Rectangle Routine
        Dim x As Double = plateRect.X
        Dim y As Double = plateRect.Y
        Dim w As Double = plateRect.Width
        Dim h As Double = plateRect.Height
        ' Eight points mark where each straight side meets a corner arc, rad in from the
        ' rectangle's corners. PointTZ sits rad/5 in from the top-left corner on both axes.
        Dim PointTL_TopLeft As New PointF(CSng(x + rad), CSng(y))
        Dim PointTR_TopRight As New PointF(CSng(x + w - rad), CSng(y))
        Dim PointRT As New PointF(CSng(x + w), CSng(y + rad))
        Dim PointRB As New PointF(CSng(x + w), CSng(y + h - rad))
        Dim PointBR_BottomRight As New PointF(CSng(x + w - rad), CSng(y + h))
        Dim PointBL_BottomLeft As New PointF(CSng(x + rad), CSng(y + h))
        Dim PointLB As New PointF(CSng(x), CSng(y + h - rad))
        Dim PointLT As New PointF(CSng(x), CSng(y + rad))
        Dim PointTZ As New PointF(CSng((x + rad / 5)), CSng(y + rad / 5))

        ' Each arc box is 2*rad square and tucked into its corner. GDI+ angles run clockwise from
        ' the positive X axis in screen space, so 270, 0, 90 and 180 start the top-right,
        ' bottom-right, bottom-left and top-left corners, and the outline is drawn clockwise.
        Dim PointRTArc As New RectangleF(PointTR_TopRight.X - rad, CSng(y), CSng(rad * 2), CSng(rad * 2))
        Dim PointRBArc As New RectangleF(PointTR_TopRight.X - rad, PointRB.Y - rad, CSng(rad * 2), CSng(rad * 2))
        Dim PointLBArc As New RectangleF(PointLB.X, PointLB.Y - rad, CSng(rad * 2), CSng(rad * 2))
        Dim PointLTArc As New RectangleF(CSng(x), CSng(y), CSng(rad * 2), CSng(rad * 2))

        buildPath.AddLine(PointTL_TopLeft, PointTR_TopRight)
        buildPath.AddArc(PointRTArc, 270, 90)

        buildPath.AddLine(PointRT, PointRB)
        buildPath.AddArc(PointRBArc, 0, 90)

        buildPath.AddLine(PointBR_BottomRight, PointBL_BottomLeft)
        buildPath.AddArc(PointLBArc, 90, 90)

        buildPath.AddLine(PointLB, PointLT)
        buildPath.AddArc(PointLTArc, 180, 90)

        ' The notch size is 10 pixels, cut to a quarter of the height when the rectangle is 10
        ' pixels tall or less. Example: a height of 8 gives 2.
        Dim TopTriangley As Double = 10
        If TopTriangley >= (PointBL_BottomLeft.Y - PointTL_TopLeft.Y) Then TopTriangley = (PointBL_BottomLeft.Y - PointTL_TopLeft.Y) / 4
        If MeasurePatchPlateCentre = False Then
            ' When the corner radius exceeds the notch size, a short diagonal through PointTZ is
            ' drawn inside the top-left arc. Otherwise a square notch TopTriangley wide is cut:
            ' right along the top, down, left to the side, then up to the arc start. The top-left
            ' arc is then added again so the figure ends back on the top edge.
            If rad > TopTriangley Then
                buildPath.AddLine(PointTL_TopLeft, PointTZ)
                buildPath.AddLine(PointTZ, PointLT)
                buildPath.AddArc(PointLTArc, 180, 90)
            Else
                Dim PointNotchTop As New PointF
                Dim PointNotchCorner As New PointF
                Dim PointNotchLeft As New PointF

                PointNotchTop.Y = y
                PointNotchTop.X = x + TopTriangley

                PointNotchCorner.X = PointNotchTop.X
                PointNotchCorner.Y = y + TopTriangley

                PointNotchLeft.Y = y + TopTriangley
                PointNotchLeft.X = x


                buildPath.AddLine(PointTL_TopLeft, PointNotchTop)
                buildPath.AddLine(PointNotchTop, PointNotchCorner)
                buildPath.AddLine(PointNotchCorner, PointNotchLeft)
                buildPath.AddLine(PointNotchLeft, PointLT)
                buildPath.AddArc(PointLTArc, 180, 90)
            End If
        End If


        ' Text is skipped for a PatchNumber of 0 or less, so index 0 never gets a label.
        If PatchNumber <= 0 Then GoTo FinishedProcess
        If ShowNumber = False Then GoTo FinishedProcess
        'Add the text

        Dim textSizeHeight As Double = (PointBL_BottomLeft.Y - PointTL_TopLeft.Y) / scale / 2
        Dim textSizeWidth As Double = (PointRT.X - PointLT.X) / scale / 2
        If textSizeWidth = 0 Or textSizeHeight = 0 Then GoTo FinishedProcess

        Dim textSize As Double
        If textSizeHeight > textSizeWidth Then
            textSize = textSizeWidth / PatchNumber.ToString.Length
        Else
            textSize = textSizeHeight / PatchNumber.ToString.Length

        End If


        Dim PointNumber As New PointF
        ' The text box starts at the middle of the top edge and half the height down, then moves
        ' back by half the em size and one more pixel to the left. Example: x 0, rad 2, size 40x20
        ' and em 5 give (18 - 2.5 + 2 - 1, 10 - 2.5) = (16.5, 7.5).
        PointNumber.X = CSng((((PointTR_TopRight.X - PointTL_TopLeft.X) / 2) - ((textSize * scale) / 2)) + PointTL_TopLeft.X - 1)
        PointNumber.Y = CSng((((PointBL_BottomLeft.Y - PointTL_TopLeft.Y) / 2) - ((textSize * scale) / 2)) + PointTL_TopLeft.Y)

        Try

            ' The glyphs become extra figures in the path. With the default alternate fill mode,
            ' they show as unfilled holes where they lie over the rectangle. A font error is
            ' ignored and the shape is returned without text.
            buildPath.AddString(PatchNumber.ToString, Common.CommonAtt.font.FontFamily, Common.CommonAtt.font.Style, CSng(textSize * scale), PointNumber, StringFormat.GenericDefault)

        Catch ex As Exception

        End Try


FinishedProcess:

        ' Closes the open figure before the path is returned.
        buildPath.CloseFigure()

        Return buildPath


    End Function
    ''' <summary>
    ''' Stores radius in the Comment field of the chosen patch, either an annular patch when
    ''' isAnnular is set or a tank-plate patch otherwise, then repaints PictureBox3 on the parent
    ''' form.
    ''' </summary>
    Public Sub Round_the_patch(ByVal Row As Integer, ByVal Plate As Integer, ByVal AnnularNumber As Integer, ByVal selectedPatch As Integer, ByVal radius As Integer, ByVal isAnnular As Boolean)

        If isAnnular Then
            Annular_tracks.Annular(AnnularNumber).UTProveUp(selectedPatch).Comment = radius
            Dim DrawAn As New DrawAnnulars
            Dim AnnularScale = Common.CommonAtt.AnnularScale

            ' The annular view is redrawn for the shared AnnularIndex rather than AnnularNumber. A
            ' clone of the bitmap is kept in CommonAttributes.PLATEBMP and shown in PictureBox3.
            CommonAttributes.PLATEBMP = DrawAn.DrawAnnular(Forms.FormParent.PictureBox3, AnnularScale, AnnularIndex, False, False).Clone
            Forms.FormParent.PictureBox3.Image = CommonAttributes.PLATEBMP
        Else


            Tank.Row(Row).Plates(Plate).UTProveUp(selectedPatch).Comment = radius

            Dim DrawBK As New DrawPlate

            ' Update makes the picture box paint its invalid area at once instead of waiting for
            ' the message loop.
            DrawBK.OnlyDraw(Forms.FormParent.PictureBox3)
            Forms.FormParent.PictureBox3.Update()
        End If
    End Sub
    Public Overridable Sub Dispose()

    End Sub
    Public Sub SaveList()

    End Sub
    Public Sub MakeChange(ByVal Row As Integer, ByVal Column As Integer, ByVal NewVal As String)


    End Sub
    ''' <summary>
    ''' Rebuilds the patch list grid with one row per tank-plate patch, from index 1 up. Each row
    ''' holds the 1-based row and plate, the plate's datum corner in words, the patch's position
    ''' from that corner and its size, in millimetres or inches as ToInches selects.
    ''' </summary>
    Public Sub CreateList()
        Try

            Forms.FormParent.DataView1.Table = Nothing

            Dim DT2 As New DataTable
            DT2.Reset()
            DT2.TableName = "Patch Plates"

            DT2.Columns.Add("Row")
            DT2.Columns.Add("Plate")
            DT2.Columns.Add("Plate Reference")
            DT2.Columns.Add("Patch ID")
            ' The column captions carry the unit, so the rows below must write to the column set
            ' created here.
            If ToInches = False Then
                DT2.Columns.Add("X Coordinate (mm)")
                DT2.Columns.Add("Y Coordinate (mm)")
                DT2.Columns.Add("Height (mm)")
                DT2.Columns.Add("Width (mm)")
            Else
                DT2.Columns.Add("X Coordinate (Inches)")
                DT2.Columns.Add("Y Coordinate (Inches)")
                DT2.Columns.Add("Height (Inches)")
                DT2.Columns.Add("Width (Inches)")

            End If

            Try
                ' Each loop level has its own Try, so a row or plate whose arrays are Nothing (the
                ' Length access throws) is skipped and the list still fills from the rest.
                For RowL As Integer = 0 To Tank.Row.Length - 1
                    Try
                        For PlateL As Integer = 0 To Tank.Row(RowL).Plates.Length - 1
                            Try
                                For Index As Integer = 1 To Tank.Row(RowL).Plates(PlateL).UTProveUp.Length - 1
                                    Try
                                        Dim DR As DataRow = DT2.NewRow
                                        DR("Row") = RowL + 1
                                        DR("Plate") = PlateL + 1

                                        Dim PlateRef As String = Tank.Row(RowL).Plates(PlateL).TankDatum
                                        ' An unrecognised TankDatum leaves Plate Reference empty,
                                        ' and both distance functions then return 0.
                                        Select Case PlateRef
                                            Case "BR"
                                                DR("Plate Reference") = "Bottom-Right"
                                            Case "BL"
                                                DR("Plate Reference") = "Bottom-Left"
                                            Case "TL"
                                                DR("Plate Reference") = "Top-Left"
                                            Case "TR"
                                                DR("Plate Reference") = "Top-Right"
                                        End Select

                                        DR("Patch ID") = Index

                                        Dim DistanceFromRef As New PointF

                                        DistanceFromRef.X = DistanceFromRefX(RowL, PlateL, Index, PlateRef)
                                        DistanceFromRef.Y = DistanceFromRefY(RowL, PlateL, Index, PlateRef)

                                        If ToInches = False Then 'To Millimeters

                                            DR("X Coordinate (mm)") = Math.Round(DistanceFromRef.X, 0)
                                            DR("Y Coordinate (mm)") = Math.Round(DistanceFromRef.Y, 0)

                                            ' Sizes are shown to the nearest 10 mm using
                                            ' Math.Round's default half-to-even rule. Example:
                                            ' 1234 gives 123.4, then 123, then 1230; 125 gives
                                            ' 12.5, then 12, then 120.
                                            DR("Height (mm)") = Math.Round((System.Math.Round((Tank.Row(RowL).Plates(PlateL).UTProveUp(Index).Rect.Height / 10), 0)) * 10, 0)
                                            DR("Width (mm)") = Math.Round((System.Math.Round((Tank.Row(RowL).Plates(PlateL).UTProveUp(Index).Rect.Width / 10), 0)) * 10, 0)

                                        Else
                                            ' Inch coordinates keep three decimals, while inch
                                            ' sizes are written without rounding.
                                            DR("X Coordinate (Inches)") = Math.Round(Forms.FormParent.MMtoInch(DistanceFromRef.X), 3)
                                            DR("Y Coordinate (Inches)") = Math.Round(Forms.FormParent.MMtoInch(DistanceFromRef.Y), 3)

                                            DR("Height (Inches)") = Forms.FormParent.MMtoInch(Tank.Row(RowL).Plates(PlateL).UTProveUp(Index).Rect.Height)
                                            DR("Width (Inches)") = Forms.FormParent.MMtoInch(Tank.Row(RowL).Plates(PlateL).UTProveUp(Index).Rect.Width)

                                        End If

                                        DT2.Rows.Add(DR)
                                    Catch ex As Exception

                                    End Try
                                Next

                            Catch ex As Exception

                            End Try


                        Next
                    Catch ex As Exception

                    End Try

                Next

            Catch ex As Exception
            End Try


            ' The new table is bound to DataGrid2.
            Forms.FormParent.DataGrid2.DataSource = DT2

            CommonDT = Nothing
            CommonDT = Forms.FormParent.DataView1.Table


        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns the patch's distance along the plate's X direction from its datum corner. The
    ''' plate's extent along X is PlateLength for orientation H and PlateWidth otherwise. BR and TR
    ''' measure back from that far edge, while BL and TL measure from zero. Any failure returns 0.
    ''' </summary>
    Public Function DistanceFromRefX(ByVal RowIndex As Integer, ByVal PlateIndex As Integer, ByVal PatchLoop As Integer, ByVal PlateRef As String) As Double

        Try

            Dim PlateLength As Double
            If Tank.Row(RowIndex).Plates(PlateIndex).PlateOrientation = "H" Then
                Dim SP = Tank.Row(RowIndex).Plates(PlateIndex)
                PlateLength = Tank.Row(RowIndex).Plates(PlateIndex).PlateLength
            Else
                Dim SP = Tank.Row(RowIndex).Plates(PlateIndex)
                PlateLength = Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth
            End If

            Dim PatchX As Double = Tank.Row(RowIndex).Plates(PlateIndex).UTProveUp(PatchLoop).Rect.X
            ' Here PatchY holds the patch width and PatchWidth holds its height; both are passed
            ' to RotationDistance as its width and height.
            Dim PatchY As Double = Tank.Row(RowIndex).Plates(PlateIndex).UTProveUp(PatchLoop).Rect.Width
            Dim PatchWidth As Double = Tank.Row(RowIndex).Plates(PlateIndex).UTProveUp(PatchLoop).Rect.Height
            Dim PatchHeight As Double
            ' A positive rotation replaces X with the X of the patch's top-left corner after
            ' turning about its centre; negative angles are left unadjusted.
            If Tank.Row(RowIndex).Plates(PlateIndex).UTProveUp(PatchLoop).Rotaton > 0 Then

                Dim Rect As Point = RotationDistance(PatchX, Tank.Row(RowIndex).Plates(PlateIndex).UTProveUp(PatchLoop).Rect.Y, PatchY, PatchWidth, Tank.Row(RowIndex).Plates(PlateIndex).UTProveUp(PatchLoop).Rotaton)
                PatchX = Rect.X
            End If

            ' Centre mode overrides even the rotated value with the unrotated centre. Example:
            ' PlateLength 2000, Rect.X 300, width 100 and datum BR give 2000 - 350 = 1650.
            If MeasureUTProveUpCentre Then
                PatchX = Tank.Row(RowIndex).Plates(PlateIndex).UTProveUp(PatchLoop).Rect.X + PatchY / 2
            End If

            Select Case PlateRef
                Case "BR"
                    DistanceFromRefX = PlateLength - PatchX
                Case "BL" 'Bottom Left
                    DistanceFromRefX = PatchX
                Case "TL"
                    DistanceFromRefX = PatchX
                Case "TR"
                    DistanceFromRefX = PlateLength - PatchX

            End Select

        Catch ex As Exception
            DistanceFromRefX = 0
        End Try

    End Function
    ''' <summary>
    ''' Returns the patch's distance along the plate's Y direction from its datum corner; the extent
    ''' is PlateWidth for H and PlateLength otherwise. Rect.Y grows from the top, so the bottom
    ''' datums BR and BL measure back from the extent, while TL and TR use Y as it is. Any failure
    ''' returns 0.
    ''' </summary>
    Public Function DistanceFromRefY(ByVal RowIndex As Integer, ByVal PlateIndex As Integer, ByVal PatchLoop As Integer, ByVal PlateRef As String) As Double

        Try

            Dim PlateLength As Double
            If Tank.Row(RowIndex).Plates(PlateIndex).PlateOrientation = "H" Then
                Dim SP = Tank.Row(RowIndex).Plates(PlateIndex)
                PlateLength = Tank.Row(RowIndex).Plates(PlateIndex).PlateWidth
            Else
                Dim SP = Tank.Row(RowIndex).Plates(PlateIndex)
                PlateLength = Tank.Row(RowIndex).Plates(PlateIndex).PlateLength
            End If


            Dim PatchY As Double = Tank.Row(RowIndex).Plates(PlateIndex).UTProveUp(PatchLoop).Rect.Y
            ' Here PatchX holds the patch width and PatchWidth its height, matching
            ' RotationDistance's width and height parameters.
            Dim PatchX As Double = Tank.Row(RowIndex).Plates(PlateIndex).UTProveUp(PatchLoop).Rect.Width
            Dim PatchWidth As Double = Tank.Row(RowIndex).Plates(PlateIndex).UTProveUp(PatchLoop).Rect.Height
            Dim PatchHeight As Double
            If Tank.Row(RowIndex).Plates(PlateIndex).UTProveUp(PatchLoop).Rotaton > 0 Then

                Dim Rect As Point = RotationDistance(Tank.Row(RowIndex).Plates(PlateIndex).UTProveUp(PatchLoop).Rect.X, PatchY, PatchX, PatchWidth, Tank.Row(RowIndex).Plates(PlateIndex).UTProveUp(PatchLoop).Rotaton)
                PatchY = Rect.Y
            End If

            If MeasureUTProveUpCentre Then
                ' Example: extent 1500, Rect.Y 200, height 60 and datum BL give 1500 - 230 = 1270
                ' in centre mode, or 1500 - 200 = 1300 otherwise for an unrotated patch.
                PatchY = Tank.Row(RowIndex).Plates(PlateIndex).UTProveUp(PatchLoop).Rect.Y + PatchWidth / 2
            End If

            Select Case PlateRef
                Case "BR"
                    DistanceFromRefY = PlateLength - PatchY
                Case "BL" 'Bottom Left
                    DistanceFromRefY = PlateLength - PatchY
                Case "TL"
                    DistanceFromRefY = PatchY
                Case "TR"
                    DistanceFromRefY = PatchY

            End Select

        Catch ex As Exception
            DistanceFromRefY = 0
        End Try

    End Function
    ''' <summary>
    ''' Finds where a rectangle's top-left corner ends up after rotating it about its centre by
    ''' RotationAngle degrees, clockwise on screen with Y pointing down. The corner lies on a circle
    ''' whose radius is half the diagonal. Its X offset is the radius times the sine of the angle
    ''' minus the corner's own angle from vertical, and Y follows from Pythagoras. Results are
    ''' rounded to whole units.
    ''' </summary>
    Private Function RotationDistance(ByVal X As Double, ByVal Y As Double, ByVal PatchWidth As Double, ByVal PatchHeight As Double, ByVal RotationAngle As Integer) As System.Drawing.Point
        Dim scale As Double
        Dim CentreX As Double
        Dim CentreY As Double
        Dim Radius As Double
        Dim UnknownPointX As Double
        Dim UnknownPointY As Double
        Dim Opposite As Double
        Dim SinTheta As Double
        Dim SinDeg As Double
        Dim AdjSq As Double
        Dim AdjSqrt As Double

        CentreX = X + (PatchWidth / 2)
        CentreY = Y + (PatchHeight / 2)
        Radius = Math.Sqrt((PatchWidth / 2) ^ 2 + (PatchHeight / 2) ^ 2)
        ' Opposite is the angle in degrees between the centre-to-corner line and the vertical. At
        ' RotationAngle 0 the sine term equals -width/2, so the corner stays at X.
        Opposite = GetAngle((PatchWidth / 2), CentreX, CentreY, Radius)

        SinTheta = Sin((RotationAngle - Opposite) * PI / 180)
        SinDeg = Radius * SinTheta
        AdjSq = Radius ^ 2 - SinDeg ^ 2

        ' Sqrt(Sqrt(a^2)) is the square root of |AdjSq|, so a tiny negative value from rounding
        ' still gives a real number.
        AdjSqrt = Sqrt(Sqrt(AdjSq ^ 2))
        If AdjSq < 0 Then
            UnknownPointY = CentreY - -AdjSqrt
        Else
            UnknownPointY = CentreY - AdjSqrt
        End If


        ' The square root only gives a corner above the centre. Between 90 and 270 degrees past
        ' Opposite the corner lies below it, so Y is reflected about CentreY. Example: X 0, Y 0
        ' and size 40x30 give centre (20,15), radius 25 and Opposite 53.13. At 90 degrees, X = 20
        ' + 15 = 35 and Y = 15 - 20 = -5. At 180 degrees, X = 40 and Y reflects from 0 to 30.
        If RotationAngle > 90 + Opposite And RotationAngle < 270 + Opposite Then
            UnknownPointY = (CentreY * 2) - UnknownPointY
        End If

        SinDeg = SinDeg + CentreX

        ' CInt rounds half to even, so a corner at 2.5 becomes 2.
        Return New Point With {.X = CInt(SinDeg), .Y = CInt(UnknownPointY)}

    End Function
    ''' <summary>
    ''' Returns asin(opposite/radius), converted from radians to degrees.
    ''' </summary>
    Private Function GetAngle(ByVal opposite As Double, ByVal CenX As Double, ByVal CenY As Double, ByVal radius As Double) As Double

        Return (Asin(opposite / radius)) * (180 / PI)
    End Function

End Class
