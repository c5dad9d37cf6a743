' Builds the bitmaps used to compare a PRI and a SEC floor map, and blends or differences them.
' PRIDrawControl and SECDrawControl save GraphicsData.DrawData, draw through DrawGraphicData, keep
' the drawn data as ComparasonTankPRI or ComparasonTankSEC, and then put DrawData back. Each
' stores a clone of its bitmap in Common.CommonAtt.PRIcompBMP or SECcompBMP. Opacity and
' IdentifyChanges read those two shared bitmaps pixel by pixel, so both draw methods must run
' first. When CompMaxDefecs is set, both draw methods use CompareMaxTrack's maximum-track drawing
' instead of the normal drawing.
Imports System.Drawing.Imaging
Public Class DrawComparison

    ''' <summary>
    ''' Light grey fill shared by every call to PriPlateDrawing; it is created once per instance and
    ''' never disposed here.
    ''' </summary>
    Dim bComp As New SolidBrush(Color.FromArgb(225, 225, 225))

#Region "PRI COMPARISON DRAWING"


    ''' <summary>
    ''' Renders the PRI comparison image at the size of ctrl. When Draw is False the bitmap is still
    ''' built and stored in PRIcompBMP, but ctrl.Image is left unchanged.
    ''' </summary>
    Public Sub PRIDrawControl(ByVal ctrl As PictureBox, ByVal Draw As Boolean)

        ctrl.Cursor = Cursors.WaitCursor

        ' Max-defect mode replaces the normal drawing. The clone goes into the shared field so
        ' maxBmp can be disposed without affecting the displayed image.
        If Common.CommonAtt.CompMaxDefecs Then
            Dim maxBmp As Bitmap = CompareMaxTrack(ctrl)
            Common.CommonAtt.PRIcompBMP = CType(maxBmp.Clone, Bitmap)
            maxBmp.Dispose()
            ctrl.Image = Common.CommonAtt.PRIcompBMP
            ctrl.Cursor = Cursors.Default
            Exit Sub
        End If

        ' Nothing is drawn before data is loaded; ctrl keeps its current image and only the cursor
        ' is reset.
        If Common.CommonAtt.LoadFlag = True Then
            Dim bmp As New Bitmap(ctrl.Width, ctrl.Height)
            Dim grm As Graphics = Graphics.FromImage(bmp)
            Dim bmp2 As New Bitmap(ctrl.Width, ctrl.Height)
            Dim gr As Graphics = Graphics.FromImage(bmp2)


            ' bmp is cleared to white and copied onto bmp2, which gives the drawing surface a
            ' white background before any track or defect is drawn.
            grm.Clear(Color.White)
            gr.DrawImage(bmp, 0, 0)

            ' DrawData is saved before drawing so the comparison pass can change it and the main
            ' view's data can be put back afterwards.
            GraphicsData.DrawDataTemp = GraphicsData.DrawData

            Dim dg As New DrawGraphicData
            dg.TrackDrawing(gr, ctrl, True)
            dg.TransverseDrawing(gr, ctrl, True)
            dg.DefectDrawing(gr, ctrl)
            dg.DrawDefectPolygons(gr, ctrl)

            ' The value DrawData holds after drawing becomes the PRI comparison data read by the
            ' Pri* helpers. This must happen before the restore on the next line.
            GraphicsData.ComparasonTankPRI = GraphicsData.DrawData

            GraphicsData.DrawData = GraphicsData.DrawDataTemp

            ' The clone outlives the Dispose calls below; PRIcompBMP then owns the only surviving
            ' copy.
            Common.CommonAtt.PRIcompBMP = CType(bmp2.Clone, Bitmap)
            If Draw Then
                ctrl.Image = Common.CommonAtt.PRIcompBMP
            End If

            gr.Dispose()
            grm.Dispose()
            bmp.Dispose()
            bmp2.Dispose()
        End If
        ctrl.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Fills every defect of the PRI comparison data, track by track, on plates whose rectangle
    ''' overlaps the control's area (0 to Width, 0 to Height). Each defect is filtered by the
    ''' selected surface and the loss thresholds.
    ''' </summary>
    Private Sub PRIDefectDrawing(ByVal gr As Graphics, ByVal ctrl As Control)
        Dim ColourCls As New ColourClass
        Dim row As Integer
        Dim trk As Integer
        Dim defectposition As Integer
        Dim Plate As Integer
        Dim Loss As Integer
        Dim RecT As RectangleF

        ' With defect display off, nothing is drawn.
        If Common.CommonAtt.DefectCheck = False Then Exit Sub
        Dim DrawGrphicsData As New GraphicsData
        ColourCls = New ColourClass
        Dim Red As New SolidBrush(Color.Red)


        For row = 0 To GraphicsData.ComparasonTankPRI.Row.Length - 1

            For Plate = 0 To GraphicsData.ComparasonTankPRI.Row(row).PlateArr.Length - 1
                ' Culling: a plate with Left 900 on an 800-pixel-wide control fails Left < Width,
                ' so its tracks are skipped.
                If GraphicsData.ComparasonTankPRI.Row(row).PlateArr(Plate).PlateRect.Right > 0 AndAlso
                      GraphicsData.ComparasonTankPRI.Row(row).PlateArr(Plate).PlateRect.Left < ctrl.Width AndAlso
                      GraphicsData.ComparasonTankPRI.Row(row).PlateArr(Plate).PlateRect.Bottom > 0 AndAlso
                      GraphicsData.ComparasonTankPRI.Row(row).PlateArr(Plate).PlateRect.Top < ctrl.Height Then

                    For trk = 0 To GraphicsData.ComparasonTankPRI.Row(row).PlateArr(Plate).TrackArr.Length - 1

                        ' An exception anywhere in a track's defects, such as a missing
                        ' TrackDefect array, ends that track silently; the loop moves on to the
                        ' next track.
                        Try

                            For defectposition = 0 To GraphicsData.ComparasonTankPRI.Row(row).PlateArr(Plate).TrackArr(trk).TrackDefect.Length - 1

                                Loss = GraphicsData.ComparasonTankPRI.Row(row).PlateArr(Plate).TrackArr(trk).TrackDefect(defectposition).Loss

                                ' Loss is an Integer, so Nothing compares as 0 and defects with
                                ' zero loss are never drawn.
                                If Loss <> Nothing Then
                                    ' Top skips defects lying wholly on the bottom surface
                                    ' (PercentageTopSurface 0), Bottom skips those wholly on the
                                    ' top (100), and Both draws everything.
                                    Select Case Common.CommonAtt.CurrentSurface_3D
                                        Case Common.SurfaceType.Top
                                            If GraphicsData.ComparasonTankPRI.Row(row).PlateArr(Plate).TrackArr(trk).TrackDefect(defectposition).PercentageTopSurface = 0 Then Continue For
                                        Case Common.SurfaceType.Bottom
                                            If GraphicsData.ComparasonTankPRI.Row(row).PlateArr(Plate).TrackArr(trk).TrackDefect(defectposition).PercentageTopSurface = 100 Then Continue For
                                        Case Common.SurfaceType.Both
                                    End Select

                                    ' A MaxLossThreshold of 100 removes the upper bound. With Min
                                    ' 20 and Max 60, a loss of 45 is drawn and 70 is skipped; with
                                    ' Max 100, a loss of 120 is drawn.
                                    If Loss >= Common.CommonAtt.MinLossThreshold AndAlso (Loss <= Common.CommonAtt.MaxLossThreshold Or Common.CommonAtt.MaxLossThreshold = 100) Then

                                        Red.Color = ColourCls.GetSurfaceIdentityColour(Loss, GraphicsData.ComparasonTankPRI.Row(row).PlateArr(Plate).TrackArr(trk).TrackDefect(defectposition).PercentageTopSurface, ColourClass.DefectDrawingColour.Colour)
                                        RecT = GraphicsData.ComparasonTankPRI.Row(row).PlateArr(Plate).TrackArr(trk).TrackDefect(defectposition).Rect

                                        ' Bloated defects become a fixed-size circle centred on
                                        ' the rectangle's original top-left point. With size 10
                                        ' and X,Y = 50,30, the circle's bounds start at 45,25.
                                        If Common.CommonAtt.ShowBloatedDefects = True Then
                                            RecT.Width = Common.CommonAtt.BloatedDefectSize
                                            RecT.Height = Common.CommonAtt.BloatedDefectSize
                                            RecT.X = RecT.X - RecT.Width / 2
                                            RecT.Y = RecT.Y - RecT.Height / 2
                                            gr.FillEllipse(Red, RecT)
                                        Else
                                            gr.FillRectangle(Red, RecT)
                                        End If


                                    End If
                                End If
                            Next

                        Catch

                        End Try

                    Next

                End If
            Next


        Next

    End Sub

    ''' <summary>
    ''' Draws the defects of the transverse elements of every PRI comparison plate, with no viewport
    ''' culling. It uses the same surface and loss filters as the track version.
    ''' </summary>
    Private Sub PriTransDefectDrawing(ByVal gr As Graphics)
        Dim row As Integer
        Dim defectposition As Integer
        Dim Plate As Integer
        Dim Loss As Integer
        Dim RecT As RectangleF
        Dim DrawGrphicsData As New GraphicsData
        Dim Red As New SolidBrush(Color.Red)
        Dim NoOfPoles As Integer
        Dim TransNo As Integer
        Dim ColourCls As New ColourClass

        For row = 0 To GraphicsData.ComparasonTankPRI.Row.Length - 1

            For Plate = 0 To GraphicsData.ComparasonTankPRI.Row(row).PlateArr.Length - 1

                ' A plate without a TransArr throws here and is skipped. NoOfPoles is the last
                ' index, so an empty array gives -1 and the inner loop does not run.
                Try

                    NoOfPoles = GraphicsData.ComparasonTankPRI.Row(row).PlateArr(Plate).TransArr.Length - 1

                Catch ex As Exception

                    Continue For

                End Try

                For TransNo = 0 To NoOfPoles


                    If Common.CommonAtt.DefectCheck = True Then
                        Dim DefectCount As Integer

                        ' A missing TransDefect array counts as zero defects instead of aborting
                        ' the plate.
                        Try
                            DefectCount = GraphicsData.ComparasonTankPRI.Row(row).PlateArr(Plate).TransArr(TransNo).TransDefect.Length
                        Catch
                            DefectCount = 0
                        End Try


                        For defectposition = 0 To DefectCount - 1
                            ' Continue For inside this Try still moves straight to the next
                            ' defect. An exception while reading is swallowed and the threshold
                            ' test runs on whatever Loss now holds.
                            Try
                                Loss = GraphicsData.ComparasonTankPRI.Row(row).PlateArr(Plate).TransArr(TransNo).TransDefect(defectposition).Loss
                                Select Case Common.CommonAtt.CurrentSurface_3D
                                    Case Common.SurfaceType.Top
                                        If GraphicsData.ComparasonTankPRI.Row(row).PlateArr(Plate).TransArr(TransNo).TransDefect(defectposition).PercentageTopSurface = 0 Then Continue For
                                    Case Common.SurfaceType.Bottom
                                        If GraphicsData.ComparasonTankPRI.Row(row).PlateArr(Plate).TransArr(TransNo).TransDefect(defectposition).PercentageTopSurface = 100 Then Continue For
                                    Case Common.SurfaceType.Both
                                End Select
                            Catch
                            End Try

                            ' Zero-loss defects have no separate check here; one is drawn only
                            ' when MinLossThreshold is 0 or less.
                            If Loss >= Common.CommonAtt.MinLossThreshold AndAlso (Loss <= Common.CommonAtt.MaxLossThreshold Or Common.CommonAtt.MaxLossThreshold = 100) Then
                                Red.Color = ColourCls.GetSurfaceIdentityColour(Loss, GraphicsData.ComparasonTankPRI.Row(row).PlateArr(Plate).TransArr(TransNo).TransDefect(defectposition).PercentageTopSurface, ColourClass.DefectDrawingColour.Colour)
                                RecT = GraphicsData.ComparasonTankPRI.Row(row).PlateArr(Plate).TransArr(TransNo).TransDefect(defectposition).Rect
                                If Common.CommonAtt.ShowBloatedDefects = True Then
                                    RecT.Width = Common.CommonAtt.BloatedDefectSize
                                    RecT.Height = Common.CommonAtt.BloatedDefectSize
                                    RecT.X = RecT.X - RecT.Width / 2
                                    RecT.Y = RecT.Y - RecT.Height / 2
                                    gr.FillEllipse(Red, RecT)
                                Else
                                    gr.FillRectangle(Red, RecT)
                                End If
                            End If
                            ' Resetting to 0 after each defect stops one defect's loss from
                            ' carrying into the next if its read fails.
                            Loss = Nothing
                        Next

                    End If
                Next

            Next

        Next

        ColourCls = Nothing

    End Sub


    ''' <summary>
    ''' Fills each PRI comparison plate light grey and outlines it with a 2-pixel black pen, row by
    ''' row.
    ''' </summary>
    Private Sub PriPlateDrawing(ByVal gr As Graphics)

        Try
            'Draw rectangles...

            Dim row As Integer
            Dim Plate As Integer
            ' One-element array reused for every plate, because DrawRectangles takes an array.
            Dim RecArr(0) As RectangleF

            For row = 0 To GraphicsData.ComparasonTankPRI.Row.Length - 1

                Dim Pen As Pen

                Try

                    Pen = New Pen(Color.Black, 2)

                    For Plate = 0 To GraphicsData.ComparasonTankPRI.Row(row).PlateArr.Length - 1

                        ' The fill is drawn before the outline so that the border stays visible.
                        gr.FillRectangle(bComp, GraphicsData.ComparasonTankPRI.Row(row).PlateArr(Plate).PlateRect)
                        RecArr(0) = GraphicsData.ComparasonTankPRI.Row(row).PlateArr(Plate).PlateRect
                        gr.DrawRectangles(Pen, RecArr)

                    Next

                    Pen.Dispose()

                Catch

                    ' An exception in any row stops drawing for that row and all later rows; the
                    ' outer Catch swallows anything else.
                    Exit For

                End Try

            Next

        Catch

        End Try


    End Sub

#End Region

#Region "SEC COMPARISON DRAWING"


    ''' <summary>
    ''' SEC counterpart of PRIDrawControl. Its bitmap is not cleared, so undrawn pixels stay as the
    ''' new 32-bit ARGB bitmap's initial value. IdentifyChanges treats those pixels (R, G and B all
    ''' 0) as background.
    ''' </summary>
    Public Sub SECDrawControl(ByVal ctrl As PictureBox, ByVal Draw As Boolean)

        ctrl.Cursor = Cursors.WaitCursor
        ' CreateGraphics needs the control's window handle, so this call creates the handle if it
        ' does not exist yet; the Graphics object itself is discarded.
        Dim Testing = ctrl.CreateGraphics
        Testing.Dispose()

        ' If the max-defect drawing throws, the exception is swallowed and the normal SEC drawing
        ' below runs instead.
        If Common.CommonAtt.CompMaxDefecs Then
            Try
                Dim maxBmp As Bitmap = CompareMaxTrack(ctrl)
                Common.CommonAtt.SECcompBMP = CType(maxBmp.Clone, Bitmap)
                maxBmp.Dispose()
                ctrl.Image = Common.CommonAtt.SECcompBMP
                Exit Sub
            Catch ex As Exception

            End Try

        End If

        If Common.CommonAtt.LoadFlag = True Then
            ' Explicit Format32bppArgb keeps an alpha channel, and the bitmap is drawn on without
            ' a background fill.
            Dim SecbmpData As New Bitmap(ctrl.Width, ctrl.Height, PixelFormat.Format32bppArgb)
            Dim GraphSEC As Graphics = Graphics.FromImage(SecbmpData)


            ' Same save, draw, capture and restore order as the PRI path, so the main view's
            ' DrawData is unchanged after the call.
            GraphicsData.DrawDataTemp = GraphicsData.DrawData

            Dim dg As New DrawGraphicData
            dg.TrackDrawing(GraphSEC, ctrl, True)
            dg.TransverseDrawing(GraphSEC, ctrl, True)
            dg.DefectDrawing(GraphSEC, ctrl)
            dg.DrawDefectPolygons(GraphSEC, ctrl)
            GraphicsData.ComparasonTankSEC = GraphicsData.DrawData
            GraphicsData.DrawData = GraphicsData.DrawDataTemp

            ' SECcompBMP keeps the clone, so disposing SecbmpData below does not invalidate
            ' ctrl.Image.
            Common.CommonAtt.SECcompBMP = CType(SecbmpData.Clone, Bitmap)

            If Draw Then
                ctrl.Image = Common.CommonAtt.SECcompBMP
            End If

            GraphSEC.Dispose()
            SecbmpData.Dispose()
            ctrl.Cursor = Cursors.Default
        End If

    End Sub

    ''' <summary>
    ''' Transverse-defect drawing for the SEC comparison data, the same as PriTransDefectDrawing but
    ''' reading ComparasonTankSEC.
    ''' </summary>
    Private Sub SECTransDefectDrawing(ByVal gr As Graphics)
        Dim row As Integer
        Dim defectposition As Integer
        Dim Plate As Integer
        Dim Loss As Integer
        Dim RecT As RectangleF
        Dim DrawGrphicsData As New GraphicsData
        Dim Red As New SolidBrush(Color.Red)
        Dim NoOfPoles As Integer
        Dim TransNo As Integer
        Dim ColourCls As New ColourClass

        For row = 0 To GraphicsData.ComparasonTankSEC.Row.Length - 1

            For Plate = 0 To GraphicsData.ComparasonTankSEC.Row(row).PlateArr.Length - 1

                Try

                    NoOfPoles = GraphicsData.ComparasonTankSEC.Row(row).PlateArr(Plate).TransArr.Length - 1

                Catch ex As Exception

                    Continue For

                End Try

                For TransNo = 0 To NoOfPoles


                    If Common.CommonAtt.DefectCheck = True Then
                        Dim DefectCount As Integer

                        Try
                            DefectCount = GraphicsData.ComparasonTankSEC.Row(row).PlateArr(Plate).TransArr(TransNo).TransDefect.Length
                        Catch
                            DefectCount = 0
                        End Try

                        For defectposition = 0 To DefectCount - 1
                            Try
                                Loss = GraphicsData.ComparasonTankSEC.Row(row).PlateArr(Plate).TransArr(TransNo).TransDefect(defectposition).Loss
                                Select Case Common.CommonAtt.CurrentSurface_3D
                                    Case Common.SurfaceType.Top
                                        If GraphicsData.ComparasonTankSEC.Row(row).PlateArr(Plate).TransArr(TransNo).TransDefect(defectposition).PercentageTopSurface = 0 Then Continue For
                                    Case Common.SurfaceType.Bottom
                                        If GraphicsData.ComparasonTankSEC.Row(row).PlateArr(Plate).TransArr(TransNo).TransDefect(defectposition).PercentageTopSurface = 100 Then Continue For
                                    Case Common.SurfaceType.Both
                                End Select

                            Catch
                            End Try

                            If Loss >= Common.CommonAtt.MinLossThreshold AndAlso (Loss <= Common.CommonAtt.MaxLossThreshold Or Common.CommonAtt.MaxLossThreshold = 100) Then
                                Red.Color = ColourCls.GetSurfaceIdentityColour(Loss, GraphicsData.ComparasonTankSEC.Row(row).PlateArr(Plate).TransArr(TransNo).TransDefect(defectposition).PercentageTopSurface, ColourClass.DefectDrawingColour.Colour)
                                RecT = GraphicsData.ComparasonTankSEC.Row(row).PlateArr(Plate).TransArr(TransNo).TransDefect(defectposition).Rect

                                If Common.CommonAtt.ShowBloatedDefects = True Then
                                    RecT.Width = Common.CommonAtt.BloatedDefectSize
                                    RecT.Height = Common.CommonAtt.BloatedDefectSize
                                    RecT.X = RecT.X - RecT.Width / 2
                                    RecT.Y = RecT.Y - RecT.Height / 2
                                    gr.FillEllipse(Red, RecT)
                                Else
                                    gr.FillRectangle(Red, RecT)
                                End If
                            End If
                            Loss = Nothing
                        Next

                    End If
                Next

            Next

        Next

        ColourCls = Nothing
    End Sub

    ''' <summary>
    ''' Outlines each SEC comparison plate with a 2-pixel black pen; unlike the PRI version, plates
    ''' are not filled.
    ''' </summary>
    Private Sub SECPlateDrawing(ByVal gr As Graphics)

        Try
            'Draw rectangles...

            Dim row As Integer
            Dim Plate As Integer
            Dim RecArr(0) As RectangleF

            For row = 0 To GraphicsData.ComparasonTankSEC.Row.Length - 1

                Dim Pen As Pen

                Try

                    Pen = New Pen(Color.Black, 2)

                    ' Each plate rectangle goes through the single-element array DrawRectangles
                    ' expects; an exception leaves the remaining rows undrawn.
                    For Plate = 0 To GraphicsData.ComparasonTankSEC.Row(row).PlateArr.Length - 1
                        RecArr(0) = GraphicsData.ComparasonTankSEC.Row(row).PlateArr(Plate).PlateRect
                        gr.DrawRectangles(Pen, RecArr)
                    Next

                    Pen.Dispose()

                Catch

                    Exit For

                End Try

            Next

        Catch

        End Try


    End Sub


    ''' <summary>
    ''' Track-defect drawing for the SEC comparison data, with the same plate culling and filters as
    ''' PRIDefectDrawing.
    ''' </summary>
    Private Sub SECDefectDrawing(ByVal gr As Graphics, ByVal ctrl As Control)
        Dim ColourCls As New ColourClass
        Dim row As Integer
        Dim trk As Integer
        Dim defectposition As Integer
        Dim Plate As Integer
        Dim Loss As Integer
        Dim RecT As RectangleF

        If Common.CommonAtt.DefectCheck = False Then Exit Sub
        Dim DrawGrphicsData As New GraphicsData
        ColourCls = New ColourClass
        Dim Red As New SolidBrush(Color.Red)


        For row = 0 To GraphicsData.ComparasonTankSEC.Row.Length - 1

            For Plate = 0 To GraphicsData.ComparasonTankSEC.Row(row).PlateArr.Length - 1
                If GraphicsData.ComparasonTankSEC.Row(row).PlateArr(Plate).PlateRect.Right > 0 AndAlso
                      GraphicsData.ComparasonTankSEC.Row(row).PlateArr(Plate).PlateRect.Left < ctrl.Width AndAlso
                      GraphicsData.ComparasonTankSEC.Row(row).PlateArr(Plate).PlateRect.Bottom > 0 AndAlso
                      GraphicsData.ComparasonTankSEC.Row(row).PlateArr(Plate).PlateRect.Top < ctrl.Height Then

                    For trk = 0 To GraphicsData.ComparasonTankSEC.Row(row).PlateArr(Plate).TrackArr.Length - 1

                        Try

                            For defectposition = 0 To GraphicsData.ComparasonTankSEC.Row(row).PlateArr(Plate).TrackArr(trk).TrackDefect.Length - 1

                                ' The surface filter runs before Loss is read, so a skipped defect
                                ' never updates Loss.
                                Select Case Common.CommonAtt.CurrentSurface_3D
                                    Case Common.SurfaceType.Top
                                        If GraphicsData.ComparasonTankSEC.Row(row).PlateArr(Plate).TrackArr(trk).TrackDefect(defectposition).PercentageTopSurface = 0 Then Continue For
                                    Case Common.SurfaceType.Bottom
                                        If GraphicsData.ComparasonTankSEC.Row(row).PlateArr(Plate).TrackArr(trk).TrackDefect(defectposition).PercentageTopSurface = 100 Then Continue For
                                    Case Common.SurfaceType.Both
                                End Select
                                Loss = GraphicsData.ComparasonTankSEC.Row(row).PlateArr(Plate).TrackArr(trk).TrackDefect(defectposition).Loss

                                ' As in the PRI version, Nothing compares as 0, so zero-loss
                                ' defects are skipped.
                                If Loss <> Nothing Then

                                    If Loss >= Common.CommonAtt.MinLossThreshold AndAlso (Loss <= Common.CommonAtt.MaxLossThreshold Or Common.CommonAtt.MaxLossThreshold = 100) Then

                                        Red.Color = ColourCls.GetSurfaceIdentityColour(Loss, GraphicsData.ComparasonTankSEC.Row(row).PlateArr(Plate).TrackArr(trk).TrackDefect(defectposition).PercentageTopSurface, ColourClass.DefectDrawingColour.Colour)
                                        RecT = GraphicsData.ComparasonTankSEC.Row(row).PlateArr(Plate).TrackArr(trk).TrackDefect(defectposition).Rect

                                        If Common.CommonAtt.ShowBloatedDefects = True Then
                                            RecT.Width = Common.CommonAtt.BloatedDefectSize
                                            RecT.Height = Common.CommonAtt.BloatedDefectSize
                                            RecT.X = RecT.X - RecT.Width / 2
                                            RecT.Y = RecT.Y - RecT.Height / 2
                                            gr.FillEllipse(Red, RecT)
                                        Else
                                            gr.FillRectangle(Red, RecT)
                                        End If

                                    End If
                                End If
                            Next

                        Catch

                        End Try

                    Next

                End If
            Next


        Next

    End Sub


