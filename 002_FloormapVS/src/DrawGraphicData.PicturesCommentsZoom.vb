' Renders the tank floor layout with GDI+ and reacts to the mouse over it. One path finds the
' picture pin under the cursor on the current plate or annular and shows that picture as a
' thumbnail in PictureBox18. Other routines draw annular wedges, comment text and plate numbering,
' and build layered bitmaps for the zoom box, the live zoom view, a printable image and a
' comparison image. They all share plate rectangles from GraphicsData.DrawData, model data from
' TankData and scale, offsets and flags from Common.CommonAtt, so DrawData must hold rectangles
' laid out for the target control before any drawing call.
Partial Public Class DrawGraphicData
    Implements IDisposable

    ''' <summary>
    ''' Hit-tests every picture pin of the current plate, then of the current annular, and shows the
    ''' first pin under the mouse as a thumbnail. On a hit the GoTo skips the line that hides
    ''' PictureBox18, so the thumbnail stays visible. On a miss, or any failure, the box is hidden.
    ''' The returned name is empty in every path shown.
    ''' </summary>
    Function GetPictureRepresentation(ByVal mouse_X As Integer, ByVal mouse_Y As Integer) As String
        Dim fgd As New GraphicsData
        Dim pic_name As String = ""
        Try
            Dim line_loop As Integer
            Dim row_count As Integer = TankData.Real_Pictures.Row.Length
            Dim att = Common.CommonAtt
            Dim new_graphic_path As New Drawing2D.GraphicsPath
            Dim row As Integer
            Dim plate As Integer
            ' plate gets the current row index and row gets the current plate index. They are
            ' passed to Draw_pic_ref_thumbnail in the order (plate, row), which lands on its (row,
            ' plate) parameters.
            row = Common.CommonAtt.CurrPlate - 1
            plate = Common.CommonAtt.CurrRow - 1
            Try
                ' Holds the on-screen rectangle of the current plate. If the indices are out of
                ' range, the outer Catch skips the whole plate search and control moves on to the
                ' annular search.
                Dim updated_rectangle = GraphicsData.DrawData.Row(plate).PlateArr(row)
                line_loop = TankData.Real_Pictures.Row(plate).Plate(row).Real_Representation.Length - 1
                ' Length - 1 is -1 for a plate with no pictures, so the loop is skipped.
                If Not line_loop < 0 Then
                    For sample_loop As Integer = 0 To line_loop
                        ' The per-pin Try means one bad pin entry is skipped and the remaining
                        ' pins are still tested.
                        Try
                            ' The pin is the 20 x 20 circle the tank view draws, offset inward from
                            ' the plate corner named by TankDatum.
                            Dim pin_x As Integer = TankData.Real_Pictures.Row(plate).Plate(row).Real_Representation(sample_loop).X * att.Scale
                            Dim pin_y As Integer = TankData.Real_Pictures.Row(plate).Plate(row).Real_Representation(sample_loop).Y * att.Scale
                            Dim pin_rect As New Rectangle(0, 0, 20, 20)
                            ' Example: Scale 0.5, pin at (200, 80) gives pin_x 100 and pin_y 40.
                            ' With datum "BR", PlateRect.Right 500 and Bottom 300, the rect starts
                            ' at (390, 250). Its centre (400, 260) lies 100 left of and 40 above
                            ' the corner. An unmatched datum leaves the rect at (0, 0).
                            Select Case TankData.Tank.Row(plate).Plates(row).TankDatum
                                Case "BR"
                                    pin_rect.X = updated_rectangle.PlateRect.Right - 10 - pin_x
                                    pin_rect.Y = updated_rectangle.PlateRect.Bottom - 10 - pin_y
                                Case "BL"
                                    pin_rect.X = updated_rectangle.PlateRect.X - 10 + pin_x
                                    pin_rect.Y = updated_rectangle.PlateRect.Bottom - 10 - pin_y
                                Case "TL"
                                    pin_rect.X = updated_rectangle.PlateRect.X - 10 + pin_x
                                    pin_rect.Y = updated_rectangle.PlateRect.Y - 10 + pin_y
                                Case "TR"
                                    pin_rect.X = updated_rectangle.PlateRect.Right - 10 - pin_x
                                    pin_rect.Y = updated_rectangle.PlateRect.Y - 10 + pin_y
                            End Select
                            ' The path is reused for every pin, so it is reset first. Otherwise
                            ' earlier circles would stay in it and also count as hits.
                            new_graphic_path.Reset()
                            new_graphic_path.AddEllipse(pin_rect)
                            ' IsVisible tests the point against the filled ellipse, so any point
                            ' inside the 20 x 20 circle counts as a hit.
                            If new_graphic_path.IsVisible(mouse_X, mouse_Y) = True Then
                                Draw_pic_ref_thumbnail(plate, row, sample_loop, 0, False, new_graphic_path)
                                pic_name = ""
                                GoTo return_statement
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                End If
            Catch ex As Exception
            End Try

            Try
                ' Annular pins come from the ring chosen by annular_ring_number.
                ' Form1.AnnularNumber is 1-based here. A hit shows the thumbnail with IsAnnular
                ' True, so row and plate are ignored.
                line_loop = TankData.Real_Pictures.Ring(Common.CommonAtt.annular_ring_number).Annular(Form1.AnnularNumber - 1).Real_Representation.Length - 1
                If Not line_loop < 0 Then
                    For sample_loop As Integer = 0 To line_loop
                        Try
                            If new_graphic_path.IsVisible(mouse_X, mouse_Y) = True Then
                                Draw_pic_ref_thumbnail(0, 0, sample_loop, Form1.AnnularNumber - 1, True, new_graphic_path)
                                pic_name = ""
                                GoTo return_statement
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                End If
            Catch ex As Exception
            End Try
            ' Reached only when neither search jumped to return_statement, so no pin is under the
            ' mouse and the thumbnail is hidden.
            Forms.FormParent.PictureBox18.Visible = False
        Catch ex As Exception
            Forms.FormParent.PictureBox18.Visible = False
            pic_name = ""

        End Try
