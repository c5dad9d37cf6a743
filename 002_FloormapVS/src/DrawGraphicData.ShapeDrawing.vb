' Renders the floor map into shared bitmaps and draws, moves and outlines shapes (lines, squares,
' circles, text and manways) on top of it. DrawControlApp builds the background layers and stores
' a bare copy and a shape-bearing copy in Common.CommonAtt. It then calls DrawShapes, which places
' each stored shape through FromXYRelatives and the per-type drawing routines. Shapes keep their
' position as offsets from the control centre in unscaled units, converted with CalcScale so they
' follow resizing and zoom. While a shape is dragged, DrawShapesMove draws directly on the
' control, and each routine first copies the area under the previous position back from AppBMP,
' using the prevX, PrevY, PreviousRect and PreviousLineRect values that every drawing call
' updates. The path functions build widened outlines with the same placement as the drawing
' routines.
Partial Public Class DrawGraphicData
    Implements IDisposable


    Public Sub DrawControlApp(g As Graphics, ctrl As PictureBox, CheckBox1 As Boolean, DrawMaxAnnularBackgroundColour As Boolean, DrawMaxTrackColour As Boolean)
        SyncLock DrawingLock

            ' Scroll offsets are zeroed while drawing so the layers land at unscrolled positions,
            ' and are restored from these copies near the end.
            Dim tempX As Integer = Common.CommonAtt.ScrollOffsetX
            Dim tempY As Integer = Common.CommonAtt.ScrollOffsetY
            Common.CommonAtt.ScrollOffsetY = 0
            Common.CommonAtt.ScrollOffsetX = 0
            Dim sc As New GraphicsData
            Dim Colours As New ColourClass
            Dim Bmp As New Bitmap(ctrl.Width, ctrl.Height)
            Dim BmpGr As Graphics = Graphics.FromImage(Bmp)
            Dim Bmp2 As New Bitmap(ctrl.Width, ctrl.Height)
            Dim MaxPeripheryLayer As New Bitmap(ctrl.Width, ctrl.Height)
            Dim MaxPeripheryGraphicLayer As Graphics = Graphics.FromImage(MaxPeripheryLayer)
            Dim Bmp2Gr As Graphics = Graphics.FromImage(Bmp2)
            ' Bmp is cleared to white and copied onto Bmp2, so Bmp2 starts as an opaque white
            ' canvas rather than a transparent one.
            BmpGr.Clear(Color.White)
            MaxPeripheryGraphicLayer.Clear(Color.White)
            Bmp2Gr.DrawImage(Bmp, 0, 0)
            ' DefectCheck is switched off for the background pass and restored from CheckDef
            ' afterwards.
            Dim CheckDef As Boolean = Common.CommonAtt.DefectCheck
            Common.CommonAtt.DefectCheck = False

            TrackDrawing(Bmp2Gr, ctrl, False)
            TransverseDrawing(Bmp2Gr, ctrl, False)
            ' The annular ring goes onto its own layer, which is laid over Bmp2 below only when
            ' there are three or more annular plates; with fewer it is drawn but never shown.
            AnnularDrawing(ctrl, MaxPeripheryGraphicLayer, MaxPeripheryLayer, False, True, False, False, DrawMaxTrackColour, False, False, True)
            PlateDrawingHollow(Bmp2Gr, False, False)

            If TankData.Tank.Annular.NoOfPlates >= 3 Then
                Bmp2Gr.DrawImage(MaxPeripheryLayer, 0, 0)
            End If
            ' The north marker is optional: any failure drawing it is ignored and the rest of the
            ' image is kept.
            Try
                Dim BmpNorth As Graphics = Graphics.FromImage(Bmp2)
                DrawNorth(BmpNorth, ctrl)
                BmpNorth.Dispose()
                BmpNorth = Nothing
            Catch ex As Exception

            End Try
            ' AppBMP and BMPWithoutShapes are both cloned before any shape is drawn. Shapes then
            ' go onto AppBMP only, so BMPWithoutShapes keeps the bare background. The old
            ' BMPWithoutShapes is only ever cloned from, so it is disposed; the old AppBMP may still
            ' be PictureBox17's image and is left to the collector.
            Common.CommonAtt.AppBMP = Bmp2.Clone
            If Common.CommonAtt.BMPWithoutShapes IsNot Nothing Then Common.CommonAtt.BMPWithoutShapes.Dispose()
            Common.CommonAtt.BMPWithoutShapes = Bmp2.Clone
            ' Shapes are painted onto AppBMP with newshape and Print both False, so DrawShapes
            ' also copies the finished AppBMP onto ctrl.
            Try
                Dim Bmp2GrShape As Graphics = Graphics.FromImage(Common.CommonAtt.AppBMP)
                DrawShapes(Bmp2GrShape, ctrl, False, False)
                Bmp2GrShape.Dispose()
            Catch

            End Try

            ' The saved flag and offsets are put back before the temporary graphics objects and
            ' bitmaps are released.
            Common.CommonAtt.DefectCheck = CheckDef
            Common.CommonAtt.ScrollOffsetX = tempX
            Common.CommonAtt.ScrollOffsetY = tempY
            BmpGr.Dispose() : Bmp2Gr.Dispose() : MaxPeripheryGraphicLayer.Dispose()
            Bmp.Dispose() : Bmp2.Dispose() : MaxPeripheryLayer.Dispose()

        End SyncLock

    End Sub

    'This routine moves the shape on canvas. The routine actually virtually 
    'redraw the shape at the new position.
    'It also sets new value to the shape as part of resetting.

    Public Sub DrawShapesMove(Ctrl As PictureBox, DrawShape As Shape, newshape As Boolean)

        ' Drawing goes straight onto the control surface, so it is held in no bitmap and the next
        ' repaint of ctrl removes it.
        Dim ShapeGraph As Graphics = Ctrl.CreateGraphics
        If Not DrawShape Is Nothing Then
            Try
                ' Each case passes HidePrevious True, so the drawing routine first restores the
                ' area under the previous position from AppBMP. Square, circle and manway take
                ' their fill setting from CheckBox11, not from the shape's Filled value. For
                ' lines, LineDrawing draws only if Common.CommonAtt.Drawline is already True,
                ' because this method does not set it.
                Select Case DrawShape.Type.ToString.ToLower
                    Case "line"
                        LineDrawing(ShapeGraph, Ctrl, DrawShape, newshape)
                    Case "square"
                        SquareDrawing(ShapeGraph, Ctrl, DrawShape, True, Forms.FormParent.CheckBox11.Checked, newshape)
                        Forms.FormParent.DomainUpDown1.Enabled = True
                    Case "circle"
                        CircleDrawing(ShapeGraph, Ctrl, DrawShape, True, Forms.FormParent.CheckBox11.Checked, newshape)
                        Forms.FormParent.DomainUpDown1.Enabled = True
                    Case "text"
                        TextDrawing(ShapeGraph, Ctrl, DrawShape, True)
                    Case "manway"
                        ' The manway angle follows the mouse, measured from the annular centre:
                        ' the control centre shifted by the annular offsets times Scale. Red
                        ' crosshair lines are then drawn through that centre. The up-down control
                        ' shows the rounded angle but is disabled, because the mouse sets the
                        ' angle.
                        DrawShape.Angle = CalculateAngle(Common.CommonAtt.DrawMouse, (Ctrl.Width / 2) + Common.CommonAtt.XAnnularOffset * Common.CommonAtt.Scale, (Ctrl.Height / 2) + Common.CommonAtt.YAnnularOffset * Common.CommonAtt.Scale)
                        ManwayDrawing(ShapeGraph, Ctrl, DrawShape, True, Forms.FormParent.CheckBox11.Checked, newshape)
                        ShapeGraph.DrawLine(Pens.Red, Convert.ToInt32((Ctrl.Width / 2) + Common.CommonAtt.XAnnularOffset * Common.CommonAtt.Scale), 0, Convert.ToInt32((Ctrl.Width / 2) + Common.CommonAtt.XAnnularOffset * Common.CommonAtt.Scale), Ctrl.Height)
                        ShapeGraph.DrawLine(Pens.Red, 0, Convert.ToInt32((Ctrl.Height / 2) + Common.CommonAtt.YAnnularOffset * Common.CommonAtt.Scale), Ctrl.Width, Convert.ToInt32((Ctrl.Height / 2) + Common.CommonAtt.YAnnularOffset * Common.CommonAtt.Scale))
                        Forms.FormParent.DomainUpDown1.Enabled = False
                        Forms.FormParent.DomainUpDown1.Text = Math.Round(DrawShape.Angle, 0).ToString
                End Select
            Catch ex As Exception
            End Try
        End If
        ' ShapeGraph is disposed even when drawing fails, because the catch above swallows any
        ' exception.
        ShapeGraph.Dispose()
    End Sub

    ''' <summary>
    ''' Redraws every stored shape onto gr. Nothing happens if AppBMP has not been created yet;
    ''' DrawControlApp creates it before calling this.
    ''' </summary>
    Public Sub DrawShapes(gr As Graphics, ctrl As PictureBox, newshape As Boolean, Print As Boolean)
        Dim DrawShape As Shape
        Dim i As Integer
        Dim ShapeType As String = ""
        If Not Common.CommonAtt.AppBMP Is Nothing Then

            Dim ShapeBmp As New Bitmap(ctrl.Width, ctrl.Height)
            Dim SC As New TankData
            Dim ShapeGraph As Graphics = Graphics.FromImage(ShapeBmp)
            ' Shapes are drawn onto a separate layer cleared to WhiteSmoke, and that colour is
            ' made transparent afterwards so only shape pixels are laid over gr. A shape pixel
            ' that is exactly WhiteSmoke also becomes transparent.
            ShapeGraph.Clear(Color.WhiteSmoke)
            ' Slot 0 of the shapes array is skipped, so an array of length 0 or 1 draws nothing.
            For i = 1 To TankData.Tank.shapes.Shapes.Length() - 1
                ' A shape that fails is skipped and the loop goes on with the next one.
                Try
                    If Not TankData.Tank.shapes.Shapes(i) Is Nothing Then

                        ' Pixel positions are recomputed from the stored centre-relative offsets
                        ' for the control's current size and zoom, so shapes stay in place on the
                        ' map when either changes. This overwrites the shape's XCoor and YCoor or
                        ' its line end points.
                        FromXYRelatives(TankData.Tank.shapes.Shapes(i), ctrl)
                        DrawShape = TankData.Tank.shapes.Shapes(i)
                        ShapeType = DrawShape.Type.ToString().ToLower()
                        Select Case ShapeType
                            Case "line"
                                ' LineDrawing draws only while Drawline is True, so the flag is
                                ' raised just around this call.
                                Common.CommonAtt.Drawline = True
                                LineDrawing(ShapeGraph, ctrl, DrawShape, False)
                                Common.CommonAtt.Drawline = False
                            Case "square"
                                ' HidePrevious is False in every case here, because the whole
                                ' layer is built fresh and no earlier position needs erasing.
                                SquareDrawing(ShapeGraph, ctrl, DrawShape, False, DrawShape.Filled, False)
                            Case "circle"
                                CircleDrawing(ShapeGraph, ctrl, DrawShape, False, DrawShape.Filled, False)
                            Case "text"
                                TextDrawing(ShapeGraph, ctrl, DrawShape, False)
                            Case "manway"
                                ManwayDrawing(ShapeGraph, ctrl, DrawShape, False, DrawShape.Filled, False)
                        End Select
                    End If
                Catch
                End Try
            Next
            ShapeGraph.Dispose()
            ShapeBmp.MakeTransparent(Color.WhiteSmoke)
            gr.DrawImage(ShapeBmp, 0, 0)
            ' When not printing, the control is also refreshed from AppBMP. This shows the new
            ' shapes only when gr draws into AppBMP, as it does from DrawControlApp.
            If Print = False Then
                Using CtrlGraph As Graphics = ctrl.CreateGraphics
                    CtrlGraph.DrawImage(Common.CommonAtt.AppBMP, 0, 0)
                End Using
            End If
            ShapeBmp.Dispose()

        End If
    End Sub

    ''' <summary>
    ''' Gives pixels per map unit: the shorter side of the control divided by ScaledTotalMaxLength,
    ''' times the zoom factor. For an 800 by 600 control with ScaledTotalMaxLength 30000 and
    ''' ZoomAppru 1, the result is 600 / 30000 = 0.02.
    ''' </summary>
    Private Function CalcScale(ctrl As Control) As Double

        If ctrl.Width < ctrl.Height Then
            CalcScale = (ctrl.Width / Common.CommonAtt.ScaledTotalMaxLength) * Common.CommonAtt.ZoomAppru
        Else
            CalcScale = (ctrl.Height / Common.CommonAtt.ScaledTotalMaxLength) * Common.CommonAtt.ZoomAppru
        End If

    End Function


    ''' <summary>
    ''' Erases what was drawn at the previous position by copying the same pixel area from AppBMP
    ''' back onto g. The area depends only on prevX, PrevY and LargestRadius, since all four fields
    ''' of the passed rect are replaced. With LargestRadius 40 and previous centre (200, 300), it
    ''' copies X 145 to 275 and Y 245 to 405: a width of 130 and a height 30 larger, at 160. Callers
    ''' run it before setting a transform on g, so the area is in plain pixel coordinates.
    ''' </summary>
    Private Sub ShapeReloadBackLayer(g As Graphics, rect As RectangleF, LargestRadius As Integer, newshape As Boolean)
        Dim tmpRect As RectangleF
        tmpRect = New RectangleF()
        tmpRect = rect
        tmpRect.X = Common.CommonAtt.prevX - LargestRadius - 15
        tmpRect.Y = Common.CommonAtt.PrevY - LargestRadius - 15
        tmpRect.Width = ((LargestRadius + 10) * 2) + 30
        tmpRect.Height = tmpRect.Width + 30
        ' A failed copy is ignored and the shape is still drawn over the old image.
        Try
            g.DrawImage(Common.CommonAtt.AppBMP, tmpRect, tmpRect, GraphicsUnit.Pixel)
            System.GC.Collect()
        Catch ex As Exception
            System.GC.Collect()
        End Try

    End Sub

    ''' <summary>
    ''' Stores a shape's pixel position as offsets from the control centre in unscaled map units,
    ''' positive when left of or above the centre; FromXYRelatives reverses it. With an 800-wide
    ''' control, scale 0.02 and XCoor 300, XToCentre = (400 - 300) / 0.02 = 5000. Lines store both
    ''' end points, while other shapes store only XCoor and YCoor.
    ''' </summary>
    Public Sub ToXYRelatives(shapeIn As Shape, ctrl As PictureBox)
        Dim Width As Double = ctrl.Width / 2
        Dim height As Double = ctrl.Height / 2
        Dim scale As Double = CalcScale(ctrl)
        shapeIn.XToCentre = 0
        shapeIn.XToCentreEnd = 0
        shapeIn.YToCentre = 0
        shapeIn.XToCentreEnd = 0
        If shapeIn.Type.ToString.ToLower = "line" Then
            shapeIn.XToCentre = (Width - shapeIn.StartPointX) / scale
            shapeIn.YToCentre = (height - shapeIn.StartPointY) / scale
            shapeIn.XToCentreEnd = (Width - shapeIn.EndPointX) / scale
            shapeIn.YToCentreEnd = (height - shapeIn.EndPointY) / scale
            ' The label shows the computed line offsets as a readout.
            Forms.FormParent.Label99.Text = "Shapein" & vbCrLf & "XtoCentre: " & shapeIn.XToCentre & vbCrLf & "YtoCentre: " & shapeIn.YToCentre & vbCrLf & "XtoCentreEnd: " & shapeIn.XToCentreEnd & vbCrLf & "YtoCentreEnd: " & shapeIn.YToCentreEnd
        Else
            shapeIn.XToCentre = (Width - shapeIn.XCoor) / scale
            shapeIn.YToCentre = (height - shapeIn.YCoor) / scale
        End If
    End Sub

    ''' <summary>
    ''' Turns stored centre offsets back into pixels for the current control size and scale; for the
    ''' example in ToXYRelatives, 400 - 5000 * 0.02 = 300. Line end points are rounded to whole
    ''' pixels, while other shapes keep a fractional XCoor and YCoor.
    ''' </summary>
    Public Sub FromXYRelatives(ByRef shapeIn As Shape, ByRef ctrl As PictureBox)
        Dim Width As Double = ctrl.Width / 2
        Dim height As Double = ctrl.Height / 2
        Dim scale As Double = CalcScale(ctrl)
        shapeIn.XCoor = 0
        shapeIn.YCoor = 0
        If shapeIn.Type.ToString.ToLower = "line" Then
            Dim x As Integer = Math.Round(Width - shapeIn.XToCentre * scale)
            Dim y As Integer = Math.Round(height - shapeIn.YToCentre * scale)
            Dim x2 As Integer = Math.Round(Width - shapeIn.XToCentreEnd * scale)
            Dim y2 As Integer = Math.Round(height - shapeIn.YToCentreEnd * scale)
            shapeIn.StartPointX = x
            shapeIn.StartPointY = y
            shapeIn.EndPointX = x2
            shapeIn.EndPointY = y2
        Else
            shapeIn.XCoor = Width - shapeIn.XToCentre * scale
            shapeIn.YCoor = height - shapeIn.YToCentre * scale
        End If
    End Sub

    ''' <summary>
    ''' Draws a rectangle of Shape.Width by Shape.Height map units centred on (XCoor, YCoor) and
    ''' rotated by Shape.Angle degrees. The rectangle is built around the origin and the transform
    ''' moves and rotates it, so the rotation is about the shape's own centre.
    ''' </summary>
    Public Sub SquareDrawing(ByRef gr As Graphics, ByRef ctrl As Control, ByRef Shape As Shape, ByRef HidePrevious As Boolean, FillSquare As Boolean, newshape As Boolean)
        Dim Scale As Double = CalcScale(ctrl)
        Dim rect As RectangleF : rect = Nothing
        Dim x As Integer = Math.Round(Shape.XCoor)
        Dim y As Integer = Math.Round(Shape.YCoor)
        rect.Width = Shape.Width * Scale
        rect.Height = Shape.Height * Scale
        ' rect starts at (0,0), so X and Y become minus half the size, with a half-pixel shift
        ' chosen by Math.IEEERemainder, which returns a value from -1 to 1. A width of 5 gives
        ' remainder 1 and X = -2; a width of 7 gives -1 and X = -3.5. For height the shift goes
        ' the other way: 5 gives Y = -2.5, while 4 gives remainder 0 and Y = -1.5.
        If Math.IEEERemainder(rect.Width, 2) > 0.5 Then
            rect.X = rect.X - ((rect.Width / 2) - 0.5)
        Else
            rect.X = rect.X - (rect.Width / 2)
        End If
        If Math.IEEERemainder(rect.Height, 2) > 0.5 Then
            rect.Y = rect.Y - (rect.Height / 2)
        Else
            rect.Y = rect.Y - ((rect.Height / 2) - 0.5)
        End If
        Dim intRectX As Integer = Convert.ToInt32(rect.X)
        Dim intRectY As Integer = Convert.ToInt32(rect.Y)
        Dim intRectWidth As Integer = Convert.ToInt32(rect.Width)
        Dim intRectHeight As Integer = Convert.ToInt32(rect.Height)
        Dim transForm As New System.Drawing.Drawing2D.Matrix
        transForm.Reset()
        transForm.Translate(x, y)
        transForm.Rotate(Shape.Angle)
        If rect.Width And rect.Height >= 1 Then
            If HidePrevious Then
                Try
                    ' The erase radius is the half-diagonal, which covers the rectangle at any
                    ' rotation. For 300 by 400 units it is 250, which at scale 0.02 gives a radius
                    ' of 5 pixels.
                    Dim LongestLine As Integer = Math.Sqrt((Shape.Width / 2) ^ 2 + (Shape.Height / 2) ^ 2)
                    ShapeReloadBackLayer(gr, Common.CommonAtt.PreviousRect, CInt(LongestLine * Scale), newshape)

                Catch ex As Exception
                End Try
            End If
            Try
                gr.Transform = transForm
                If FillSquare = True Then
                    Dim FillBrush As New SolidBrush(Color:=Shape.FillColour)
                    Dim LineColour As System.Drawing.Color = Shape.LineColour
                    Dim LinePen As New Pen(LineColour)
                    gr.FillRectangle(FillBrush, rect)
                    gr.DrawRectangle(LinePen, rect.X, rect.Y, rect.Width, rect.Height)
                    FillBrush.Dispose() : LinePen.Dispose()
                Else
                    Dim FillBrush As New SolidBrush(Color:=Shape.FillColour)
                    Dim LineColour As System.Drawing.Color = Shape.LineColour
                    Dim LinePen As New Pen(LineColour)
                    gr.DrawRectangle(LinePen, rect.X, rect.Y, rect.Width, rect.Height)
                    FillBrush.Dispose() : LinePen.Dispose()
                End If
            Catch ex As Exception

            End Try
        End If
        ' The transform is reset to identity before returning, because gr is reused for the next
        ' shape or the next erase, and both expect plain pixel coordinates.
        transForm.Reset()
        gr.Transform = transForm
        transForm.Dispose()
        ' The unrotated rect and rounded centre are kept as the previous position, which the next
        ' call with HidePrevious erases.
        Common.CommonAtt.PreviousRect = rect : Common.CommonAtt.prevX = x : Common.CommonAtt.PrevY = y
    End Sub


    ''' <summary>
    ''' Builds an outline path for the rectangle with the same centring, size and rotation as
    ''' SquareDrawing, in the path object passed in, which is also returned. The path is reset
    ''' first, so when the size check fails it comes back empty. Because rect is an integer
    ''' Rectangle, sizes and offsets are rounded to whole pixels.
    ''' </summary>
    Public Function SquarePath(ByRef gr As System.Drawing.Drawing2D.GraphicsPath, ByRef ctrl As Control, ByRef Shape As Shape, ByRef Filled As Boolean) As System.Drawing.Drawing2D.GraphicsPath
        Dim Scale As Double = CalcScale(ctrl)
        Dim rect As Rectangle : rect = Nothing
        gr.Reset()
        Dim x As Integer = Math.Round(Shape.XCoor)
        Dim y As Integer = Math.Round(Shape.YCoor)
        rect.Width = Shape.Width * Scale
        rect.Height = Shape.Height * Scale
        If Math.IEEERemainder(rect.Width, 2) > 0.5 Then
            rect.X = rect.X - ((rect.Width / 2) - 0.5)
        Else
            rect.X = rect.X - (rect.Width / 2)
        End If
        If Math.IEEERemainder(rect.Height, 2) > 0.5 Then
            rect.Y = rect.Y - (rect.Height / 2)
        Else
            rect.Y = rect.Y - ((rect.Height / 2) - 0.5)
        End If
        Dim intRectX As Integer = rect.X
        Dim intRectY As Integer = rect.Y
        Dim intRectWidth As Integer = rect.Width
        Dim intRectHeight As Integer = rect.Height
        If rect.Width And rect.Height >= 1 Then
            Try
                Dim transForm As New System.Drawing.Drawing2D.Matrix
                transForm.Reset()
                transForm.Translate(x, y)
                transForm.Rotate(Shape.Angle)

                Dim FillBrush As New SolidBrush(Color:=Shape.FillColour)
                Dim LineColour As System.Drawing.Color = Shape.LineColour
                If Filled Then gr.FillMode = Drawing2D.FillMode.Winding
                Dim drawlinepen As New Pen(LineColour)
                drawlinepen.Width = 5

                ' Widen replaces the rectangle with the area a 5-pixel pen would cover along its
                ' edges, so the path is a band around the outline rather than the filled interior.
                ' If Widen fails, the plain rectangle is kept.
                gr.AddRectangle(rect)
                Try
                    gr.Widen(drawlinepen)
                Catch ex As Exception

                End Try
                ' The transform is applied to the path points last, moving the centred rectangle
                ' to the shape's position and angle.
                gr.Transform(transForm)
                Return gr
            Catch ex As Exception

            End Try
        End If
        Return gr
    End Function

    ''' <summary>
    ''' Draws a circle of diameter 2 * Radius map units centred on (XCoor, YCoor), using the same
    ''' centring and transform steps as SquareDrawing. Radius is first rounded to a whole unit, so
    ''' 12.4 gives a diameter of 24 units before scaling.
    ''' </summary>
    Public Sub CircleDrawing(ByRef gr As Graphics, ByRef ctrl As Control, ByRef Shape As Shape, ByRef HidePrevious As Boolean, Fillcircle As Boolean, newshape As Boolean)
        Dim Scale As Double = CalcScale(ctrl)
        Dim rect As RectangleF : rect = Nothing
        Dim x As Integer = Math.Round(Shape.XCoor)
        Dim y As Integer = Math.Round(Shape.YCoor)
        Dim Radius As Integer = Math.Round(Shape.Radius)
        rect.Width = Radius * 2 * Scale
        rect.Height = Radius * 2 * Scale
        If Math.IEEERemainder(rect.Width, 2) > 0.5 Then
            rect.X = rect.X - ((rect.Width / 2) - 0.5)
        Else
            rect.X = rect.X - (rect.Width / 2)
        End If
        If Math.IEEERemainder(rect.Height, 2) > 0.5 Then
            rect.Y = rect.Y - (rect.Height / 2)
        Else
            rect.Y = rect.Y - ((rect.Height / 2) - 0.5)
        End If
        Dim intRectX As Integer = Convert.ToInt32(rect.X)
        Dim intRectY As Integer = Convert.ToInt32(rect.Y)
        Dim intRectWidth As Integer = Convert.ToInt32(rect.Width)
        Dim intRectHeight As Integer = Convert.ToInt32(rect.Height)

        Dim transForm As New System.Drawing.Drawing2D.Matrix
        transForm.Reset()
        transForm.Translate(x, y)
        transForm.Rotate(Shape.Angle)
        If rect.Width And rect.Height >= 1 Then
            If HidePrevious Then
                Try
                    ' The erase radius is the diameter plus 10 units, scaled. A radius of 100 at
                    ' scale 0.02 gives (200 + 10) * 0.02 = 4.2, passed as 4 pixels.
                    Dim Largest As Integer = ((Radius * 2) + 10)
                    ShapeReloadBackLayer(gr, Common.CommonAtt.PreviousRect, CInt(Largest * Scale), newshape)
                Catch ex As Exception
                End Try
            End If
            Try
                gr.Transform = transForm
                If Fillcircle Then
                    Dim FillBrush As New SolidBrush(Color:=Shape.FillColour)
                    Dim LineColour As System.Drawing.Color = Shape.LineColour
                    Dim LinePen As New Pen(LineColour)
                    gr.FillEllipse(FillBrush, rect)
                    gr.DrawEllipse(LinePen, rect)
                    FillBrush.Dispose() : LinePen.Dispose()
                Else
                    Dim FillBrush As New SolidBrush(Color:=Shape.FillColour)
                    Dim LineColour As System.Drawing.Color = Shape.LineColour
                    Dim LinePen As New Pen(LineColour)
                    gr.DrawEllipse(LinePen, rect)
                    FillBrush.Dispose() : LinePen.Dispose()
                End If


            Catch ex As Exception

            End Try
        End If
        ' As in SquareDrawing, the identity transform is restored and the previous position is
        ' recorded for the next erase.
        transForm.Reset()
        gr.Transform = transForm
        transForm.Dispose()
        Common.CommonAtt.PreviousRect = rect : Common.CommonAtt.prevX = x : Common.CommonAtt.PrevY = y
    End Sub

    ''' <summary>
    ''' Builds the widened outline path of the circle with the same size, centring and rotation as
    ''' CircleDrawing. Unlike SquarePath, it neither resets the path nor checks the size, so any
    ''' figures already in gr are widened and moved together with the new ellipse.
    ''' </summary>
    Public Function CirclePath(ByRef gr As System.Drawing.Drawing2D.GraphicsPath, ByRef ctrl As Control, ByRef Shape As Shape, ByRef Filled As Boolean) As System.Drawing.Drawing2D.GraphicsPath
        Dim Scale As Double = CalcScale(ctrl)
        Dim rect As Rectangle : rect = Nothing
        Dim x As Integer = Math.Round(Shape.XCoor)
        Dim y As Integer = Math.Round(Shape.YCoor)
        Dim Radius As Integer = Math.Round(Shape.Radius)
        rect.Width = Radius * 2 * Scale
        rect.Height = Radius * 2 * Scale
        If Math.IEEERemainder(rect.Width, 2) > 0.5 Then
            rect.X = rect.X - ((rect.Width / 2) - 0.5)
        Else
            rect.X = rect.X - (rect.Width / 2)
        End If
        If Math.IEEERemainder(rect.Height, 2) > 0.5 Then
            rect.Y = rect.Y - (rect.Height / 2)
        Else
            rect.Y = rect.Y - ((rect.Height / 2) - 0.5)
        End If
        Dim intRectX As Integer = rect.X
        Dim intRectY As Integer = rect.Y
        Dim intRectWidth As Integer = rect.Width
        Dim intRectHeight As Integer = rect.Height

        Dim transForm As New System.Drawing.Drawing2D.Matrix
        transForm.Reset()
        transForm.Translate(x, y)
        transForm.Rotate(Shape.Angle)

        Dim FillBrush As New SolidBrush(Color:=Shape.FillColour)
        Dim LineColour As System.Drawing.Color = Shape.LineColour
        If Filled = True Then gr.FillMode = Drawing2D.FillMode.Winding
        Dim drawlinepen As New Pen(LineColour)
        drawlinepen.Width = 5
        gr.AddEllipse(rect)
        Try
            gr.Widen(drawlinepen)
        Catch ex As Exception

        End Try

        gr.Transform(transForm)
        Return gr
    End Function

    ''' <summary>
    ''' Draws a straight line between the shape's start and end points in its own colour and width,
    ''' and does nothing unless Common.CommonAtt.Drawline is True. XCoor, YCoor, Width and Height
    ''' are overwritten, and they stay zero unless HidePrevious is set.
    ''' </summary>
    Public Sub LineDrawing(ByRef gr As Graphics, ByRef ctrl As PictureBox, ByRef Shape As Shape, ByRef HidePrevious As Boolean)
        If Common.CommonAtt.Drawline = True Then
            Dim drawlinepen As New Pen(Color.Beige)
            drawlinepen.Color = Shape.LineColour
            drawlinepen.Width = Shape.LineWidth
            Dim ShapeRect As Rectangle
            Dim p11 As Point
            Dim p22 As Point
            Shape.XCoor = 0
            Shape.YCoor = 0
            Shape.Width = 0
            Shape.Height = 0
            If HidePrevious = True Then
                ' Both branches subtract the larger value from the smaller, so Width and Height
                ' hold minus the span. XCoor and YCoor become the smaller coordinates, the
                ' top-left of the line's box.
                If Shape.StartPointX > Shape.EndPointX Then
                    Shape.Width = Shape.EndPointX - Shape.StartPointX
                Else
                    Shape.Width = Shape.StartPointX - Shape.EndPointX
                End If


                If Shape.StartPointY > Shape.EndPointY Then
                    Shape.Height = Shape.EndPointY - Shape.StartPointY
                Else
                    Shape.Height = Shape.StartPointY - Shape.EndPointY
                End If

                If Shape.StartPointY < Shape.EndPointY Then
                    Shape.YCoor = Shape.StartPointY
                Else
                    Shape.YCoor = Shape.EndPointY
                End If
                If Shape.StartPointX < Shape.EndPointX Then
                    Shape.XCoor = Shape.StartPointX
                Else
                    Shape.XCoor = Shape.EndPointX
                End If

                ' The erase box is the line's bounding box, padded by LineWidth + 2 on every side.
                ' From (100, 50) to (160, 80) with LineWidth 3, Width is -60 and Height -30,
                ' giving a box at (95, 45) sized 70 by 40.
                ShapeRect.X = Shape.XCoor - Shape.LineWidth - 2
                ShapeRect.Y = Shape.YCoor - Shape.LineWidth - 2
                ShapeRect.Height = -Shape.Height + (2 * Shape.LineWidth) + 4
                ShapeRect.Width = -Shape.Width + (2 * Shape.LineWidth) + 4
                ' The previous line's box is restored from AppBMP before the new box is stored, so
                ' each call erases the line drawn by the call before it.
                gr.DrawImage(Common.CommonAtt.AppBMP, Common.CommonAtt.PreviousLineRect, Common.CommonAtt.PreviousLineRect, GraphicsUnit.Pixel)
                Common.CommonAtt.PreviousLineRect = ShapeRect
            End If
            ' Label95 shows the computed box values as a readout.
            Forms.FormParent.Label95.Text = "Shape.XCoor " & Shape.XCoor & vbCrLf &
                "Shape.YCoor " & Shape.YCoor & vbCrLf &
                "Shape.Height " & Shape.Height & vbCrLf &
                "Shape.Width " & Shape.Width
            p11.X = Shape.StartPointX
            p11.Y = Shape.StartPointY
            p22.X = Shape.EndPointX
            p22.Y = Shape.EndPointY
            gr.DrawLine(drawlinepen, p11, p22)
            drawlinepen.Dispose()
        End If
    End Sub


    ''' <summary>
    ''' Adds the line from start point to end point to the given path and widens it, so the path
    ''' becomes a band LineWidth + 5 pixels wide along the line. The path is not reset first, and a
    ''' failed Widen leaves the bare line. The same path object is returned.
    ''' </summary>
    Public Function LinePath(ByRef gr As System.Drawing.Drawing2D.GraphicsPath, ByRef ctrl As Control, ByRef Shape As Shape, ByRef Filled As Boolean) As System.Drawing.Drawing2D.GraphicsPath
        ' This sets the width of the shared TrackPen field, which keeps that width after return.
        TrackPen.Width = Shape.LineWidth + 5
        Dim p11 As Point : p11.X = Shape.StartPointX : p11.Y = Shape.StartPointY
        Dim p22 As Point : p22.X = Shape.EndPointX : p22.Y = Shape.EndPointY
        gr.AddLine(p11, p22)
        Try
            gr.Widen(TrackPen)
        Catch ex As Exception

        End Try
        Return gr
    End Function


End Class