#End Region

#Region "OPACITY / DIFFERENCE"

    ''' <summary>
    ''' Blends SEC over PRI with weight OpacityVal (0 to 255). The pixels come from the shared
    ''' SECcompBMP and PRIcompBMP, and SECBitmap only sets the output size. Each pixel reaches the
    ''' output through GetPixel and SetPixel, one at a time.
    ''' </summary>
    Function Opacity(ByVal OpacityVal As Integer, ByVal SECBitmap As Bitmap, ByVal PRIBitmap As Bitmap) As Bitmap
        Dim Sec As Color
        Dim Pri As Color
        Dim NewRGB, NewGRB, NewBRB As Integer
        Dim Opa As Integer
        Dim FinalBmp As Bitmap

        FinalBmp = New Bitmap(SECBitmap.Width, SECBitmap.Height)

        Opa = OpacityVal
        For row = 0 To FinalBmp.Height - 1
            For Plate = 0 To FinalBmp.Width - 1
                ' Both shared bitmaps must be at least as large as SECBitmap, or GetPixel throws
                ' for coordinates outside them.
                Sec = Common.CommonAtt.SECcompBMP.GetPixel(Plate, row)
                Pri = Common.CommonAtt.PRIcompBMP.GetPixel(Plate, row)

                ' Weighted mean per channel. With Opa 128, Sec.R 200 and Pri.R 100: 200*128/255 =
                ' 100.39 and 100*127/255 = 49.80, which sum to 150.2, and CInt gives 150. Opa 255
                ' gives pure SEC and 0 gives pure PRI.
                NewRGB = CInt((Sec.R * Opa / 255) + (Pri.R * (255 - Opa) / 255))
                NewGRB = CInt((Sec.G * Opa / 255) + (Pri.G * (255 - Opa) / 255))
                NewBRB = CInt((Sec.B * Opa / 255) + (Pri.B * (255 - Opa) / 255))

                ' The output's alpha is also Opa, so a low opacity makes the result itself mostly
                ' transparent as well as PRI-weighted.
                FinalBmp.SetPixel(Plate, row, Color.FromArgb(Opa, NewRGB, NewGRB, NewBRB))
            Next
        Next

        Opacity = FinalBmp

    End Function

    ''' <summary>
    ''' Marks the unchanged areas between the shared SECcompBMP and PRIcompBMP. Pixels whose RGB
    ''' match are painted the background colour 213,221,227. Differing pixels are left untouched, so
    ''' they keep the new bitmap's initial value.
    ''' </summary>
    Function IdentifyChanges(ByVal SECBitmap As Bitmap, ByVal PRIBitmap As Bitmap) As Bitmap
        Dim Sec As Color
        Dim Pri As Color
        Dim FinalBmp As Bitmap

        FinalBmp = New Bitmap(SECBitmap.Width, SECBitmap.Height)

        For row = 0 To FinalBmp.Height - 1
            For Plate = 0 To FinalBmp.Width - 1
                Sec = Common.CommonAtt.SECcompBMP.GetPixel(Plate, row)
                Pri = Common.CommonAtt.PRIcompBMP.GetPixel(Plate, row)

                ' Pure black, which includes transparent undrawn pixels, is mapped to the
                ' background colour first. Black in one image and background in the other
                ' therefore count as equal.
                If Sec.R = 0 And Sec.G = 0 And Sec.B = 0 Then
                    Sec = Color.FromArgb(255, 213, 221, 227)
                End If

                If Pri.R = 0 And Pri.G = 0 And Pri.B = 0 Then
                    Pri = Color.FromArgb(255, 213, 221, 227)
                End If

                ' Only RGB is compared; alpha differences are ignored.
                If Sec.R = Pri.R And Sec.G = Pri.G And Sec.B = Pri.B Then
                    FinalBmp.SetPixel(Plate, row, Color.FromArgb(255, 213, 221, 227))
                End If
            Next
        Next

        ' A clone is returned and the working bitmap disposed, so the caller owns an independent
        ' bitmap.
        Dim Result As Bitmap = CType(FinalBmp.Clone, Bitmap)
        FinalBmp.Dispose()
        Return Result

    End Function