return_statement:
        Return pic_name
    End Function
    ''' <summary>
    ''' Loads the pin's picture file from the temp folder under the user profile and shows it in
    ''' PictureBox18 at a fixed height of 120, with its width kept to the picture's aspect ratio.
    ''' The box is positioned at the last mouse point recorded over PictureBox1.
    ''' </summary>
    Sub Draw_pic_ref_thumbnail(ByVal row As Integer, ByVal plate As Integer, ByVal pin_index As Integer, ByVal annular As Integer, ByVal IsAnnular As Boolean, ByVal Marker_graphics_path As Drawing2D.GraphicsPath)

        ' The file name is appended to the temp folder with a backslash, so picture_filename is
        ' expected to be a name relative to that folder.
        Dim str As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), Common.CommonAtt.Temp_DIR)
        If IsAnnular = True Then
            str = str & "\" & TankData.Real_Pictures.Ring(Common.CommonAtt.annular_ring_number).Annular(annular).Real_Representation(pin_index).picture_filename
        Else
            str = str & "\" & TankData.Real_Pictures.Row(row).Plate(plate).Real_Representation(pin_index).picture_filename
        End If

        ' Image.FromFile keeps the file locked while the image lives. Copying it into a new Bitmap
        ' and disposing the loaded image releases the file at once.
        Dim LoadedImage As Image = Image.FromFile(str)
        Dim Th As New Bitmap(LoadedImage)
        LoadedImage.Dispose()
        Dim orifinalpicwidth As Integer = Th.Width
        Dim orifinalpicheight As Integer = Th.Height
        ' Example: a 1600 x 1200 picture gives a ratio of about 1.333, so the box becomes 160 wide
        ' for its 120 height.
        Dim ratio As Double = orifinalpicwidth / orifinalpicheight

        Forms.FormParent.PictureBox18.Height = 120 'newheight
        Forms.FormParent.PictureBox18.Width = (Forms.FormParent.PictureBox18.Height * ratio)

        Forms.FormParent.PictureBox18.Visible = True
        Forms.FormParent.PictureBox18.SizeMode = PictureBoxSizeMode.StretchImage
        ' The previous image is taken out before the new one is assigned and disposed only after,
        ' so the control never shows a disposed bitmap.
        Dim OldImage As Image = Forms.FormParent.PictureBox18.Image
        Forms.FormParent.PictureBox18.Image = Th
        If OldImage IsNot Nothing Then OldImage.Dispose()

        ' Pic1Mouse is relative to PictureBox1, and PictureBox1's own position is added so the
        ' thumbnail lands beside the cursor in form coordinates.
        Forms.FormParent.PictureBox18.Left = Forms.FormParent.PictureBox1.Left + Common.CommonAtt.Pic1Mouse.X
        Forms.FormParent.PictureBox18.Top = Forms.FormParent.PictureBox1.Top + Common.CommonAtt.Pic1Mouse.Y
        Th = Nothing
    End Sub
    ''' <summary>
    ''' Measures the label "A n" (for annloop 3, "A 3") in 16 pt bold Arial. A 100 x 100 scratch
    ''' bitmap supplies the Graphics, and the font, graphics and bitmap are all disposed before
    ''' returning.
    ''' </summary>
    Private Function MeasureString(ByVal annloop As Integer) As SizeF
        Dim tempImage As Image = New Bitmap(100, 100)
        Dim g As Graphics = Graphics.FromImage(tempImage)
        Dim S As String = "A " & annloop
        Dim f As Font
        f = New Font("Arial", 16, FontStyle.Bold)
        MeasureString = g.MeasureString(S, f)
        f.Dispose()
        g.Dispose()
        tempImage.Dispose()
    End Function
    ''' <summary>
    ''' Maps an annular plate's condition value to a fill colour in bands of ten. Ring 1 reads the
    ''' tank's own annular, and rings above 1 read Outer_Annulars. A ring number below 1 leaves j at
    ''' 0, which falls in the first band.
    ''' </summary>
    Private Function Annular_Colour(ByVal Annular As Integer, ByVal ring_number As Integer) As Color
        Dim j As Integer
        Try

            If ring_number = 1 Then
                j = TankData.Tank.Annular.Condition(Annular)
            ElseIf ring_number > 1 Then
                j = TankData.Outer_Annulars.Annular(ring_number).Condition(Annular)
            End If
            Dim cl As New ColourClass
            Dim ACol As Color = New Color

            ' Example: a condition of 35 fails "< 20" and "< 30" and matches "< 40", giving
            ' Less40. Values below 20, negatives included, use the plain plate colour, and 90 or
            ' more uses Less100.
            Select Case j

                Case Is < 20
                    ACol = Common.CommonAtt.PlateColour
                Case Is < 30
                    ACol = ColourClass.Colour.Less30
                Case Is < 40
                    ACol = ColourClass.Colour.Less40
                Case Is < 50
                    ACol = ColourClass.Colour.Less50
                Case Is < 60
                    ACol = ColourClass.Colour.Less60
                Case Is < 70
                    ACol = ColourClass.Colour.Less70
                Case Is < 80
                    ACol = ColourClass.Colour.Less80
                Case Is < 90
                    ACol = ColourClass.Colour.Less90
                Case Is >= 90
                    ACol = ColourClass.Colour.Less100
            End Select
            Return ACol
        Catch ex As Exception
            ' Any lookup failure, such as a bad index, falls back to the plain plate colour, so
            ' the caller always gets a colour.
            Return Common.CommonAtt.PlateColour
        End Try
    End Function
    ''' <summary>
    ''' Draws the annular ring as one wedge per plate around an aquamarine disc. It then adds a blue
    ''' arrow at the start angle and a dashed line from the top of the ring to the top edge of the
    ''' bitmap. Positions are converted from the shared tank centre into the control's own
    ''' coordinates.
    ''' </summary>
    Private Sub AnnularVACandAPPDrawing(ByVal ctrl As Control, ByVal grAPP As Graphics, ByVal App As Bitmap)
        Dim FGD As New GraphicsData
        Dim RC As New RegionCoordinates
        Dim LocalX As Double
        Dim LocalY As Double
        Dim InnerDia As Double
        Dim OuterDia As Double
        Dim RectF As Rectangle
        Dim TankDia As Integer
        ' Fewer than three plates cannot form the ring, and without a plate above nothing is
        ' drawn. Both cases return before the bitmap is cleared.
        If TankData.Tank.Annular.NoOfPlates < 3 Then Exit Sub
        If TankData.Tank.Annular.IsPlateAbove = False Then
            Exit Sub
        End If
        grAPP.Clear(Color.White)

        ' Annular offsets are in model units, so they are scaled. Subtracting the control's Left
        ' and Top turns the shared centre into a point inside this bitmap.
        LocalX = Common.CommonAtt.XAnnularOffset * Common.CommonAtt.Scale + RegionCoordinates.Coor.CentreX - ctrl.Left
        LocalY = Common.CommonAtt.YAnnularOffset * Common.CommonAtt.Scale + RegionCoordinates.Coor.CentreY - ctrl.Top


        Common.CommonAtt.InnerDiameter = TankData.Tank.Annular.InnerDiameter

        ' With no inner diameter the drawn tank diameter is used and also written back to
        ' CommonAtt.InnerDiameter. Otherwise the stored diameter is scaled.
        If Common.CommonAtt.InnerDiameter = 0 Or Common.CommonAtt.InnerDiameter = 0 Then
            TankDia = GraphicsData.DrawData.TankDiameter
            Common.CommonAtt.InnerDiameter = TankDia
            InnerDia = TankDia
        Else
            InnerDia = TankData.Tank.Annular.InnerDiameter * Common.CommonAtt.Scale
        End If

        ' OuterDia is the radius of the drawn circle, half of InnerDia, and is used as the outer
        ' edge of every wedge.
        OuterDia = InnerDia / 2

        RectF = New Rectangle
        'The rectangle structure is defined as top left x,y and width,height
        RectF.X = -OuterDia + LocalX
        RectF.Y = -OuterDia + LocalY
        RectF.Width = InnerDia
        RectF.Height = InnerDia

        If TankData.Tank.Annular.IsPlateAbove = True Then
            ' StartAngle rotates the first wedge. Angles here are in degrees measured clockwise
            ' from twelve o'clock.
            Dim StartAngle As Integer = TankData.Tank.Annular.AngleOffset

            grAPP.FillEllipse(Brushes.Aquamarine, RectF)
            Dim FullAppFlow As Integer = TankData.Tank.Annular.Width * Common.CommonAtt.Scale
            Dim LoopAnnNoOfPlates As Integer
            LoopAnnNoOfPlates = TankData.Tank.Annular.NoOfPlates

            ' Each plate spans an equal share of the circle, for example 360 / 8 = 45 degrees.
            Dim Ang As Double = 360 / LoopAnnNoOfPlates
            Dim Angnext As Double = 0 + StartAngle
            Dim annloop As Integer
            Dim AppurtnanceDraw As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath
            grAPP.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
            For annloop = 0 To LoopAnnNoOfPlates - 1
                Dim tx As Integer
                Dim ty As Integer

                Dim btx As Integer
                Dim bty As Integer

                Dim nextangle As Double
                Dim nextangleRad As Double

                Dim txNext As Integer
                Dim tyNext As Integer
                Dim VACtx As Integer
                Dim VACty As Integer

                ' x = centre + r·sin and y = centre - r·cos put angle 0 at the top and turn
                ' clockwise on screen. Example: radius 100 at 90 degrees gives (centre + 100,
                ' centre).
                Dim AngleRad As Double = Angnext * (Math.PI / 180.0)
                tx = LocalX + OuterDia * Math.Sin(AngleRad) 'Top angle
                ty = LocalY - OuterDia * Math.Cos(AngleRad) 'Top

                ' The inner corners sit FullAppFlow inside the rim, where FullAppFlow is the
                ' scaled annular width.
                btx = LocalX + (OuterDia - FullAppFlow) * Math.Sin(AngleRad) 'Top angle
                bty = LocalY - (OuterDia - FullAppFlow) * Math.Cos(AngleRad) 'Top

                nextangle = Angnext + Ang
                nextangleRad = nextangle * (Math.PI / 180.0)
                txNext = LocalX + (OuterDia - FullAppFlow) * Math.Sin(nextangleRad)
                tyNext = LocalY - (OuterDia - FullAppFlow) * Math.Cos(nextangleRad)

                VACtx = LocalX + OuterDia * Math.Sin(nextangleRad)
                VACty = LocalY - OuterDia * Math.Cos(nextangleRad)
                AppurtnanceDraw.StartFigure()
                AppurtnanceDraw.AddLine(btx, bty, tx, ty)
                ' GDI+ arcs measure from the positive x axis. Subtracting 90 turns the top-based
                ' angle into that convention, and the sweep is the wedge's Ang degrees.
                AppurtnanceDraw.AddArc(RectF, CType(AngleRad * (180 / Math.PI) - 90, Single), CType(Ang, Single))
                AppurtnanceDraw.AddLine(VACtx, VACty, txNext, tyNext)
                ' The inner edge is a straight chord from the start inner corner to the end inner
                ' corner, not an arc.
                AppurtnanceDraw.AddLine(btx, bty, txNext, tyNext)
                AppurtnanceDraw.CloseFigure()

                ' Each wedge is filled with ba and then outlined in black, so neighbouring wedges
                ' show a shared black edge.
                grAPP.FillPath(ba, AppurtnanceDraw) 'fill
                grAPP.DrawPath(Pens.Black, AppurtnanceDraw) 'draw

                Angnext = Angnext + Ang
            Next
            Try
                ' The arrow runs from one pixel inside the rim to 20 pixels outside it. The anchor
                ' cap sits at the outer end, pointing outward at the start angle.
                Dim AngleRad As Double = (0 + StartAngle) * (Math.PI / 180.0)
                Dim tx As Integer = LocalX + (OuterDia - 1) * Math.Sin(AngleRad) 'Top angle
                Dim ty As Integer = LocalY - (OuterDia - 1) * Math.Cos(AngleRad) 'Top
                Dim btx As Integer = LocalX + (OuterDia + 20) * Math.Sin(AngleRad) 'bottom angle
                Dim bty As Integer = LocalY - (OuterDia + 20) * Math.Cos(AngleRad) 'bottom
                Dim AngleLine As New Pen(Color.Blue, 4)
                AngleLine.EndCap = Drawing2D.LineCap.ArrowAnchor
                grAPP.DrawLine(AngleLine, tx, ty, btx, bty) 'Draw Line
            Catch

            End Try


            Dim P1 As New Point
            Dim P2 As New Point

            ' Runs vertically from the top of the ring at the centre X up to y = 0 of the bitmap.
            P1.X = LocalX
            P1.Y = (LocalY - OuterDia)
            P2.X = (LocalX)
            P2.Y = (0)

            Dim DP As New Pen(Color.Blue, -1)
            DP.DashStyle = Drawing2D.DashStyle.Dash
            grAPP.DrawLine(DP, P1, P2)

            DP.Dispose()

            Exit Sub
        Else
            grAPP.Clear(Color.White)
            grAPP.FillEllipse(Brushes.Aquamarine, RectF)
            grAPP.DrawEllipse(Pens.Black, RectF)
        End If

    End Sub

    ''' <summary>
    ''' Draws every tank comment onto a cleared transparent bitmap so it can be laid over the
    ''' layout. Position follows the tank centre, the scale and the current scroll offsets.
    ''' </summary>
    Private Sub CommentDrawing(ByVal CBMP As Bitmap, ByVal ctrl As Control)
        Dim CGR As Graphics
        CGR = Graphics.FromImage(CBMP)
        ' Clearing to Transparent rather than white lets this bitmap overlay other layers.
        CGR.Clear(Color.Transparent)

        Dim CText As String
        Dim CRect As RectangleF
        Dim RC As New RegionCoordinates
        Dim OffsetX As Double = RegionCoordinates.Coor.CentreX - ctrl.Left
        Dim OffsetY As Double = RegionCoordinates.Coor.CentreY - ctrl.Top
        CGR.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
        CGR.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
        Dim tempFont As Font
        For CLoop As Integer = 0 To TankData.Tank.Comments.Length - 1
            CText = ""
            CRect = New RectangleF


            tempFont = New Font("Arial", 8, FontStyle.Regular)

            ' Example: centre X 400, ctrl.Left 10, XinMM 1000, Scale 0.1, ScrollOffsetX -50 give X
            ' = 390 + 100 - 50 = 440. Width and height are used unscaled in pixels.
            CRect.X = OffsetX + TankData.Tank.Comments(CLoop).XinMM * Common.CommonAtt.Scale + Common.CommonAtt.ScrollOffsetX
            CRect.Y = OffsetY + TankData.Tank.Comments(CLoop).YinMM * Common.CommonAtt.Scale + Common.CommonAtt.ScrollOffsetY
            CRect.Width = TankData.Tank.Comments(CLoop).Width
            CRect.Height = TankData.Tank.Comments(CLoop).Height
            ' A comment without its own font falls back to the shared CommonFont.
            If TankData.Tank.Comments(CLoop).Font Is Nothing Then
                CGR.DrawString(TankData.Tank.Comments(CLoop).Text, Common.CommonAtt.CommonFont, Brushes.Black, CRect)
            Else
                CGR.DrawString(TankData.Tank.Comments(CLoop).Text, TankData.Tank.Comments(CLoop).Font, Brushes.Black, CRect)
            End If
            tempFont.Dispose()
        Next
        CGR.Dispose()
    End Sub

    ''' <summary>
    ''' Like CommentDrawing, but the centre and scale come from a new Appruances instance, the
    ''' bitmap is cleared to white, and no scroll offset is added.
    ''' </summary>
    Private Sub CommentDrawing2(ByVal CBMP As Bitmap, ByVal ctrl As Control)
        Dim App2 As New Appruances
        Dim CGR As Graphics
        CGR = Graphics.FromImage(CBMP)
        CGR.Clear(Color.White)
        Dim CText As String
        Dim CRect As RectangleF
        Dim RC As New RegionCoordinates
        ' The origin is the Appruances centre shifted into the control's coordinates.
        Dim OffsetX As Double = App2.CentreX - ctrl.Left
        Dim OffsetY As Double = App2.CentreY - ctrl.Top
        CGR.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
        For CLoop As Integer = 0 To TankData.Tank.Comments.Length - 1
            CText = ""
            CRect = New RectangleF
            Dim att = Common.CommonAtt

            CRect.X = OffsetX + TankData.Tank.Comments(CLoop).XinMM * App2.Scale
            CRect.Y = OffsetY + TankData.Tank.Comments(CLoop).YinMM * App2.Scale
            CRect.Width = TankData.Tank.Comments(CLoop).Width
            CRect.Height = TankData.Tank.Comments(CLoop).Height
            If TankData.Tank.Comments(CLoop).Font Is Nothing Then
                CGR.DrawString(TankData.Tank.Comments(CLoop).Text, Common.CommonAtt.CommonFont, Brushes.Black, CRect)
            Else
                CGR.DrawString(TankData.Tank.Comments(CLoop).Text, TankData.Tank.Comments(CLoop).Font, Brushes.Black, CRect)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Comment layout for printing: the control's midpoint is the origin and CommonAtt.Scale
    ''' applies, with no scroll offset. The bitmap is cleared to white.
    ''' </summary>
    Private Sub CommentDrawingPrint(ByVal CBMP As Bitmap, ByVal ctrl As Control)
        Dim App2 As New Appruances
        Dim CGR As Graphics
        CGR = Graphics.FromImage(CBMP)
        CGR.Clear(Color.White)

        Dim CText As String
        Dim CRect As RectangleF
        Dim RC As New RegionCoordinates
        Dim OffsetX As Double
        Dim OffsetY As Double
        ' Half of the control's size puts model point (0, 0) at the middle of the printed image.
        OffsetX = ctrl.Width / 2
        OffsetY = ctrl.Height / 2
        CGR.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
        For CLoop As Integer = 0 To TankData.Tank.Comments.Length - 1
            CText = ""
            CRect = New RectangleF
            Dim att = Common.CommonAtt

            CRect.X = OffsetX + TankData.Tank.Comments(CLoop).XinMM * Common.CommonAtt.Scale
            CRect.Y = OffsetY + TankData.Tank.Comments(CLoop).YinMM * Common.CommonAtt.Scale
            CRect.Width = TankData.Tank.Comments(CLoop).Width
            CRect.Height = TankData.Tank.Comments(CLoop).Height
            If TankData.Tank.Comments(CLoop).Font Is Nothing Then
                CGR.DrawString(TankData.Tank.Comments(CLoop).Text, Common.CommonAtt.CommonFont, Brushes.Black, CRect)
            Else
                CGR.DrawString(TankData.Tank.Comments(CLoop).Text, TankData.Tank.Comments(CLoop).Font, Brushes.Black, CRect)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes a label centred in every plate rectangle. The label is custom text, "row/plate", a
    ''' running count or a serpentine count, depending on the tank flags. Any exception ends the
    ''' whole pass, so later plates go unlabelled.
    ''' </summary>
    Private Sub DrawCoordinateText(ByVal gr As Graphics)
        Dim FGD As New GraphicsData
        Try

            Dim SF As New StringFormat
            '1.Center
            SF.Alignment = StringAlignment.Center
            SF.LineAlignment = StringAlignment.Center
            Dim Text As String
            Dim r As Int32
            Dim RectF As New RectangleF
            Dim TextCount As Integer = 0
            Dim q As Int32

            Dim text_array_location As Integer = 0
            Dim TextCount_2 As Object = 0
            For p = 0 To TankData.Tank.Row.Length - 1
                For r = 0 To GraphicsData.DrawData.Row(p).PlateArr.Length - 1
                    RectF.X = GraphicsData.DrawData.Row(p).PlateArr(r).PlateRect.X
                    RectF.Y = GraphicsData.DrawData.Row(p).PlateArr(r).PlateRect.Y
                    RectF.Width = GraphicsData.DrawData.Row(p).PlateArr(r).PlateRect.Width
                    RectF.Height = GraphicsData.DrawData.Row(p).PlateArr(r).PlateRect.Height
                    ' TextCount runs across all rows in order and is counted before the
                    ' zero-length check, so skipped plates still use up a number.
                    TextCount += 1
                    q = TankData.Tank.Row(p).Plates.Length

                    ' Even rows count forward, and odd rows count backward from the last number of
                    ' the row before. Example with three plates per row: row 0 gets 1, 2, 3 and
                    ' TextCount_2 becomes 3. Row 1 gets 3+3-0=6, 5, 4. Row 2 gets 7, 8, 9.
                    If Math.IEEERemainder(p, 2) = 0 Then
                        text_array_location = TextCount
                        TextCount_2 = TextCount
                    Else
                        text_array_location = TextCount_2 + (q - r)
                    End If


                    ' Plates with zero length get no label, but their count has already advanced.
                    If TankData.Tank.Row(p).Plates(r).PlateLength = 0 Then
                        GoTo Endh
                    End If

                    Text = ""

                    ' Custom numbering wins when the tank asks for it or while customising on the
                    ' Edit Data tab. Next comes 1-based "row/plate" (for example "2/3"), then the
                    ' running count when raster text is off, else the serpentine count.
                    If TankData.Tank.RowPlateCUSTOMText = True Or (Forms.FormParent.TabControl1.SelectedTab.Text = "Edit Data" And Forms.FormParent.TankLayoutButton = True And Common.CommonAtt.CustomisePlateText = True) Then
                        Text = TankData.Tank.Row(p).Plates(r).CustomNumbering
                    ElseIf TankData.Tank.RowPlateNumbering = True Then
                        Text = p + 1 & "/" & r + 1
                    ElseIf TankData.Tank.RowPlateRasterText = False Then
                        Text = TextCount
                    Else
                        Text = text_array_location
                    End If


                    ' The text is drawn with CTBS at the plate rectangle and then again shifted
                    ' one pixel up and left with CTB and CTBS, so the offset copies sit over the
                    ' first.
                    gr.DrawString(Text, TF, CTBS, RectF, SF)
                    RectF.X = GraphicsData.DrawData.Row(p).PlateArr(r).PlateRect.X - 1
                    RectF.Y = GraphicsData.DrawData.Row(p).PlateArr(r).PlateRect.Y - 1
                    gr.DrawString(Text, TF, CTB, RectF, SF)
                    gr.DrawString(Text, TF, CTBS, RectF, SF)
                    RectF.X = GraphicsData.DrawData.Row(p).PlateArr(r).PlateRect.X - 1
                    RectF.Y = GraphicsData.DrawData.Row(p).PlateArr(r).PlateRect.Y - 1
                    gr.DrawString(Text, TF, CTB, RectF, SF)
