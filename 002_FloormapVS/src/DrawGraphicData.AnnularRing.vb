' Draws a tank's annular ring: a circle of equal wedge-shaped plates around a centre, each with a
' rotated label. On top of each plate it can also draw inspection tracks, excluded zones, loss
' polygons, patches, prove-ups and picture markers. Draw_Annular_Ring walks the plates clockwise
' from the top and builds each wedge. It then hands the plate's inner corner points and angles to
' AnnularTrackDrawing and DrawAnnularPolygons, which place plate-local shapes and rotate them
' about the point Origin_Annular returns by the plate's start angle plus half its span. One Matrix
' object is shared by these calls, and AnnularTrackDrawing resets and rebuilds it, so later calls
' in the same plate iteration see its rotation. Most drawing errors are swallowed, so a bad plate
' or track does not stop the rest.
Imports System.Drawing.Drawing2D

Partial Public Class DrawGraphicData

    ''' <summary>
    ''' Plate is the plate index; BX, BY and CX, CY are the plate's inner corners at its start and
    ''' stop angles. Track and zone rectangles are placed relative to one of those corners, then
    ''' rotated about origin2. DrawTracks and DrawDefects are ByRef but only read here.
    ''' </summary>
    Private Sub AnnularTrackDrawing(ByVal checkbox1 As Boolean, ByVal gr As Graphics, ByVal ctrl As Control,
                                    ByVal DrawTrackBorder As Boolean,
                                    ByVal Plate As Double, ByVal BX As Double, ByVal BY As Double, ByVal CX As Double, ByVal CY As Double,
                                    ByVal mat As Matrix, annular_origin_x As Double, annular_origin_y As Double,
                                    ByVal InitialAngle As Double, ByVal AngleDeg As Double, ByVal DrawMaxTrack As Boolean, ByVal AnnularWidth As Double,
                                    ByRef DrawTracks As Boolean, ByRef DrawDefects As Boolean)

        Dim rectf As RectangleF = Nothing

        Dim j As Integer

        Dim tempBrush As SolidBrush = New SolidBrush(Color.Black)
        Dim PlateColour As Color = New Color

        Dim rc As New ColourClass

        Dim gd As New GraphicsData

        Dim origin2 As PointF = New PointF()
        Dim p As New Drawing2D.GraphicsPath

        ' mat is the caller's Matrix instance, so this reset discards the label transform the
        ' caller built, and the caller sees the rotation set here after the call returns.
        mat.Reset()

        ' TB is the shared track brush; it is recoloured on each call so a changed track colour
        ' setting takes effect.
        TB.Color = CommonAtt.TrackColour

        Dim S As PointF = New PointF

        S.X = annular_origin_x
        S.Y = annular_origin_y

        ' Both rotations are about origin2, so they add up: InitialAngle 90 and AngleDeg 45 give a
        ' total turn of 112.5 degrees, the direction of the wedge's middle.
        origin2 = Origin_Annular(Plate, BX, BY, CX, CY)
        mat.RotateAt(InitialAngle, origin2)
        mat.RotateAt(AngleDeg / 2, origin2)

        Try
            ' Exit Sub inside this Try still runs the Finally, so the brush and path are disposed
            ' on these early exits as well.
            If Plate >= GraphicsData.DrawData.Annular_data.Length Then Exit Sub
            If GraphicsData.DrawData.Annular_data(Plate).TrackArr Is Nothing Then Exit Sub

            ' Each track has its own Try, so bad data for one track skips only that track. The
            ' rectf left after the last track is what the defect drawing below receives.
            For j = 0 To GraphicsData.DrawData.Annular_data(Plate).TrackArr.Length - 1
                Try
                    ' Virtual tracks draw no rectangle of their own, but their excluded zones are
                    ' still drawn, because that loop sits outside this If.
                    If TankData.Annular_tracks.Annular(Plate).Annular_track(j).IsVirtual Then
                        ' Do Nothing
                    Else

                        rectf = GraphicsData.DrawData.Annular_data(Plate).TrackArr(j).Rect
                        ' Corner 2 measures from the start-angle corner, with Y upwards: BX 400,
                        ' BY 300 and Rect (30, 12) give (430, 288). Corner 3 mirrors about the
                        ' stop-angle corner: CX 500, Width 40, X 30 give X 430. Any other corner
                        ' keeps the stored rectangle as is.
                        Select Case TankData.Annular_tracks.Annular(Plate).StartCorner
                            Case 2
                                rectf.X = BX + GraphicsData.DrawData.Annular_data(Plate).TrackArr(j).Rect.X
                                rectf.Y = BY - GraphicsData.DrawData.Annular_data(Plate).TrackArr(j).Rect.Y
                            Case 3
                                rectf.X = CX - GraphicsData.DrawData.Annular_data(Plate).TrackArr(j).Rect.Width - GraphicsData.DrawData.Annular_data(Plate).TrackArr(j).Rect.X
                                rectf.Y = CY - GraphicsData.DrawData.Annular_data(Plate).TrackArr(j).Rect.Y
                        End Select
                        ' One path object serves every track and zone; Reset clears the previous
                        ' shape before this one is added and rotated.
                        p.Reset()
                        p.AddRectangle(rectf)
                        p.Transform(mat)

                        ' Max-track mode replaces the plain track fill with a colour for the
                        ' track's highest defect loss.
                        If DrawMaxTrack Then
                            Dim num As Integer
                            Try
                                ' A track without a defect array counts as having no defects.
                                num = TankData.Annular_tracks.Annular(Plate).Annular_track(j).DefectArr.Length
                            Catch
                                num = 0
                            End Try

                            Dim MaxLoss As Integer = 0
                            Dim loss_temp As Integer = 0

                            ' If reading a defect's Loss fails, loss_temp keeps the previous
                            ' defect's value. MaxLoss starts at 0, so negative losses never win.
                            For Defect = 0 To num - 1

                                Try
                                    loss_temp = TankData.Annular_tracks.Annular(Plate).Annular_track(j).DefectArr(Defect).Loss
                                Catch
                                End Try
                                If loss_temp > MaxLoss Then
                                    MaxLoss = loss_temp
                                End If

                            Next

                            ' The banded colour is used only inside the threshold window, and a
                            ' MaxLossThreshold of 100 removes the upper limit. With min 10 and max
                            ' 60, a MaxLoss of 45 gives Less50, while 75 falls outside and gets
                            ' Less20, like a defect-free track.
                            If MaxLoss >= CommonAtt.MinLossThreshold Then
                                If MaxLoss <= CommonAtt.MaxLossThreshold Or CommonAtt.MaxLossThreshold = 100 Then
                                    Select Case MaxLoss
                                        Case Is < 20
                                            PlateColour = ColourClass.Colour.Less20

                                        Case Is < 30
                                            PlateColour = ColourClass.Colour.Less30
                                        Case Is < 40
                                            PlateColour = ColourClass.Colour.Less40
                                        Case Is < 50
                                            PlateColour = ColourClass.Colour.Less50
                                        Case Is < 60
                                            PlateColour = ColourClass.Colour.Less60
                                        Case Is < 70
                                            PlateColour = ColourClass.Colour.Less70
                                        Case Is < 80
                                            PlateColour = ColourClass.Colour.Less80
                                        Case Is < 90
                                            PlateColour = ColourClass.Colour.Less90
                                        Case Is >= 90
                                            PlateColour = ColourClass.Colour.Less100
                                    End Select
                                Else
                                    PlateColour = ColourClass.Colour.Less20
                                End If
                            Else
                                PlateColour = ColourClass.Colour.Less20
                            End If

                            tempBrush.Color = PlateColour
                            Try
                                gr.FillPath(tempBrush, p)
                            Catch ex As Exception
                            End Try

                        ElseIf DrawTracks _
                        AndAlso CommonAtt.DrawTracksCheckBox Then

                            ' Plain tracks use TB when Trackfill is set and TBT otherwise.
                            Try
                                If CommonAtt.Trackfill Then
                                    gr.FillPath(TB, p)
                                Else
                                    gr.FillPath(TBT, p)
                                End If
                            Catch ex As Exception
                            End Try
                        End If

                        ' The outline does not depend on max-track mode. It needs track drawing
                        ' enabled both by the argument and by CommonAtt, plus DrawTrackBorder.
                        If DrawTracks _
                   AndAlso CommonAtt.DrawTracksCheckBox = True Then
                            Try
                                If DrawTrackBorder Then
                                    gr.DrawPath(TrackPen, p)
                                End If
                            Catch ex As Exception
                            End Try

                        End If


                        ' The reference is drawn from the already rotated track path, with origin2
                        ' and the same matrix.
                        If CommonAtt.DrawTankPlateReference Then
                            DrawTankAnnularRefrence(gr, p, origin2.X, origin2.Y, mat, AngleDeg, Plate)
                        End If
                    End If

                    Try

                        ' Zones start at index 1, so NotArr entry 0 is never drawn. A missing
                        ' NotArr throws, and the empty Catch then skips only this track's zones.
                        For i = 1 To GraphicsData.DrawData.Annular_data(Plate).TrackArr(j).NotArr.Length - 1
                            rectf = GraphicsData.DrawData.Annular_data(Plate).TrackArr(j).NotArr(i).NotRect
                            Select Case TankData.Annular_tracks.Annular(Plate).StartCorner
                                Case 2
                                    rectf.X = BX + rectf.X
                                    ' Zones take their Y from the owning track's rectangle rather
                                    ' than from NotRect.Y, so each zone sits on its track's row;
                                    ' only its X and size come from NotRect.
                                    rectf.Y = BY - GraphicsData.DrawData.Annular_data(Plate).TrackArr(j).Rect.Y
                                Case 3
                                    ' For corner 3 NotRect.X holds the scaled start negated, so
                                    ' adding it mirrors the zone about CX as the track is.
                                    rectf.X = CX + rectf.X - rectf.Width
                                    rectf.Y = CY - GraphicsData.DrawData.Annular_data(Plate).TrackArr(j).Rect.Y
                            End Select
                            p.Reset()
                            p.AddRectangle(rectf)
                            p.Transform(mat)
                            ' Zones depend only on the CommonAtt checkbox, not on the DrawTracks
                            ' argument.
                            If CommonAtt.DrawTracksCheckBox Then

                                Try
                                    gr.FillPath(NotBrush, p)
                                Catch ex As Exception
                                End Try
                                If DrawTrackBorder Then
                                    Try
                                        gr.DrawPath(NotPen, p)
                                    Catch ex As Exception
                                    End Try

                                End If
                            End If
                        Next


                    Catch
                    End Try

                Catch
                End Try



            Next j

            ' Defects are drawn once per plate, after all tracks, and not in max-track mode. They
            ' receive the shared path and the last track rectangle.
            If CommonAtt.DefectCheck Then

                If DrawDefects Then
                    If CommonAtt.ShowMaxTrack = False Then

                        Try
                            AnnularDefectDrawing(gr, gd, p, rectf, mat, Plate, BX, BY, CX, CY)
                        Catch ex As Exception
                            ' Unlike the other drawing errors here, a failure in defect drawing is
                            ' shown to the user.
                            MsgBox(ex.ToString)
                        End Try
                    End If
                End If
            End If
        Catch
        Finally
            tempBrush.Dispose()
            p.Dispose()
        End Try

        gd = Nothing
    End Sub
    ''' <summary>
    ''' Draws NoOfAnnulars wedges around (OX, OY), with TankDiameter as the outer diameter, starting
    ''' Angleoffset degrees clockwise from the top. AnnularWidth sets the radial depth of the
    ''' straight edges and of the inner corners passed on to the track and polygon drawing.
    ''' scaled_width sets the inner arc used when Annular_type is 1.
    ''' </summary>
    Public Sub Draw_Annular_Ring(ByVal grAPP As Graphics, ByVal OX As Double, ByVal OY As Double,
                                     ByVal TankDiameter As Double, ByVal scaled_width As Double, Angleoffset As Integer, AnnularWidth As Integer,
                                     ByVal NoOfAnnulars As Integer, ring_number As Integer, ctrl As Control,
                                     DrawMPI As Boolean, ByVal DrawTracks As Boolean,
                                     ByVal drawBorder As Boolean,
                                     ByVal DrawMaxBackground As Boolean,
                                     ByVal DrawMaxTrack As Boolean,
                                     ByVal DrawPolygons As Boolean,
                                              ByRef DrawDefects As Boolean,
                                              ByVal DrawText As Boolean)
        Try

            Dim Outer_radius As Double
            Dim OuterDiameter As Double

            Outer_radius = TankDiameter / 2
            OuterDiameter = TankDiameter

            Dim OuterCircle As RectangleF = Nothing
            Dim InnerCircle As RectangleF = Nothing


            ' OuterCircle is the bounding square of the tank circle. InnerCircle is inset by
            ' scaled_width on every side, so its diameter is smaller by twice that width.
            OuterCircle.X = -Outer_radius + OX
            OuterCircle.Y = -Outer_radius + OY

            OuterCircle.Width = OuterDiameter
            OuterCircle.Height = OuterDiameter

            InnerCircle.X = -Outer_radius + OX + scaled_width
            InnerCircle.Y = -Outer_radius + OY + scaled_width
            InnerCircle.Width = TankDiameter - (2 * scaled_width)
            InnerCircle.Height = TankDiameter - (2 * scaled_width)

            Dim incr_angle As Double
            ' Eight plates give 45 degrees each. AngularWidth starts at Angleoffset and advances
            ' one span per plate.
            incr_angle = 360 / NoOfAnnulars

            Dim AngularWidth As Double

            AngularWidth = 0
            AngularWidth += Angleoffset


            ' ba is the shared plate background brush, recoloured from the current setting.
            ba.Color = CommonAtt.PlateColour

            Dim startRad, stopRad As Double
            Dim startRadI As Double


            Dim StartPointX, StartPointY, EndPointX, EndPointY As Double
            Dim temp_coord_1X, temp_coord_1Y, temp_coord_2X, temp_coord_2Y, temp_coord_3X, temp_coord_3Y As Double

            Dim ArcPoint(0 To NoOfAnnulars) As Point
            Dim w As Integer
            Dim sx, sy As Integer
            Dim PlateColour As Color = CommonAtt.TrackColour

            Dim ca_rectf As Rectangle = New Rectangle()
            ' w is half of the 20-unit marker size and centres each picture marker on its point.
            w = 10
            ca_rectf.Width = 20
            ca_rectf.Height = 20
            Dim p As Pen = New Pen(Color.White, 1)
            Dim NS As String
            Dim bm As SolidBrush = New SolidBrush(Color.White)
            Dim siz As SizeF
            Dim myRect As New RectangleF
            Dim mat As New Drawing2D.Matrix
            Dim myorigin As New PointF
            Dim StringPath As New Drawing2D.GraphicsPath
            Dim StringPath1 As New Drawing2D.GraphicsPath

            Dim CoordinateText As PointF = New PointF()
            Dim gp As System.Drawing.Drawing2D.GraphicsPath
            Dim ct_b As SolidBrush = New SolidBrush(CommonAtt.CoordinateText)
            Dim FirstPoint As PointF = New PointF
            Dim myoriginpic As PointF = New PointF
            Dim AnnularPath As New Drawing2D.GraphicsPath
            Dim ArrowPen As New Pen(Color.Blue, 4)
            Dim CenterLine As New Pen(Color.Blue, -1)


            ' MPIs are drawn first, so the plate fills painted afterwards lie over them.
            If DrawMPI Then
                Try
                    DrawMPIs(grAPP, ctrl)
                Catch ex As Exception
                End Try

            End If

            ' A counter of its own: the class's field I is also the counter of AnnularTrackDrawing's loops.
            For i As Integer = 0 To NoOfAnnulars - 1
                NS = "A " & CStr(i + 1)

                mat.Reset()
                gp = New Drawing2D.GraphicsPath
                StringPath.Reset()
                StringPath.Reset()

                ' X uses Sin and Y subtracts Cos, so 0 degrees points straight up and 90 points
                ' right on screen, giving a clockwise sweep.
                startRad = AngularWidth * (Math.PI / 180)
                StartPointX = OX + (Outer_radius * Math.Sin(startRad))
                StartPointY = OY - (Outer_radius * Math.Cos(startRad))

                ' temp_coord_1 and temp_coord_2 are the inner corners at the start and stop
                ' angles; StartPoint and temp_coord_3 are the outer corners.
                temp_coord_1X = OX + (Outer_radius - AnnularWidth) * Math.Sin(startRad)
                temp_coord_1Y = OY - (Outer_radius - AnnularWidth) * Math.Cos(startRad)

                stopRad = (AngularWidth + incr_angle) * (Math.PI / 180)
                temp_coord_2X = OX + (Outer_radius - AnnularWidth) * Math.Sin(stopRad)
                temp_coord_2Y = OY - (Outer_radius - AnnularWidth) * Math.Cos(stopRad)

                temp_coord_3X = OX + (Outer_radius) * Math.Sin(stopRad)
                temp_coord_3Y = OY - (Outer_radius) * Math.Cos(stopRad)

                gp.StartFigure()
                gp.AddLine(CSng(temp_coord_1X), CSng(temp_coord_1Y), CSng(StartPointX), CSng(StartPointY))
                ' GDI+ arc angles count clockwise from the positive X axis, so subtracting 90
                ' converts the top-based angle: a start of 0 becomes -90, swept clockwise by
                ' incr_angle.
                gp.AddArc(OuterCircle, CSng(startRad * (180 / Math.PI) - 90), CSng(incr_angle))


                gp.AddLine(CSng(temp_coord_3X), CSng(temp_coord_3Y), CSng(temp_coord_2X), CSng(temp_coord_2Y))
                ' Type 0 closes with a straight chord between the inner corners. Type 1 follows
                ' the inner circle back from the stop angle with a negative sweep. For other
                ' values CloseFigure draws the same chord.
                Select Case CommonAtt.Annular_type
                    Case 0
                        gp.AddLine(CSng(temp_coord_1X), CSng(temp_coord_1Y), CSng(temp_coord_2X), CSng(temp_coord_2Y))

                    Case 1
                        gp.AddArc(InnerCircle, CSng(((startRad * (180 / Math.PI)) - 90) + incr_angle), CSng(-incr_angle))

                End Select
                gp.CloseFigure()
                ' With DrawMaxBackground each plate gets its own colour from Annular_Colour for
                ' this plate and ring; otherwise all plates use the background brush.
                If DrawMaxBackground Then
                    bm.Color = Annular_Colour(i, ring_number)
                    grAPP.FillPath(bm, gp)
                Else
                    grAPP.FillPath(ba, gp)

                End If

                grAPP.DrawPath(Pens.Black, gp)

                siz = MeasureString(i)

                If temp_coord_3X > StartPointX Then
                    FirstPoint.X = temp_coord_3X - StartPointX
                Else
                    FirstPoint.X = StartPointX - temp_coord_3X
                End If
                If temp_coord_1Y > StartPointY Then
                    FirstPoint.Y = temp_coord_1Y - StartPointY
                Else
                    FirstPoint.Y = StartPointY - temp_coord_1Y
                End If


                ' Offsetting the layout box by half the measured size centres the label text on
                ' (0, 0) before it is transformed.
                myRect.Height = 100
                myRect.Width = 100
                myRect.X = -(siz.Width / 2)
                myRect.Y = -(siz.Height / 2)

                myorigin.X = OX
                myorigin.Y = OY
                CoordinateText.X = OX
                CoordinateText.Y = OY - Outer_radius - (MeasureString(i).Height / 3)

                ' Translate prepends, so the label first moves to just above the top of the tank
                ' and is then turned about the tank centre to the wedge's middle. With 8 plates
                ' and no offset, plate 0's label sits at 22.5 degrees.
                mat.RotateAt(CSng(AngularWidth + (incr_angle / 2)), myorigin)
                mat.Translate(CoordinateText.X, CoordinateText.Y)

                grAPP.SmoothingMode = SmoothingMode.HighQuality
                If DrawText = True Then
                    StringPath.AddString(NS, FontFamily.GenericSerif, 1, 16, myRect, StringFormat.GenericDefault)
                    StringPath.Transform(mat)

                    ' A second copy, one unit up and left, is filled in the coordinate text colour
                    ' over the dark grey first copy, giving a shadowed label.
                    myRect.X = myRect.X - 1
                    myRect.Y = myRect.Y - 1
                    StringPath1.AddString(NS, FontFamily.GenericSerif, 1, 16, myRect, StringFormat.GenericDefault)

                    StringPath1.Transform(mat)
                    ct_b.Color = CommonAtt.CoordinateText



                    grAPP.FillPath(Brushes.DarkGray, StringPath)
                    grAPP.FillPath(ct_b, StringPath1)
                    StringPath1.Reset()
                End If

                Try
                    If DrawPolygons Then
                        ' sx and sy are set only in the picture block further down, so this call
                        ' gets the previous plate's values, or zero on the first plate.
                        AnnularTrackDrawing(Forms.FormParent.CheckBox1.Checked, grAPP, ctrl, drawBorder, i, temp_coord_1X, temp_coord_1Y,
                                                temp_coord_2X, temp_coord_2Y,
                                                mat, sx, sy, AngularWidth, incr_angle, DrawMaxTrack, AnnularWidth, DrawTracks, DrawDefects)
                    End If

                Catch ex As Exception
                End Try
                ' This call uses the same Origin_Annular point and angles as AnnularTrackDrawing,
                ' so polygons and tracks share one plate frame.
                Try
                    If DrawPolygons Then
                        'Only need the outer origin

                        DrawAnnularPolygons(grAPP, i, CommonAtt.Scale,
                                            Origin_Annular(i, temp_coord_1X, temp_coord_1Y, temp_coord_2X, temp_coord_2Y), AngularWidth, incr_angle)
                    End If
                Catch ex As Exception
                End Try

                ' If DrawPolygons is set, mat now holds AnnularTrackDrawing's rotation instead of
                ' the label transform, and the patch and prove-up calls receive that. myoriginpic
                ' still holds the previous plate's picture origin at this point.
                If CommonAtt.DrawPatchesOnTanks Then
                    Try
                        AnnularPath.Reset()
                        Try
                            Dim p_a As New Patch
                            p_a.DrawPatches_Annular_Tank(grAPP, i, CommonAtt.Scale, False, True, True, mat, myoriginpic, CInt(temp_coord_1X), CInt(temp_coord_1Y), AngularWidth, incr_angle / 2)
                        Catch ex As Exception
                        End Try
                    Catch ex As Exception
                    End Try
                End If

                If CommonAtt.DrawUTProveUps Then
                    Try
                        AnnularPath.Reset()
                        Try
                            Dim UT_a As New UTProveUP
                            UT_a.DrawUTProveUP_Annular_Tank(grAPP, i, CommonAtt.Scale, False, True, True, mat, myoriginpic, CInt(temp_coord_1X), CInt(temp_coord_1Y), CInt(temp_coord_2X), CInt(temp_coord_2Y), AngularWidth, incr_angle / 2)
                        Catch ex As Exception
                        End Try
                    Catch ex As Exception
                    End Try
                End If



                If CommonAtt.Show_Picture_references Then
                    Try
                        ' The picture ring is chosen by CommonAtt.annular_ring_number, not by the
                        ' ring_number argument.
                        If TankData.Real_Pictures.Ring(CommonAtt.annular_ring_number).Annular(i).Real_Representation IsNot Nothing Then
                            Dim yy_scaled As Integer
                            Select Case TankData.Annular_tracks.Annular(i).StartCorner
                                Case 2
                                    yy_scaled = 0
                                Case 3

                                    ' For corner 3 the offset is the chord length between the two
                                    ' inner corners. Corners 30 apart in X and 40 in Y give 50,
                                    ' which moves the marker origin to the stop-angle corner.
                                    yy_scaled = Math.Sqrt((temp_coord_2X - temp_coord_1X) ^ 2 + (temp_coord_2Y - temp_coord_1Y) ^ 2)
                                Case Else
                                    yy_scaled = 0
                            End Select

                            AnnularPath.Reset()

                            Dim attitude As Double

                            attitude = (-incr_angle / 2) * (Math.PI / 180)

                            Dim NoOfPics As Integer = TankData.Real_Pictures.Ring(CommonAtt.annular_ring_number).Annular(i).Real_Representation.Length

                            mat.Reset()

                            sx = OX
                            sy = OY - (Outer_radius - AnnularWidth)
                            myoriginpic.X = sx
                            myoriginpic.Y = sy

                            ' The matrix ops are prepended, so points are first shifted yy_scaled
                            ' along X. They are then turned half a span about the inner top point,
                            ' which lines X up with the inner chord. Last, they turn AngularWidth
                            ' about the centre, which puts the inner top point on this plate's
                            ' start-angle corner.
                            mat.RotateAt(CSng(AngularWidth), myorigin)

                            mat.RotateAt(CSng(incr_angle / 2), myoriginpic)

                            mat.Translate(yy_scaled, 0)

                            Try
                                For picture = 0 To NoOfPics - 1


                                    ' Picture X runs along the inner chord and Y towards the outer
                                    ' edge (subtracted because screen Y grows downwards). Both are
                                    ' scaled by CommonAtt.Scale and rounded, and the 20 by 20 box
                                    ' is centred on the point.
                                    Dim x_scaled As Integer = CInt(TankData.Real_Pictures.Ring(CommonAtt.annular_ring_number).Annular(i).Real_Representation(picture).X * CommonAtt.Scale)
                                    Dim y_scaled As Integer = CInt(TankData.Real_Pictures.Ring(CommonAtt.annular_ring_number).Annular(i).Real_Representation(picture).Y * CommonAtt.Scale)
                                    ca_rectf.X = sx - w + x_scaled
                                    ca_rectf.Y = sy - w - y_scaled
                                    AnnularPath.Reset()
                                    AnnularPath.AddEllipse(ca_rectf)
                                    AnnularPath.CloseAllFigures()
                                    AnnularPath.Transform(mat)
                                    grAPP.FillPath(Forms.FormParent.Image_Ref_brush, AnnularPath)
                                    grAPP.DrawPath(p, AnnularPath)
                                Next
                            Catch ex As Exception
                            End Try
                        End If
                    Catch ex As Exception
                    End Try

                End If

                mat.Reset()

                mat.Reset()
                gp.Dispose()
                ' The next plate starts where this one ended.
                AngularWidth += incr_angle
                ArcPoint(i).X = CInt(StartPointX)
                ArcPoint(i).Y = CInt(StartPointY)
            Next

            ' The arrow and centre line are drawn only when the flag is False. Resetting it just
            ' after means setting it True suppresses them for one call only.
            If CommonAtt.PrintArrowIdentifier = False Then
                Try
                    ' The arrow sits at the ring's start angle and runs from one unit inside the
                    ' outer edge to 20 outside it, with the head at the outer end.
                    startRadI = (0 + Angleoffset) * (Math.PI / 180)

                    StartPointX = OX + ((Outer_radius - 1) * Math.Sin(startRadI))
                    StartPointY = OY - ((Outer_radius - 1) * Math.Cos(startRadI))

                    EndPointX = OX + ((Outer_radius + 20) * Math.Sin(startRadI))
                    EndPointY = OY - ((Outer_radius + 20) * Math.Cos(startRadI))
                    ArrowPen.EndCap = Drawing2D.LineCap.ArrowAnchor
                    grAPP.DrawLine(ArrowPen, CSng(StartPointX), CSng(StartPointY), CSng(EndPointX), CSng(EndPointY))

                Catch ex As Exception
                End Try

                ' The dashed line runs straight up from the top of the tank to Y = 0 of the
                ' drawing surface, whatever the Angleoffset.
                Dim Startpoint1 As Point
                Startpoint1.X = OX
                Startpoint1.Y = OY - Outer_radius
                Dim Endpoint1 As Point
                Endpoint1.X = OX
                Endpoint1.Y = 0

                CenterLine.DashStyle = Drawing2D.DashStyle.Dash
                grAPP.DrawLine(CenterLine, Startpoint1, Endpoint1)
                CenterLine.Dispose()
            End If
            CommonAtt.PrintArrowIdentifier = False

            p.Dispose()
            bm.Dispose()
            ct_b.Dispose()
            StringPath.Dispose()
            StringPath1.Dispose()
            AnnularPath.Dispose()
            ArrowPen.Dispose()
            CenterLine.Dispose()
            mat.Dispose()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Draws one plate's loss polygons. Plate-local coordinates are scaled by Scale with Y upwards
    ''' from Origin, then rotated about Origin by InitialAngle + AngleDeg/2, the same way as the
    ''' tracks.
    ''' </summary>
    Public Sub DrawAnnularPolygons(ByVal g As Graphics, ByVal AnnularNumber As Integer, ByVal Scale As Double, ByVal Origin As PointF, ByVal InitialAngle As Double, ByVal AngleDeg As Double)
        Try
            Dim p As Point
            Dim q As Point

            Dim annular_length As Integer

            Try

                ' annular_length is the last index of the polygon array; a failed lookup leaves it
                ' 0.
                annular_length = TankData.Tank.Annular.r(AnnularNumber).Poly.Length - 1
            Catch
            End Try

            ' Comparing an Integer with Nothing compares it with 0, so the method returns when the
            ' lookup failed or the array has one entry. An empty array gives -1, and the loop
            ' below then does not run.
            If annular_length = Nothing Then Exit Sub

            Dim new_arr As New AnnularStruct

            Dim annular_loss As Integer

            Dim drawplate As DrawPlate = New DrawPlate
            Dim rc As New ColourClass
            Dim mat As System.Drawing.Drawing2D.Matrix = New System.Drawing.Drawing2D.Matrix
            Dim clr As Color
            Dim brush As SolidBrush = New SolidBrush(Color.Black)
            Dim pen As Pen = New Pen(Color.Black)
            ' Polygons start at index 1, so entry 0 is never drawn.
            For poly_c = 1 To annular_length

                Dim polygonPath As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath
                polygonPath.Reset()

                ' Edges join vertex c to c + 1 up to c = Length - 3, so the last vertex starts no
                ' edge, and CloseFigure joins back to the first. Five vertices give edges 0-1, 1-2
                ' and 2-3 plus the closing edge 3-0.
                For c = 0 To TankData.Tank.Annular.r(AnnularNumber).Poly(poly_c).Poly.Length - 3
                    ' With vertex (100, 50), Scale 0.5 and Origin (300, 200) the point is (350,
                    ' 175): Y is subtracted so plate Y goes up, and the result is rounded to whole
                    ' units.
                    p.X = CInt((TankData.Tank.Annular.r(AnnularNumber).Poly(poly_c).Poly(c).X * Scale) + Origin.X)
                    p.Y = CInt(Origin.Y - (TankData.Tank.Annular.r(AnnularNumber).Poly(poly_c).Poly(c).Y * Scale))
                    q.X = CInt((TankData.Tank.Annular.r(AnnularNumber).Poly(poly_c).Poly(c + 1).X * Scale) + Origin.X)
                    q.Y = CInt(Origin.Y - (TankData.Tank.Annular.r(AnnularNumber).Poly(poly_c).Poly(c + 1).Y * Scale))
                    polygonPath.AddLine(p, q)
                Next

                polygonPath.CloseFigure()

                mat.Reset()
                mat.RotateAt(InitialAngle, Origin)
                mat.RotateAt(AngleDeg / 2, Origin)
                polygonPath.Transform(mat)


                g.SmoothingMode = SmoothingMode.HighSpeed
                annular_loss = TankData.Tank.Annular.r(AnnularNumber).Poly(poly_c).Loss

                ' This is the same threshold window as the max-track colouring, but here a polygon
                ' outside it is not drawn at all.
                If annular_loss >= CommonAtt.MinLossThreshold Then
                    If annular_loss <= CommonAtt.MaxLossThreshold Or CommonAtt.MaxLossThreshold = 100 Then

                        ' Both colours every polygon with DrawPlate.SelectColour. Bottom and Top
                        ' draw only polygons whose SurfaceOrigin matches, using the surface
                        ' identity colour. Any other mode draws all polygons in the identity
                        ' colour.
                        Select Case CommonAtt.CurrentSurface_3D
                            Case SurfaceType.Both

                                clr = drawplate.SelectColour(annular_loss)
                                brush.Color = clr
                                pen.Color = Color.Black
                                g.FillPath(brush, polygonPath)
                                g.DrawPath(pen, polygonPath)

                            Case SurfaceType.Bottom

                                If TankData.Tank.Annular.r(AnnularNumber).Poly(poly_c).SurfaceOrigin = SurfaceSetting.SurfaceDataSetting.Bottom Then

                                    clr = rc.GetSurfaceIdentityColour(annular_loss, TankData.Tank.Annular.r(AnnularNumber).Poly(poly_c).SurfaceOrigin, ColourClass.DefectDrawingColour.Colour)
                                    brush.Color = clr
                                    pen.Color = Color.Black
                                    g.FillPath(brush, polygonPath)
                                    g.DrawPath(pen, polygonPath)
                                End If

                            Case SurfaceType.Top

                                If TankData.Tank.Annular.r(AnnularNumber).Poly(poly_c).SurfaceOrigin = SurfaceSetting.SurfaceDataSetting.Top Then
                                    clr = rc.GetSurfaceIdentityColour(annular_loss, TankData.Tank.Annular.r(AnnularNumber).Poly(poly_c).SurfaceOrigin, ColourClass.DefectDrawingColour.Colour)
                                    brush.Color = clr
                                    pen.Color = Color.Black
                                    g.FillPath(brush, polygonPath)
                                    g.DrawPath(pen, polygonPath)
                                End If

                            Case Else

                                clr = rc.GetSurfaceIdentityColour(annular_loss, TankData.Tank.Annular.r(AnnularNumber).Poly(poly_c).SurfaceOrigin, ColourClass.DefectDrawingColour.Colour)
                                brush.Color = clr
                                pen.Color = Color.Black
                                g.FillPath(brush, polygonPath)
                                g.DrawPath(pen, polygonPath)
                        End Select
                    End If
                End If

                polygonPath.Dispose()

            Next

            brush.Dispose()
            pen.Dispose()

        Catch ex As Exception
        End Try
    End Sub
End Class
