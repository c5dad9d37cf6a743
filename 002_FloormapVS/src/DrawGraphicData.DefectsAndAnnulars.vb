' Renders inspection defects and the annular ring onto GDI+ surfaces for the floor map.
' DefectDrawing walks each row and plate on screen, gathers track and transverse defects into a
' temporary array that pairs screen rectangles from DrawData with loss values from TankData,
' filters and sorts them, then paints each one as a coloured rectangle or a fixed-size circle.
' AnnularRing and AnnularDrawing size and place the annular disk from the tank centre, scale and
' scroll offsets, and write a fallback inner diameter back to shared state when none is set.
' AnnularDefectDrawing and Origin_Annular use the same start-corner rule to pick the reference
' point a plate's defects are measured from. All of them rely on the DrawData and TankData arrays
' having matching shapes, index for index.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports FloormapVS.Common
Imports FloormapVS.GraphicsData
Imports MilaBex.DBParams.ErrorLogPath

Partial Public Class DrawGraphicData
    Implements IDisposable

    ''' <summary>
    ''' Paints plate defects straight onto gr, one plate at a time; ctrl supplies only the visible
    ''' width and height used to skip plates that lie off screen. Nothing is drawn unless
    ''' CommonAtt.DefectCheck is set.
    ''' </summary>
    Sub DefectDrawing(ByVal gr As Graphics, ByVal ctrl As Control)

        'draws an array of defects relative to an origin

        If DrawData.Row Is Nothing Then Exit Sub


        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim m As Integer
        Dim Num As Integer
        Dim Defect_Brush As New SolidBrush(Color.Red)
        Dim DefectArray() As DrawStruct.Defects



        Dim RectF As RectangleF
        Dim NoOfDefects As Integer = 0

        Try

            If CommonAtt.DefectCheck = True Then

                ' Bloated defects are drawn with smoothing off and exact-size defects with
                ' anti-aliasing.
                If CommonAtt.ShowBloatedDefects = True Then
                    gr.SmoothingMode = SmoothingMode.None
                Else
                    gr.SmoothingMode = SmoothingMode.HighQuality
                End If


                With TankData.Tank

                    ' Rows are counted from TankData but read from DrawData with the same index,
                    ' so both must hold the same rows and plates in the same order.
                    For i = 0 To TankData.Tank.Row.Length - 1

                        For j = 0 To DrawData.Row(i).PlateArr.Length - 1

                            ' Draws only plates whose rectangle overlaps the control's client
                            ' area, from 0 to Width and 0 to Height. For example, a plate with
                            ' Right = -5 lies fully to the left and is skipped.
                            If DrawData.Row(i).PlateArr(j).PlateRect.Right > 0 AndAlso DrawData.Row(i).PlateArr(j).PlateRect.Left < ctrl.Width AndAlso DrawData.Row(i).PlateArr(j).PlateRect.Bottom > 0 AndAlso DrawData.Row(i).PlateArr(j).PlateRect.Top < ctrl.Height Then


                                ' Reset for each plate, because the defect array is rebuilt from
                                ' scratch per plate.
                                NoOfDefects = 0

                                Try

                                    'get no Of defects on tracks to an allow an array defect array

                                    Try

                                        ' The first pass only sizes the array and counts every
                                        ' track defect, even those the loss thresholds will reject
                                        ' later.
                                        For m = 0 To DrawData.Row(i).PlateArr(j).TrackArr.Length - 1

                                            If Not DrawData.Row(i).PlateArr(j).TrackArr(m).TrackDefect Is Nothing Then

                                                NoOfDefects = NoOfDefects + DrawData.Row(i).PlateArr(j).TrackArr(m).TrackDefect.Length

                                            End If

                                        Next

                                    Catch ex As Exception
                                        'if exception steam roller on
                                    End Try

                                    ' Transverse defects are counted and drawn only while
                                    ' HideTransverse is off; the count is read from TankData while
                                    ' the fill below reads from DrawData, so both must agree on
                                    ' length.
                                    If CommonAtt.HideTransverse = False Then

                                        Try

                                            If DrawData.Row(i).PlateArr(j).TransArr IsNot Nothing Then 'Draw Transvery data if it Is there

                                                For m = 0 To DrawData.Row(i).PlateArr(j).TransArr.Length - 1

                                                    If .Row(i).Plates(j).Transverse(m).DefectArr IsNot Nothing Then

                                                        NoOfDefects = NoOfDefects + .Row(i).Plates(j).Transverse(m).DefectArr.Length

                                                    End If

                                                Next

                                            End If

                                        Catch ex As Exception

                                        End Try

                                    End If

                                    'Redim the array
                                    ReDim DefectArray(NoOfDefects)



                                    ' Num is the next free slot and ends as the number of defects
                                    ' that passed the thresholds.
                                    Num = 0

                                    'then fill
                                    Try


                                        For k = 0 To DrawData.Row(i).PlateArr(j).TrackArr.Length - 1 'Draw Track data 

                                            If Not DrawData.Row(i).PlateArr(j).TrackArr(k).TrackDefect Is Nothing Then

                                                For m = 0 To DrawData.Row(i).PlateArr(j).TrackArr(k).TrackDefect.Length - 1

                                                    ' Keeps a defect when Loss is at least
                                                    ' MinLossThreshold and at most MaxLossThreshold,
                                                    ' where a maximum of 100 removes the upper limit.
                                                    ' With Min 20 and Max 60, a loss of 70 is dropped;
                                                    ' with Max 100, a loss of 150 is kept.
                                                    If TankData.Tank.Row(i).Plates(j).Track(k).DefectArr(m).Loss >= CommonAtt.MinLossThreshold AndAlso (TankData.Tank.Row(i).Plates(j).Track(k).DefectArr(m).Loss <= CommonAtt.MaxLossThreshold Or CommonAtt.MaxLossThreshold = 100) Then

                                                        DefectArray(Num).Loss = TankData.Tank.Row(i).Plates(j).Track(k).DefectArr(m).Loss
                                                        ' The screen rectangle comes from DrawData and the
                                                        ' loss and surface from TankData, matched by the
                                                        ' same row, plate, track and defect indexes.
                                                        DefectArray(Num).Rect = DrawData.Row(i).PlateArr(j).TrackArr(k).TrackDefect(m).Rect
                                                        ' TopOrBottom is stored as a byte percentage; 100
                                                        ' and 0 mark defects the surface filter below treats
                                                        ' as top-only and bottom-only.
                                                        DefectArray(Num).PercentageTopSurface = CType(TankData.Tank.Row(i).Plates(j).Track(k).DefectArr(m).TopOrBottom, Byte)

                                                        Num = Num + 1

                                                    End If

                                                Next m

                                            End If

                                        Next k

                                    Catch exy As Exception

                                    End Try


                                    If CommonAtt.HideTransverse = False Then


                                        Try

                                            If DrawData.Row(i).PlateArr(j).TransArr IsNot Nothing Then 'Draw Transvery data if it Is there

                                                For k = 0 To DrawData.Row(i).PlateArr(j).TransArr.Length - 1

                                                    If DrawData.Row(i).PlateArr(j).TransArr(k).TransDefect IsNot Nothing Then

                                                        For m = 0 To DrawData.Row(i).PlateArr(j).TransArr(k).TransDefect.Length - 1

                                                            ' Same threshold rule as for track defects, applied
                                                            ' here to transverse defects.
                                                            If TankData.Tank.Row(i).Plates(j).Transverse(k).DefectArr(m).Loss >= CommonAtt.MinLossThreshold AndAlso (TankData.Tank.Row(i).Plates(j).Transverse(k).DefectArr(m).Loss <= CommonAtt.MaxLossThreshold Or CommonAtt.MaxLossThreshold = 100) Then


                                                                DefectArray(Num).Loss = TankData.Tank.Row(i).Plates(j).Transverse(k).DefectArr(m).Loss
                                                                DefectArray(Num).Rect = DrawData.Row(i).PlateArr(j).TransArr(k).TransDefect(m).Rect
                                                                DefectArray(Num).PercentageTopSurface = CType(TankData.Tank.Row(i).Plates(j).Transverse(k).DefectArr(m).TopOrBottom, Byte)

                                                                Num = Num + 1

                                                            End If

                                                        Next

                                                    End If

                                                Next

                                            End If

                                        Catch

                                        End Try

                                    End If

                                    ' Sorting happens only for bloated circles, and it sets the
                                    ' paint order, so later entries overlap earlier ones. The
                                    ' order itself comes from the comparison DrawStruct.Defects
                                    ' defines.
                                    If CommonAtt.ShowBloatedDefects = True Then

                                        System.Array.Sort(DefectArray)


                                    End If

                                    Dim NoLoss As Integer = 0


                                    For m = 0 To DefectArray.Length - 1

                                        ' With the Both surface every defect is drawn. Bottom
                                        ' skips defects rated 100 and Top skips those rated 0, so
                                        ' only values in between show under both settings.
                                        Select Case CommonAtt.CurrentSurface_3D

                                            Case Common.SurfaceType.Both
                                            Case Common.SurfaceType.Bottom

                                                If DefectArray(m).PercentageTopSurface = 100 Then Continue For

                                            Case Common.SurfaceType.Top

                                                If DefectArray(m).PercentageTopSurface = 0 Then Continue For

                                        End Select

                                        NoLoss = DefectArray(m).Loss

                                        ' Zero-loss entries, including the unused trailing slots,
                                        ' are not painted.
                                        If NoLoss <> 0 Then

                                            ' Colour depends on both loss and surface percentage,
                                            ' so the same loss can show in different colours on
                                            ' top and bottom.
                                            Defect_Brush.Color = CC_Defects.GetSurfaceIdentityColour(NoLoss, DefectArray(m).PercentageTopSurface, ColourClass.DefectDrawingColour.Colour)

                                            RectF = DefectArray(m).Rect

                                            ' A bloated defect becomes a square of
                                            ' BloatedDefectSize centred on the original
                                            ' rectangle's top-left corner, and its own size is
                                            ' ignored. With X = 50 and a size of 8, the circle
                                            ' spans 46 to 54.
                                            If CommonAtt.ShowBloatedDefects = True Then
                                                RectF.Width = CommonAtt.BloatedDefectSize
                                                RectF.Height = CommonAtt.BloatedDefectSize

                                                RectF.X = RectF.X - RectF.Width / 2
                                                RectF.Y = RectF.Y - RectF.Height / 2

                                                gr.FillEllipse(Defect_Brush, RectF)

                                            Else

                                                gr.FillRectangle(Defect_Brush, RectF)

                                            End If

                                        End If
                                    Next m

                                    ' Releases the per-plate array so the next visible plate sizes
                                    ' a new one.
                                    DefectArray = Nothing

                                Catch ex As Exception

                                End Try

                            End If

                        Next j

                    Next i

                End With

            End If

            ' The brush is disposed only on this path; failures inside each plate are caught
            ' locally so one bad plate does not stop the others.
            Defect_Brush.Dispose()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Draws a plain annular disk on the App bitmap, but only when the annular has at least three
    ''' plates. The bitmap is still made transparent and the annular edit list refilled in every
    ''' case.
    ''' </summary>
    Private Sub AnnularRing(ByVal ctrl As Control, ByVal grAPP As Graphics, ByVal App As Bitmap)

        Dim GD As New GraphicsData
        Dim RC As New RegionCoordinates

        If TankData.Tank.Annular.NoOfPlates >= 3 Then

            grAPP.Clear(Color.White)

            With TankData.Tank.Annular

                ' The screen origin is the annular offset in tank units times Scale, plus the
                ' region centre, minus the control's position and plus the scroll offset. The Y
                ' line below uses the same formula.
                Dim Origin_X As Double = CommonAtt.XAnnularOffset * CommonAtt.Scale + RegionCoordinates.Coor.CentreX - ctrl.Left + CommonAtt.ScrollOffsetX
                Dim Origin_Y As Double = CommonAtt.YAnnularOffset * CommonAtt.Scale + RegionCoordinates.Coor.CentreY - ctrl.Top + CommonAtt.ScrollOffsetY

                Dim w As Double

                CommonAtt.InnerDiameter = TankData.Tank.Annular.InnerDiameter

                ' Without a stored inner diameter, the disk uses the pixel tank diameter directly
                ' and stores it back in tank units. For example, TankDiameter 400 with Scale 2
                ' gives InnerDiameter 200 and w 400.
                If CommonAtt.InnerDiameter = Nothing = True Or CommonAtt.InnerDiameter = 0 Then

                    'fix so outer diameter of annular displays correctly.

                    Dim a As Integer = GraphicsData.DrawData.TankDiameter
                    CommonAtt.InnerDiameter = a / CommonAtt.Scale
                    w = a

                Else

                    CommonAtt.InnerDiameter = TankData.Tank.Annular.InnerDiameter
                    w = TankData.Tank.Annular.InnerDiameter * CommonAtt.Scale

                End If


                ' Writing the value back means later calls take the Else branch and find it set.
                TankData.Tank.Annular.InnerDiameter = CommonAtt.InnerDiameter
                Forms.FormParent.TextBox3.Text = Forms.FormParent.Measure_Display(CommonAtt.InnerDiameter)
                Dim r As Double = w / 2

                Dim AR As Rectangle = Nothing
                ' The bounding square is centred on the origin, so with r = 200 it runs from
                ' Origin - 200 to Origin + 200.
                AR.X = -r + Origin_X
                AR.Y = -r + Origin_Y
                AR.Width = w
                AR.Height = w

                Dim pn As New Pen(Color.Red, 2)
                pn.DashStyle = Drawing2D.DashStyle.Dash
                ' The interior is filled with Snow so that MakeTransparent below turns it clear,
                ' while the white background cleared earlier stays opaque.
                grAPP.FillEllipse(Brushes.Snow, AR)
                grAPP.DrawEllipse(Pens.Black, AR)
                pn.Dispose()

            End With

        End If

        App.MakeTransparent(Color.Snow)

        Try

            Dim ed As New EditData
            ' False is passed to refresh the annular edit list; any error there is ignored so
            ' drawing still completes.
            ed.FillAnnularComboEditData(False)

        Catch ex As Exception


        End Try

    End Sub
    ''' <summary>
    ''' Draws the annular disk on App and then either the full plate ring, when a plate lies above
    ''' it, or just the outline and MPI markers. The Draw flags are passed through unchanged to
    ''' Draw_Annular_Ring.
    ''' </summary>
    Private Sub AnnularDrawing(ByVal ctrl As Control, ByVal grAPP As Graphics, ByVal App As Bitmap, DrawMPI As Boolean _
                               , DrawTracks As Boolean, DrawBorder As Boolean, DrawMaxColour As Boolean, DrawMaxTrackColours As Boolean _
                               , DrawPolygons As Boolean, DrawDefects As Boolean, DrawText As Boolean)

        'draw annular ring and and surrounding markings

        Try

            Dim GD As New GraphicsData

            Dim RC As New RegionCoordinates

            If Not TankData.Outer_Annulars.Annular Is Nothing Then

                Try
                    Dim d As Integer = TankData.Outer_Annulars.Annular.Length

                Catch ex As Exception


                End Try

            End If

            grAPP.Clear(Color.White)
            Dim reg_fill As New FillGraphicData
            ' Refreshes RegionCoordinates.Coor for this control, which must happen before the
            ' origin below reads its CentreX and CentreY.
            reg_fill.FillCoorStruct(ctrl)

            Dim Origin_X As Double = CommonAtt.XAnnularOffset * CommonAtt.Scale + RegionCoordinates.Coor.CentreX - ctrl.Left + CommonAtt.ScrollOffsetX
            Dim Origin_Y As Double = CommonAtt.YAnnularOffset * CommonAtt.Scale + RegionCoordinates.Coor.CentreY - ctrl.Top + CommonAtt.ScrollOffsetY

            Dim w As Double

            CommonAtt.InnerDiameter = TankData.Tank.Annular.InnerDiameter

            ' The fallback here enlarges the tank diameter by a factor of 1.14, so with
            ' TankDiameter 500 and Scale 2, w becomes 570 and InnerDiameter 285. The stored
            ' diameter is updated only when Scale is non-zero.
            If CommonAtt.InnerDiameter = Nothing = True Or CommonAtt.InnerDiameter = 0 Then
                'fix so outer diameter of annual displays correctly.
                Dim a = GraphicsData.DrawData.TankDiameter
                a = a * 1.14 / 100 * 100
                If CommonAtt.Scale <> Nothing Then CommonAtt.InnerDiameter = a / CommonAtt.Scale
                w = a
                TankData.Tank.Annular.InnerDiameter = CommonAtt.InnerDiameter
                Forms.FormParent.TextBox3.Text = Forms.FormParent.Measure_Display(CommonAtt.InnerDiameter)
            Else
                CommonAtt.InnerDiameter = TankData.Tank.Annular.InnerDiameter
                w = CommonAtt.InnerDiameter * CommonAtt.Scale
            End If

            grAPP.SmoothingMode = SmoothingMode.HighSpeed

            Dim r As Double = w / 2

            Dim AR As RectangleF = Nothing
            AR.X = -r + Origin_X
            AR.Y = -r + Origin_Y
            AR.Width = w
            AR.Height = w

            grAPP.Clear(Color.White)

            grAPP.FillEllipse(Brushes.Snow, AR)


            If TankData.Tank.Annular.IsPlateAbove Then

                ' Ring width and track width both come from the annular Width in screen units; the
                ' angle offset and track width are rounded to whole numbers by CInt before the
                ' call.
                Dim ringWidth As Double = TankData.Tank.Annular.Width * CommonAtt.Scale
                Dim angleOffset As Double = TankData.Tank.Annular.AngleOffset
                Dim track_width As Double = TankData.Tank.Annular.Width * CommonAtt.Scale
                Dim trackCount As Integer = TankData.Tank.Annular.NoOfPlates

                Try

                    Draw_Annular_Ring(grAPP, Origin_X, Origin_Y,
                    w, ringWidth,
                    CInt(angleOffset),
                    CInt(track_width),
                    trackCount, 1, ctrl, DrawMPI, DrawTracks,
                    DrawBorder,
                    DrawMaxColour, DrawMaxTrackColours, DrawPolygons,
                    DrawDefects, DrawText)

                Catch ex As Exception
                    ' Ring drawing failures are shown to the user rather than ignored.
                    MsgBox(ex.ToString)
                End Try

                App.MakeTransparent(Color.Snow)

            Else

                ' Plain mode: a disk filled with Snow and outlined in black, with MPI markers
                ' drawn on the same surface.
                grAPP.Clear(Color.White)

                grAPP.FillEllipse(Brushes.Snow, AR)
                grAPP.DrawEllipse(Pens.Black, AR)

                Try
                    DrawMPIs(grAPP, ctrl)

                Catch ex As Exception
                End Try

                App.MakeTransparent(Color.Snow)

            End If

            Try

                Dim ed As New EditData

            Catch ex As Exception


            End Try

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Fills one annular plate's defects through gp, positioned from corner B or corner C and then
    ''' mapped by mat, so the caller's transform places them on the rotated plate. Unlike
    ''' DefectDrawing, the thresholds are checked at draw time rather than while filling.
    ''' </summary>
    Private Sub AnnularDefectDrawing(ByVal gr As Graphics, ByVal gd As GraphicsData, ByVal gp As GraphicsPath, ByVal plate_rect As RectangleF _
                                     , ByVal mat As Matrix, ByVal plate As Integer, ByVal BX As Integer, ByVal BY As Integer _
                                     , ByVal CX As Integer, ByVal CY As Integer)

        Dim CC_Defects As New ColourClass
        Dim NoLoss As Integer
        Dim Defect_Brush As New SolidBrush(Color.Black)
        Dim IRP As RectangleF
        Dim i As Integer = 0
        Dim Col As New ColourClass

        Dim NoOfDefects As Integer = 0
        Dim DefectArray() As DrawStruct.Defects

        Dim j As Integer

        'get no Of defects on tracks to an allow an array defect array
        For j = 0 To DrawData.Annular_data(plate).TrackArr.Length - 1

            Try

                If DrawData.Annular_data(plate).TrackArr(j).TrackDefect IsNot Nothing Then
                    For i = 0 To DrawData.Annular_data(plate).TrackArr(j).TrackDefect.Length - 1

                        If DrawData.Annular_data(plate).TrackArr(j).TrackDefect(i).Loss <> 0 Then

                            NoOfDefects = NoOfDefects + 1
                        End If

                    Next

                End If

            Catch ex As Exception

            End Try

        Next


        'Redim the array
        ReDim DefectArray(NoOfDefects)

        Dim Num As Integer = 0

        'then fill
        For j = 0 To DrawData.Annular_data(plate).TrackArr.Length - 1

            Try

                If DrawData.Annular_data(plate).TrackArr(j).TrackDefect IsNot Nothing Then


                    For i = 0 To DrawData.Annular_data(plate).TrackArr(j).TrackDefect.Length - 1

                        If DrawData.Annular_data(plate).TrackArr(j).TrackDefect(i).Loss <> 0 Then

                            DefectArray(Num).Loss = DrawData.Annular_data(plate).TrackArr(j).TrackDefect(i).Loss
                            DefectArray(Num).Channel = DrawData.Annular_data(plate).TrackArr(j).TrackDefect(i).Channel
                            DefectArray(Num).DefectID = DrawData.Annular_data(plate).TrackArr(j).TrackDefect(i).DefectID

                            DefectArray(Num).Rect = DrawData.Annular_data(plate).TrackArr(j).TrackDefect(i).Rect

                            ' The surface percentage is read from TankData.Annular_tracks with the
                            ' same plate, track and defect indexes as DrawData.Annular_data.
                            DefectArray(Num).PercentageTopSurface = CByte(TankData.Annular_tracks.Annular(plate).Annular_track(j).DefectArr(i).TopOrBottom)


                            Num = Num + 1

                        End If

                    Next

                End If

            Catch ex As Exception

            End Try

        Next

        ' The sort fixes the paint order for every defect here, not only for bloated ones.
        System.Array.Sort(DefectArray)

        For i = 0 To DefectArray.Length - 1

            gp.Reset()

            Try

                ' StartCorner 3 measures from corner C and mirrors both axes, so with CX 300 and a
                ' rect X of 20 the defect sits at 280. Every other value measures from corner B,
                ' with X added and Y subtracted so that positive Y goes upward.
                Select Case TankData.Annular_tracks.Annular(plate).StartCorner


                    Case 2 'outside

                        IRP = DefectArray(i).Rect

                        IRP.X = BX + DefectArray(i).Rect.X
                        IRP.Y = BY - DefectArray(i).Rect.Y

                    Case 3 'inside

                        IRP = DefectArray(i).Rect

                        IRP.Y = CY - DefectArray(i).Rect.Y
                        IRP.X = CX - IRP.X

                    Case Else

                        IRP = DefectArray(i).Rect

                        IRP.X = BX + DefectArray(i).Rect.X
                        IRP.Y = BY - DefectArray(i).Rect.Y

                End Select

                NoLoss = DefectArray(i).Loss

                If NoLoss = 0 Then Continue For

                Select Case CommonAtt.CurrentSurface_3D

                    Case Common.SurfaceType.Both
                    Case Common.SurfaceType.Bottom

                        If DefectArray(i).PercentageTopSurface = 100 Then Continue For

                    Case Common.SurfaceType.Top

                        If DefectArray(i).PercentageTopSurface = 0 Then Continue For

                End Select

                If NoLoss >= CommonAtt.MinLossThreshold AndAlso (NoLoss <= CommonAtt.MaxLossThreshold Or CommonAtt.MaxLossThreshold = 100) Then

                    ' Col is the colour source here; CC_Defects is created but not read.
                    Defect_Brush.Color = Col.GetSurfaceIdentityColour(NoLoss, DefectArray(i).PercentageTopSurface, ColourClass.DefectDrawingColour.Colour)

                    If CommonAtt.ShowBloatedDefects = True Then


                        IRP.Width = CommonAtt.BloatedDefectSize
                        IRP.Height = CommonAtt.BloatedDefectSize

                        IRP.X = IRP.X - IRP.Width / 2
                        IRP.Y = IRP.Y - IRP.Height / 2

                        gp.AddEllipse(IRP)

                    Else

                        gp.AddRectangle(IRP)

                    End If


                    ' The local shape is transformed only after it is added, so bloated circles
                    ' are sized in plate space before rotation.
                    gp.Transform(mat)

                    gr.FillPath(Defect_Brush, gp)

                End If

                gp.Reset()

            Catch ex As Exception

                ' Any failure stops drawing the rest of this plate's defects.
                Exit For

            End Try

        Next

        Defect_Brush.Dispose()

    End Sub
    ''' <summary>
    ''' Returns the reference point for an annular plate: corner C when StartCorner is 3, and corner
    ''' B otherwise. This matches the choice in AnnularDefectDrawing.
    ''' </summary>
    Private Function Origin_Annular(ByVal AnnularNumber As Integer, ByVal BX As Double, ByVal BY As Double _
                                    , ByVal CX As Double, ByVal CY As Double) As PointF

        Dim IRP As PointF
        Try
            ' An index beyond the annular track list, or any error, falls back to corner B instead
            ' of failing.
            If AnnularNumber >= TankData.Annular_tracks.Annular.Length Then

                IRP.X = BX
                IRP.Y = BY

                Return IRP

            End If

            Select Case TankData.Annular_tracks.Annular(AnnularNumber).StartCorner

                Case 2 'outside

                    IRP.X = BX
                    IRP.Y = BY


                Case 3 'inside

                    IRP.X = CX
                    IRP.Y = CY

                Case Else

                    IRP.X = BX
                    IRP.Y = BY

            End Select

        Catch ex As Exception


            IRP.X = BX
            IRP.Y = BY


        End Try

        Return IRP

    End Function


End Class