Endh:
                    Text = ""

                Next
            Next

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Builds the zoom box image. It saves the current DrawData, lays out plates for the zoom box
    ''' control, paints them into BMP_ZoomBox and shows a clone in ctrl. It ends by running
    ''' FillControl for PictureBox1, so the layout calls run in that order. Any exception is
    ''' swallowed.
    ''' </summary>
    Public Sub ZoomBoxDrawControl(ctrl As PictureBox, PictureBox1 As PictureBox)
        Try

        Dim FD As New FillGraphicData
        'SAVE DRAW DATA
        GraphicsData.DrawDataTemp = GraphicsData.DrawData
        ' FillControlZoomBox replaces GraphicsData.DrawData. DrawDataTemp is read before that call
        ' and DrawDataZoom after it, so the order of these three lines matters.
        FD.FillControlZoomBox(ctrl)
        GraphicsData.DrawDataZoom = GraphicsData.DrawData
        ' BMP_ZoomBox is allocated again only when the control's size changes. Otherwise the same
        ' bitmap is cleared and reused.
        If ZoomBox_windowSize_Width <> ctrl.Width Or ZoomBox_windowSize_Height <> ctrl.Height Then
            BMP_ZoomBox = New Bitmap(ctrl.Width, ctrl.Height)
            ZoomBox_windowSize_Width = ctrl.Width
            ZoomBox_windowSize_Height = ctrl.Height
        End If


        Dim CBMPGraphic As Graphics
        CBMPGraphic = Graphics.FromImage(BMP_ZoomBox)
        CBMPGraphic.Clear(Color.White)

        ' Hollow False fills each plate and overlays the not-available brush, in addition to
        ' drawing borders.
        ZoomBoxPlateDrawing(CBMPGraphic, False)
        CBMPGraphic.Dispose()

        ' The control shows a clone, so BMP_ZoomBox can be redrawn on the next call. The clone
        ' this control showed before is released, not THUMBBMP, which another window may show.
        Dim OldThumb As Image = ctrl.Image
        Common.CommonAtt.THUMBBMP = CType(BMP_ZoomBox.Clone, Bitmap)

        ctrl.Image = Common.CommonAtt.THUMBBMP
        If OldThumb IsNot Nothing Then OldThumb.Dispose()

        ' Called after the zoom box is drawn, so the zoom layout in DrawData is used by
        ' ZoomBoxPlateDrawing before this call.
        FD.FillControl(PictureBox1, False, False, False)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Paints the layout straight onto the control's surface through CreateGraphics, and only once
    ''' loading has finished. The result is not kept by the control, so a later repaint of the
    ''' control can overwrite it.
    ''' </summary>
    Public Sub ZoomDrawControl(g As Graphics, ctrl As Control, CheckBox1 As Boolean)
        ctrl.Cursor = Cursors.WaitCursor
        Dim FD As New FillGraphicData
        Dim FGD As New GraphicsData
        Dim CF As New ColourClass

        Dim g2 As Graphics = ctrl.CreateGraphics
        'When Select form load is completed then draw image
        If Common.CommonAtt.LoadFlag = True Then
            ' Layers are built off-screen and copied to the control in one DrawImage so the user
            ' does not see partial drawing.
            Dim bmp_shot As New Bitmap(ctrl.Width, ctrl.Height)
            Dim g1 As Graphics = Graphics.FromImage(bmp_shot)
            Dim BMPIAndO As New Bitmap(ctrl.Width, ctrl.Height)
            Dim BMPAnnular As New Bitmap(ctrl.Width, ctrl.Height)
            Dim grAnnular As Graphics = Graphics.FromImage(BMPAnnular)
            Dim grBMPIAndO As Graphics = Graphics.FromImage(BMPIAndO)

            g1.Clear(Color.White)
            grAnnular.Clear(Color.White)

            ' A new Bitmap starts transparent. Copying the white-cleared bmp_shot first gives the
            ' composite a white background.
            grBMPIAndO.DrawImage(bmp_shot, 0, 0)
            PlateDrawing(grBMPIAndO)
            PlateDrawingHollow(grBMPIAndO, True, Common.CommonAtt.DrawTankPlateReference)

            AnnularDrawing(ctrl, grAnnular, BMPAnnular, True, True, True, False, Common.CommonAtt.ShowMaxTrack, True, True, True)

            ' The annular layer is always drawn but only composited when the tank has annular
            ' plates and appurtenances are switched on.
            If TankData.Tank.Annular.NoOfPlates > 0 AndAlso Common.CommonAtt.AppruancesCheck Then
                grBMPIAndO.DrawImage(BMPAnnular, 0, 0)
            End If

            If Common.CommonAtt.TextCheck Then
                DrawCoordinateText(grBMPIAndO)
            End If

            ' Text was drawn last onto BMPIAndO, so labels sit above plates and the annular layer.
            ' All bitmaps are disposed once copied.
            g2.DrawImage(BMPIAndO, 0, 0)
            grBMPIAndO.Dispose()
            grAnnular.Dispose()
            g1.Dispose()
            BMPAnnular.Dispose()
            bmp_shot.Dispose()
            BMPIAndO.Dispose()
            ctrl.Update()
        End If
        g2.Dispose()
    End Sub

    ''' <summary>
    ''' Draws every plate rectangle from DrawData. When Hollow is False each plate is filled with
    ''' the plate colour, and plates whose operator is the not-available string get bExist laid over
    ''' them. Borders are drawn in both cases.
    ''' </summary>
    Private Sub ZoomBoxPlateDrawing(gr As Graphics, Hollow As Boolean)
        If GraphicsData.DrawData.Row Is Nothing Then

            Exit Sub
        End If
        Dim FGD As New GraphicsData
        Try

            Dim r As Int32
            Dim rp(0) As RectangleF
            For p = 0 To TankData.Tank.Row.Length - 1
                Try

                    Dim Border As New Pen(Color.Black, -1)
                    Dim PC As New SolidBrush(Common.CommonAtt.PlateColour)

                    ' A failure on one plate is caught here and the remaining plates in the row
                    ' are still drawn.
                    For r = 0 To GraphicsData.DrawData.Row(p).PlateArr.Length - 1
                        Try
                            If Not Hollow Then
                                gr.FillRectangle(PC, GraphicsData.DrawData.Row(p).PlateArr(r).PlateRect)
                                If TankData.Tank.Row(p).Plates(r).[Operator] = Common.CommonAtt.NotAvailableString Then
                                    gr.FillRectangle(bExist, GraphicsData.DrawData.Row(p).PlateArr(r).PlateRect)
                                End If
                            End If
                            ' DrawRectangles takes an array, so the single rectangle is placed in
                            ' the one-element rp.
                            rp(0) = GraphicsData.DrawData.Row(p).PlateArr(r).PlateRect
                            gr.DrawRectangles(Border, rp)
                        Catch ex As Exception

                        End Try
                    Next
                    Border.Dispose()
                    PC.Dispose()
                Catch ex As Exception
                    ' A failure outside the plate loop, such as a missing DrawData row, jumps past
                    ' all remaining rows.
                    GoTo Endh
                End Try

            Next

