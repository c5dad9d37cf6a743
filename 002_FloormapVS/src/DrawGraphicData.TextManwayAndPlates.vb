' Draws text, manway and plate graphics for the floor map onto GDI+ surfaces and builds matching
' GraphicsPath outlines. Text and manway drawing can first repaint the area used by the previous
' draw from a stored background, which is what lets a shape move without leaving trails. Manway
' drawing and path building lay the shape out centred on the origin, then move it with a matrix
' that rotates by Shape.Angle and translates to Shape.XCoor/YCoor. Plate routines walk the rows of
' TankData.Tank alongside GraphicsData.DrawData (or LayoutTank) by the same row and plate indexes.
Imports MilaBex
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports FloormapVS.Forms
Imports FloormapVS.Common
Imports System.Messaging
Partial Public Class DrawGraphicData
    Implements IDisposable

    ''' <summary>
    ''' Draws Shape.Text in Shape.TextColour with its top-left corner at XCoor/YCoor. When
    ''' HidePrevious is set, it first repaints the rectangle remembered from the last call from
    ''' AppBMP, then records the new text's rectangle for the next call. Any exception is swallowed,
    ''' so a failed draw leaves the surface unchanged without reporting an error.
    ''' </summary>
    Public Sub TextDrawing(ByRef gr As Graphics, ByRef ctrl As PictureBox, ByRef Shape As Shape, ByVal HidePrevious As Boolean)
        Dim sb As SolidBrush

        Dim sString As String
        Try
            sb = New SolidBrush(Color.Red)
            sb.Color = Shape.TextColour

            sString = Shape.Text

            Dim n As Integer
            Dim ptf As Point
            Dim r As Rectangle

            If HidePrevious = True Then
                'Erase Previous
                r.X = Shape.XCoor - Shape.LineWidth
                r.Y = Shape.YCoor - Shape.LineWidth
                Dim g As Graphics
                g = ctrl.CreateGraphics

                ' Measuring is done on a short-lived Graphics from the PictureBox, with a
                ' 1000-pixel layout width, so longer text wraps when it is measured.
                Dim sizef As SizeF = g.MeasureString(Shape.Text, Shape.TextFont, 1000, StringFormat.GenericDefault)
                g.Dispose()
                ' The stored box is 20% larger than the measured text plus one line width on each
                ' vertical side, so it covers glyph overhang. Example: text measuring 50×10 with
                ' LineWidth 2 gives Width 60 and Height 16.
                r.Height = (sizef.Height * 1.2) + (2 * Shape.LineWidth)
                r.Width = (sizef.Width * 1.2)

                ' The old area is restored before the new text is drawn, so the erase cannot wipe
                ' out the text drawn by this call.
                gr.DrawImage(AppBMP, PreviousLineRect, PreviousLineRect, GraphicsUnit.Pixel)
                PreviousLineRect = r
            End If


            ' The brush colour was replaced by Shape.TextColour above, so the Red it was created
            ' with never shows.
            gr.DrawString(sString, Shape.TextFont, sb, Shape.XCoor, Shape.YCoor)
            sb.Dispose()
            FormParent.Label99.Text = "X: " & CStr(r.X) & vbCrLf & "Y: " & CStr(r.Y)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Appends the outline of Shape.Text to the supplied path at XCoor/YCoor, then widens it into a
    ''' solid band around the glyphs. The caller's path object is both modified and returned.
    ''' </summary>
    Public Function TextPath(ByRef gr As GraphicsPath, ByRef ctrl As Control, ByRef Shape As Shape, ByRef Filled As Boolean) As System.Drawing.Drawing2D.GraphicsPath

        TextPath = gr
        Dim bb As Boolean = Filled
        Dim sb As SolidBrush
        Dim sString As String
        Dim n As Integer
        Dim ptf As Point
        Try
            Dim pn As New Pen(Color.Beige)
            pn.Color = Shape.LineColour
            pn.Width = Shape.LineWidth
            pn.Width = 20
            sString = Shape.Text
            ptf = New Point
            ptf.X = Shape.XCoor
            ptf.Y = Shape.YCoor


            ' The path font size is 1.35 times TextFont.Size and is cut to a whole number by Int.
            ' Example: size 10 gives 13.
            gr.AddString(sString, Shape.TextFont.FontFamily, Shape.TextFont.Style, Int(Shape.TextFont.Size * 1.35F), ptf, StringFormat.GenericDefault)


            Try
                ' Widening can throw for some path contents. The exception is ignored here, so the
                ' path comes back with the plain glyph outline and no widening.
                gr.Widen(pn)
            Catch ex As Exception

            End Try
            pn.Dispose()
            TextPath = gr
            GC.Collect()
        Catch ex As Exception
            GC.Collect()
        End Try

    End Function

    ''' <summary>
    ''' Sets the Graphics transform so that drawing at the origin lands at the shape's position,
    ''' rotated by shape.Angle. The same Graphics object is returned.
    ''' </summary>
    Public Function PathTransform(ByRef g As System.Drawing.Graphics, ByRef ctrl As Control, ByRef shape As Shape) As System.Drawing.Graphics
        PathTransform = g

        Dim translateX As Integer
        Dim translateY As Integer
        Dim scale As Double
        scale = CalcScale(ctrl)
        translateX = shape.XCoor
        translateY = shape.YCoor
        Dim r As Rectangle
        r.Width = shape.Width * scale
        r.Height = shape.Height * scale
        ' Math.IEEERemainder returns x - 2*round-to-even(x/2), so odd values give +1 or -1.
        ' Example: Width 41 gives +1 and takes the first branch, so X = -(20.5 - 0.5) = -20. Width
        ' 40 gives 0, so X = -20.
        If Math.IEEERemainder(r.Width, 2) > 0.5 Then
            r.X = r.X - (((r.Width / 2)) - 0.5)
        Else
            r.X = r.X - r.Width / 2
        End If

        If Math.IEEERemainder(r.Height, 2) > 0.5 Then
            r.Y = r.Y - r.Height / 2
        Else
            r.Y = r.Y - ((r.Height / 2) - 0.5)
        End If
        Dim Left As Integer = r.X
        Dim Top As Integer = r.Y
        Dim Width As Integer = r.Width
        Dim Height As Integer = r.Height


        ' Translate then Rotate uses the default prepend order, so points are rotated about the
        ' origin first and then moved to XCoor/YCoor. This is why the shapes are built centred on
        ' zero.
        Dim trans As New System.Drawing.Drawing2D.Matrix
        trans.Reset()
        trans.Translate(translateX, translateY)
        trans.Rotate(shape.Angle)
        g.Transform = trans
    End Function

    ''' <summary>
    ''' Under DrawingLock, builds a frame from WithoutAnnularsBMP with a freshly drawn annular layer
    ''' on top, paints it straight onto the PictureBox, and keeps a copy in BMP for later repaints.
    ''' The lock keeps BMP from being swapped during another drawing pass.
    ''' </summary>
    Public Sub DrawControlAnnularMove(ByVal G As Graphics, ctrl As PictureBox)
        SyncLock DrawingLock


            Dim gData As New GraphicsData
            Dim tbmp As New Bitmap(ctrl.Width, ctrl.Height)
            Dim tgr As Graphics = Graphics.FromImage(tbmp)
            Dim tbmp1 As New Bitmap(ctrl.Width, ctrl.Height)
            Dim tgr1 As Graphics = Graphics.FromImage(tbmp1)
            tgr1.Clear(Color.White)
            ' The annular layer is drawn on its own bitmap, cleared to white, and is composited
            ' after the base image.
            AnnularDrawing(ctrl, tgr1, tbmp1, True, True, True, False, ShowMaxTrack, True, True, True)
            tgr.DrawImage(WithoutAnnularsBMP, 0, 0)
            tgr.DrawImage(tbmp1, 0, 0)
            tgr1.Dispose()
            tbmp1.Dispose()
            tbmp1 = Nothing
            tgr.Dispose()
            ' Painting through CreateGraphics draws on the control directly and does not change
            ' ctrl.Image.
            Using sgr As Graphics = ctrl.CreateGraphics
                sgr.DrawImage(tbmp, 0, 0)
            End Using
            ' A clone is kept because tbmp is disposed just below.
            ' The old copy is kept while ctrl still shows it, as it does after a full redraw.
            If BMP IsNot Nothing AndAlso BMP IsNot ctrl.Image Then BMP.Dispose()
            BMP = tbmp.Clone
            ' Raises DefectCheck after BMP has been replaced.
            DefectCheck = True
            tbmp.Dispose()

            GC.Collect()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Returns the bearing of the mouse point around the centre in degrees, measured clockwise from
    ''' straight up. Right is 90, down is 180 and left is 270. Screen Y grows downward, so points
    ''' above the centre have e.Y &lt; CentreY.
    ''' </summary>
    Private Function CalculateAngle(ByVal e As MouseEventArgs, ByVal CentreX As Integer, ByVal CentreY As Integer) As Double
        Dim sHypotenuse As Double
        sHypotenuse = Nothing
        Dim nXSquared As Integer
        Dim nYSquared As Integer
        Dim sAdjacent As Double
        Dim sOpposite As Double
        sAdjacent = e.X - CentreX
        sOpposite = e.Y - CentreY
        Dim sTanS As Double = sAdjacent

        If sAdjacent < 0 Then sAdjacent = sAdjacent * -1
        If sOpposite < 0 Then sOpposite = sOpposite * -1
        nXSquared = CInt(sAdjacent ^ 2)
        nYSquared = CInt(sOpposite ^ 2)
        sHypotenuse = Math.Sqrt(nXSquared + nYSquared)
        Dim nQuadrant As Integer
        ' Each check overwrites the previous one, so a point on a boundary gets the higher
        ' quadrant number. Directly above goes to quadrant 2 and gives 270 + 90 = 360. Directly
        ' right goes to quadrant 4 and gives 90 + 0 = 90.
        If e.X >= CentreX And e.Y <= CentreY Then nQuadrant = 1
        If e.X <= CentreX And e.Y <= CentreY Then nQuadrant = 2
        If e.X <= CentreX And e.Y >= CentreY Then nQuadrant = 3
        If e.X >= CentreX And e.Y >= CentreY Then nQuadrant = 4
        Dim sOutAngle As Double

        Select Case nQuadrant
            Case 1
                ' 57.29577951308232 is degrees per radian (180/π). For a point 10 right and 10 up,
                ' asin(10/14.14) = 45, so the result is 90 - 45 = 45.
                sOutAngle = 57.29577951308232 * Math.Asin((CentreY - e.Y) / sHypotenuse)
                sOutAngle = 90 - sOutAngle
            Case 2
                sOutAngle = 57.29577951308232 * Math.Asin((CentreY - e.Y) / sHypotenuse)
                sOutAngle = 270 + sOutAngle
            Case 3
                ' Quadrant 3 uses atan with the signed X offset. For a point 10 left and 10 down,
                ' atan(-10/-10) = 45, so the result is 180 + 45 = 225.
                sOutAngle = 57.29577951308232 * Math.Atan((CentreY - e.Y) / sTanS)
                sOutAngle = 180 + (90 - sOutAngle)
            Case 4
                ' For a point 10 right and 10 down, acos(10/14.14) = 45, so the result is 90 + 45
                ' = 135.
                sOutAngle = 57.29577951308232 * Math.Acos(sTanS / sHypotenuse)
                sOutAngle = 90 + sOutAngle
        End Select
        ' Clamps the result to the range 0 to 360.
        If sOutAngle > 360 Then sOutAngle = 360
        If sOutAngle < 0 Then sOutAngle = 0
        CalculateAngle = sOutAngle
    End Function

    ''' <summary>
    ''' Uses the same quadrant and angle rules as the MouseEventArgs overload, but takes plain
    ''' coordinates.
    ''' </summary>
    Private Function CalculateAngle(ByVal xPos As Integer, ByVal yPos As Integer, ByVal CentreX As Integer, ByVal CentreY As Integer) As Double
        Dim sHypotenuse As Double
        sHypotenuse = Nothing
        Dim nXSquared As Integer
        Dim nYSquared As Integer
        Dim sAdjacent As Double
        Dim sOpposite As Double
        sAdjacent = xPos - CentreX
        sOpposite = yPos - CentreY
        Dim sTanS As Double = sAdjacent

        If sAdjacent < 0 Then sAdjacent = sAdjacent * -1
        If sOpposite < 0 Then sOpposite = sOpposite * -1
        nXSquared = CInt(sAdjacent ^ 2)
        nYSquared = CInt(sOpposite ^ 2)
        sHypotenuse = Math.Sqrt(nXSquared + nYSquared)
        Dim nQuadrant As Integer
        If xPos >= CentreX And yPos <= CentreY Then nQuadrant = 1
        If xPos <= CentreX And yPos <= CentreY Then nQuadrant = 2
        If xPos <= CentreX And yPos >= CentreY Then nQuadrant = 3
        If xPos >= CentreX And yPos >= CentreY Then nQuadrant = 4
        Dim sOutAngle As Double

        Select Case nQuadrant
            Case 1
                sOutAngle = 57.29577951308232 * Math.Asin((CentreY - yPos) / sHypotenuse)
                sOutAngle = 90 - sOutAngle
            Case 2
                sOutAngle = 57.29577951308232 * Math.Asin((CentreY - yPos) / sHypotenuse)
                sOutAngle = 270 + sOutAngle
            Case 3
                sOutAngle = 57.29577951308232 * Math.Atan((CentreY - yPos) / sTanS)
                sOutAngle = 180 + (90 - sOutAngle)
            Case 4
                sOutAngle = 57.29577951308232 * Math.Acos(sTanS / sHypotenuse)
                sOutAngle = 90 + sOutAngle
        End Select
        If sOutAngle > 360 Then sOutAngle = 360
        If sOutAngle < 0 Then sOutAngle = 0
        CalculateAngle = sOutAngle
    End Function


    ''' <summary>
    ''' Draws a manway as a rectangle of the shape's scaled size with a thin bar across its top
    ''' edge. The figure is built around the origin and placed by a translate-then-rotate matrix.
    ''' When HidePrevious is set, a strip of the back layer is reloaded first. The method finishes
    ''' by resetting gr's transform and remembering the position for the next call.
    ''' </summary>
    Private Sub ManwayDrawing(ByVal gr As Graphics, ByVal ctrl As Control, ByVal shape As Shape, ByVal HidePrevious As Boolean, FillManway As Boolean, newshape As Boolean)

        Dim translateX As Integer
        Dim translateY As Integer


        Dim scale As Double
        scale = CalcScale(ctrl)
        Dim ri As New System.Drawing.RectangleF

        Dim ro As New System.Drawing.RectangleF

        translateX = shape.XCoor
        translateY = shape.YCoor
        ' Width and height are scaled by CalcScale, but XCoor/YCoor are used as they are, as the
        ' translation.
        ri.Width = shape.Width * scale
        ri.Height = shape.Height * scale
        Dim li As Integer = Convert.ToInt32(ri.X)
        Dim ti As Integer = Convert.ToInt32(ri.Y)
        Dim wi As Integer = Convert.ToInt32(ri.Width)
        Dim hi As Integer = Convert.ToInt32(ri.Height)



        Dim trans As New System.Drawing.Drawing2D.Matrix
        trans.Reset()
        ' Centres the rectangle on the origin using the same parity rule as PathTransform. ri is a
        ' RectangleF, so halves are kept. Example: Height 40 gives remainder 0, so Y = -19.5 and
        ' the rectangle spans -19.5 to 20.5.
        If Math.IEEERemainder(ri.Width, 2) > 0.5 Then
            ri.X = ri.X - (((ri.Width / 2)) - 0.5)
        Else
            ri.X = ri.X - ri.Width / 2
        End If

        If Math.IEEERemainder(ri.Height, 2) > 0.5 Then
            ri.Y = ri.Y - ri.Height / 2
        Else
            ri.Y = ri.Y - ((ri.Height / 2) - 0.5)
        End If
        Dim barRect As New System.Drawing.RectangleF
        ' The bar sticks out a quarter of the width past each side and is an eighth of the width
        ' thick. Its lower edge sits on the rectangle's top edge. Example: Width 40 and X -20 give
        ' rTmp 10, bar X -30, Width 60, Height 5.
        Dim rTmp As Single = ri.Width / 4
        barRect.X = Convert.ToInt32(ri.X - rTmp)
        barRect.Y = ri.Y - (rTmp / 2)
        barRect.Width = ri.Width + (rTmp * 2)
        barRect.Height = rTmp / 2

        ' Because of prepend order, the rotation by shape.Angle is applied about the manway centre
        ' before the move to the shape position.
        trans.Translate(translateX, translateY)
        trans.Rotate(shape.Angle)
        If HidePrevious = True Then
            Try
                Dim sHypotenuse As Double
                Dim sAngle As Double
                ' The clear width grows with the shape's diagonal. Example: a 40×40 shape gives a
                ' hypotenuse of 28.28 and cos(angle) 0.707, so the edge distance is 141.4. The
                ' clear width is 141.4 + 28.28 + 50, which rounds to 220, and it is multiplied by
                ' scale below.
                sHypotenuse = Math.Sqrt((shape.Width / 2) ^ 2 + (shape.Height / 2) ^ 2)
                sAngle = Math.Acos(shape.Width / 2 / sHypotenuse)
                Dim sEdgeDistance As Double
                sEdgeDistance = 100 / Math.Cos(sAngle)
                Dim nClearWidth As Integer
                nClearWidth = (sEdgeDistance + sHypotenuse) + 50

                ' The reloaded strip is at least as wide as the bar, so a manway wider than the
                ' computed clear width is still fully erased.
                If barRect.Width > (nClearWidth * scale) Then
                    ShapeReloadBackLayer(gr, barRect, barRect.Width, newshape)
                Else
                    ShapeReloadBackLayer(gr, barRect, (nClearWidth * scale), newshape)
                End If


                PreviousRect = ri
                PreviousRect.X -= 40
            Catch ex As Exception

            End Try
        End If



        If ri.Height And ri.Width >= 1 Then
            Dim GP As New GraphicsPath
            GP.AddRectangle(barRect)
            GP.AddRectangle(ri)
            GP.Transform(trans)

            Dim cLineColour As Color
            cLineColour = Nothing


            cLineColour = shape.LineColour
            Dim MW As Pen = New Pen(cLineColour)
            MW.Width = shape.LineWidth
            ' Outline width is capped at 30 pixels whatever Shape.LineWidth holds.
            If MW.Width > 30 Then MW.Width = 30
            ' A FillColour equal to the default Color gives an outline only. Any other colour is
            ' filled first, so the outline stays visible on top of it.
            If shape.FillColour = Nothing Then
                gr.DrawPath(MW, GP)
            Else
                Dim sb As New SolidBrush(shape.FillColour)
                gr.FillPath(sb, GP)
                gr.DrawPath(MW, GP)
                sb.Dispose()
            End If
            MW.Dispose()
            GP.Dispose()
        End If
        ' Resetting and assigning the identity matrix returns gr to untransformed drawing, so
        ' later calls on the same Graphics are not rotated or moved.
        trans.Reset()

        gr.Transform = trans
        trans.Dispose()
        ' Stores the centred rectangle and the translation for use by the next drawing call.
        PreviousRect = ri
        prevX = translateX
        PrevY = translateY
        GC.Collect()
    End Sub

    ''' <summary>
    ''' Builds a hit-area path for a manway in the caller's path object: a horizontal line along the
    ''' top edge, 20 units past each side, plus the rectangle. Both are widened by 5 and placed with
    ''' the same translate-then-rotate matrix as ManwayDrawing.
    ''' </summary>
    Public Function ManwayPath(ByVal gr As GraphicsPath, ByVal ctrl As Control, ByVal Shape As Shape, ByVal Filled As Boolean) As System.Drawing.Drawing2D.GraphicsPath

        Dim translateX As Integer
        Dim translateY As Integer


        Dim scale As Double
        scale = CalcScale(ctrl)
        ' Clears whatever the caller's path already held, so the result contains only this manway.
        gr.Reset()
        ManwayPath = gr

        Dim r As New Rectangle
        translateX = CInt(Shape.XCoor)
        translateY = CInt(Shape.YCoor)
        r.Width = CInt(Shape.Width * scale)
        r.Height = CInt(Shape.Height * scale)
        If Math.IEEERemainder(r.Width, 2) > 0.5 Then
            r.X = CInt(r.X - (((r.Width / 2)) - 0.5))
        Else
            r.X = CInt(r.X - r.Width / 2)
        End If

        If Math.IEEERemainder(r.Height, 2) > 0.5 Then
            r.Y = CInt(r.Y - r.Height / 2)
        Else
            r.Y = CInt(r.Y - ((r.Height / 2) - 0.5))
        End If
        Dim Left As Integer = r.X
        Dim Top As Integer = r.Y
        Dim Width As Integer = r.Width
        Dim Height As Integer = r.Height

        If r.Width And r.Height >= 1 Then
            Try

                Dim trans As New System.Drawing.Drawing2D.Matrix
                trans.Reset()
                trans.Translate(translateX, translateY)
                trans.Rotate(Shape.Angle)


                Dim cFillColour As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(Shape.FillColour)

                Dim oLineColour As System.Drawing.Color
                Dim cLineColour As System.Drawing.Color
                oLineColour = Nothing
                cLineColour = Nothing

                cLineColour = Shape.LineColour
                Dim FillBrush As SolidBrush


                ' The fill mode changes only how the path is filled later. It does not change the
                ' geometry added below.
                If Filled = True Then
                    gr.FillMode = FillMode.Winding

                End If
                Dim MW As Pen = New Pen(cLineColour)
                MW.Width = 5
                ' Unlike the drawn bar, this top line is a single stroke running 20 units beyond
                ' each side. It is not scaled.
                gr.AddLine(r.X - 20, r.Y, r.X + r.Width + 20, r.Y)
                gr.AddRectangle(r)
                Try
                    ' Widen turns the line and rectangle outlines into 5-wide bands. If it throws,
                    ' the bare outlines are kept.
                    gr.Widen(MW)
                Catch ex As Exception

                End Try
                ' The matrix is applied to the path points themselves, so the returned path is
                ' already in control coordinates.
                gr.Transform(trans)

                ManwayPath = gr

            Catch ex As Exception
            End Try

        End If
    End Function


    ''' <summary>
    ''' Shows a wait cursor while control-sized off-screen bitmaps are built and the plates and then
    ''' the defects are drawn into one of them. This happens only when LoadFlag is set. The original
    ''' cursor is put back at the end.
    ''' </summary>
    Public Sub FilterDrawControl(ByVal ctrl As Control)
        Dim oldCursor As System.Windows.Forms.Cursor = ctrl.Cursor
        ctrl.Cursor = Cursors.WaitCursor
        Dim fd As New FillGraphicData
        Dim g As New GraphicsData
        Dim cClass As New ColourClass
        If LoadFlag Then
            Dim tbmp As New Bitmap(ctrl.Width, ctrl.Height)
            Dim tgr As Graphics = Graphics.FromImage(tbmp)
            Dim tbmp2 As New Bitmap(ctrl.Width, ctrl.Height)
            Dim tbmp1 As New Bitmap(ctrl.Width, ctrl.Height)
            Dim tgr1 As Graphics = Graphics.FromImage(tbmp1)
            Dim tgr2 As Graphics = Graphics.FromImage(tbmp2)
            tgr1.Clear(Color.White)
            tgr2.DrawImage(tbmp, 0, 0)
            ' Plates are drawn before defects, so defect marks end up on top of the plate fills.
            PlateDrawing(tgr2)
            DefectDrawing(tgr2, ctrl)
            tgr2.Dispose()
            tgr1.Dispose()
            tbmp1.Dispose()
            tgr.Dispose()
            tbmp.Dispose()
            tbmp2.Dispose()
            GC.Collect()

        End If
        ctrl.Cursor = oldCursor

    End Sub

    ''' <summary>
    ''' Draws each plate in DrawData as a 1-pixel black outline, optionally with its tank plate
    ''' reference. Vacuum box sides can be overlaid as red edges, and picture reference markers as
    ''' circles. The whole method does nothing until DrawData.Row exists.
    ''' </summary>
    Public Sub PlateDrawingHollow(ByVal gr As Graphics, ByVal DrawVacBoxElements As Boolean, ByVal DrawTankPlateReference As Boolean)
        If GraphicsData.DrawData.Row IsNot Nothing Then

            Dim fd As New GraphicsData
            Dim i As Integer
            Dim j As Integer
            ' DrawRectangles takes an array, so one single-element array is reused for every
            ' plate.
            Dim PlateRect() As System.Drawing.RectangleF = New RectangleF(0) {}
            Try
                Dim k As Integer
                Dim pen As Pen = New Pen(Color.Red, 2)
                Dim pen1 As Pen = New Pen(Color.Black, 1)
                ' The row count comes from TankData.Tank, while plates are read from DrawData. An
                ' exception while reading a row stops the row loop, but a failing plate only skips
                ' that plate.
                For j = 0 To TankData.Tank.Row.Length - 1
                    Try
                        For i = 0 To GraphicsData.DrawData.Row(j).PlateArr.Length - 1
                            Try
                                PlateRect(0) = GraphicsData.DrawData.Row(j).PlateArr(i).PlateRect
                                gr.DrawRectangles(pen1, PlateRect)
                                If DrawTankPlateReference Then DrawTankPlateRefrence(gr, j, i)
                            Catch ex As Exception
                            End Try
                        Next

                    Catch ex As Exception
                        Exit For
                    End Try
                Next

                If DrawVacBoxElements Then
                    For j = 0 To TankData.Tank.Row.Length - 1
                        Try
                            For i = 0 To GraphicsData.DrawData.Row(j).PlateArr.Length - 1
                                Try
                                    If TankData.Tank.Row(j).Plates(i).Vacuum IsNot Nothing Then
                                        For k = 0 To TankData.Tank.Row(j).Plates(i).Vacuum.Length - 1
                                            Try
                                                ' Side selects which edge of the plate gets the red
                                                ' line: 1 top, 2 right, 3 bottom, 4 left. Other
                                                ' values draw nothing.
                                                Select Case TankData.Tank.Row(j).Plates(i).Vacuum(k).Side
                                                    Case 1
                                                        gr.DrawLine(pen, GraphicsData.DrawData.Row(j).PlateArr(i).PlateRect.X, GraphicsData.DrawData.Row(j).PlateArr(i).PlateRect.Y, GraphicsData.DrawData.Row(j).PlateArr(i).PlateRect.X + GraphicsData.DrawData.Row(j).PlateArr(i).PlateRect.Width, GraphicsData.DrawData.Row(j).PlateArr(i).PlateRect.Y)

                                                    Case 2
                                                        gr.DrawLine(pen, GraphicsData.DrawData.Row(j).PlateArr(i).PlateRect.X + GraphicsData.DrawData.Row(j).PlateArr(i).PlateRect.Width, GraphicsData.DrawData.Row(j).PlateArr(i).PlateRect.Y, GraphicsData.DrawData.Row(j).PlateArr(i).PlateRect.X + GraphicsData.DrawData.Row(j).PlateArr(i).PlateRect.Width, GraphicsData.DrawData.Row(j).PlateArr(i).PlateRect.Y + GraphicsData.DrawData.Row(j).PlateArr(i).PlateRect.Height)

                                                    Case 3
                                                        gr.DrawLine(pen, GraphicsData.DrawData.Row(j).PlateArr(i).PlateRect.X, GraphicsData.DrawData.Row(j).PlateArr(i).PlateRect.Y + GraphicsData.DrawData.Row(j).PlateArr(i).PlateRect.Height, GraphicsData.DrawData.Row(j).PlateArr(i).PlateRect.X + GraphicsData.DrawData.Row(j).PlateArr(i).PlateRect.Width, GraphicsData.DrawData.Row(j).PlateArr(i).PlateRect.Y + GraphicsData.DrawData.Row(j).PlateArr(i).PlateRect.Height)

                                                    Case 4
                                                        gr.DrawLine(pen, GraphicsData.DrawData.Row(j).PlateArr(i).PlateRect.X, GraphicsData.DrawData.Row(j).PlateArr(i).PlateRect.Y, GraphicsData.DrawData.Row(j).PlateArr(i).PlateRect.X, GraphicsData.DrawData.Row(j).PlateArr(i).PlateRect.Y + GraphicsData.DrawData.Row(j).PlateArr(i).PlateRect.Height)

                                                End Select
                                            Catch ex As Exception
                                            End Try

                                        Next

                                    End If
                                Catch ex As Exception
                                End Try

                            Next
                        Catch ex As Exception
                        End Try

                    Next

                End If

            Catch ex As Exception
            End Try
            ' Picture markers are 20×20 circles. The X/Y of each stored reference is scaled by
            ' CommonAtt.Scale and measured inward from the plate corner named by TankDatum.
            If Common.CommonAtt.Show_Picture_references Then
                Dim i1 As Integer
                Dim j1 As Integer
                Dim k1 As Integer
                Dim RectTemp As RectangleF

                Dim X As Integer
                Dim Y As Integer
                Dim temp1 As Integer
                Dim temp2 As Integer
                Dim drawRect As Rectangle = New Rectangle
                Dim DWR As Integer
                Dim DHR As Integer
                ' The circle's half-size is subtracted when the corner is placed, so the offset
                ' point becomes the circle's centre.
                DWR = 10
                DHR = 10
                drawRect.Width = (DWR * 2)
                drawRect.Height = (DHR * 2)
                Dim dScale As Double = CommonAtt.Scale
                Dim pen2 As Pen = New Pen(Color.White, 1)
                Try
                    For j1 = 0 To TankData.Real_Pictures.Row.Length - 1
                        Try
                            If TankData.Real_Pictures.Row(j1).Plate IsNot Nothing Then
                                For i1 = 0 To TankData.Real_Pictures.Row(j1).Plate.Length - 1
                                    Try
                                        If TankData.Real_Pictures.Row(j1).Plate(i1).Real_Representation IsNot Nothing Then
                                            For k1 = 0 To TankData.Real_Pictures.Row(j1).Plate(i1).Real_Representation.Length - 1
                                                Try
                                                    RectTemp = GraphicsData.DrawData.Row(j1).PlateArr(i1).PlateRect
                                                    X = TankData.Real_Pictures.Row(j1).Plate(i1).Real_Representation(k1).X * dScale
                                                    Y = TankData.Real_Pictures.Row(j1).Plate(i1).Real_Representation(k1).Y * dScale

                                                    ' Example for "BR": plate at 100,50 with size
                                                    ' 200×100, reference 10,20 and scale 2 give X 20 and
                                                    ' Y 40. drawRect is at 270,100, so the centre is
                                                    ' 280,110, which is 20 left of and 40 above the
                                                    ' corner at 300,150. An unknown datum keeps the
                                                    ' previous position.
                                                    Select Case TankData.Tank.Row(j1).Plates(i1).TankDatum
                                                        Case "BR"
                                                            drawRect.X = RectTemp.X + RectTemp.Width - DHR - X
                                                            drawRect.Y = RectTemp.Y + RectTemp.Height - DWR - Y
                                                        Case "BL"
                                                            drawRect.X = RectTemp.X - DHR + X
                                                            drawRect.Y = RectTemp.Y + RectTemp.Height - DWR - Y
                                                        Case "TL"
                                                            drawRect.X = RectTemp.X - DHR + X
                                                            drawRect.Y = RectTemp.Y - DWR + Y
                                                        Case "TR"
                                                            drawRect.X = RectTemp.X + RectTemp.Width - DHR - X
                                                            drawRect.Y = RectTemp.Y - DWR + Y

                                                    End Select


                                                    Dim Path As GraphicsPath = New GraphicsPath()
                                                    Path.AddEllipse(drawRect)
                                                    Path.CloseFigure()

                                                    ' The fill uses the parent form's Image_Ref_brush
                                                    ' and a white 1-pixel outline.
                                                    gr.FillEllipse(FormParent.Image_Ref_brush, drawRect)
                                                    gr.DrawEllipse(pen2, drawRect)

                                                Catch ex As Exception
                                                End Try

                                            Next
                                        End If
                                    Catch ex As Exception
                                    End Try

                                Next
                            End If

                        Catch ex As Exception
                        End Try
                    Next

                Catch ex As Exception

                End Try
            End If

        End If
    End Sub


    ''' <summary>
    ''' Draws the plates of GraphicsData.LayoutTank as 1-pixel black outlines. The row count is
    ''' taken from TankData.Tank.
    ''' </summary>
    Public Sub PlateDrawingHollowLayout(ByVal gr As Graphics)
        Dim fd As New GraphicsData
        Dim i As Integer
        Dim j As Integer
        Dim PlateRect() As System.Drawing.RectangleF = New RectangleF(0) {}
        Dim pen As Pen = New Pen(Color.Red, 2)
        ' An exception in a row skips the rest of that row and moves on to the next row.
        For j = 0 To TankData.Tank.Row.Length - 1
            Try
                Dim pen3 As Pen = New Pen(Color.Black, 1)
                For i = 0 To GraphicsData.LayoutTank.Row(j).PlateArr.Length - 1
                    PlateRect(0) = GraphicsData.LayoutTank.Row(j).PlateArr(i).PlateRect
                    gr.DrawRectangles(pen3, PlateRect)
                Next
                pen3.Dispose()
            Catch ex As Exception
            End Try
        Next

    End Sub

    ''' <summary>
    ''' Fills each plate rectangle in DrawData. Plates whose Operator equals
    ''' CommonAtt.NotAvailableString use bExist. All others use brush b, which is set to PlateColour
    ''' here.
    ''' </summary>
    Public Sub PlateDrawing(ByVal gr As Graphics)


        If GraphicsData.DrawData.Row IsNot Nothing Then
            Dim fd As New GraphicsData
            b.Color = PlateColour
            ' ba gets PlateColour at alpha 128 (about half opacity). Other code can use it, since
            ' it is not used in this method.
            ba.Color = Color.FromArgb(128, PlateColour)

            Try
                Dim i As Integer
                Dim j As Integer
                For j = 0 To TankData.Tank.Row.Length - 1
                    Try
                        Dim pen1 As Pen = New Pen(Color.Black, 2)
                        For i = 0 To GraphicsData.DrawData.Row(j).PlateArr.Length - 1
                            Try
                                ' A single failing plate is skipped, but an exception while
                                ' reading a row leaves the whole method through the Exit Sub
                                ' below, so later rows stay unfilled.
                                If TankData.Tank.Row(j).Plates(i).Operator = Common.CommonAtt.NotAvailableString Then
                                    gr.FillRectangle(bExist, GraphicsData.DrawData.Row(j).PlateArr(i).PlateRect)
                                Else
                                    gr.FillRectangle(b, GraphicsData.DrawData.Row(j).PlateArr(i).PlateRect)
                                End If
                            Catch ex As Exception
                            End Try
                        Next
                        pen1.Dispose()

                    Catch
                        Exit Sub
                    End Try
                Next
            Catch ex As Exception

            End Try
        End If

    End Sub

End Class