#End Region

#Region "COMPARE MAX DEFECTS"

    ''' <summary>
    ''' Draws the plates with the maximum-defect track view, optional tank plate references and
    ''' hollow plate outlines, on a white bitmap the size of Ctrl. Both draw methods clone the
    ''' result and dispose it.
    ''' </summary>
    Function CompareMaxTrack(ByVal Ctrl As Control) As Bitmap

        Ctrl.Cursor = Cursors.WaitCursor
        Dim FinalBmp As New Bitmap(Ctrl.Width, Ctrl.Height)
        ' If LoadFlag is False, this blank bitmap, the size of Ctrl and not disposed, is what gets
        ' returned.
        CompareMaxTrack = FinalBmp

        Dim FillData As New FillGraphicData
        Dim GraphicsDataCls As New GraphicsData
        Dim ColourCls As New ColourClass
        Dim dg As New DrawGraphicData

        ' Creating and at once disposing a Graphics makes sure Ctrl has a window handle before
        ' drawing.
        Dim ctrlgr = Ctrl.CreateGraphics
        ctrlgr.Dispose()

        ' The return value is replaced below by a clone of bmp2, after which FinalBmp is disposed;
        ' the early assignment only covers the no-data case.
        If Common.CommonAtt.LoadFlag = True Then
            Dim FinalGr As Graphics = Graphics.FromImage(FinalBmp)
            Dim bmp2 As New Bitmap(Ctrl.Width, Ctrl.Height)
            Dim tmpBmp As New Bitmap(Ctrl.Width, Ctrl.Height)
            Dim tmpGr As Graphics = Graphics.FromImage(tmpBmp)
            Dim HollowOnGraphics As Graphics = Graphics.FromImage(bmp2)


            ' FinalBmp is cleared white and copied onto bmp2 to give it a white background. tmpBmp
            ' is cleared but not drawn on afterwards.
            FinalGr.Clear(Color.White)
            tmpGr.Clear(Color.White)
            HollowOnGraphics.DrawImage(FinalBmp, 0, 0)

            ' Layer order matters: plates first, then maximum tracks, then references, then hollow
            ' outlines on top.
            Call dg.PlateDrawing(HollowOnGraphics)

            Call dg.MaxTrackDrawing(HollowOnGraphics, Ctrl, True)


            '--------------------------------------------------------------------------------------------------------------------------------
            'DRAW TANK REF
            Try
                ' Any exception, such as a row without a Plates array, ends the reference drawing
                ' for all remaining plates and is swallowed.
                Dim RowCount As Integer = TankData.Tank.Row.Length - 1

                Dim rw As Integer = 0
                Dim pl As Integer = 0

                For rw = 0 To RowCount
                    Dim PlateCount As Integer = TankData.Tank.Row(rw).Plates.Length - 1
                    For pl = 0 To PlateCount

                        ' The flag is tested once per plate; when it is off, the loop visits every
                        ' plate without drawing anything.
                        If Common.CommonAtt.DrawTankPlateReference = True Then
                            Call dg.DrawTankPlateRefrence(HollowOnGraphics, rw, pl)
                        End If

                    Next pl
                Next rw

            Catch

            End Try
            '--------------------------------------------------------------------------------------------------------------------------------

            Call dg.PlateDrawingHollow(HollowOnGraphics, True, Common.CommonAtt.DrawTankPlateReference)

            ' The returned clone is independent of bmp2, so every working bitmap and Graphics can
            ' be disposed here.
            CompareMaxTrack = CType(bmp2.Clone, Bitmap)
            HollowOnGraphics.Dispose()
            tmpGr.Dispose()
            FinalGr.Dispose()
            tmpBmp.Dispose()
            bmp2.Dispose()
            FinalBmp.Dispose()
        End If
    End Function

#End Region

End Class