Endh:

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Renders a printable bitmap of the layout, with scroll offsets zeroed while drawing. Layers
    ''' from bottom to top: plates, max track, plate references, plate outlines, the annular ring
    ''' when there are at least three plates, numbering, the north marker and the tank datum. The
    ''' caller owns the returned bitmap.
    ''' </summary>
    Function PrintMaxTrack(Ctrl As Control) As Bitmap
        'Create new bitmap of same width and height as desired clip
        Dim bmp_shot As New Bitmap(Ctrl.Width, Ctrl.Height)
        'Draw the desired clip of the screen on this bitmap
        Dim bmp_screen As New Bitmap(Ctrl.Width, Ctrl.Height)
        Dim clipped_image As Bitmap = bmp_screen
        'SAVE THE X AND Y OFFSET
        Dim X As Integer = Common.CommonAtt.ScrollOffsetX
        Dim Y As Integer = Common.CommonAtt.ScrollOffsetY
        Try
            ' Offsets are zeroed so the printed layout is unscrolled. The saved values are put
            ' back when the function ends.
            Common.CommonAtt.ScrollOffsetX = 0
            Common.CommonAtt.ScrollOffsetY = 0

            Ctrl.Cursor = Cursors.WaitCursor
            Dim FD As New FillGraphicData
            Dim FGD As New GraphicsData
            Dim CF As New ColourClass

            Dim g2 As Graphics = Ctrl.CreateGraphics
            g2.Dispose()
            'When Select form load is completed then draw image
            If Common.CommonAtt.LoadFlag = False Then

                ' Before loading finishes, the blank bmp_screen is returned. Since clipped_image
                ' still refers to it, the Finally block does not dispose it.
                Return bmp_screen
            End If

            Dim gr As Graphics = Graphics.FromImage(bmp_shot)

            Dim BMPAnnularInner As New Bitmap(Ctrl.Width, Ctrl.Height)

            Dim grAnnularInner As Graphics = Graphics.FromImage(BMPAnnularInner)
            Dim grScreen As Graphics = Graphics.FromImage(bmp_screen)

            gr.Clear(Color.White)
            grAnnularInner.Clear(Color.White)
            ' bmp_shot was just cleared to white, so this gives bmp_screen a white background
            ' under the later layers.
            grScreen.DrawImage(bmp_shot, 0, 0)
            PlateDrawing(grScreen)
            MaxTrackDrawing(grScreen, Ctrl, False)

            Try
                Dim ic As Integer
                Dim jc As Integer
                Dim RowSize As Integer
                Dim PlateSize As Integer
                RowSize = TankData.Tank.Row.Length - 1
                ic = 0
                PlateSize = 0
                For jc = 0 To RowSize
                    For PlateSize = 0 To TankData.Tank.Row(jc).Plates.Length - 1

                        ' Plate references are drawn one plate at a time. A failure stops the
                        ' remaining references but not the later layers.
                        If Common.CommonAtt.DrawTankPlateReference Then
                            DrawTankPlateRefrence(grScreen, jc, PlateSize)
                        End If
                    Next
                Next
            Catch ex As Exception

            End Try

            PlateDrawingHollow(grScreen, False, Common.CommonAtt.DrawTankPlateReference)
            Dim att = Common.CommonAtt

            ' ShowPatches is set from the print setting and is still set after this function
            ' returns.
            Common.CommonAtt.ShowPatches = Common.CommonAtt.PrintPatchesOnTank


            AnnularDrawing(Ctrl, grAnnularInner, BMPAnnularInner, True, True, False, False, True, True, True, False)

            att = Common.CommonAtt
            ' The annular layer is composited only with three or more annular plates, the same
            ' minimum AnnularVACandAPPDrawing needs.
            If TankData.Tank.Annular.NoOfPlates >= 3 Then
                grScreen.DrawImage(BMPAnnularInner, 0, 0)
            End If

            If Common.CommonAtt.PrintNumberingSystem = True Then
                DrawCoordinateText(grScreen)
            End If


            ' North and datum are drawn last so they are not covered by other layers.
            DrawNorth(grScreen, Ctrl)
            DrawTankDatum(grScreen, bmp_screen)

            clipped_image = CType(bmp_screen.Clone(), Bitmap)
            gr.Dispose()
            grAnnularInner.Dispose()
            grScreen.Dispose()
            BMPAnnularInner.Dispose()

        Catch ex As Exception

        Finally
            Common.CommonAtt.ScrollOffsetX = X
            Common.CommonAtt.ScrollOffsetY = Y
            bmp_shot.Dispose()
            ' After a successful clone, bmp_screen is no longer needed and is disposed. If drawing
            ' failed before the clone, clipped_image is still bmp_screen, and that partly drawn
            ' bitmap is returned instead.
            If clipped_image IsNot bmp_screen Then bmp_screen.Dispose()
        End Try

        Return clipped_image
    End Function

    ''' <summary>
    ''' Builds a comparison bitmap: plates, max track drawn with its third argument True, plate
    ''' references and outlines. There is no scroll reset, annular layer, numbering or north marker.
    ''' Exceptions outside the plate-reference loop are not caught here, and the caller owns the
    ''' returned clone.
    ''' </summary>
    Function CompareMaxTrack(Ctrl As Control) As Bitmap
        'Create new bitmap of same width and height as desired clip
        Ctrl.Cursor = Cursors.WaitCursor
        Dim bmp_shot As New Bitmap(Ctrl.Width, Ctrl.Height)
        Dim g1 As Graphics = Graphics.FromImage(bmp_shot)
        Dim clipped_image As Bitmap = bmp_shot
        Dim FD As New FillGraphicData
        Dim FGD As New GraphicsData
        Dim CF As New ColourClass

        Dim g2 As Graphics = Ctrl.CreateGraphics
        g2.Dispose()
        'When Select form load is completed then draw image
        If Common.CommonAtt.LoadFlag = False Then
            g1.Dispose()
            ' Before loading finishes, the new bitmap is returned without being cleared, so it is
            ' fully transparent.
            Return bmp_shot
        End If
        Dim BMPIAndO As Bitmap
        BMPIAndO = New Bitmap(Ctrl.Width, Ctrl.Height)
        Dim BMPAnnularInner As Bitmap
        BMPAnnularInner = New Bitmap(Ctrl.Width, Ctrl.Height)

        Dim grAnnularInner As Graphics = Graphics.FromImage(BMPAnnularInner)
        Dim grBMPIAndO As Graphics = Graphics.FromImage(BMPIAndO)

        g1.Clear(Color.White)

        grAnnularInner.Clear(Color.White)

        grBMPIAndO.DrawImage(bmp_shot, 0, 0)
        PlateDrawing(grBMPIAndO)

        ' The composite already has its white background and plates, so the max track is drawn on
        ' top of them.
        MaxTrackDrawing(grBMPIAndO, Ctrl, True)
        Try
            Dim ic As Integer
            Dim jc As Integer
            Dim RowSize As Integer
            Dim PlateSize As Integer
            RowSize = TankData.Tank.Row.Length - 1
            ic = 0
            PlateSize = 0
            For jc = 0 To RowSize
                For PlateSize = 0 To TankData.Tank.Row(jc).Plates.Length - 1

                    If Common.CommonAtt.DrawTankPlateReference Then
                        DrawTankPlateRefrence(grBMPIAndO, jc, PlateSize)
                    End If
                Next
            Next
        Catch ex As Exception

        End Try

        PlateDrawingHollow(grBMPIAndO, True, Common.CommonAtt.DrawTankPlateReference)

        ' The result is a clone of the composite, so every working bitmap and graphics object can
        ' be disposed before returning.
        clipped_image = CType(BMPIAndO.Clone, Bitmap)
        g1.Dispose()
        grAnnularInner.Dispose()
        grBMPIAndO.Dispose()
        BMPIAndO.Dispose()
        BMPAnnularInner.Dispose()
        bmp_shot.Dispose()

        Return clipped_image

    End Function

End Class
