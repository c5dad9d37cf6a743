''' <summary>
''' Maps a mouse position to the tank part under it by walking precomputed screen rectangles kept in
''' GraphicsData's shared drawings, writing 1-based results into shared Common.CommonAtt fields.
''' Clicks on the main drawing fill cell.Row and cell.Plate, plus cell.Track and cell.MaxLoss when
''' ShowMaxTrack is on; zoom clicks fill only cell.Row and cell.Plate; layout clicks fill LayoutRow
''' and LayoutPlate. The row and plate searches run only when LoadFlag is True and depend on the
''' drawing code having filled the rectangles in the same coordinates as the mouse events.
''' SearchAnnulars instead rebuilds each annular plate outline as a GraphicsPath and hit-tests it.
''' </summary>
Public Class SearchRowPlate

   
    ''' <summary>
    ''' Triggered by the mouse down event to see which cell the cursor lies inside
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub SearchRowPlate(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim row As Integer
        Dim plate As Integer
        Dim total_Rows As Integer
        Dim total_Plates As Integer
        Dim err As Exception
        Dim loss As Integer
        Dim MaxLoss As Integer
        Dim trans As Integer
        Dim totaltrans As Integer
        Dim trac As Integer

        ' Nothing has been drawn yet, so there are no rectangles to test and the cell values are
        ' left as they were.
        If GraphicsData.DrawData.Row Is Nothing Then Exit Sub

        Dim test As New TankData

        Try
            If Common.CommonAtt.LoadFlag = True Then

                Dim LayoutMouse_dy As Integer = e.Y
                Dim gd As New GraphicsData

                ' The row count comes from TankData.Tank while the rectangles come from
                ' GraphicsData.DrawData; any index failure lands in the outer Catch, which ends
                ' the search silently.
                total_Rows = TankData.Tank.Row.Length - 1
                For row = 0 To total_Rows
                    ' A row with no plate array ends the whole search rather than skipping to the
                    ' next row.
                    Try
                        total_Plates = GraphicsData.DrawData.Row(row).PlateArr.Length - 1
                    Catch err
                        Exit Sub
                    End Try
                    For plate = 0 To total_Plates

                        If e.Y >= GraphicsData.DrawData.Row(row).PlateArr(plate).PlateRect.Top Then

                            If e.Y <= GraphicsData.DrawData.Row(row).PlateArr(plate).PlateRect.Bottom Then

                                ' Row is recorded as soon as the click lies within this plate's
                                ' vertical span, before the horizontal check decides whether the
                                ' plate itself was hit.
                                Common.CommonAtt.cell.Row = row + 1

                                If e.X >= GraphicsData.DrawData.Row(row).PlateArr(plate).PlateRect.Left Then

                                    If e.X <= GraphicsData.DrawData.Row(row).PlateArr(plate).PlateRect.Right Then

                                        ' Both the row and the plate are now set; the function
                                        ' returns at the end of this branch whether or not a track
                                        ' is found.
                                        Common.CommonAtt.cell.Plate = plate + 1

                                        If Common.CommonAtt.ShowMaxTrack = True Then
                                            ' A plate without transverse rectangles gives -1, so
                                            ' the loop below does not run and the search moves on
                                            ' to the ordinary tracks.
                                            Try
                                                totaltrans = GraphicsData.DrawData.Row(row).PlateArr(plate).TransArr.Length - 1
                                            Catch
                                                totaltrans = -1

                                            End Try
                                            ' Transverse rectangles are tested before ordinary
                                            ' tracks, and the first hit returns, so a transverse
                                            ' hit takes priority where the two overlap.
                                            For trans = 0 To totaltrans
                                                If e.X >= GraphicsData.DrawData.Row(row).PlateArr(plate).TransArr(trans).TransRect.Left Then
                                                    If e.X <= GraphicsData.DrawData.Row(row).PlateArr(plate).TransArr(trans).TransRect.Right Then
                                                        If e.Y >= GraphicsData.DrawData.Row(row).PlateArr(plate).TransArr(trans).TransRect.Top Then
                                                            If e.Y <= GraphicsData.DrawData.Row(row).PlateArr(plate).TransArr(trans).TransRect.Bottom Then
                                                                ' Track is stored as a 1-based string, so the first
                                                                ' transverse rectangle becomes "1".
                                                                Common.CommonAtt.cell.Track = CStr(trans + 1)

                                                                Try
                                                                    Dim count As Integer
                                                                    ' MaxLoss starts at zero, so only positive losses
                                                                    ' are recorded: losses 12, 35 and 20 give 35, and an
                                                                    ' empty defect list leaves 0.
                                                                    For count = 0 To GraphicsData.DrawData.Row(row).PlateArr(plate).TransArr(trans).TransDefect.Length - 1
                                                                        Try
                                                                            loss = GraphicsData.DrawData.Row(row).PlateArr(plate).TransArr(trans).TransDefect(count).Loss
                                                                            If loss > MaxLoss Then MaxLoss = loss
                                                                        Catch

                                                                        End Try
                                                                    Next
                                                                    Common.CommonAtt.cell.MaxLoss = MaxLoss
                                                                Catch

                                                                End Try

                                                                Exit Sub
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            Next
                                            ' An ordinary track hit does not stop the loop, so
                                            ' when rectangles overlap the last matching track wins
                                            ' and MaxLoss keeps the highest loss over every
                                            ' matched track.
                                            Try
                                                Dim tottrac, trac1 As Integer
                                                tottrac = GraphicsData.DrawData.Row(row).PlateArr(plate).TrackArr.Length - 1
                                                For trac1 = 0 To tottrac
                                                    If e.X >= GraphicsData.DrawData.Row(row).PlateArr(plate).TrackArr(trac1).Rect.X Then
                                                        If e.X <= GraphicsData.DrawData.Row(row).PlateArr(plate).TrackArr(trac1).Rect.Right Then
                                                            If e.Y >= GraphicsData.DrawData.Row(row).PlateArr(plate).TrackArr(trac1).Rect.Y Then
                                                                If e.Y <= GraphicsData.DrawData.Row(row).PlateArr(plate).TrackArr(trac1).Rect.Bottom Then
                                                                    Common.CommonAtt.cell.Track = CStr(trac1 + 1)
                                                                    Dim count As Integer
                                                                    ' A track with no defect array throws here; the
                                                                    ' Catch below then ends the whole track search,
                                                                    ' leaving Track set but MaxLoss unchanged.
                                                                    For count = 0 To GraphicsData.DrawData.Row(row).PlateArr(plate).TrackArr(trac1).TrackDefect.Length - 1
                                                                        Try
                                                                            loss = GraphicsData.DrawData.Row(row).PlateArr(plate).TrackArr(trac1).TrackDefect(count).Loss
                                                                            If loss > MaxLoss Then MaxLoss = loss
                                                                        Catch

                                                                        End Try
                                                                    Next
                                                                    Common.CommonAtt.cell.MaxLoss = MaxLoss
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                Next
                                            Catch

                                            End Try
                                        End If
                                        ' The plate was hit, so the search ends here even when no
                                        ' track matched; Track and MaxLoss then keep the values
                                        ' from the previous click.
                                        Exit Sub
                                    Else
                                        ' A miss clears Row and Plate, but a later plate that
                                        ' matches overwrites them, so after the loops they reflect
                                        ' only the last plate examined unless a hit returned
                                        ' early.
                                        Common.CommonAtt.cell.Row = 0
                                        Common.CommonAtt.cell.Plate = 0
                                    End If
                                Else
                                    Common.CommonAtt.cell.Row = 0
                                    Common.CommonAtt.cell.Plate = 0
                                End If

                            Else
                                Common.CommonAtt.cell.Row = 0
                                Common.CommonAtt.cell.Plate = 0
                            End If
                        Else
                            Common.CommonAtt.cell.Row = 0
                            Common.CommonAtt.cell.Plate = 0
                        End If
                    Next
                Next
            End If
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Zoom-view hit test on GraphicsData.DrawDataZoom: it sets Row and Plate only on a hit and
    ''' never clears them, so a miss leaves the previous click's values. It has no outer handler, so
    ''' errors other than a missing plate array reach the caller.
    ''' </summary>
    Public Sub SearchRowPlateZoomBox(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim row As Integer
        Dim plate As Integer
        Dim total_Rows As Integer
        Dim total_Plates As Integer
        Dim err As Exception
        
        If GraphicsData.DrawDataZoom.Row Is Nothing Then Exit Sub

        If Common.CommonAtt.LoadFlag = True Then

            Dim LayoutMouse_dy As Integer = e.Y

            Dim gd As New GraphicsData

            ' The row count here comes from the zoom drawing itself, unlike the main search, which
            ' counts TankData.Tank rows.
            total_Rows = GraphicsData.DrawDataZoom.Row.Length - 1
            For row = 0 To total_Rows
                Try
                    ' A row without plates ends the search rather than skipping to the next row.
                    total_Plates = GraphicsData.DrawDataZoom.Row(row).PlateArr.Length - 1
                Catch err
                    Exit Sub
                End Try

                For plate = 0 To total_Plates

                    ' The click must fall inside all four edges; edges count as inside because the
                    ' comparisons are inclusive.
                    If e.Y >= GraphicsData.DrawDataZoom.Row(row).PlateArr(plate).PlateRect.Top Then
                        If e.Y <= GraphicsData.DrawDataZoom.Row(row).PlateArr(plate).PlateRect.Bottom Then
                            If e.X >= GraphicsData.DrawDataZoom.Row(row).PlateArr(plate).PlateRect.Left Then
                                If e.X <= GraphicsData.DrawDataZoom.Row(row).PlateArr(plate).PlateRect.Right Then
                                    Common.CommonAtt.cell.Row = row + 1
                                    Common.CommonAtt.cell.Plate = plate + 1
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If
                Next
            Next

        End If

    End Sub

    ''' <summary>
    ''' Loop thru to see if cursor is inside a plate/row -  layout
    ''' </summary>
    ''' <param name="e"></param>
    ''' <param name="OnlyRowSearch">if true, only the row number will be populated in the common variable</param>
    ''' <remarks></remarks>
    Public Sub SearchRowPlateLayout(ByVal e As System.Windows.Forms.MouseEventArgs, ByVal OnlyRowSearch As Boolean)
        Dim row As Integer
        Dim plate As Integer
        Dim total_Rows As Integer
        Dim total_Plates As Integer
        Dim err As Exception

        If Common.CommonAtt.LoadFlag = True Then

            Dim LayoutMouse_dy As Integer = e.Y

            Dim gd As New GraphicsData

            total_Rows = GraphicsData.LayoutTank.Row.Length - 1
            For row = 0 To total_Rows
                Try
                    total_Plates = GraphicsData.LayoutTank.Row(row).PlateArr.Length - 1
                Catch err
                    Exit Sub
                End Try
                For plate = 0 To total_Plates

                    If e.Y >= GraphicsData.LayoutTank.Row(row).PlateArr(plate).PlateRect.Top Then

                        If e.Y <= GraphicsData.LayoutTank.Row(row).PlateArr(plate).PlateRect.Bottom Then

                            ' The row is set from the vertical match alone, which is all a
                            ' row-only search needs.
                            Common.CommonAtt.LayoutRow = row + 1

                            ' With OnlyRowSearch the first plate whose vertical span contains the
                            ' click decides the row, and LayoutPlate is left untouched.
                            If OnlyRowSearch = True Then
                                Exit Sub
                            End If

                            If e.X >= GraphicsData.LayoutTank.Row(row).PlateArr(plate).PlateRect.Left Then

                                If e.X <= GraphicsData.LayoutTank.Row(row).PlateArr(plate).PlateRect.Right Then

                                    Common.CommonAtt.LayoutPlate = plate + 1

                                    Exit Sub
                                Else
                                    ' A horizontal miss clears both values, including the row just
                                    ' set; a later plate in the same row that matches sets them
                                    ' again.
                                    Common.CommonAtt.LayoutPlate = 0
                                    Common.CommonAtt.LayoutRow = 0
                                End If

                            Else
                                Common.CommonAtt.LayoutPlate = 0
                                Common.CommonAtt.LayoutRow = 0
                            End If

                        Else
                            Common.CommonAtt.LayoutPlate = 0
                            Common.CommonAtt.LayoutRow = 0
                        End If
                    Else
                        ' Because every miss clears both values, a click outside all plates ends
                        ' with LayoutRow and LayoutPlate at 0.
                        Common.CommonAtt.LayoutPlate = 0
                        Common.CommonAtt.LayoutRow = 0
                    End If
                Next

            Next

        End If

    End Sub

    ''' <summary>
    ''' Layout search with the axes in the opposite order: the horizontal span sets LayoutPlate
    ''' first, then the vertical span confirms the row.
    ''' </summary>
    Public Sub SearchPlateRowLayout(ByVal e As System.Windows.Forms.MouseEventArgs, ByVal OnlyRowSearch As Boolean)
        Dim row As Integer
        Dim plate As Integer
        Dim total_Rows As Integer
        Dim total_Plates As Integer
        Dim err As Exception

        If Common.CommonAtt.LoadFlag = True Then

            Dim LayoutMouse_dy As Integer = e.Y

            Dim gd As New GraphicsData

            total_Rows = GraphicsData.LayoutTank.Row.Length - 1
            For row = 0 To total_Rows
                Try
                    total_Plates = GraphicsData.LayoutTank.Row(row).PlateArr.Length - 1
                Catch err
                    Exit Sub
                End Try
                For plate = 0 To total_Plates

                    ' A horizontal miss has no Else, so it leaves LayoutPlate and LayoutRow
                    ' untouched; only a vertical miss after a horizontal match clears them.
                    If e.X >= GraphicsData.LayoutTank.Row(row).PlateArr(plate).PlateRect.Left Then

                        If e.X <= GraphicsData.LayoutTank.Row(row).PlateArr(plate).PlateRect.Right Then

                            ' The plate is recorded before the row is confirmed, so it stays set
                            ' when an exception or the end of the loops comes first.
                            Common.CommonAtt.LayoutPlate = plate + 1

                            If e.Y >= GraphicsData.LayoutTank.Row(row).PlateArr(plate).PlateRect.Top Then

                                If e.Y <= GraphicsData.LayoutTank.Row(row).PlateArr(plate).PlateRect.Bottom Then
                                    Common.CommonAtt.LayoutRow = row + 1
                                    Exit Sub
                                Else
                                    Common.CommonAtt.LayoutPlate = 0
                                    Common.CommonAtt.LayoutRow = 0
                                End If
                            Else
                                Common.CommonAtt.LayoutPlate = 0
                                Common.CommonAtt.LayoutRow = 0
                            End If
                        End If
                    End If

                Next

            Next

        End If

    End Sub

    ''' <summary>
    ''' Checks mouse position to see if it is inside an annular
    ''' </summary>
    ''' <param name="e"></param>
    ''' <param name="ctrl">sends the correct control - picplan or picplanzoom</param>
    ''' <remarks></remarks>
    Public Function SearchAnnulars(ByVal e As System.Windows.Forms.MouseEventArgs, ByVal ctrl As System.Windows.Forms.Control) As Boolean

        Try
            If TankData.Tank.Annular.r Is Nothing Then Return False

            Dim rc As New RegionCoordinates
            Dim i As Integer
            Dim s As Integer
            Dim sidePlates As Integer
            Dim innerdia As Double
            Dim w As Double
            Dim x As Double
            Dim y As Double
            Dim r As Double
            Dim rectangle As Rectangle
            Dim plate As Integer
            Dim pathPlate As Drawing2D.GraphicsPath
            Dim xpos1 As Integer
            Dim ypos1 As Integer
            Dim dbAngle As Double
            Dim xpos2 As Integer
            Dim ypos2 As Integer
            Dim dbNextAngle As Double
            Dim xpos3 As Integer
            Dim ypos3 As Integer
            Dim xpos4 As Integer
            Dim ypos4 As Integer

            'Looking at each ring
            r = Common.CommonAtt.XAnnularOffset * Common.CommonAtt.Scale + RegionCoordinates.Coor.CentreX - ctrl.Left + Common.CommonAtt.ScrollOffsetX
            y = Common.CommonAtt.YAnnularOffset * Common.CommonAtt.Scale + RegionCoordinates.Coor.CentreY - ctrl.Top + Common.CommonAtt.ScrollOffsetY
            ' Cleared first so that a miss leaves no plate number from an earlier click.
            Form1.AnnularNumber = 0
            ' With bounds 0 To 0 the loop runs once, with i = 0.
            For i = 0 To 0 Step -1
                Common.CommonAtt.InnerDiameter = TankData.Tank.Annular.InnerDiameter

                If i < 1 Then
                    'outer annular
                    If Common.CommonAtt.InnerDiameter = 0 Or Common.CommonAtt.InnerDiameter = Nothing Then
                        Common.CommonAtt.InnerDiameter = CInt(GraphicsData.DrawData.TankDiameter)
                        innerdia = Common.CommonAtt.InnerDiameter
                    Else
                        innerdia = TankData.Tank.Annular.InnerDiameter * Common.CommonAtt.Scale
                    End If

                Else

                    innerdia = TankData.Outer_Annulars.Annular(i - 1).InnerDiameter * Common.CommonAtt.Scale

                End If

                ' w is the outer radius of the annular ring in pixels.
                w = innerdia / 2

                If i < 1 Then
                    s = TankData.Tank.Annular.AngleOffset
                    ' sidePlates is the radial plate width in pixels, rounded to a whole number
                    ' because it is an Integer.
                    sidePlates = TankData.Tank.Annular.Width * Common.CommonAtt.Scale
                    plate = TankData.Tank.Annular.NoOfPlates
                Else
                    s = TankData.Outer_Annulars.Annular(i - 1).AngleOffset
                    sidePlates = TankData.Outer_Annulars.Annular(i - 1).Width * Common.CommonAtt.Scale
                    plate = TankData.Outer_Annulars.Annular(i - 1).NoOfPlates
                End If

                'Outer Circle region
                rectangle.X = -w + r
                rectangle.Y = -w + y
                rectangle.Width = innerdia
                rectangle.Height = innerdia
                'top(highest) point on circumference
                x = 360 / plate
                ' Angles are compass-style: 0 is the top of the circle and angles grow clockwise
                ' because screen y points down. s rotates the first plate's start.
                dbAngle = 0 + s

                pathPlate = New Drawing2D.GraphicsPath()
                Using pathPlate
                'Start1: from left(end)  Start2: to right (Start2)
                For plate = 0 To plate - 1
                    Dim startAngle As Double = dbAngle * (System.Math.PI / 180)
                    'Start 1
                    xpos1 = r + (w * System.Math.Sin(startAngle))
                    ypos1 = y - (w * System.Math.Cos(startAngle))
                    xpos4 = r + ((w - sidePlates) * System.Math.Sin(startAngle))
                    ypos4 = y - ((w - sidePlates) * System.Math.Cos(startAngle))
                    'Start 2
                    dbNextAngle = (dbAngle + x) * (System.Math.PI / 180)
                    xpos3 = r + ((w - sidePlates) * System.Math.Sin(dbNextAngle))
                    ypos3 = y - ((w - sidePlates) * System.Math.Cos(dbNextAngle))
                    xpos2 = r + (w * System.Math.Sin(dbNextAngle))
                    ypos2 = y - (w * System.Math.Cos(dbNextAngle))

                    pathPlate.StartFigure()
                    pathPlate.AddLine(xpos4, ypos4, xpos1, ypos1) 'start 1
                    ' AddArc measures angles clockwise from the positive x axis, so 90 is
                    ' subtracted to turn the top-based angle into GDI+ terms; it sweeps x degrees
                    ' along the outer edge.
                    pathPlate.AddArc(rectangle, Convert.ToSingle(startAngle * (180 / System.Math.PI) - 90), Convert.ToSingle(x)) 'start2
                    pathPlate.AddLine(xpos2, ypos2, xpos3, ypos3)
                    ' The inner side is closed with a straight chord from point 4 to point 3
                    ' rather than an arc.
                    pathPlate.AddLine(xpos4, ypos4, xpos3, ypos3)
                    pathPlate.CloseFigure()
                    ' The path is never reset, so it holds every plate traced so far; earlier
                    ' plates would already have returned, so only the newest figure can produce a
                    ' new hit.
                    If pathPlate.IsVisible(e.X, e.Y) Then
                        ' Plate numbers are 1-based, so the plate starting at the angle offset is
                        ' plate 1.
                        Form1.AnnularNumber = plate + 1
                        Forms.FormParent.ring_Number = i + 1
                        Return True
                    End If

                    ' Advance to the next plate's start angle; after the last plate the angle has
                    ' gone a full 360 degrees past the offset.
                    dbAngle += x
                Next
                End Using
            Next
        Catch ex As Exception
        End Try

    End Function

End Class
