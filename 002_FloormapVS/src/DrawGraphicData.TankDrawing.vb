' Renders the tank floor map into a PictureBox using off-screen bitmaps. DrawControl is the main
' entry point. Under DrawingLock it draws annulars into App, then builds BackBuffer layer by
' layer: plates, tracks, transverses, defects, outlines, patches, UT prove-ups, text and datum. It
' then clones the result into FSBMP and BMP, and BMP becomes the control image. DrawMovePath takes
' the same lock and overlays shifted plate outlines on a copy of BMP while the user drags. Every
' routine reads TankData.Tank and GraphicsData.DrawData in parallel by row index i and plate index
' j, with Scale turning plate units into pixels.
Imports System.Drawing.Drawing2D
Imports FloormapVS.Common
Imports FloormapVS.Common.CommonAtt

Partial Public Class DrawGraphicData
    Implements IDisposable

#Disable Warning CC0044 ' Make field 'PerformanceString' readonly


    '++++++++++++++++++++++++++++++++++++++++++++++++++
    ' Defects
    '++++++++++++++++++++++++++++++++++++++++++++++++++

    Sub DrawDefectPolygons(ByVal gr As Graphics, ByVal ctrl As Control)

        Dim i As Integer
        Dim j As Integer
        Dim loss As Integer

        Dim pt1 As New Point
        Dim pt2 As New Point

        ' When the defect option is off, no polygons are drawn at all.
        If DefectCheck = False Then
            Exit Sub
        End If

        If GraphicsData.DrawData.Row Is Nothing Then
            Exit Sub
        End If

        Dim aa As New AnnularStruct
        Dim bb As New DrawPlate
        Dim Colour As Color


        If TankData.Tank.Row Is Nothing Then
            Return
        End If


        ' Rows come from TankData.Tank but plate counts come from GraphicsData.DrawData at the
        ' same index, so both structures must list rows and plates in the same order. A plate
        ' index missing on the tank side throws inside the per-plate Try and abandons only that
        ' plate.
        For i = 0 To TankData.Tank.Row.Length - 1

            If GraphicsData.DrawData.Row(i).PlateArr Is Nothing Then
                Continue For
            End If

            For j = 0 To GraphicsData.DrawData.Row(i).PlateArr.Length - 1
                Try
                    ' Only the first DefectPoly entry of a plate is ever read; its Poly array
                    ' holds the individual defect outlines.
                    If TankData.Tank.Row(i).Plates(j).DefectPoly Is Nothing Then
                        Continue For
                    End If

                    If TankData.Tank.Row(i).Plates(j).DefectPoly(0).Poly Is Nothing Then
                        Continue For
                    End If

                    ' The k loop starts at 1, so Poly(0) is never drawn; TrackLen is the last
                    ' valid index.
                    Dim TrackLen As Integer = TankData.Tank.Row(i).Plates(j).DefectPoly(0).Poly.Length - 1

                    Colour = New Color

                    Dim IC As New ColourClass()
                    ' One brush and pen are shared by every polygon of the plate; only their
                    ' colour changes per polygon.
                    Using myBrush As New SolidBrush(Color.Black), PenL As New Pen(Color.Black)

                    For k = 1 To TrackLen 'OK
                        Using path As New GraphicsPath()

                        ' The bound stops two points short. With 5 points (indices 0 to 4),
                        ' Point_No runs 0 to 2 and adds segments 0-1, 1-2 and 2-3; CloseFigure
                        ' then joins point 3 back to point 0, and point 4 is never used.
                        For Point_No = 0 To (TankData.Tank.Row(i).Plates(j).DefectPoly(0).Poly(k).Poly.Length - 1 - 2)

                            ' Both values depend only on i and j, so every point of the plate
                            ' shares the same origin and per-axis sign.
                            Dim Temp As Point = GetOriginOfPlate(i, j)
                            Dim DatumSign As Point = CalculatePolygonPlatePosition(i, j)


                            ' Each point is the plate-local coordinate times the datum sign, times
                            ' Scale, added to the plate origin. Y is negated because screen Y
                            ' grows downward. Example: origin (100,200), Scale 2, point (10,5),
                            ' sign (1,1) gives (120,190).
                            pt1.X = Temp.X + (Scale * (TankData.Tank.Row(i).Plates(j).DefectPoly(0).Poly(k).Poly(Point_No).X * DatumSign.X))
                            pt1.Y = Temp.Y + (Scale * (-TankData.Tank.Row(i).Plates(j).DefectPoly(0).Poly(k).Poly(Point_No).Y * DatumSign.Y))

                            pt2.X = Temp.X + (Scale * (TankData.Tank.Row(i).Plates(j).DefectPoly(0).Poly(k).Poly(Point_No + 1).X * DatumSign.X))
                            pt2.Y = Temp.Y + (Scale * (-TankData.Tank.Row(i).Plates(j).DefectPoly(0).Poly(k).Poly(Point_No + 1).Y * DatumSign.Y))

                            path.AddLine(pt1, pt2)

                        Next

                        path.CloseFigure()


                        ' Loss drives both the threshold filter below and the fill colour.
                        loss = TankData.Tank.Row(i).Plates(j).DefectPoly(0).Poly(k).Loss


                        ' A polygon is drawn when loss lies inclusively between the two
                        ' thresholds, or whenever MaxLossThreshold is 100, in which case the
                        ' minimum is ignored. With Min 20 and Max 60, loss 70 is skipped; with Max
                        ' 100, loss 5 is drawn.
                        If (loss >= MinLossThreshold And loss <= MaxLossThreshold) Or MaxLossThreshold = 100 Then


                            ' The surface filter drops polygons whose origin is the surface not
                            ' selected; Both keeps all of them.
                            Select Case CurrentSurface_3D
                                Case Common.SurfaceType.Both
                                    '  nothing here.

                                Case Common.SurfaceType.Bottom
                                    '   Do not plot TOP surface.
                                    If TankData.Tank.Row(i).Plates(j).DefectPoly(0).Poly(k).SurfaceOrigin = SurfaceSetting.SurfaceDataSetting.Top Then
                                        ' Continue For moves on to the next polygon k, and the
                                        ' Using block disposes the path on the way out.
                                        Continue For
                                    End If

                                Case Common.SurfaceType.Top
                                    '   Do not plot BOTTOM surface.
                                    If TankData.Tank.Row(i).Plates(j).DefectPoly(0).Poly(k).SurfaceOrigin = SurfaceSetting.SurfaceDataSetting.Bottom Then
                                        Continue For
                                    End If

                                Case Else
                                    '   do nothing
                            End Select

                            ' Colour is chosen from both the loss value and the surface the defect
                            ' came from.
                            Colour = IC.GetSurfaceIdentityColour(loss, TankData.Tank.Row(i).Plates(j).DefectPoly(0).Poly(k).SurfaceOrigin, ColourClass.DefectDrawingColour.Colour)
                            myBrush.Color = Colour
                            PenL.Color = Color.Black

                            ' The fill is drawn before the outline so the black border stays on
                            ' top.
                            gr.FillPath(myBrush, path)
                            gr.DrawPath(PenL, path)
                        End If

                        End Using
                    Next

                    End Using

                Catch ex As Exception
                    '    Calling for a draw of tank will redraw tank but will clear the polygon object.
                End Try
            Next
        Next

    End Sub


    Sub DrawControl(ByVal ctrl As PictureBox, ByVal CheckBox1 As Boolean)

        If GraphicsData.DrawData.Row Is Nothing Then
            Exit Sub
        End If

        ' Each stage appends "label: seconds" to PerformanceString, where seconds are counter
        ' ticks divided by Freq. For example, 3,000,000 ticks at a Freq of 10,000,000 is 0.3. Ctr1
        ' is reset after each mark so each entry times only its own stage.
        QueryPerformanceFrequency(Freq)
        QueryPerformanceCounter(Ctr1)
        QueryPerformanceCounter(Ctr2)
        PerformanceString = ""        'empty the performance string


        QueryPerformanceCounter(Ctr2)
        PerformanceString &= "1: " & ((Ctr2 - Ctr1) / Freq).ToString & vbCrLf

        QueryPerformanceCounter(Ctr1)

        '++++++++++++++++++++++++++++++++++++++++++++++++++
        '   Lock mechanism to allow 1 thread to execute the drawing sequence.
        ' This stops 2 or more threads drawing at the same time.
        '++++++++++++++++++++++++++++++++++++++++++++++++++


        SyncLock DrawingLock


            Dim fsd As New FillGraphicData

            Dim gd As New GraphicsData

            Dim ic As New ColourClass

            '   Set to nothing check to ensure disposal of graphical objects.

            gr = Nothing
            PriG = Nothing
            grApp = Nothing

            Try


                ' Exit Sub releases the SyncLock and skips the dispose block, which has nothing to
                ' release because the three Graphics fields were just set to Nothing.
                If ShowMaxTrack = True Then
                    DrawMaxTrack(ctrl)
                    Exit Sub
                End If


                QueryPerformanceCounter(Ctr2)
                PerformanceString &= "2: " & ((Ctr2 - Ctr1) / Freq).ToString & vbCrLf

                QueryPerformanceCounter(Ctr1)


                ' The three bitmaps are rebuilt only when the control size differs from the last
                ' recorded size; the old ones are disposed first.
                If (windowSize_Width <> ctrl.Width) Or (windowSize_Height <> ctrl.Height) Then
                    If Canvas IsNot Nothing Then Canvas.Dispose()
                    If BackBuffer IsNot Nothing Then BackBuffer.Dispose()
                    If App IsNot Nothing Then App.Dispose()
                    Canvas = New Bitmap(ctrl.Width, ctrl.Height)
                    BackBuffer = New Bitmap(ctrl.Width, ctrl.Height)
                    App = New Bitmap(ctrl.Width, ctrl.Height)
                    windowSize_Width = ctrl.Width
                    windowSize_Height = ctrl.Height
                End If

                ' These lines cover a bitmap that has not been created yet even though the
                ' recorded size already matches.
                If Canvas Is Nothing Then Canvas = New Bitmap(ctrl.Width, ctrl.Height)

                If BackBuffer Is Nothing Then BackBuffer = New Bitmap(ctrl.Width, ctrl.Height)

                If App Is Nothing Then App = New Bitmap(ctrl.Width, ctrl.Height)


                PriG = ctrl.CreateGraphics

                ' Canvas is cleared to white and then copied onto BackBuffer, giving the map a
                ' white base.
                Dim grC As Graphics = Graphics.FromImage(Canvas)
                gr = Graphics.FromImage(BackBuffer)
                gr.SmoothingMode = SmoothingMode.HighSpeed

                grC.Clear(Color.White)
                grC.Dispose()

                ' Annulars are drawn into the separate App bitmap and composited over BackBuffer
                ' much later, only under the annular-plate and appurtenance conditions.
                grApp = Graphics.FromImage(App)
                grApp.Clear(Color.White)

                AnnularDrawing(ctrl, grApp, App, True, True, True, False, False, True, True, TextCheck)

                gr.DrawImage(Canvas, 0, 0)

                '   At this stage we have a tank area drawn on the back buffer without annulars meshing.

                QueryPerformanceCounter(Ctr2)
                PerformanceString &= "2: " & ((Ctr2 - Ctr1) / Freq).ToString & vbCrLf

                QueryPerformanceCounter(Ctr1)

                ' Layer order matters: later layers paint over earlier ones, so plates go first
                ' and the hollow outlines go after tracks and defects.
                PlateDrawing(gr)

                ' In overlay mode, DrawTracksCheckBox is cleared while the second transverse pass,
                ' the defects and the defect polygons are drawn, then restored. Each of these
                ' steps has its own Try, so one failing layer does not stop the rest.
                If OverlayAllDefectsOnTracksPlateView Then

                    TrackDrawing(gr, ctrl, True)
                    TransverseDrawing(gr, ctrl, True)

                    ' The flag is saved here and written back at the end of this branch, so code
                    ' run after DrawControl sees the user's setting.
                    Dim tmp As Object = DrawTracksCheckBox
                    DrawTracksCheckBox = False

                    Try
                        QueryPerformanceCounter(Ctr2)
                        PerformanceString &= "3: " & ((Ctr2 - Ctr1) / Freq).ToString & vbCrLf
                        QueryPerformanceCounter(Ctr1)
                        TransverseDrawing(gr, ctrl, False)
                    Catch ex As Exception
                        Debug.Print(ex.ToString)
                    End Try

                    Try
                        QueryPerformanceCounter(Ctr2)
                        PerformanceString &= "4: " & ((Ctr2 - Ctr1) / Freq).ToString & vbCrLf
                        QueryPerformanceCounter(Ctr1)
                        DefectDrawing(gr, ctrl)
                    Catch ex As Exception
                        Debug.Print(ex.ToString)
                    End Try

                    Try
                        QueryPerformanceCounter(Ctr2)
                        PerformanceString &= "5: " & ((Ctr2 - Ctr1) / Freq).ToString & vbCrLf
                        QueryPerformanceCounter(Ctr1)

                        DrawDefectPolygons(gr, ctrl)

                    Catch ex As Exception
                        Debug.Print(ex.ToString)
                    End Try

                    DrawTracksCheckBox = tmp
                Else
                    ' Defect polygons are drawn only in overlay mode; this branch draws tracks,
                    ' transverses and defects once.
                    TrackDrawing(gr, ctrl, True)
                    TransverseDrawing(gr, ctrl, True)
                    DefectDrawing(gr, ctrl)
                End If

                QueryPerformanceCounter(Ctr2)
                PerformanceString &= "6: " & ((Ctr2 - Ctr1) / Freq).ToString & vbCrLf

                QueryPerformanceCounter(Ctr1)
                ' The hollow outlines redraw plate borders over the filled tracks and defects so
                ' the borders stay visible.
                PlateDrawingHollow(gr, True, DrawTankPlateReference)
                QueryPerformanceCounter(Ctr2)
                PerformanceString &= "7: " & ((Ctr2 - Ctr1) / Freq).ToString & vbCrLf

                QueryPerformanceCounter(Ctr1)

                '++++++++++++++++++++++++++++++++++++++++++++++++++
                '  Draw Patch Areas
                '++++++++++++++++++++++++++++++++++++++++++++++++++

                If DrawPatchesOnTanks Then
                    ' Try blocks are nested per plate, per row and around the whole loop, so one
                    ' failing plate is skipped silently and the remaining plates still get their
                    ' patches.
                    Dim pch As New Patch

                    Try
                        For iRow = 0 To TankData.Tank.Row.Length - 1
                            Try
                                For iPlate = 0 To GraphicsData.DrawData.Row(iRow).PlateArr.Length - 1
                                    Try
                                        pch.DrawTankPatches(gr, iRow, iPlate, Scale, True, False)
                                    Catch ex As Exception

                                    End Try
                                Next
                            Catch ex As Exception

                            End Try
                        Next

                    Catch ex As Exception

                    End Try

                End If

                '++++++++++++++++++++++++++++++++++++++++++++++++++
                '  Draw UTProveups
                '++++++++++++++++++++++++++++++++++++++++++++++++++
                If DrawUTProveUps Then
                    ' UT prove-ups use the same nested per-plate, per-row and whole-loop guards as
                    ' the patches above.
                    Dim pch As New UTProveUP

                    Try
                        For iRow = 0 To TankData.Tank.Row.Length - 1
                            Try
                                For iPlate = 0 To GraphicsData.DrawData.Row(iRow).PlateArr.Length - 1
                                    Try
                                        pch.DrawUTProveUP_Tank(gr, iRow, iPlate, Scale, True, False)
                                    Catch ex As Exception

                                    End Try
                                Next
                            Catch ex As Exception

                            End Try
                        Next

                    Catch ex As Exception

                    End Try

                End If

                '++++++++++++++++++++++++++++++++++++++++++++++++++
                '  END
                '++++++++++++++++++++++++++++++++++++++++++++++++++

                WithoutAnnularsBMP = CType(BackBuffer.Clone, Bitmap)

                ' The annular bitmap is laid over the map only when the annulus has at least 3
                ' plates and appurtenances are enabled.
                If TankData.Tank.Annular.NoOfPlates >= 3 Then
                    If AppruancesCheck = True Then

                        Try
                            gr.DrawImage(App, 0, 0)
                        Catch ex As Exception

                        End Try

                    End If
                End If

                If TextCheck = True Then

                    Try
                        DrawCoordinateText(gr)
                    Catch ex As Exception

                    End Try

                End If

                ' The datum offset is drawn after the text, so it sits above every earlier layer
                ' in both cloned copies.
                DrawTankDatum_Offset(gr, BackBuffer)

                'This is for crosshair's original size purposes.
                If FSBMP IsNot Nothing Then FSBMP.Dispose()
                FSBMP = CType(BackBuffer.Clone, Bitmap)
                ' FSBMP and BMP are separate copies; only BMP, which becomes the control image,
                ' gets the north marker, and the drag preview clones BMP.
                ' The old copy is disposed only if this control shows it: full screen draws into its
                ' own control while the main view keeps showing the old copy.
                Dim oldBMP As Image = If(ctrl.Image Is BMP, BMP, Nothing)
                BMP = CType(BackBuffer.Clone, Bitmap)

                ' The new image is assigned before the old one is disposed, so the control never
                ' holds a disposed image.
                ctrl.Image = BMP
                If oldBMP IsNot Nothing Then oldBMP.Dispose()
                ctrl.Invalidate()
                ctrl.Cursor = Cursors.Default

                Try
                    ' The north marker is drawn onto BMP through ctrl.Image after the clones are
                    ' taken; if it fails, the image simply lacks the marker.
                    Using gCanvas As Graphics = Graphics.FromImage(ctrl.Image)

                    DrawNorth(gCanvas, ctrl)

                    End Using
                Catch ex As Exception

                End Try

                QueryPerformanceCounter(Ctr2)
                PerformanceString &= "10: " & ((Ctr2 - Ctr1) / Freq).ToString & vbCrLf
                QueryPerformanceCounter(Ctr1)

            Catch ex As Exception

            End Try


            ' This cleanup runs after the Try, so Graphics objects are released even when a stage
            ' throws. GC.Collect then forces collection of the replaced bitmaps after every
            ' redraw.
            If gr IsNot Nothing Then gr.Dispose()
            If PriG IsNot Nothing Then PriG.Dispose()
            If grApp IsNot Nothing Then grApp.Dispose()
            GC.Collect()

        End SyncLock

    End Sub

    '++++++++++++++++++++++++++++++++++++++++++++++++++
    '   MPIs
    '++++++++++++++++++++++++++++++++++++++++++++++++++

    Sub DrawMPIs(ByVal g As Graphics, ByVal picturebox As Control)
        Try
            If TankData.Tank.Annular.MPI Is Nothing Then
                Exit Sub
            End If

            Dim a As New RegionCoordinates

            Dim d As New GraphicsData

            'X:					https://docs.microsoft.com/en-us/dotnet/api/system.drawing.graphics.drawlines?view=netframework-4.0

            ' Picture Box settings The bottom left is (Region.Top,Region.Left)

            Dim x_origin As Double = ((XAnnularOffset * Scale) + RegionCoordinates.Coor.CentreX) - picturebox.Left + ScrollOffsetX
            ' The origin is the annular offset in pixels plus the region centre, moved into
            ' control coordinates by subtracting the control's Top and adding the scroll offset.
            ' x_origin is computed the same way from Left.
            Dim y_origin As Double = ((YAnnularOffset * Scale) + RegionCoordinates.Coor.CentreY) - picturebox.Top + ScrollOffsetY

            InnerDiameter = TankData.Tank.Annular.InnerDiameter

            Dim diameter As Double
            Dim radius As Double

            ' A zero inner diameter falls back to VacTank.TankDiameter, used as a pixel size
            ' without Scale. The text box shows it divided by Scale, so 600 at Scale 2 shows
            ' "300".
            If InnerDiameter = 0 Or InnerDiameter = 0.0 Then
                Dim I As Integer = CInt(GraphicsData.VacTank.TankDiameter)
                InnerDiameter = I
                diameter = I
                InnerDTextBox.Text = CStr(Math.Round(I / Scale, 0))
            Else
                ' A stored diameter is in tank units and is multiplied by Scale to get pixels.
                diameter = TankData.Tank.Annular.InnerDiameter * Scale
            End If


            radius = diameter / 2

            Dim MPIPerimeter As Integer = TankData.Tank.Annular.MPI.Length - 1
            Dim j As Integer

            Using g1 As GraphicsPath = New GraphicsPath()

            Dim r1 As RectangleF

            ' The arc rectangle is 10 pixels larger on every side than the inner circle, so arcs
            ' sit just outside it. A diameter of 400 centred at (500,300) gives a rectangle at
            ' (290,90), 420 by 420.
            r1.X = (-radius + x_origin) - 10     ' point to cut out
            r1.Y = (-radius + y_origin) - 10     ' point to cut out
            r1.Width = diameter + 20   ' diameter in donut
            r1.Height = diameter + 20   ' diameter in donut

            Using Red As Pen = New Pen(Color.Red, 9)

            Dim startAngle As Double
            Dim endAngle As Double
            Dim sweepAngle As Double

            g.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed

            For j = 0 To MPIPerimeter

                ' The path is cleared for each MPI so that each MPI is drawn on its own.
                g1.Reset()

                ' Only the start angle is converted; the sweep is used as stored.
                startAngle = ConvertAng(TankData.Tank.Annular.MPI(j).StartAngle)
                endAngle = ConvertAng(TankData.Tank.Annular.MPI(j).EndAngle)
                sweepAngle = TankData.Tank.Annular.MPI(j).SweepAngle

                ' An arc that passes 360 degrees is split in two. Start 300 with sweep 90 becomes
                ' a 60-degree arc from 300, then a 30-degree arc from 0.
                If startAngle + sweepAngle > 360 Then
                    g1.AddArc(r1, CSng(startAngle), CSng(360 - startAngle))
                    g1.AddArc(r1, 0, CSng(sweepAngle - (360 - startAngle)))

                Else
                    g1.AddArc(r1, CSng(startAngle), CSng(sweepAngle))

                End If


                g.DrawPath(Red, g1)
            Next
            End Using
            End Using


        Catch ex As Exception
            Debug.Print(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' ConvertAng turns a stored angle into a GDI+ arc angle, which is measured clockwise from the
    ''' positive x-axis, by subtracting 90 modulo 360. For example, 0 maps to 270 (the top), 45 maps
    ''' to 315, 90 maps to 360 and 120 maps to 30. Negative angles take the first case, so -30 maps
    ''' to 240. Angles above 360 match no case and return the Double default of 0.
    ''' </summary>
    Function ConvertAng(ByVal angle As Double) As Double

        Select Case angle
            Case Is <= 90
                ConvertAng = 270 + angle
            Case Is <= 180
                ConvertAng = angle - 90
            Case Is <= 270
                ConvertAng = angle - 90
            Case Is <= 360
                ConvertAng = angle - 90
            Case Else
                ' nothing

        End Select

    End Function


    '   Draw Move path

    Sub DrawMovePath(ByVal ctrl As PictureBox, ByVal XOffset As Int32, ByVal YOffset As Int32)

        ' It takes the same lock as DrawControl, so BMP is never cloned here while a redraw is
        ' replacing it.
        SyncLock DrawingLock
            Try
                If (windowSize_Width_DrawMovePath <> ctrl.Width) And (windowSize_Height_DrawMovePath <> ctrl.Height) Then
                    bmp_DrawMovePath = New Bitmap(ctrl.Width, ctrl.Height)
                    windowSize_Width_DrawMovePath = ctrl.Width
                    windowSize_Height_DrawMovePath = ctrl.Height
                End If

                If gp_DrawMovePath IsNot Nothing Then gp_DrawMovePath.Dispose()
                gp_DrawMovePath = New GraphicsPath


                ' Plate rectangles are shifted by the drag offset and added without labels.
                PlatePath(gp_DrawMovePath, XOffset, YOffset, False, True)

                If g_DrawMovePath IsNot Nothing Then g_DrawMovePath.Dispose()
                If bmp_DrawMovePath IsNot Nothing Then bmp_DrawMovePath.Dispose()
                ' The background is a copy of the max-track or normal bitmap, so the displayed BMP
                ' itself is never drawn on.
                If ShowMaxTrack Then
                    bmp_DrawMovePath = CType(MAXTRACKBMP.Clone, Bitmap)

                Else
                    bmp_DrawMovePath = CType(BMP.Clone, Bitmap)
                End If
                g_DrawMovePath = Graphics.FromImage(bmp_DrawMovePath)
                penMove.Width = 2

                g_DrawMovePath.DrawPath(penMove, gp_DrawMovePath)


                ' The path's figures are cleared here; the path object itself is kept in the field
                ' and disposed at the start of the next call.
                gp_DrawMovePath.Reset()

                DrawCentreCrossHair(g_DrawMovePath)

                ' The preview is painted straight onto the control surface rather than assigned to
                ' ctrl.Image, so the control's Image property still holds BMP.
                Using gCtrl As Graphics = ctrl.CreateGraphics
                    gCtrl.DrawImage(bmp_DrawMovePath, 0, 0) 'MPI problem
                End Using

                g_DrawMovePath.Flush()

            Catch ex As Exception

            End Try

        End SyncLock

    End Sub

    ''' <summary>
    ''' The vertical line is placed at half the control width rather than at CentreX.
    ''' Convert.ToInt32 rounds halves to even, so a width of 801 places it at 400.
    ''' </summary>
    Sub DrawCentreCrossHair(ByRef g As Graphics)

        g.DrawLine(Pen_CrossHair, Convert.ToInt32(RegionCoordinates.Coor.CtrlWidth / 2), 0, Convert.ToInt32(RegionCoordinates.Coor.CtrlWidth / 2), Convert.ToInt32(RegionCoordinates.Coor.CtrlHeight))
        g.DrawLine(Pen_CrossHair, 0, Convert.ToInt32(RegionCoordinates.Coor.CentreY), Convert.ToInt32(RegionCoordinates.Coor.CtrlWidth), Convert.ToInt32(RegionCoordinates.Coor.CentreY))

    End Sub

    ''' <summary>
    ''' PlatePath adds every plate rectangle, shifted by the offset, and optionally a label to the
    ''' path. A failing row is caught and skipped; an error outside the row loop ends the call
    ''' silently.
    ''' </summary>
    Sub PlatePath(ByVal gr As GraphicsPath, ByVal XOffset As Integer, ByVal YOffset As Integer, ByVal ShowPlateNumbers As Boolean, ByVal ShowPath As Boolean)

        Dim j As Integer
        Dim i As Integer

        Dim LabelPlates As String
        Dim flipFlop As Int32


        Try
            For i = 0 To TankData.Tank.Row.Length - 1
                Try
                    For j = 0 To GraphicsData.DrawData.Row(i).PlateArr.Length - 1

                        Dim r1 As RectangleF = GraphicsData.DrawData.Row(i).PlateArr(j).PlateRect

                        r1.X = r1.X + CSng(XOffset)
                        r1.Y = r1.Y + CSng(YOffset)


                        If ShowPath = True Then
                            gr.AddRectangle(r1)

                        End If

                        If ShowPlateNumbers = True Then
                            If CommonAtt.RowPlateText Then
                                ' Row and plate numbers are shown 1-based, so row index 2, plate
                                ' index 0 is labelled "3/1".
                                LabelPlates = (i + 1).ToString & "/" & (j + 1).ToString
                            Else
                                ' Otherwise plates are numbered in a single sequence across all
                                ' rows, starting from 1 on each call because flipFlop starts at 0.
                                flipFlop += 1
                                LabelPlates = flipFlop.ToString
                            End If

                            ' The label is added to the path as text outlines at 14 units in bold,
                            ' laid out inside the plate rectangle.
                            gr.AddString(LabelPlates, CommonAtt.font.FontFamily, CInt(FontStyle.Bold), 14, r1, StringFormat.GenericTypographic)

                        End If

                    Next

                Catch ex As Exception
                    ' A failing row is skipped; later rows still draw.
                    Continue For
                End Try

            Next

        Catch ex As Exception
            'nothing
        End Try

    End Sub

    ''' <summary>
    ''' Trackpath adds track and transverse rectangles, shifted by the offset, to the path, skipping
    ''' virtual ones. Nothing is added unless DrawTracksCheckBox is set.
    ''' </summary>
    Private Sub Trackpath(ByVal gr As Drawing2D.GraphicsPath, ByVal ctrl As Control, ByVal XOffset As Integer, ByVal YOffset As Integer)
        Dim c As New GraphicsData
        Dim i As Integer
        Dim k As Integer
        Dim iCount As Integer

        Dim r1 As RectangleF


        'Collect ALL tracks and place in gp
        If CommonAtt.DrawTracksCheckBox Then
            Try

                For i = 0 To TankData.Tank.Row.Length - 1
                    Try
                        For j = 0 To GraphicsData.DrawData.Row(i).PlateArr.Length - 1

                            ' Tracks are collected only for plates whose rectangle overlaps the
                            ' visible control area from 0 to Width and 0 to Height.
                            If GraphicsData.DrawData.Row(i).PlateArr(j).PlateRect.Right > 0 _
                                AndAlso GraphicsData.DrawData.Row(i).PlateArr(j).PlateRect.Left < ctrl.Width _
                                AndAlso GraphicsData.DrawData.Row(i).PlateArr(j).PlateRect.Bottom > 0 _
                                AndAlso GraphicsData.DrawData.Row(i).PlateArr(j).PlateRect.Top < ctrl.Height Then

                                Try
                                    For k = 0 To GraphicsData.DrawData.Row(i).PlateArr(j).TrackArr.Length - 1

                                        If TankData.Tank.Row(i).Plates(j).Track(k).IsVirtual = False Then
                                            r1 = GraphicsData.DrawData.Row(i).PlateArr(j).TrackArr(k).Rect
                                            r1.X = r1.X + CSng(XOffset)
                                            r1.Y = r1.Y + CSng(YOffset)
                                            gr.AddRectangle(r1)

                                        End If
                                    Next
                                Catch

                                End Try

                            End If

                        Next

                    Catch ex As Exception
                        Debug.Print(ex.ToString)
                    End Try

                Next

            Catch

            End Try


        End If

        '**************************************************************


        For i = 0 To TankData.Tank.Row.Length - 1
            ' Transverses get no visibility test. A plate whose TransArr cannot be read is skipped
            ' through the Catch, which continues with the next j.
            For j = 0 To GraphicsData.DrawData.Row(i).PlateArr.Length - 1
                Try
                    iCount = GraphicsData.DrawData.Row(i).PlateArr(j).TransArr.Length - 1

                Catch ex As Exception
                    Continue For
                End Try

                For k = 0 To iCount
                    If CommonAtt.DrawTracksCheckBox Then
                        If TankData.Tank.Row(i).Plates(j).Transverse(k).IsVirtual = False Then
                            r1 = GraphicsData.DrawData.Row(i).PlateArr(j).TransArr(k).TransRect
                            r1.X = r1.X + CSng(XOffset)
                            r1.Y = r1.Y + CSng(YOffset)

                            gr.AddRectangle(r1)
                        End If
                    End If
                Next k

            Next j

        Next i

    End Sub


End Class
