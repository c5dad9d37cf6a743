' PrintPlate draws one floor plate onto a print page's Graphics in a fixed stack of layers: white
' background, reference plate, plate fill and outline, tracks with defects, transverses, an
' optional defect overlay pass, patches, UT prove-ups, the polygon and picture references, scales
' and grid, and finally red axis arrows with labels. Before almost every layer it resets the
' transform and reapplies the same margin shift, so each layer starts from the same page origin
' whatever the previous call left behind. All drawing reads and writes the shared PlateCoor and
' CommonAtt state, and a vertical print also moves PlateCoor.PlateRef one step around its four
' corners. TransDefects draws nothing; it turns one transverse's defects from TankData into pixel
' rectangles stored in PlateCoor.Trans(Trans).Defects.
Imports System.Drawing.Drawing2D
Imports MilaBex
Imports System.Drawing.Printing

Partial Public Class DrawPlate
    Inherits FillGraphicData

    ''' <summary>
    ''' Ctrl only supplies sizes: the BackBuffer bitmap and the two scale strips are derived from
    ''' its Width and Height.
    ''' </summary>
    Public Sub PrintPlate(Ctrl As Control, g As Graphics, e As PrintPageEventArgs)
        Dim ClrCls As New ColourClass
        ' In this method only BackBuffer.Height is read, to anchor the horizontal-orientation axis
        ' pointer to the bottom of the control area.
        BackBuffer = New Bitmap(Ctrl.Width, Ctrl.Height)
        g.ResetTransform()
        ' MarginBounds.Top feeds the x shift and MarginBounds.Left the y shift, so margins of Top
        ' 100 and Left 80 give a translation of (50, 40); every later reset repeats this exact
        ' pair.
        g.TranslateTransform(e.MarginBounds.Top / 2, e.MarginBounds.Left / 2)

        g.Clear(Color.White)
        'Draw a reference Plate/ red Crosshair)
        DrawPlateRefPRINT(g)
        g.FillRectangle(Nb, PlateCoor.PlateDimens)
        g.DrawRectangle(P, PlateCoor.PlateDimens.X, PlateCoor.PlateDimens.Y, PlateCoor.PlateDimens.Width, PlateCoor.PlateDimens.Height)
        Dim TransBrush As Pen = New Pen(System.Drawing.Color.Black, -1)
        TransBrush.Dispose()

        Dim i As Integer

        'GET the current state
        Dim bPrintAllTracksAndCracksHeight7 As Boolean = CommonAtt.OverlayAllDefectsOnTracksPrint
        ' Both overlay flags are saved and forced off so the first track pass draws tracks without
        ' the full overlay; they are put back straight after the pass.
        Dim bPrintAllTracksAndCracksHeight7_1 As Boolean = CommonAtt.OverlayAllDefectsOnTracksPlateView

        'Turn them all off
        CommonAtt.OverlayAllDefectsOnTracksPlateView = False
        CommonAtt.OverlayAllDefectsOnTracksPrint = False



        If Not PlateCoor.Track Is Nothing Then
            ' With PlateToFront the tracks are drawn from last to first, so three tracks are
            ' painted 2, 1, 0 and track 0 ends up on top.
            If CommonAtt.PlateToFront Then
                For i = PlateCoor.Track.Length - 1 To 0 Step -1
                    DrawTracksANDDefects(g, i, False, False, True)
                Next
            Else
                For i = 0 To PlateCoor.Track.Length - 1
                    DrawTracksANDDefects(g, i, False, False, True)
                Next
            End If
        End If


        'RESTORE THEM
        CommonAtt.OverlayAllDefectsOnTracksPrint = bPrintAllTracksAndCracksHeight7
        CommonAtt.OverlayAllDefectsOnTracksPlateView = bPrintAllTracksAndCracksHeight7_1


        ' Exceptions from DrawTransverse are swallowed, so a failure on one transverse skips the
        ' rest of them but the page still prints.
        If CommonAtt.HideTransverse = False Then
            If Not PlateCoor.Trans Is Nothing Then
                Try
                    For i = 0 To PlateCoor.Trans.Length - 1
                        DrawTransverse(g, i, False)
                    Next
                Catch ex As Exception


                End Try

            End If

        End If



        'Write all if enabled
        If CommonAtt.OverlayAllDefectsOnTracksPrint Then
            ' This second pass runs after the flags are restored, so it follows the caller's print
            ' setting and paints tracks again, with the overlay argument True, above the
            ' transverses.
            If Not PlateCoor.Track Is Nothing Then
                If CommonAtt.PlateToFront Then
                    For i = PlateCoor.Track.Length - 1 To 0 Step -1
                        DrawTracksANDDefects(g, i, False, True, True)
                    Next
                Else
                    For i = 0 To PlateCoor.Track.Length - 1
                        DrawTracksANDDefects(g, i, False, True, True)
                    Next
                End If

            End If

        End If


        'DRAW ANY PATCHES
        If CommonAtt.ShowPatches Then

            ' Row and Plate in PlateCoor are 1-based, hence the -1 when passing them as indices
            ' here and in the later drawing calls.
            Dim PatchDrawer As New Patch

            Try

                ' The container keeps any transform changes made while drawing patches from
                ' leaking into later layers; errors are swallowed like the transverse pass.
                Dim st7 As GraphicsContainer = g.BeginContainer

                g.ResetTransform()
                g.TranslateTransform(e.MarginBounds.Top / 2, e.MarginBounds.Left / 2)

                PatchDrawer.DrawPatches(g, PlateCoor.Row - 1, PlateCoor.Plate - 1, PlateCoor.Scale, True, CommonAtt.ShowPatchNumbers)
                g.EndContainer(st7)
            Catch

            End Try

        End If

        'DRAW ANY UT PROVEUPS
        If CommonAtt.DrawUTProveUps Then
            ' Unlike the patch layer, no Try surrounds this block, so an exception from the
            ' prove-up drawer reaches the print handler.
            Dim ProveUpDrawer As New UTProveUP


            Dim st7 As GraphicsContainer = g.BeginContainer
            g.ResetTransform()
            g.TranslateTransform(e.MarginBounds.Top / 2, e.MarginBounds.Left / 2)
            ProveUpDrawer.DrawUTProveUP_Plate(g, PlateCoor, PlateCoor.Row - 1, PlateCoor.Plate - 1, True, True)
            g.EndContainer(st7)
        End If

        g.ResetTransform()
        g.TranslateTransform(e.MarginBounds.Top / 2, e.MarginBounds.Left / 2)

        'Draw a polygon
        Dim PlateRef As String = PlateCoor.PlateRef
        Dim PlateOrientation As String = PlateCoor.PlateOrient
        PlateOrientation.ToUpper()

        Dim state As GraphicsContainer = g.BeginContainer()

        ' Only vertical plates get a rotation matrix; GDI+ Matrix.Translate prepends by default,
        ' so each shift is applied to points before the rotation about the chosen corner.
        If PlateOrientation = "V" Then

            Dim m As New Matrix
            Select Case PlateRef
                Case "BL"
                    Dim p1 As Point = New Point(PlateCoor.PlateDimens.X, PlateCoor.PlateDimens.Y)
                    m.RotateAt(90, p1)
                    m.Translate(0, -PlateCoor.PlateDimens.Height)
                Case "BR"
                    Dim p1 As Point = New Point(PlateCoor.PlateDimens.X + PlateCoor.PlateDimens.Width, PlateCoor.PlateDimens.Y + PlateCoor.PlateDimens.Height)
                    ' BR and TR take their angle from FormParent, while BL and TL always turn by a
                    ' fixed 90 degrees.
                    m.RotateAt(FormParent.GetAngleToRotateFor_PrintPlate, p1)
                    m.Translate(0, PlateCoor.PlateDimens.Width)
                Case "TR"
                    Dim p1 As Point = New Point(PlateCoor.PlateDimens.X + PlateCoor.PlateDimens.Width, PlateCoor.PlateDimens.Y + PlateCoor.PlateDimens.Height)
                    m.RotateAt(FormParent.GetAngleToRotateFor_PrintPlate, p1)
                    m.Translate(0, PlateCoor.PlateDimens.Height)
                Case "TL"
                    Dim p1 As Point = New Point(PlateCoor.PlateDimens.X, PlateCoor.PlateDimens.Y)
                    m.RotateAt(90, p1)
                    m.Translate(0, -PlateCoor.PlateDimens.Width)
            End Select
            ' MultiplyTransform also prepends, so the plate rotation acts in plate coordinates
            ' before the page margin translation.
            g.MultiplyTransform(m)

        End If
        ' The polygon and picture references are drawn inside the container opened above, so the
        ' rotation affects only these two layers.
        DrawPolygon(g, PlateCoor.Row - 1, PlateCoor.Plate - 1, PlateCoor.Scale, False)

        Try
            If CommonAtt.Show_Picture_references Then
                Draw_real_representations(PlateCoor.Row - 1, PlateCoor.Plate - 1, PlateCoor.Scale, g, PlateCoor.PlateRef, PlateCoor.PlateDimens, 0, 0, False)
            End If
        Catch ex As Exception

        End Try


        g.ResetTransform()

        g.TranslateTransform(e.MarginBounds.Top / 2, e.MarginBounds.Left / 2)
        ' EndContainer brings back the state saved at BeginContainer, which already held the
        ' margin translation, so the transform afterwards is just that shift.
        g.EndContainer(state)


        'RESTORE PlateRef if changed due to Plate Orientation conditioni
        If PlateOrientation = "V" Then
            ' The mapping uses the PlateRef copied before drawing, so a vertical print moves
            ' PlateCoor.PlateRef one step in the cycle TL to TR to BR to BL to TL; for example BR
            ' becomes BL, and any other value is left unchanged.
            Select Case PlateRef

                Case "BL"
                    PlateCoor.PlateRef = "TL"
                Case "BR"
                    PlateCoor.PlateRef = "BL"
                Case "TR"
                    PlateCoor.PlateRef = "BR"
                Case "TL"
                    PlateCoor.PlateRef = "TR"

            End Select
        End If

        'Draw scalrs

        Dim state1 As GraphicsContainer = g.BeginContainer()
        ' The vertical scale strip spans the control height, is one thirty-second of its width and
        ' sits 10 pixels left of the plate; a 640-pixel-wide control gives a 20-pixel strip at
        ' PlateDimens.Left - 30.
        Dim VScaleRect As New Rectangle
        VScaleRect.Height = Ctrl.Height
        VScaleRect.Width = Ctrl.Width / 32
        VScaleRect.X = PlateCoor.PlateDimens.Left - VScaleRect.Width - (10)
        VScaleRect.Y = 0
        PrintVScale(VScaleRect, g)

        Dim HScaleRect As New Rectangle
        ' The horizontal strip is one twenty-fifth of the control height and ends 10 pixels above
        ' the plate top; a 500-pixel height gives a 20-pixel strip whose Y is PlateDimens.Top -
        ' 30.
        HScaleRect.Height = Ctrl.Height / 25
        HScaleRect.Width = Ctrl.Width
        HScaleRect.X = 100
        HScaleRect.Y = PlateCoor.PlateDimens.Top - HScaleRect.Height - (10)
        PrintHScale(HScaleRect, g)


        ' The grid is drawn inside the scale container, so it shares that transform state and is
        ' closed with it.
        If CommonAtt.PrintGrid = True Then PrintGrid(PlateCoor.PlateDimens, g)

        g.EndContainer(state1)

        'DRAW AXIS POINTER

        Dim P1Axis As New Pen(Color.Red, 12)
        ' Both 12-pixel pens get arrowhead end caps, so each line below points toward its end
        ' coordinate.
        P1Axis.EndCap = LineCap.ArrowAnchor

        Dim P2Axis As New Pen(Color.Red, 12)
        P2Axis.EndCap = LineCap.ArrowAnchor


        ' This test reads PlateCoor.PlateOrient directly rather than the local copy; only "H" puts
        ' the pointer at the lower left, and every other value uses the top-left layout.
        If PlateCoor.PlateOrient = "H" Then

            ' With a BackBuffer height of 600 the vertical arrow runs from (35, 565) up to (35,
            ' 514) and the horizontal one from (29, 565) right to (80, 565).
            g.DrawLine(P1Axis, 35, BackBuffer.Height - 35, 35, BackBuffer.Height - 86)
            g.DrawLine(P2Axis, 29, BackBuffer.Height - 35, 80, BackBuffer.Height - 35)


            Dim AxisFont As Font = New Font("Arial", 10)

            'DRAW X Axis alphabet
            g.ResetTransform()
            g.TranslateTransform(e.MarginBounds.Top / 2, e.MarginBounds.Left / 2)
            g.TranslateTransform(25, BackBuffer.Height - 12)

            g.DrawString("X-axis", AxisFont, Brushes.Black, 0, -AxisFont.Height / 2)
            'DRAW Y Axis ALPHABET
            g.ResetTransform()
            g.TranslateTransform(e.MarginBounds.Top / 2, e.MarginBounds.Left / 2)
            g.TranslateTransform(20, BackBuffer.Height - 70)
            ' Rotating by 90 degrees turns the label so it reads downward beside the vertical
            ' arrow.
            g.RotateTransform(90)

            g.DrawString("Y-axis", AxisFont, Brushes.Black, 0, 0)
            AxisFont.Dispose()

            g.ResetTransform()
            g.TranslateTransform(e.MarginBounds.Top / 2, e.MarginBounds.Left / 2)

        Else
            ' In the top-left layout the arrows point down and right, and the labels are swapped,
            ' with "Y-axis" at the end of the horizontal arrow and "X-axis" beside the vertical
            ' one.
            g.DrawLine(P1Axis, 20, 14, 20, 64)
            g.DrawLine(P2Axis, 14, 20, 65, 20)

            Dim AxisFont As Font = New Font("Arial", 10)

            'DRAW X Axis alphabet
            g.ResetTransform()
            g.TranslateTransform(e.MarginBounds.Top / 2, e.MarginBounds.Left / 2)
            g.TranslateTransform(70, 20)

            g.DrawString("Y-axis", AxisFont, Brushes.Black, 0, -AxisFont.Height / 2)
            'DRAW Y Axis ALPHABET
            g.ResetTransform()
            g.TranslateTransform(e.MarginBounds.Top / 2, e.MarginBounds.Left / 2)
            g.TranslateTransform(20, 65)
            g.RotateTransform(90)

            g.DrawString("X-axis", AxisFont, Brushes.Black, 0, -AxisFont.Height / 2)
            AxisFont.Dispose()

            g.ResetTransform()
            g.TranslateTransform(e.MarginBounds.Top / 2, e.MarginBounds.Left / 2)

        End If

        P1Axis.Dispose()
        P2Axis.Dispose()
        ' Forces a collection of generations 0 and 1 after each printed plate.
        GC.Collect(1)
    End Sub

    'Trans

    Private Sub TransDefects(LeftSide As Boolean, ToTop As Boolean, Row As Integer, Plate As Integer, Trans As Integer)
        Dim i As Integer
        Dim DefectCount As Integer
        ' Row and Plate are 1-based while Trans is 0-based; an empty DefectArr gives an upper
        ' bound of -1, i.e. a zero-length Defects array, and every loop below is skipped.
        DefectCount = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr.Length
        PlateCoor.Trans(Trans).Defects = New SinglePlateStruct.Defect(DefectCount - 1) {}

        Dim BottomY As Integer = PlateCoor.PlateDimens.Bottom
        Dim LeftX As Integer = PlateCoor.PlateDimens.Left
        Dim TopY As Integer = PlateCoor.PlateDimens.Top
        Dim RightX As Integer = PlateCoor.PlateDimens.Right

        Dim DDistance, Ch, Loss As Integer
        Dim DPerY As Double
        Dim RectY As Integer

        ' The track width in pixels is scale times defect width times channel count; Scale 0.5,
        ' width 10 mm and 8 channels give 40 pixels, so the half width is 20.
        Dim ActualDefectWidthInPixels As Double = PlateCoor.Scale *
        CommonAtt.DefectWidthinMM * CommonAtt.NumberOfChannelsToConsume

        Dim HalfwidthOfTrackInPixels As Double = ActualDefectWidthInPixels / 2

        'ADJUST FOR THE WIDTH OFFSET IF ANY

        Dim OffsetWidthInPixels As Double
        ' Both conditions are always evaluated because And does not short-circuit; an offset of 30
        ' with DefectWidthinMM_3D of 10 is 3 channels, or 120 pixels at the width above, turning
        ' the half width of 20 into -100.
        If TankData.Tank.Row(Row - 1).Plates(Plate - 1).FloormapDataWidthOffset > 0 And
               CBool(CommonAtt.MachineUsed) Then

            Dim ValueforOnePixel = CommonAtt.DefectWidthinMM_3D
            Dim OffsetWidthInChannels As Double = TankData.Tank.Row(Row - 1).Plates(Plate - 1).FloormapDataWidthOffset / ValueforOnePixel
            OffsetWidthInPixels = OffsetWidthInChannels * ActualDefectWidthInPixels
            HalfwidthOfTrackInPixels -= OffsetWidthInPixels
        End If


        ' The four branches differ only in which edge of the transverse rectangle the x and y
        ' positions are measured from, chosen by side and by the ToTop direction.
        If LeftSide Then 'Draw left side

            If ToTop Then '' U D UP down relates to direction of welding
                'IF LEFT DEFECT IS UP
                For i = 0 To DefectCount - 1
                    DDistance =
                           TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(i).Distance
                    Ch = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(i).Channel
                    Loss = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(i).Loss

                    ' DPerY is the defect's distance past the transverse's DistanceY in pixels;
                    ' Distance 500, DistanceY 300 and Scale 0.5 give 100.
                    DPerY = (DDistance - TankData.Tank.Row(Row - 1) _
                        .Plates(Plate - 1).Transverse(Trans).DistanceY) * PlateCoor.Scale

                    PlateCoor.Trans(Trans).Defects(i).Loss = Loss
                    PlateCoor.Trans(Trans).Defects(i).Channel = Ch


                    ' Left-side upward defects step rightward from Rect.Left; Left 200,
                    ' DefectWidth 5, channel 3 and half width 20 give X = 235.
                    PlateCoor.Trans(Trans).Defects(i).Rect.X =
                        PlateCoor.Trans(Trans).Rect.Left +
                        (PlateCoor.DefectWidth * Ch) + HalfwidthOfTrackInPixels

                    ' Going upward, the rectangle's bottom edge sits DPerY above Rect.Bottom; with
                    ' Bottom 800, DPerY 100 and DefectLength 6, Y = 694 after rounding to Integer.
                    RectY =
               PlateCoor.Trans(Trans).Rect.Bottom -
                        DPerY - PlateCoor.DefectLength

                    PlateCoor.Trans(Trans).Defects(i).Rect.Y = RectY
                    PlateCoor.Trans(Trans).Defects(i).Rect.Width = PlateCoor.DefectWidth
                    PlateCoor.Trans(Trans).Defects(i).Rect.Height = PlateCoor.DefectLength


                Next

            Else
                'IF LEFT DEFECT IS DOWN
                For i = 0 To DefectCount - 1
                    DDistance =
                           TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(i).Distance
                    Ch = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(i).Channel
                    Loss = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(i).Loss

                    DPerY = (DDistance - TankData.Tank.Row(Row - 1) _
                        .Plates(Plate - 1).Transverse(Trans).DistanceY) * PlateCoor.Scale


                    PlateCoor.Trans(Trans).Defects(i).Loss = Loss
                    PlateCoor.Trans(Trans).Defects(i).Channel = Ch

                    ' Measured leftward from Rect.Right: Right 400, DefectWidth 5, channel 3 and
                    ' half width 20 give X = 365.
                    PlateCoor.Trans(Trans).Defects(i).Rect.X =
                        PlateCoor.Trans(Trans).Rect.Right -
                        PlateCoor.DefectWidth * Ch - HalfwidthOfTrackInPixels

                    ' Going downward, the rectangle's top edge sits DPerY below Rect.Top.
                    RectY =
                        PlateCoor.Trans(Trans).Rect.Top +
                        DPerY

                    PlateCoor.Trans(Trans).Defects(i).Rect.Y = RectY

                    PlateCoor.Trans(Trans).Defects(i).Rect.Width = PlateCoor.DefectWidth
                    PlateCoor.Trans(Trans).Defects(i).Rect.Height = PlateCoor.DefectLength
                Next

            End If


        Else 'RIGHT SIDE
            If ToTop Then '' U D UP down relates to direction of welding

                'IF RGHT DEFECT IS UP
                For i = 0 To DefectCount - 1
                    DDistance =
                           TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(i).Distance
                    Ch = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(i).Channel
                    Loss = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(i).Loss


                    DPerY = (DDistance - TankData.Tank.Row(Row - 1) _
                      .Plates(Plate - 1).Transverse(Trans).DistanceY) * PlateCoor.Scale

                    PlateCoor.Trans(Trans).Defects(i).Loss = Loss
                    PlateCoor.Trans(Trans).Defects(i).Channel = Ch


                    PlateCoor.Trans(Trans).Defects(i).Rect.X =
                        PlateCoor.Trans(Trans).Rect.Right -
                        PlateCoor.DefectWidth * Ch - HalfwidthOfTrackInPixels

                    RectY =
                        PlateCoor.Trans(Trans).Rect.Bottom -
                        DPerY - PlateCoor.DefectLength

                    PlateCoor.Trans(Trans).Defects(i).Rect.Y = RectY
                    PlateCoor.Trans(Trans).Defects(i).Rect.Width = PlateCoor.DefectWidth
                    PlateCoor.Trans(Trans).Defects(i).Rect.Height = PlateCoor.DefectLength


                Next

            Else
                'IF RGHT DEFECT IS DOWN
                For i = 0 To DefectCount - 1
                    DDistance =
                           TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(i).Distance
                    Ch = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(i).Channel
                    Loss = TankData.Tank.Row(Row - 1).Plates(Plate - 1).Transverse(Trans).DefectArr(i).Loss

                    DPerY = (DDistance - TankData.Tank.Row(Row - 1) _
                       .Plates(Plate - 1).Transverse(Trans).DistanceY) * PlateCoor.Scale


                    PlateCoor.Trans(Trans).Defects(i).Loss = Loss
                    PlateCoor.Trans(Trans).Defects(i).Channel = Ch

                    ' This branch subtracts one more DefectWidth than the right-side upward
                    ' branch, so with the same numbers X is 360 rather than 365.
                    PlateCoor.Trans(Trans).Defects(i).Rect.X =
                        PlateCoor.Trans(Trans).Rect.Right -
                        PlateCoor.DefectWidth * (Ch + 1) - HalfwidthOfTrackInPixels

                    RectY =
                        PlateCoor.Trans(Trans).Rect.Top +
                        DPerY

                    PlateCoor.Trans(Trans).Defects(i).Rect.Y = RectY
                    PlateCoor.Trans(Trans).Defects(i).Rect.Width = PlateCoor.DefectWidth
                    PlateCoor.Trans(Trans).Defects(i).Rect.Height = PlateCoor.DefectLength

                Next
            End If
        End If

    End Sub



End Class
