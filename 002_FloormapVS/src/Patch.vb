' Turns mouse positions into millimetre points, turns a dragged start and end point into a stored
' patch rectangle, draws patch outlines on a single plate, on a flat annular view and on an
' annular placed around a circle, and lists patch positions in a grid. Every drawing method sizes
' a rectangle from the stored width and height, derives a corner radius from the patch's Comment
' text, asks patchpath for the outline and then places it by translation and rotation. State is
' shared through TankData, AnnularPatch and Common.CommonAtt, whose MeasurePatchPlateCentre flag
' switches colours, markers and measured points. Plate patch arrays are read from index 1, annular
' ones from index 0.
Imports System.Drawing.Drawing2D
Imports MilaBex
Imports System.Math
Public Class Patch

    ''' <summary>
    ''' Border colour used when patches are measured at their corner; when MeasurePatchPlateCentre
    ''' is set, the drawing methods use PatchBorderColourCentre instead.
    ''' </summary>
    Dim PatchBorderColour As Color = Color.Blue
    Dim PatchBorderColourCentre As Color = Color.Red
    ''' <summary>
    ''' Alpha 80 out of 255 makes the fill see-through, so the plate drawing under a patch still
    ''' shows.
    ''' </summary>
    Dim PatchFillColour As Color = Color.FromArgb(80, 40, 40, 255)
    Dim PatchFillColourCentre As Color = Color.FromArgb(80, 40, 40, 255)
    Dim PatchUpperRefColour As Color = Color.FromArgb(80, 255, 250, 40)
    ''' <summary>
    ''' A pen width of 0 makes GDI+ draw the thinnest line the device allows whatever the scale
    ''' transform, so patch borders stay one pixel wide when zoomed.
    ''' </summary>
    Dim BorderWidth As Integer = 0
    ''' <summary>
    ''' Assigned at the end of CreateList from DataView1's table.
    ''' </summary>
    Private CommonDT As DataTable
    ''' <summary>
    ''' Square, Rectangle and Circle round all four corners by the patch radius. Tombstone rounds
    ''' only the top two.
    ''' </summary>
    Public Enum PatchShape
        Square
        Tombstone
        Rectangle
        Circle
    End Enum
    ''' <summary>
    ''' Converts a mouse position on the plate view to plate millimetres: the pixel divided by
    ''' scale, minus the plate's left or top offset also divided by scale, rounded to 2 decimals.
    ''' Example: e.X 250, Left 50, Scale 0.5 gives 500 - 100 = 400 mm.
    ''' </summary>
    Function Get_Point_In_MM(ByVal e As System.Windows.Forms.MouseEventArgs) As System.Drawing.PointF


        Dim Pt As System.Drawing.PointF
        Dim S As New SinglePlateStruct

        Pt.X = System.Math.Round(e.X / S.PlateCoor.Scale - S.PlateCoor.PlateDimens.Left / S.PlateCoor.Scale, 2)
        Pt.Y = System.Math.Round(e.Y / S.PlateCoor.Scale - S.PlateCoor.PlateDimens.Top / S.PlateCoor.Scale, 2)
        Get_Point_In_MM = Pt
    End Function
    ''' <summary>
    ''' Converts a mouse position on the annular view to millimetres, with X measured rightward from
    ''' innerLeft and Y measured upward from the bottom edge, both rounded to 2 decimals.
    ''' </summary>
    Function Get_Point_In_MM_Annular(ByVal e As System.Windows.Forms.MouseEventArgs) As System.Drawing.PointF

        Dim S As New SinglePlateStruct
        Dim Pt As System.Drawing.PointF
        Dim Scale = AnnularStruct.AnnPlate.PlateViewScale
        Dim Annulartraks As Integer = (AnnularStruct.AnnPlate.innerRight - AnnularStruct.AnnPlate.innerLeft) / Scale
        ' Grows both annular arrays to AnnularIndex + 1 entries so the StartCorner lookup below
        ' cannot run past the end for a newly selected track.
        If TankData.Annular_tracks.Annular.Length <= Common.CommonAtt.AnnularIndex Then
            ReDim Preserve TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex)
            ReDim Preserve GraphicsData.DrawData.Annular_data(Common.CommonAtt.AnnularIndex)
        End If

        ' StartCorner 0, 1, 2 and 3 all measure X from innerLeft. Any other value leaves X at 0.
        Select Case TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).StartCorner
            Case 0, 1
                'bottom right rect
                Pt.X = Math.Round(e.X / Scale - AnnularStruct.AnnPlate.innerLeft / Scale, 2)
            Case 2
                'bottom left rect
                Pt.X = Math.Round(e.X / Scale - AnnularStruct.AnnPlate.innerLeft / Scale, 2)
            Case 3
                'top left rect
                Pt.X = Math.Round(e.X / Scale - AnnularStruct.AnnPlate.innerLeft / Scale, 2)

        End Select
        ' Screen Y grows downward, so the difference from bottom is negated to make distances
        ' above the bottom edge positive. Example: Scale 2, bottom 600, e.Y 400 gives -(200 - 300)
        ' = 100 mm.
        Pt.Y = -Math.Round(e.Y / Scale - AnnularStruct.AnnPlate.bottom / Scale, 2)
        Get_Point_In_MM_Annular = Pt
    End Function


    ''' <summary>
    ''' Turns the drag points StartPt and EndPt of the given plate patch into an X, Y, Width, Height
    ''' rectangle, whichever way the drag went. Returns False and removes the last array entry when
    ''' the drag has no width or no height; otherwise stores the rectangle, resets both drag points
    ''' to (0,0) and returns True. Example: start (120,80), end (40,200) gives X 40, Y 80, Width 80,
    ''' Height 120.
    ''' </summary>
    Function FinalizeDimensions(ByVal CurrentPatch As Integer) As Boolean


        Dim S As New SinglePlateStruct


        Dim s_Point As System.Drawing.PointF = TankData.Tank.Row(S.PlateCoor.Row - 1).Plates(S.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).StartPt
        Dim E_Point As System.Drawing.PointF = TankData.Tank.Row(S.PlateCoor.Row - 1).Plates(S.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).EndPt
        Dim S_ As New System.Drawing.PointF
        Dim E_ As New System.Drawing.PointF
        ' Sorting each axis separately puts S_ at the top-left corner and E_ at the bottom-right,
        ' so the width and height computed below are never negative.
        If s_Point.X <= E_Point.X Then
            S_.X = s_Point.X
            E_.X = E_Point.X
        Else
            S_.X = E_Point.X
            E_.X = s_Point.X
        End If
        If s_Point.Y <= E_Point.Y Then
            S_.Y = s_Point.Y
            E_.Y = E_Point.Y
        Else
            S_.Y = E_Point.Y
            E_.Y = s_Point.Y
        End If

        ' A zero-area drag, such as a single click without movement, is not kept as a patch.
        If E_.X - S_.X <= 0 Or E_.Y - S_.Y <= 0 Then
            Try
                ' Upper bound Length - 2 shortens the array by one element, dropping the last
                ' entry, which is the patch being created when CurrentPatch is the last index; any
                ' error from the resize is ignored.
                ReDim Preserve TankData.Tank.Row(S.PlateCoor.Row - 1).Plates(S.PlateCoor.Plate - 1).PatchPlate(TankData.Tank.Row(S.PlateCoor.Row - 1).Plates(S.PlateCoor.Plate - 1).PatchPlate.Length - 2)
            Catch ex As Exception
            End Try
            Return False
        Else

            TankData.Tank.Row(S.PlateCoor.Row - 1).Plates(S.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).X = S_.X
            TankData.Tank.Row(S.PlateCoor.Row - 1).Plates(S.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).Y = S_.Y
            TankData.Tank.Row(S.PlateCoor.Row - 1).Plates(S.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).Width = E_.X - S_.X
            TankData.Tank.Row(S.PlateCoor.Row - 1).Plates(S.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).Height = E_.Y - S_.Y
            ' The drag points are cleared only after the rectangle holds the result, so a later
            ' call on this same patch sees (0,0) for both and takes the zero-area branch.
            TankData.Tank.Row(S.PlateCoor.Row - 1).Plates(S.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).StartPt = New PointF
            TankData.Tank.Row(S.PlateCoor.Row - 1).Plates(S.PlateCoor.Plate - 1).PatchPlate(CurrentPatch).EndPt = New PointF
            Return True
        End If
    End Function

    ''' <summary>
    ''' Same normalisation as FinalizeDimensions, applied to the patch list of the annular track
    ''' selected by Common.CommonAtt.AnnularIndex.
    ''' </summary>
    Function FinalizeAnnularDimensions(ByVal CurrentPatch As Integer) As Boolean

        Dim S As New SinglePlateStruct


        Dim s_Point As System.Drawing.PointF = AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).StartPt
        Dim E_Point As System.Drawing.PointF = AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).EndPt
        Dim S_ As New System.Drawing.PointF
        Dim E_ As New System.Drawing.PointF
        If s_Point.X <= E_Point.X Then
            S_.X = s_Point.X
            E_.X = E_Point.X
        Else
            S_.X = E_Point.X
            E_.X = s_Point.X
        End If
        If s_Point.Y <= E_Point.Y Then
            S_.Y = s_Point.Y
            E_.Y = E_Point.Y
        Else
            S_.Y = E_Point.Y
            E_.Y = s_Point.Y
        End If
        ' A drag with zero width or height shortens this track's patch list by one element and
        ' reports False.
        If E_.X - S_.X <= 0 Or E_.Y - S_.Y <= 0 Then
            Try
                ReDim Preserve AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate.Length - 2)
            Catch ex As Exception
            End Try
            Return False
        Else

            AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).X = S_.X
            AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).Y = S_.Y
            AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).Width = E_.X - S_.X
            AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).Height = E_.Y - S_.Y
            AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).StartPt = New PointF
            AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(CurrentPatch).EndPt = New PointF
            Return True
        End If

    End Function

    ''' <summary>
    ''' Draws every patch of one plate, from index 1 up, filled and outlined, positioning each
    ''' relative to the plate's drawn rectangle in GraphicsData and rotating it about its own
    ''' centre. The Graphics transform is set per patch and reset afterwards; any exception stops
    ''' the remaining patches and resets the transform.
    ''' </summary>
    Sub DrawTankPatches(ByVal g As System.Drawing.Graphics, ByVal Row As Integer, ByVal Plate As Integer, ByVal Scale As Double, ByVal ShowNumber As Boolean, ByVal Printing As Boolean)

        Try
            If TankData.Tank.Row(Row).Plates(Plate).PatchPlate Is Nothing Then Exit Sub
            Dim PatchCount As Integer = TankData.Tank.Row(Row).Plates(Plate).PatchPlate.Length - 1
            ' Length 1 means only the index 0 entry exists, so there is nothing to draw.
            If PatchCount = 0 Then Exit Sub
            Dim S As New SinglePlateStruct


            Dim myBrushb4 As New SolidBrush(Color.Aqua)

            If Common.CommonAtt.MeasurePatchPlateCentre Then
                myBrushb4.Color = PatchFillColourCentre
            Else
                myBrushb4.Color = PatchFillColour
            End If
            Dim DrawData_1 = New GraphicsData

            Dim HatchBrushb4 As New HatchBrush(Common.CommonAtt.RefHatchStyle, Common.CommonAtt.RefColour, Color.White)
            Dim myPen4 As New Pen(PatchBorderColour, BorderWidth)
            If Common.CommonAtt.MeasurePatchPlateCentre Then
                myPen4.Color = PatchBorderColourCentre
            End If

            Dim Loop1 As Integer
            Dim PlateRectB As New RectangleF
            ' Index 0 is skipped; plate patches are stored from index 1.
            For Loop1 = 1 To PatchCount
                PlateRectB.Width = TankData.Tank.Row(Row).Plates(Plate).PatchPlate(Loop1).Width * Scale
                PlateRectB.Height = TankData.Tank.Row(Row).Plates(Plate).PatchPlate(Loop1).Height * Scale

                PlateRectB.X = GraphicsData.DrawData.Row(Row).PlateArr(Plate).PlateRect.X
                PlateRectB.Y = GraphicsData.DrawData.Row(Row).PlateArr(Plate).PlateRect.Y


                Dim myMatrix = New Matrix
                myMatrix.Reset()
                Dim Pt3 As New PointF

                ' Pt3 is the patch centre in view pixels: plate corner plus scaled patch offset
                ' plus half the scaled size.
                Pt3.X = PlateRectB.X + TankData.Tank.Row(Row).Plates(Plate).PatchPlate(Loop1).X * Scale + PlateRectB.Width / 2
                Pt3.Y = PlateRectB.Y + TankData.Tank.Row(Row).Plates(Plate).PatchPlate(Loop1).Y * Scale + PlateRectB.Height / 2


                Dim rect As Rectangle
                Dim rectt = rect
                rectt.X += 1
                rectt.Y += 1
                rectt.Width = PlateRectB.Width / 100
                rectt.Height = PlateRectB.Height / 100

                ' rect keeps X and Y at 0, so the outline is built from the origin and the matrix
                ' below moves that origin to the patch's top-left corner.
                rect.Width = PlateRectB.Width
                rect.Height = PlateRectB.Height


                ' Translate first, then RotateAt with Append, so the rotation is applied after the
                ' move and turns the patch about its on-screen centre Pt3 rather than about the
                ' view origin.
                myMatrix.Translate(PlateRectB.X + TankData.Tank.Row(Row).Plates(Plate).PatchPlate(Loop1).X * Scale, PlateRectB.Y + TankData.Tank.Row(Row).Plates(Plate).PatchPlate(Loop1).Y * Scale)


                myMatrix.RotateAt(TankData.Tank.Row(Row).Plates(Plate).PatchPlate(Loop1).Rotaton, Pt3, MatrixOrder.Append)

                g.Transform = myMatrix

                Dim Size As Single
                Try
                    ' Comment holds the corner setting as whole-number text; dividing by 100 here
                    ' and again below, then multiplying by half the shorter side, turns it into a
                    ' radius in millimetres.
                    Size = (Convert.ToInt32(TankData.Tank.Row(Row).Plates(Plate).PatchPlate(Loop1).Comment)) / 100
                Catch ex As Exception
                    ' If Comment does not parse, Size 1 still passes through the scaling below,
                    ' giving a radius of one hundredth of half the shorter side.
                    Size = 1
                End Try

                Dim GP As New GraphicsPath
                ' Declared Integer, so the shorter side is rounded to a whole millimetre before
                ' halving.
                Dim minimumsidelength As Integer
                If TankData.Tank.Row(Row).Plates(Plate).PatchPlate(Loop1).Width < TankData.Tank.Row(Row).Plates(Plate).PatchPlate(Loop1).Height Then
                    minimumsidelength = TankData.Tank.Row(Row).Plates(Plate).PatchPlate(Loop1).Width
                Else
                    minimumsidelength = TankData.Tank.Row(Row).Plates(Plate).PatchPlate(Loop1).Height
                End If
                ' Example: Comment 2500 on an 80 by 60 mm patch gives 25 / 100 * 30 = 7.5 mm;
                ' Comment 10000 gives the full half side, 30 mm, so the short sides become fully
                ' rounded.
                Size = Size / 100 * (minimumsidelength / 2)
                ' The radius is passed in millimetres; patchpath multiplies it by Scale and clamps
                ' it to the rectangle.
                GP = patchpath(TankData.Tank.Row(Row).Plates(Plate).PatchPlate(Loop1).PatchShape, rect, Size, Scale, Loop1, ShowNumber, Printing)
                g.FillPath(myBrushb4, GP)
                g.DrawPath(myPen4, GP)
                ' Clearing the transform per patch stops one patch's matrix from being combined
                ' with the next one's.
                g.ResetTransform()
            Next

        Catch ex As Exception
            ' Leaves g without a leftover patch transform when drawing stops on an error.
            g.ResetTransform()
        End Try

    End Sub
    ''' <summary>
    ''' Draws every patch of an annular track on the flat annular view, from index 0 up. Each
    ''' outline is built centred on the origin, rotated about that centre and then moved so its
    ''' centre sits at the scaled patch position, with X measured from innerLeft and Y upward from
    ''' bottom. A failing patch is skipped without stopping the loop.
    ''' </summary>
    Public Sub DrawPatches_Annular(ByVal g As System.Drawing.Graphics, ByVal AnnularNumber As Integer, ByVal Scale As Double, ByVal Printing As Boolean, ByVal ShowNumber As Boolean,
                                  ByVal TranslateAndRotate As Boolean, ByVal TranslateAndRotateMatrix As System.Drawing.Drawing2D.Matrix)
        Try

            If AnnularPatch.AnnularPatches.Annular_Patch Is Nothing Then Exit Sub
            If AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate Is Nothing Then Exit Sub
            ' PatchCount is the last index, and the loop below includes index 0.
            Dim PatchCount As Integer = AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate.Length - 1
            Dim S As New SinglePlateStruct


            Dim myBrushb4 As New SolidBrush(Color.Aqua)

            Dim HatchBrushb4 As New HatchBrush(Common.CommonAtt.RefHatchStyle, Common.CommonAtt.RefColour, Color.White)
            If Common.CommonAtt.MeasurePatchPlateCentre Then
                myBrushb4.Color = PatchFillColourCentre
            Else
                myBrushb4.Color = PatchFillColour
            End If

            Dim myPen4 As New Pen(PatchBorderColour, BorderWidth)
            If Common.CommonAtt.MeasurePatchPlateCentre Then
                myPen4.Color = PatchBorderColourCentre
            End If

            Dim Loop1 As Integer
            Dim PlateRect1 As Rectangle

            For Loop1 = 0 To PatchCount
                Try
                    g.ResetTransform()
                    PlateRect1.Width = AnnularPatch.AnnularPatches.Annular_Patch(AnnularNumber).PatchPlate(Loop1).Width * Scale
                    PlateRect1.Height = AnnularPatch.AnnularPatches.Annular_Patch(AnnularNumber).PatchPlate(Loop1).Height * Scale
                    ' Centring the rectangle on the origin lets the RotateAt about Pt, the
                    ' rectangle centre, turn the patch about its own middle.
                    PlateRect1.X = -(PlateRect1.Width / 2)
                    PlateRect1.Y = -(PlateRect1.Height / 2)
                    Dim rectt = PlateRect1
                    rectt.X += 1
                    rectt.Y += 1
                    If Common.CommonAtt.MeasurePatchPlateCentre Then
                        rectt.Width = (PlateRect1.Width / 2000)
                        rectt.Height = (PlateRect1.Height / 2000)
                    Else
                        rectt.Width = (PlateRect1.Width / 20)
                        rectt.Height = (PlateRect1.Height / 20)
                        If rectt.Width < 2 Or rectt.Width < 2 Then
                            rectt.Width = (PlateRect1.Width / 10)
                            rectt.Height = (PlateRect1.Height / 10)
                        End If
                    End If
                    Dim Size As Single
                    Try

                        ' Comment is parsed as an integer and the radius becomes Comment / 10000
                        ' times half the shorter side; if parsing fails the radius stays 1 mm.
                        Size = (Convert.ToInt32(AnnularPatch.AnnularPatches.Annular_Patch(AnnularNumber).PatchPlate(Loop1).Comment)) / 100
                        Dim minimumsidelength As Integer
                        If AnnularPatch.AnnularPatches.Annular_Patch(AnnularNumber).PatchPlate(Loop1).Width < AnnularPatch.AnnularPatches.Annular_Patch(AnnularNumber).PatchPlate(Loop1).Height Then
                            minimumsidelength = AnnularPatch.AnnularPatches.Annular_Patch(AnnularNumber).PatchPlate(Loop1).Width
                        Else
                            minimumsidelength = AnnularPatch.AnnularPatches.Annular_Patch(AnnularNumber).PatchPlate(Loop1).Height
                        End If
                        Size = Size / 100 * (minimumsidelength / 2)

                    Catch ex As Exception
                        Size = 1
                    End Try
                    Dim GP As New GraphicsPath
                    GP.Reset()
                    GP = patchpath(AnnularPatch.AnnularPatches.Annular_Patch(AnnularNumber).PatchPlate(Loop1).PatchShape,
                                   PlateRect1,
                                   Size,
                                   Scale,
                                   Loop1,
                                   ShowNumber,
                                   Printing)
                    Dim Mat As New Matrix
                    Try

                        ' Each StartCorner branch applies the same move: centre X = innerLeft + X
                        ' * Scale + half width, centre Y = bottom - Y * Scale - half height.
                        ' Example: innerLeft 100, X 50, Scale 2 and a 20 mm wide patch give 100 +
                        ' 100 + 20 = 220.
                        Select Case TankData.Annular_tracks.Annular(AnnularNumber).StartCorner
                            Case 2
                                Mat.Translate(AnnularStruct.AnnPlate.innerLeft + AnnularPatch.AnnularPatches.Annular_Patch(AnnularNumber).PatchPlate(Loop1).X * Scale + PlateRect1.Width / 2,
                         AnnularStruct.AnnPlate.bottom - AnnularPatch.AnnularPatches.Annular_Patch(AnnularNumber).PatchPlate(Loop1).Y * Scale - PlateRect1.Height / 2)

                            Case 3
                                Mat.Translate(AnnularStruct.AnnPlate.innerLeft + AnnularPatch.AnnularPatches.Annular_Patch(AnnularNumber).PatchPlate(Loop1).X * Scale + PlateRect1.Width / 2,
                         AnnularStruct.AnnPlate.bottom - AnnularPatch.AnnularPatches.Annular_Patch(AnnularNumber).PatchPlate(Loop1).Y * Scale - PlateRect1.Height / 2)

                            Case Else
                                Mat.Translate(AnnularStruct.AnnPlate.innerLeft + AnnularPatch.AnnularPatches.Annular_Patch(AnnularNumber).PatchPlate(Loop1).X * Scale + PlateRect1.Width / 2,
                         AnnularStruct.AnnPlate.bottom - AnnularPatch.AnnularPatches.Annular_Patch(AnnularNumber).PatchPlate(Loop1).Y * Scale - PlateRect1.Height / 2)
                        End Select
                    Catch ex As Exception
                    End Try
                    Dim Pt As New System.Drawing.PointF((PlateRect1.X + PlateRect1.Width / 2), PlateRect1.Y + PlateRect1.Height / 2)
                    ' With the default Prepend order the rotation about the rectangle centre is
                    ' applied to the path points before the translation, so the patch turns in
                    ' place and is then moved.
                    Mat.RotateAt(AnnularPatch.AnnularPatches.Annular_Patch(AnnularNumber).PatchPlate(Loop1).Rotaton, Pt)
                    ' The placement is written into the path's points, so FillPath and DrawPath
                    ' below draw with g as it is.
                    GP.Transform(Mat)


                    Try

                        ' Fill and border are attempted separately so a failure in one still lets
                        ' the other draw.
                        g.FillPath(myBrushb4, GP)
                    Catch ex As Exception
                    End Try

                    Try

                        g.DrawPath(myPen4, GP)
                    Catch ex As Exception
                    End Try

                    g.ResetTransform()


                Catch ex As Exception

                End Try
            Next

        Catch ex As Exception

            g.ResetTransform()
        End Try
    End Sub



    ''' <summary>
    ''' Draws an annular track's patches on a view where the track is placed around a circle: each
    ''' outline is rotated about its own centre, moved to its position relative to (BX, BY), then
    ''' swung about (BX, BY) by InitialAngle + AngleDeg. Patches start at index 0, and a failing
    ''' patch is skipped without stopping the loop.
    ''' </summary>
    Sub DrawPatches_Annular_Tank(ByVal g As System.Drawing.Graphics, ByVal AnnularNumber As Integer, ByVal Scale As Double, ByVal Printing As Boolean, ByVal ShowNumber As Boolean,
                                 ByVal TranslateAndRotate As Boolean, ByVal TranslateAndRotateMatrix As System.Drawing.Drawing2D.Matrix, ByVal AnnularBL As PointF,
                                 ByVal BX As Integer, ByVal BY As Integer, ByVal InitialAngle As Double, ByVal AngleDeg As Double
                                 )
        Try

            If AnnularPatch.AnnularPatches.Annular_Patch Is Nothing Then Exit Sub
            If AnnularPatch.AnnularPatches.Annular_Patch(AnnularNumber).PatchPlate Is Nothing Then Exit Sub
            Dim PatchCount As Integer = AnnularPatch.AnnularPatches.Annular_Patch(AnnularNumber).PatchPlate.Length - 1
            Dim S As New SinglePlateStruct


            Dim myBrushb4 As New SolidBrush(Color.Aqua)

            Dim HatchBrushb4 As New HatchBrush(Common.CommonAtt.RefHatchStyle, Common.CommonAtt.RefColour, Color.White)
            If Common.CommonAtt.MeasurePatchPlateCentre Then
                myBrushb4.Color = PatchFillColourCentre
            Else
                myBrushb4.Color = PatchFillColour
            End If

            Dim myPen4 As New Pen(PatchBorderColour, BorderWidth)
            If Common.CommonAtt.MeasurePatchPlateCentre Then
                myPen4.Color = PatchBorderColourCentre
            End If

            Dim Loop1 As Integer
            Dim PlateRectB As Rectangle

            For Loop1 = 0 To PatchCount

                Try
                    g.ResetTransform()
                    PlateRectB.Width = AnnularPatch.AnnularPatches.Annular_Patch(AnnularNumber).PatchPlate(Loop1).Width * Scale
                    PlateRectB.Height = AnnularPatch.AnnularPatches.Annular_Patch(AnnularNumber).PatchPlate(Loop1).Height * Scale
                    PlateRectB.X = -(PlateRectB.Width / 2)
                    PlateRectB.Y = -(PlateRectB.Height / 2)
                    Dim rect = PlateRectB
                    If Common.CommonAtt.MeasurePatchPlateCentre Then
                        rect.Width = (PlateRectB.Width / 2000)
                        rect.Height = (PlateRectB.Height / 2000)
                    Else
                        rect.Width = (PlateRectB.Width / 20)
                        rect.Height = (PlateRectB.Height / 20)
                        If rect.Width < 2 Or rect.Width < 2 Then
                            rect.Width = (PlateRectB.Width / 10)
                            rect.Height = (PlateRectB.Height / 10)
                        End If
                    End If
                    Dim Size As Single
                    Try

                        Size = (Convert.ToInt32(AnnularPatch.AnnularPatches.Annular_Patch(AnnularNumber).PatchPlate(Loop1).Comment)) / 100
                        Dim minimumsidelength As Integer
                        If AnnularPatch.AnnularPatches.Annular_Patch(AnnularNumber).PatchPlate(Loop1).Width < AnnularPatch.AnnularPatches.Annular_Patch(AnnularNumber).PatchPlate(Loop1).Height Then
                            minimumsidelength = AnnularPatch.AnnularPatches.Annular_Patch(AnnularNumber).PatchPlate(Loop1).Width
                        Else
                            minimumsidelength = AnnularPatch.AnnularPatches.Annular_Patch(AnnularNumber).PatchPlate(Loop1).Height
                        End If
                        Size = Size / 100 * (minimumsidelength / 2)

                    Catch ex As Exception
                        Size = 1
                    End Try
                    Dim GP As New GraphicsPath
                    GP.Reset()
                    Dim minusHolRadin As Single
                    minusHolRadin = AnnularStruct.AnnPlate.innerRight - AnnularStruct.AnnPlate.innerLeft
                    minusHolRadin = minusHolRadin * Scale / 2

                    GP = patchpath(AnnularPatch.AnnularPatches.Annular_Patch(AnnularNumber).PatchPlate(Loop1).PatchShape,
                                       PlateRectB,
                                       Size,
                                       Scale,
                                       Loop1,
                                       ShowNumber,
                                       Printing)

                    Dim Mat As New Matrix

                    ' Patch centre before the swing: BX plus scaled X plus half width, BY minus
                    ' scaled Y minus half height, so Y counts upward from BY.
                    Dim CircuferancePoint As New PointF(BX + AnnularPatch.AnnularPatches.Annular_Patch(AnnularNumber).PatchPlate(Loop1).X * Scale + PlateRectB.Width / 2,
                    BY - AnnularPatch.AnnularPatches.Annular_Patch(AnnularNumber).PatchPlate(Loop1).Y * Scale - PlateRectB.Height / 2)

                    Dim CircuferanceCenter As New PointF(BX, BY)

                    Dim Pt As New System.Drawing.PointF((PlateRectB.X + PlateRectB.Width / 2), PlateRectB.Y + PlateRectB.Height / 2)


                    ' The patch's own rotation is applied first, about the centre of the
                    ' origin-centred rectangle, while the patch still sits at the origin.
                    Mat.RotateAt(AnnularPatch.AnnularPatches.Annular_Patch(AnnularNumber).PatchPlate(Loop1).Rotaton, Pt)
                    GP.Transform(Mat)
                    Dim Matnew = New Matrix
                    ' Both calls use the default Prepend order, so the Translate added second is
                    ' applied first: points move to CircuferancePoint and are then rotated about
                    ' CircuferanceCenter. Example: with a total angle of 90, a patch centre 100 px
                    ' right of (BX, BY) ends 100 px below it, since positive GDI+ angles turn
                    ' clockwise on a downward Y axis.
                    Matnew.RotateAt(InitialAngle + AngleDeg, CircuferanceCenter)
                    Matnew.Translate(CircuferancePoint.X, CircuferancePoint.Y)
                    GP.Transform(Matnew)

                    Try
                        g.FillPath(myBrushb4, GP)
                    Catch ex As Exception
                    End Try

                    Try
                        g.DrawPath(myPen4, GP)
                    Catch ex As Exception
                    End Try

                    g.ResetTransform()

                Catch ex As Exception

                End Try

            Next

        Catch ex As Exception

            g.ResetTransform()
        End Try
    End Sub


    ''' <summary>
    ''' Draws the patches of one plate, from index 1 up, on the single-plate view, placing each from
    ''' SinglePlateStruct.PlateCoor.PlateDimens and rotating it about its centre through the
    ''' Graphics transform. When printing, a vertical plate is first turned 90 degrees. A failing
    ''' patch is skipped; the transform is reset after each patch, which also clears any transform g
    ''' had on entry.
    ''' </summary>
    Sub DrawPatches(ByVal g As System.Drawing.Graphics, ByVal Row As Integer, ByVal Plate As Integer, ByVal Scale As Double, ByVal Printing As Boolean, ByVal ShowNumber As Boolean)

        Try
            If TankData.Tank.Row(Row).Plates(Plate).PatchPlate Is Nothing Then Exit Sub
            Dim PatchCount As Integer = TankData.Tank.Row(Row).Plates(Plate).PatchPlate.Length - 1
            If PatchCount <= 0 Then Exit Sub


            Dim myBrushb4 As New SolidBrush(Color.Aqua)

            Dim HatchBrushb4 As New HatchBrush(Common.CommonAtt.RefHatchStyle, Common.CommonAtt.RefColour, Color.White)

            If Common.CommonAtt.MeasurePatchPlateCentre Then
                myBrushb4.Color = PatchFillColourCentre
            Else
                myBrushb4.Color = PatchFillColour
            End If

            Dim myPen4 As New Pen(PatchBorderColour, BorderWidth)
            If Common.CommonAtt.MeasurePatchPlateCentre Then
                myPen4.Color = PatchBorderColourCentre
            End If

            Dim Loop1 As Integer


            For Loop1 = 1 To PatchCount
                Try
                    Dim PlateRectB As Rectangle
                    Dim size As Single
                    Dim GP As GraphicsPath
                    ' The print transform is rebuilt for every patch because the ResetTransform at
                    ' the end of the loop body clears it.
                    If Printing = True Then
                        g.ResetTransform()
                        ' ToUpper lets both lower and upper case V mark a vertical plate.
                        If TankData.Tank.Row(Row).Plates(Plate).PlateOrientation.ToUpper = "V" Then
                            ' Graphics.Transform returns a copy of the matrix, so the changes take
                            ' effect only when the matrix is assigned back below.
                            Dim Matrix = g.Transform
                            Matrix.Reset()
                            ' Shifts by the plate's width (Right - X) and then, with Append,
                            ' rotates 90 degrees about the plate's top-right corner, turning a
                            ' vertical plate onto the page.
                            Matrix.Translate(SinglePlateStruct.PlateCoor.PlateDimens.Right - SinglePlateStruct.PlateCoor.PlateDimens.X, 0)
                            Dim Pt3 As New PointF
                            Pt3.X = SinglePlateStruct.PlateCoor.PlateDimens.Right
                            Pt3.Y = SinglePlateStruct.PlateCoor.PlateDimens.Y
                            Matrix.RotateAt(90, Pt3, MatrixOrder.Append)
                            g.Transform = Matrix
                        End If
                    End If
                    PlateRectB.Width = TankData.Tank.Row(Row).Plates(Plate).PatchPlate(Loop1).Width * Scale
                    PlateRectB.Height = TankData.Tank.Row(Row).Plates(Plate).PatchPlate(Loop1).Height * Scale
                    PlateRectB.X = -(PlateRectB.Width / 2)
                    PlateRectB.Y = -(PlateRectB.Height / 2)
                    ' TranslateTransform and RotateTransform prepend, so they combine with any
                    ' print transform above: the origin moves to the patch centre and the rotation
                    ' turns the patch about that centre.
                    g.TranslateTransform(SinglePlateStruct.PlateCoor.PlateDimens.X + TankData.Tank.Row(Row).Plates(Plate).PatchPlate(Loop1).X * Scale + PlateRectB.Width / 2, SinglePlateStruct.PlateCoor.PlateDimens.Y + TankData.Tank.Row(Row).Plates(Plate).PatchPlate(Loop1).Y * Scale + PlateRectB.Height / 2)
                    g.RotateTransform(TankData.Tank.Row(Row).Plates(Plate).PatchPlate(Loop1).Rotaton)


                    Dim rect = PlateRectB
                    rect.X += 1
                    rect.Y += 1
                    If Common.CommonAtt.MeasurePatchPlateCentre Then
                        rect.Width = (PlateRectB.Width / 2000)
                        rect.Height = (PlateRectB.Height / 2000)
                    Else
                        rect.Width = (PlateRectB.Width / 20)
                        rect.Height = (PlateRectB.Height / 20)
                        If rect.Width < 2 Or rect.Width < 2 Then
                            rect.Width = (PlateRectB.Width / 10)
                            rect.Height = (PlateRectB.Height / 10)
                        End If
                    End If
                    Try
                        ' Radius is Comment / 10000 times half the shorter side, in millimetres; a
                        ' Comment that does not parse gives 1 mm.
                        size = (Convert.ToInt32(TankData.Tank.Row(Row).Plates(Plate).PatchPlate(Loop1).Comment)) / 100
                        Dim minimumsidelength As Integer
                        If TankData.Tank.Row(Row).Plates(Plate).PatchPlate(Loop1).Width < TankData.Tank.Row(Row).Plates(Plate).PatchPlate(Loop1).Height Then
                            minimumsidelength = TankData.Tank.Row(Row).Plates(Plate).PatchPlate(Loop1).Width
                        Else
                            minimumsidelength = TankData.Tank.Row(Row).Plates(Plate).PatchPlate(Loop1).Height
                        End If
                        size = size / 100 * (minimumsidelength / 2)
                    Catch ex As Exception
                        size = 1
                    End Try
                    GP = New GraphicsPath
                    ' The radius clamp and pixel scaling inside patchpath use the plate view's own
                    ' scale, SinglePlateStruct.PlateCoor.Scale.
                    GP = patchpath(TankData.Tank.Row(Row).Plates(Plate).PatchPlate(Loop1).PatchShape, PlateRectB, size, SinglePlateStruct.PlateCoor.Scale, Loop1, ShowNumber, Printing)

                    Try
                        g.FillPath(myBrushb4, GP)
                    Catch ex As Exception
                    End Try
                    Try
                        g.DrawPath(myPen4, GP)
                    Catch ex As Exception
                    End Try

                    g.ResetTransform()


                Catch ex As Exception

                End Try
            Next

        Catch ex As Exception

            g.ResetTransform()
        End Try

    End Sub

    ''' <summary>
    ''' Builds one patch outline as a single figure inside plateRect (pixels): four straight sides
    ''' joined by quarter-circle corners of radius rad, with square bottom corners for Tombstone. In
    ''' corner-measuring mode it adds a small marker at the top-left corner, in centre-measuring
    ''' mode a small ellipse at the middle, and with ShowNumber the patch number as text outline.
    ''' rad arrives in millimetres and is converted with scale.
    ''' </summary>
    Public Function patchpath(ByVal patchShape As PatchShape, ByVal plateRect As Rectangle, ByVal rad As Single, ByVal scale As Double, ByVal PatchNumber As Integer,
                              ByVal ShowNumber As Boolean, ByVal Printing As Boolean) As GraphicsPath

        Dim gPath As GraphicsPath = New GraphicsPath
        ' A negative radius skips all geometry and returns a path with no figures.
        If rad < 0 Then GoTo endPath

        Dim S As New SinglePlateStruct
        ' plateRect divided by scale is the patch size in millimetres; the radius is capped at
        ' half the width, then at half the height, so opposite arcs never overlap. Example: 80 by
        ' 40 px at scale 2 is 40 by 20 mm, so rad 15 becomes 10 mm, then 20 px.
        If plateRect.Width / scale < rad * 2 Then
            rad = plateRect.Width / scale / 2
        End If
        If plateRect.Height / scale < rad * 2 Then
            rad = plateRect.Height / scale / 2
        End If
        rad = rad * scale
        ' A zero radius is raised to 1 px so every corner arc keeps a non-empty bounding
        ' rectangle.
        If rad = 0 Then rad = 1
        Dim x As Double = plateRect.X
        Dim y As Double = plateRect.Y
        Dim width As Double = plateRect.Width
        Dim height As Double = plateRect.Height

        'top side
        Dim startAt As New PointF(x + rad, y)
        ' Each corner has a start point, where its arc begins, and an end point, where the next
        ' side begins; the names follow the clockwise walk from the top-left.
        Dim topRightStartAt As New PointF(x + width - rad, y)

        'right side
        Dim topRightEndAt As New PointF(x + width, y + rad)
        Dim bottomRightEndAt As New PointF(0.0F, 0.0F)
        Dim bottomRightStartAt As New PointF(0.0F, 0.0F)
        Dim bottomLeftEndAt As New PointF(0.0F, 0.0F)
        Dim bottomLeftStartAt As New PointF(0.0F, 0.0F)

        'bottom side
        Dim bottomAt As New PointF(x + rad / 2, y + rad / 2)
        ' For Tombstone both points of each bottom corner are the corner itself, so the bottom
        ' sides meet at right angles and no arc is drawn there.
        If patchShape = Patch.PatchShape.Tombstone Then
            bottomRightEndAt = New PointF(x + width, y + height)
            bottomRightStartAt = bottomRightEndAt
            bottomLeftEndAt = New PointF(x, y + height)
            bottomLeftStartAt = bottomLeftEndAt
        Else
            bottomRightEndAt = New PointF(x + width, y + height - rad)
            bottomRightStartAt = New PointF(x + width - rad, y + height)
            bottomLeftEndAt = New PointF(x + rad, y + height)
            bottomLeftStartAt = New PointF(x, y + height - rad)
        End If

        'left side
        Dim topLeftEndAt As New PointF(x, y + rad)


        ' Each arc rectangle is 2 * rad square and tucked into its corner, so a 90 degree sweep
        ' traces that corner's rounding.
        Dim topRightRect As New RectangleF(topRightStartAt.X - rad, y, rad * 2, rad * 2)
        Dim bottomRightRect As New RectangleF(topRightStartAt.X - rad, bottomRightEndAt.Y - rad, rad * 2, rad * 2)
        Dim bottomLeftRect As New RectangleF(bottomLeftStartAt.X, bottomLeftStartAt.Y - rad, rad * 2, rad * 2)
        Dim topLeftRect As New RectangleF(x, y, rad * 2, rad * 2)

        ' GraphicsPath joins each added segment to the previous one within the figure, so the
        ' outline runs clockwise from startAt: top side, top-right arc (270 to 360), right side,
        ' bottom-right arc, bottom side, bottom-left arc, left side, top-left arc (180 to 270).
        If patchShape = Patch.PatchShape.Tombstone Then
            gPath.AddLine(startAt, topRightStartAt)
            gPath.AddArc(topRightRect, 270, 90)
            gPath.AddLine(topRightEndAt, bottomRightEndAt)
            gPath.AddLine(bottomRightEndAt, bottomRightStartAt)
            gPath.AddLine(bottomRightStartAt, bottomLeftEndAt)
            gPath.AddLine(bottomLeftStartAt, topLeftEndAt)
            gPath.AddArc(topLeftRect, 180, 90)
        Else
            gPath.AddLine(startAt, topRightStartAt)
            gPath.AddArc(topRightRect, 270, 90)
            gPath.AddLine(topRightEndAt, bottomRightEndAt)
            gPath.AddArc(bottomRightRect, 0, 90)
            gPath.AddLine(bottomRightStartAt, bottomLeftEndAt)
            gPath.AddArc(bottomLeftRect, 90, 90)
            gPath.AddLine(bottomLeftStartAt, topLeftEndAt)
            gPath.AddArc(topLeftRect, 180, 90)
        End If
        ' Marker size in pixels; when the patch is no taller than that, it shrinks to a quarter of
        ' the height. Example: an 8 px tall patch gives a 2 px marker.
        Dim dblSMSLen As Double = 10

        If dblSMSLen >= bottomLeftEndAt.Y - startAt.Y Then dblSMSLen = (bottomLeftEndAt.Y - startAt.Y) / 4
        If Common.CommonAtt.MeasurePatchPlateCentre = False Then
            ' A radius larger than the marker gives a triangle from the top edge through bottomAt
            ' to the left edge; otherwise a square of side dblSMSLen is traced in the top-left
            ' corner.
            If rad > dblSMSLen Then
                gPath.AddLine(startAt, bottomAt)
                gPath.AddLine(bottomAt, topLeftEndAt)
                gPath.AddArc(topLeftRect, 180, 90)
            Else
                Dim SmsBtm0 As New PointF
                Dim SmsBtm1 As New PointF
                Dim SmsBtm2 As New PointF
                SmsBtm0.Y = y
                SmsBtm0.X = x + dblSMSLen
                SmsBtm1.X = SmsBtm0.X
                SmsBtm1.Y = y + dblSMSLen
                SmsBtm2.Y = y + dblSMSLen
                SmsBtm2.X = x
                gPath.AddLine(startAt, SmsBtm0)
                gPath.AddLine(SmsBtm0, SmsBtm1)
                gPath.AddLine(SmsBtm1, SmsBtm2)
                gPath.AddLine(SmsBtm2, topLeftEndAt)
                gPath.AddArc(topLeftRect, 180, 90)
            End If
        End If
        Dim proportionOfSquareParallelToWalls As Single
        Dim proportionOfSquareRectangle As Single
        ' Only centre mode reads these values below: 0.5 places the ellipse halfway along the
        ' bottom side and proportionOfSquareRectangle sizes it at one tenth of each side.
        If Common.CommonAtt.MeasurePatchPlateCentre Then
            proportionOfSquareParallelToWalls = 0.5 'ie: 50% parallel to walls the balance are as a star point to the corners
            proportionOfSquareRectangle = 0.1
        Else
            proportionOfSquareParallelToWalls = 0.1 'ie: 10% parallel to walls the balance are as a star point to the corners
        End If
        Dim PtBottomLeft As PointF = bottomLeftEndAt
        PtBottomLeft.X = startAt.X + Math.Abs((topRightStartAt.X - startAt.X) * proportionOfSquareParallelToWalls)

        Dim PtBottomRight As PointF = startAt
        PtBottomRight.X = bottomLeftEndAt.X + Math.Abs((bottomRightStartAt.X - bottomLeftEndAt.X) * proportionOfSquareParallelToWalls)

        Dim PtTopLeft As PointF = topRightEndAt
        PtTopLeft.Y = topRightEndAt.Y + Math.Abs((bottomRightEndAt.Y - topRightEndAt.Y) * proportionOfSquareParallelToWalls)

        Dim PtTopRight As PointF = topLeftEndAt
        PtTopRight.Y = topLeftEndAt.Y + Math.Abs((bottomLeftStartAt.Y - topLeftEndAt.Y) * proportionOfSquareParallelToWalls)
        Dim cirRect As New Rectangle
        ' Centre mode marks the patch middle with an ellipse one tenth of the patch width and
        ' height, at least 10 px each, centred on the rectangle. Example: a 200 by 100 px
        ' rectangle at (-100, -50) gives a 20 by 10 ellipse at (-10, -5).
        If Common.CommonAtt.MeasurePatchPlateCentre Then
            cirRect.Width = Math.Abs((topRightEndAt.X - topLeftEndAt.X) * proportionOfSquareRectangle)
            cirRect.Height = Math.Abs((bottomRightStartAt.Y - topRightStartAt.Y) * proportionOfSquareRectangle)
            cirRect.X = bottomLeftEndAt.X + Math.Abs((bottomRightStartAt.X - bottomLeftEndAt.X) * proportionOfSquareParallelToWalls)
            cirRect.Y = bottomLeftEndAt.Y - (bottomLeftEndAt.Y - startAt.Y) / 2
            If cirRect.Width < 10 Then cirRect.Width = 10
            If cirRect.Height < 10 Then cirRect.Height = 10
            ' X and Y held the ellipse centre; subtracting half the size turns them into the
            ' top-left corner that AddEllipse takes.
            cirRect.X = cirRect.X - cirRect.Width * 0.5
            cirRect.Y = cirRect.Y - cirRect.Height * 0.5


            gPath.AddEllipse(cirRect)

        End If
        If ShowNumber Then
            ' H and W are half the patch height and width in millimetres; the font size F is the
            ' smaller of them divided by the number of digits, so longer numbers get smaller text.
            ' Example: a 40 by 20 mm patch at scale 2 numbered 12 gives F = 10 / 2 = 5 and a 10 px
            ' em size.
            Dim H As Double = (bottomLeftEndAt.Y - startAt.Y) / scale / 2
            Dim W As Double = (topRightEndAt.X - topLeftEndAt.X) / scale / 2
            Dim F As Double
            If H > W Then
                F = W / PatchNumber.ToString.Length
            Else
                F = H / PatchNumber.ToString.Length
            End If
            Dim DrPt2 As New PointF
            ' In centre mode the number starts just right of the ellipse; otherwise it is placed
            ' about half an em left and up of the patch centre.
            If Common.CommonAtt.MeasurePatchPlateCentre Then
                DrPt2.X = cirRect.Right
                DrPt2.Y = (bottomLeftEndAt.Y - startAt.Y) / 2 - F * scale / 2 + startAt.Y
            Else
                DrPt2.X = (topRightStartAt.X - startAt.X) / 2 - F * scale / 2 + startAt.X - 1
                DrPt2.Y = (bottomLeftEndAt.Y - startAt.Y) / 2 - F * scale / 2 + startAt.Y
            End If
            ' The number is added as glyph outlines, so it is filled and stroked together with the
            ' patch shape.
            gPath.AddString(PatchNumber.ToString, Common.CommonAtt.font.FontFamily, Common.CommonAtt.font.Style, F * scale, DrPt2, StringFormat.GenericDefault)
        End If
endPath:
        ' CloseFigure joins the end of the last figure back to its start.
        gPath.CloseFigure()
        Return gPath

    End Function

    ''' <summary>
    ''' Draws the selected annular patch as a dashed red outline, centred at its scaled position and
    ''' rotated by Common.CommonAtt.PatchAngle, and writes that angle into the patch's Rotaton, so
    ''' drawing the selection also commits the current angle.
    ''' </summary>
    Sub DrawSelectedPatches_Annular(ByVal g As System.Drawing.Graphics, ByVal Row As Integer, ByVal Plate As Integer, ByVal Scale As Double, ByVal selectedPatch As Integer, ByVal ShowNumber As Boolean, ByVal Printing As Boolean)
        Dim S As New SinglePlateStruct
        Dim PlateRectB As Rectangle
        Dim myBrushb4 As New SolidBrush(Color.Aqua)

        Dim HatchBrushb4 As New HatchBrush(Common.CommonAtt.RefHatchStyle, Common.CommonAtt.RefColour, Color.White)
        If Common.CommonAtt.MeasurePatchPlateCentre Then
            myBrushb4.Color = PatchFillColourCentre
        Else
            myBrushb4.Color = PatchFillColour
        End If

        PlateRectB.Width = AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(selectedPatch).Width * Scale
        PlateRectB.Height = AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(selectedPatch).Height * Scale
        PlateRectB.X = -(PlateRectB.Width / 2)
        PlateRectB.Y = -(PlateRectB.Height / 2)

        ' Every branch, and the fallback when the StartCorner lookup throws, moves the origin to
        ' the patch centre the same way, so the outline built around the origin lands in place.
        Try
            Select Case TankData.Annular_tracks.Annular(Common.CommonAtt.AnnularIndex).StartCorner
                Case 2
                    g.TranslateTransform(AnnularStruct.AnnPlate.innerLeft + AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(selectedPatch).X * Scale + PlateRectB.Width / 2,
                 AnnularStruct.AnnPlate.bottom - AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(selectedPatch).Y * Scale - PlateRectB.Height / 2)
                Case 3
                    ' For start corner 3 the X offset is measured from innerLeft, as for the
                    ' other corners.
                    g.TranslateTransform(AnnularStruct.AnnPlate.innerLeft + AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(selectedPatch).X * Scale + PlateRectB.Width / 2,
                 AnnularStruct.AnnPlate.bottom - AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(selectedPatch).Y * Scale - PlateRectB.Height / 2)
                Case Else
                    g.TranslateTransform(AnnularStruct.AnnPlate.innerLeft + AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(selectedPatch).X * Scale + PlateRectB.Width / 2,
                 AnnularStruct.AnnPlate.bottom - AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(selectedPatch).Y * Scale - PlateRectB.Height / 2)
            End Select
        Catch ex As Exception
            g.TranslateTransform(AnnularStruct.AnnPlate.innerLeft + AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(selectedPatch).X * Scale + PlateRectB.Width / 2,
                 AnnularStruct.AnnPlate.bottom - AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(selectedPatch).Y * Scale - PlateRectB.Height / 2)
        End Try

        ' RotateTransform prepends, so the rotation happens about the new origin, the patch
        ' centre.
        g.RotateTransform(Common.CommonAtt.PatchAngle)
        AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(selectedPatch).Rotaton = Common.CommonAtt.PatchAngle

        Dim myPen4 As New Pen(Color.Red, 1.0F)
        myPen4.DashStyle = DashStyle.Dash

        Dim size As Single
        Try
            ' Radius is Comment / 10000 times half the shorter side; a Comment that does not parse
            ' gives 1 mm.
            size = (Convert.ToInt32(AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(selectedPatch).Comment)) / 100
            Dim minimumsidelength As Integer
            If AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(selectedPatch).Width < AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(selectedPatch).Height Then
                minimumsidelength = AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(selectedPatch).Width
            Else
                minimumsidelength = AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(selectedPatch).Height
            End If
            size = size / 100 * (minimumsidelength / 2)

        Catch ex As Exception
            size = 1
        End Try
        Dim GP As GraphicsPath
        GP = New GraphicsPath
        GP = patchpath(AnnularPatch.AnnularPatches.Annular_Patch(Common.CommonAtt.AnnularIndex).PatchPlate(selectedPatch).PatchShape, PlateRectB, size, Scale, selectedPatch, ShowNumber, Printing)

        g.DrawPath(myPen4, GP)
        ' Clears the translate and rotate so later drawing on g is not shifted.
        g.ResetTransform()

    End Sub

    ''' <summary>
    ''' Plate-view counterpart of DrawSelectedPatches_Annular: draws the selected patch as a dashed
    ''' red outline at its position from PlateDimens, rotated by Common.CommonAtt.PatchAngle, and
    ''' stores that angle in the patch's Rotaton. Does nothing when the plate has no patch array.
    ''' </summary>
    Sub DrawSelectedPatches(ByVal g As System.Drawing.Graphics, ByVal Row As Integer, ByVal Plate As Integer, ByVal Scale As Double, ByVal selectedPatch As Integer, ByVal ShowNumber As Boolean, ByVal Printing As Boolean)

        If Not TankData.Tank.Row(Row).Plates(Plate).PatchPlate Is Nothing Then
            Dim S As New SinglePlateStruct
            Dim PlateRectB As Rectangle

            Dim myBrushb4 As New SolidBrush(Color.Aqua)

            Dim HatchBrushb4 As New HatchBrush(Common.CommonAtt.RefHatchStyle, Common.CommonAtt.RefColour, Color.White)
            If Common.CommonAtt.MeasurePatchPlateCentre Then
                myBrushb4.Color = PatchFillColourCentre
            Else
                myBrushb4.Color = PatchFillColour
            End If

            PlateRectB.Width = TankData.Tank.Row(Row).Plates(Plate).PatchPlate(selectedPatch).Width * Scale
            PlateRectB.Height = TankData.Tank.Row(Row).Plates(Plate).PatchPlate(selectedPatch).Height * Scale
            PlateRectB.X = -(PlateRectB.Width / 2)
            PlateRectB.Y = -(PlateRectB.Height / 2)

            ' The origin moves to the patch centre: plate corner plus scaled offset plus half the
            ' scaled size, the same placement as DrawPatches.
            g.TranslateTransform(SinglePlateStruct.PlateCoor.PlateDimens.X + TankData.Tank.Row(Row).Plates(Plate).PatchPlate(selectedPatch).X * Scale + PlateRectB.Width / 2, SinglePlateStruct.PlateCoor.PlateDimens.Y + TankData.Tank.Row(Row).Plates(Plate).PatchPlate(selectedPatch).Y * Scale + PlateRectB.Height / 2)
            g.RotateTransform(Common.CommonAtt.PatchAngle)
            TankData.Tank.Row(Row).Plates(Plate).PatchPlate(selectedPatch).Rotaton = Common.CommonAtt.PatchAngle

            Dim myPen4 As New Pen(Color.Red, 1.0F)
            myPen4.DashStyle = DashStyle.Dash

            Dim size As Single
            Try
                size = Convert.ToInt32((TankData.Tank.Row(Row).Plates(Plate).PatchPlate(selectedPatch).Comment)) / 100
                Dim minimumsidelength As Integer
                If TankData.Tank.Row(Row).Plates(Plate).PatchPlate(selectedPatch).Width < TankData.Tank.Row(Row).Plates(Plate).PatchPlate(selectedPatch).Height Then
                    minimumsidelength = TankData.Tank.Row(Row).Plates(Plate).PatchPlate(selectedPatch).Width
                Else
                    minimumsidelength = TankData.Tank.Row(Row).Plates(Plate).PatchPlate(selectedPatch).Height
                End If
                size = size / 100 * (minimumsidelength / 2)
            Catch ex As Exception
                size = 1
            End Try
            Dim GP As GraphicsPath
            GP = New GraphicsPath
            ' As in DrawPatches, patchpath gets the plate view's scale for clamping the radius.
            GP = patchpath(TankData.Tank.Row(Row).Plates(Plate).PatchPlate(selectedPatch).PatchShape, PlateRectB, size, SinglePlateStruct.PlateCoor.Scale, selectedPatch, ShowNumber, Printing)
            g.DrawPath(myPen4, GP)
            g.ResetTransform()

        End If

    End Sub

    ''' <summary>
    ''' Stores a new corner setting for one patch and redraws the affected view. The value goes into
    ''' Comment, which the drawing methods read back as Comment / 10000 times half the shorter side,
    ''' so 10000 rounds the short side fully and 5000 halfway.
    ''' </summary>
    Public Sub Round_the_patch(ByVal Row As Integer, ByVal Plate As Integer, ByVal AnnularNumber As Integer, ByVal selectedPatch As Integer, ByVal radius As Single, ByVal isAnnular As Boolean)

        If isAnnular = True Then

            AnnularPatch.AnnularPatches.Annular_Patch(AnnularNumber).PatchPlate(selectedPatch).Comment = radius
            Dim DrawAnn As New DrawAnnulars
            ' The annular view is drawn into a new bitmap whose clone becomes both PLATEBMP and
            ' the picture box image.
            Common.CommonAttributes.PLATEBMP = DrawAnn.DrawAnnular(Forms.FormParent.PictureBox3, Common.CommonAtt.AnnularScale, Common.CommonAtt.AnnularIndex, False, False).Clone
            Forms.FormParent.PictureBox3.Image = Common.CommonAttributes.PLATEBMP
            Exit Sub
        Else

            TankData.Tank.Row(Row).Plates(Plate).PatchPlate(selectedPatch).Comment = radius
            Dim DrawP As New DrawPlate
            DrawP.OnlyDraw(Forms.FormParent.PictureBox3)
            ' Update makes the picture box repaint its invalidated area at once instead of waiting
            ' for the message queue.
            Forms.FormParent.PictureBox3.Update()



        End If

    End Sub
    Public Overridable Sub Dispose()


    End Sub
    Sub SaveList()

    End Sub
    Sub MakeChange(ByVal Row As Integer, ByVal Column As Integer, ByVal NewVal As String)

    End Sub
    ''' <summary>
    ''' Fills a DataTable with one row per plate patch, from index 1 up, across all rows and plates,
    ''' giving the plate reference corner, the position measured from that corner and the size, then
    ''' binds it to DataGrid2. Nested Try blocks mean a patch or plate that fails, such as a plate
    ''' with no patch array, is left out while the rest are still listed.
    ''' </summary>
    Sub CreateList()
        Try
            If Forms.FormParent Is Nothing Then Exit Sub
            ' The view's table is cleared before the new table is built.
            Forms.FormParent.DataView1.Table = Nothing
            Dim DT As New DataTable
            DT.Reset()
            DT.TableName = "Patch Plates"
            DT.Columns.Add("Row")
            DT.Columns.Add("Plate")
            DT.Columns.Add("Plate Reference")
            DT.Columns.Add("Patch ID")
            ' Both branches add the same columns; the unit name in the headers comes from UnitTxt,
            ' and the unit conversion happens in the value loop below.
            If Common.CommonAtt.ToInches = False Then
                DT.Columns.Add("X Coordinate (" & Common.CommonAtt.UnitTxt & ")")
                DT.Columns.Add("Y Coordinate (" & Common.CommonAtt.UnitTxt & ")")
                DT.Columns.Add("Height (" & Common.CommonAtt.UnitTxt & ")")
                DT.Columns.Add("Width (" & Common.CommonAtt.UnitTxt & ")")
            Else

                DT.Columns.Add("X Coordinate (" & Common.CommonAtt.UnitTxt & ")")
                DT.Columns.Add("Y Coordinate (" & Common.CommonAtt.UnitTxt & ")")

                DT.Columns.Add("Height (" & Common.CommonAtt.UnitTxt & ")")
                DT.Columns.Add("Width (" & Common.CommonAtt.UnitTxt & ")")
            End If
            Try
                Dim RowLoop As Integer
                Dim PlateLoop As Integer
                Dim PatchLoop As Integer
                For RowLoop = 0 To TankData.Tank.Row.Length - 1
                    Try
                        For PlateLoop = 0 To TankData.Tank.Row(RowLoop).Plates.Length - 1
                            Try
                                ' Starting at 1 skips the index 0 entry, as the drawing methods
                                ' do; Patch ID is this index.
                                For PatchLoop = 1 To TankData.Tank.Row(RowLoop).Plates(PlateLoop).PatchPlate.Length - 1
                                    Try
                                        Dim DR As DataRow
                                        DR = DT.NewRow
                                        DR.Item("Row") = RowLoop + 1
                                        DR.Item("Plate") = PlateLoop + 1
                                        Dim PlateRef As String = TankData.Tank.Row(RowLoop).Plates(PlateLoop).TankDatum
                                        ' Only BR, BL, TL and TR get a reference label; any other
                                        ' code leaves the cell empty, and the distance functions
                                        ' then return 0.
                                        Select Case PlateRef
                                            Case "BR"
                                                DR.Item("Plate Reference") = "Bottom-Right"

                                            Case "BL"
                                                DR.Item("Plate Reference") = "Bottom-Left"

                                            Case "TL"
                                                DR.Item("Plate Reference") = "Top-Left"

                                            Case "TR"
                                                DR.Item("Plate Reference") = "Top-Right"

                                        End Select
                                        DR.Item("Patch ID") = PatchLoop
                                        ' Both distances come back in millimetres and are rounded
                                        ' or converted below.
                                        Dim DistanceX As Single = DistanceFromRefX(RowLoop, PlateLoop, PatchLoop, PlateRef)
                                        Dim DistanceY As Single = DistanceFromRefY(RowLoop, PlateLoop, PatchLoop, PlateRef)
                                        If Common.CommonAtt.ToInches = False Then
                                            ' Metric coordinates are rounded to whole units;
                                            ' height and width are rounded to the nearest 10.
                                            ' Math.Round rounds halves to even, so a height of
                                            ' 1225 gives 122.5, then 122, then 1220.
                                            DR.Item("X Coordinate (" & Common.CommonAtt.UnitTxt & ")") = Math.Round(DistanceX, 0)
                                            DR.Item("Y Coordinate (" & Common.CommonAtt.UnitTxt & ")") = Math.Round(DistanceY, 0)

                                            DR.Item("Height (" & Common.CommonAtt.UnitTxt & ")") = Math.Round(Math.Round(TankData.Tank.Row(RowLoop).Plates(PlateLoop).PatchPlate(PatchLoop).Height / 10, 0) * 10, 0)
                                            DR.Item("Width (" & Common.CommonAtt.UnitTxt & ")") = Math.Round(Math.Round(TankData.Tank.Row(RowLoop).Plates(PlateLoop).PatchPlate(PatchLoop).Width / 10, 0) * 10, 0)
                                        Else
                                            ' Inch values go through MMtoInch; coordinates keep 3
                                            ' decimals while height and width are left unrounded.
                                            DR.Item("X Coordinate (" & Common.CommonAtt.UnitTxt & ")") = Math.Round(Forms.FormParent.MMtoInch(DistanceX), 3)
                                            DR.Item("Y Coordinate (" & Common.CommonAtt.UnitTxt & ")") = Math.Round(Forms.FormParent.MMtoInch(DistanceY), 3)

                                            DR.Item("Height (" & Common.CommonAtt.UnitTxt & ")") = Forms.FormParent.MMtoInch(TankData.Tank.Row(RowLoop).Plates(PlateLoop).PatchPlate(PatchLoop).Height)
                                            DR.Item("Width (" & Common.CommonAtt.UnitTxt & ")") = Forms.FormParent.MMtoInch(TankData.Tank.Row(RowLoop).Plates(PlateLoop).PatchPlate(PatchLoop).Width)
                                        End If


                                        DT.Rows.Add(DR)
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
            Forms.FormParent.DataGrid2.DataSource = DT
            CommonDT = Nothing
            CommonDT = Forms.FormParent.DataView1.Table
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the patch's X distance from the plate's reference corner in millimetres. The plate's
    ''' extent along X is PlateLength for orientation exactly "H" and PlateWidth for anything else.
    ''' The measured point is the rotated top-left corner from RotationDistance when Rotaton is
    ''' positive, or the patch centre in centre mode. BR and TR count from the right end, BL and TL
    ''' from the left; errors return 0.
    ''' </summary>
    Public Function DistanceFromRefX(ByVal RowIndex As Integer, ByVal PlateIndex As Integer, ByVal PatchLoop As Integer, ByVal PlateRef As String) As Double
        Try
            Dim plateLength As Double

            If TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateOrientation = "H" Then
                Dim TPlate As DataStruct.Plate
                TPlate = TankData.Tank.Row(RowIndex).Plates(PlateIndex)
                plateLength = TPlate.PlateLength
            Else
                Dim TPlate As DataStruct.Plate
                TPlate = TankData.Tank.Row(RowIndex).Plates(PlateIndex)
                plateLength = TPlate.PlateWidth
            End If

            Dim pointX As Double = TankData.Tank.Row(RowIndex).Plates(PlateIndex).PatchPlate(PatchLoop).X
            Dim pointW As Double = TankData.Tank.Row(RowIndex).Plates(PlateIndex).PatchPlate(PatchLoop).Width
            Dim pointH As Double = TankData.Tank.Row(RowIndex).Plates(PlateIndex).PatchPlate(PatchLoop).Height

            If TankData.Tank.Row(RowIndex).Plates(PlateIndex).PatchPlate(PatchLoop).Rotaton > 0 Then
                Dim res As Point = RotationDistance(pointX, TankData.Tank.Row(RowIndex).Plates(PlateIndex).PatchPlate(PatchLoop).Y, pointW, pointH, TankData.Tank.Row(RowIndex).Plates(PlateIndex).PatchPlate(PatchLoop).Rotaton)
                pointX = res.X
            End If
            ' The centre does not move when a patch turns about its centre, so centre mode
            ' replaces the rotation result. Example: length 6000, X 1500, width 200, reference BR
            ' gives 6000 - 1600 = 4400.
            If Common.CommonAtt.MeasurePatchPlateCentre Then
                pointX = TankData.Tank.Row(RowIndex).Plates(PlateIndex).PatchPlate(PatchLoop).X + pointW / 2
            End If
            ' Example in corner mode with no rotation: length 6000, X 1500, reference BR gives
            ' 4500 and BL gives 1500.
            Select Case PlateRef
                Case "BR"
                    DistanceFromRefX = plateLength - pointX
                Case "BL"
                    DistanceFromRefX = pointX
                Case "TL"
                    DistanceFromRefX = pointX
                Case "TR"
                    DistanceFromRefX = plateLength - pointX
            End Select
        Catch ex As Exception
            DistanceFromRefX = 0
        End Try
    End Function
    ''' <summary>
    ''' Y counterpart of DistanceFromRefX: the extent along Y is PlateWidth for "H" and PlateLength
    ''' otherwise, the point is the rotated top-left corner or the centre, BR and BL count up from
    ''' the bottom edge and TL and TR down from the top; errors return 0.
    ''' </summary>
    Public Function DistanceFromRefY(ByVal RowIndex As Integer, ByVal PlateIndex As Integer, ByVal PatchLoop As Integer, ByVal PlateRef As String) As Double
        Try
            Dim plateWidth As Double

            If TankData.Tank.Row(RowIndex).Plates(PlateIndex).PlateOrientation = "H" Then
                Dim TPlate As DataStruct.Plate
                TPlate = TankData.Tank.Row(RowIndex).Plates(PlateIndex)
                plateWidth = TPlate.PlateWidth
            Else
                Dim T As DataStruct.Plate
                T = TankData.Tank.Row(RowIndex).Plates(PlateIndex)
                plateWidth = T.PlateLength
            End If

            Dim pointY As Double = TankData.Tank.Row(RowIndex).Plates(PlateIndex).PatchPlate(PatchLoop).Y
            Dim pointW As Double = TankData.Tank.Row(RowIndex).Plates(PlateIndex).PatchPlate(PatchLoop).Width
            Dim pointH As Double = TankData.Tank.Row(RowIndex).Plates(PlateIndex).PatchPlate(PatchLoop).Height
            If TankData.Tank.Row(RowIndex).Plates(PlateIndex).PatchPlate(PatchLoop).Rotaton > 0 Then
                Dim res As Point = RotationDistance(TankData.Tank.Row(RowIndex).Plates(PlateIndex).PatchPlate(PatchLoop).X, pointY, pointW, pointH, TankData.Tank.Row(RowIndex).Plates(PlateIndex).PatchPlate(PatchLoop).Rotaton)
                pointY = res.Y
            End If
            If Common.CommonAtt.MeasurePatchPlateCentre Then
                pointY = TankData.Tank.Row(RowIndex).Plates(PlateIndex).PatchPlate(PatchLoop).Y + pointH / 2
            End If
            ' Example: plate width 2000, Y 300, height 100; BR gives 1700, TL gives 300, and in
            ' centre mode BR gives 2000 - 350 = 1650.
            Select Case PlateRef
                Case "BR"
                    DistanceFromRefY = plateWidth - pointY
                Case "BL"
                    DistanceFromRefY = plateWidth - pointY
                Case "TL"
                    DistanceFromRefY = pointY
                Case "TR"
                    DistanceFromRefY = pointY
            End Select
        Catch ex As Exception
            DistanceFromRefY = 0
        End Try
    End Function

    ''' <summary>
    ''' Returns where the patch's top-left corner lands after the patch turns RotationAngle degrees
    ''' clockwise about its centre, with Y growing downward. The corner's offset from the centre is
    ''' the half diagonal times the sine and cosine of its angle from straight up: X is taken
    ''' directly, Y's size comes from Pythagoras with its sign chosen by the angle range. The result
    ''' is a Point, so both coordinates are rounded to whole numbers.
    ''' </summary>
    Private Function RotationDistance(ByVal X As Double, ByVal Y As Double, ByVal PatchWidth As Double, ByVal PatchHeight As Double, ByVal RotationAngle As Integer) As Point
        Dim preCenterX As Double = X + PatchWidth / 2
        Dim preCenterY As Double = Y + PatchHeight / 2

        Dim diagonal As Double = Math.Sqrt((PatchWidth / 2) ^ 2 + (PatchHeight / 2) ^ 2)
        ' initialAngle is how far the top-left corner sits anticlockwise of straight up as seen
        ' from the centre, asin(half width / half diagonal).
        Dim initialAngle As Double = GetAngle(PatchWidth / 2, preCenterX, preCenterY, diagonal)

        Dim newY As Double
        ' After turning, the corner is RotationAngle - initialAngle clockwise from up, so its
        ' horizontal offset from the centre is the half diagonal times the sine of that angle.
        Dim newX As Double = Math.Sin((RotationAngle - initialAngle) * Math.PI / 180)
        newX = diagonal * newX
        ' The half diagonal squared minus the X offset squared is the square of the vertical
        ' offset; the root of its absolute value gives that offset's size, and by default the
        ' corner is placed above the centre.
        Dim part As Double = ((diagonal ^ 2) - (newX ^ 2))
        Dim root As Double = Math.Sqrt(Math.Sqrt(part ^ 2))
        If part < 0 Then
            newY = preCenterY - (-root)
        Else
            newY = preCenterY - root
        End If
        ' Between 90 and 270 degrees past initialAngle the cosine is negative, so the corner is
        ' below the centre and newY is mirrored about preCenterY. Example: a 200 by 100 patch at
        ' (0,0) turned 90: centre (100,50), half diagonal 111.8, initialAngle 63.43, X offset 50,
        ' vertical size 100; 90 is not past 153.43, so the corner is (150, -50).
        If RotationAngle > (90 + initialAngle) And RotationAngle < (270 + initialAngle) Then
            newY = 2 * preCenterY - newY
        End If

        newX = newX + preCenterX
        RotationDistance = New Point With {
            .X = newX,
            .Y = newY
        }
    End Function

    ''' <summary>
    ''' Angle in degrees whose sine is opposite / radius. Example: 100 / 111.8 gives 63.43 degrees.
    ''' </summary>
    Private Function GetAngle(ByVal opposite As Double, ByVal CenX As Double, ByVal CenY As Double, ByVal radius As Double) As Double

        GetAngle = Math.Asin(opposite / radius) * 180 / Math.PI
    End Function

End Class
