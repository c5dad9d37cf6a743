' Paints plate-level overlays of a tank floor map onto a supplied Graphics: the selected-plate
' highlight, corner reference markers for plates and annular plates, tracks with their notches,
' and transverse tracks. Each method reads screen rectangles from GraphicsData.DrawData and pairs
' them by index with the row, plate, track and transverse entries of Tankdata.Tank, so both
' structures need matching counts. Colours and on/off switches come from CommonAtt. The brushes
' and pens b, ba, TB, TBT, TrackPen, NotBrush and NotPen are class fields shared across calls.
' PlateDrawing replaces b with a red SolidBrush, which ZoomBoxTrackDrawing recolours to the plate
' colour before using it.
Partial Public Class DrawGraphicData
    Implements IDisposable


    ''' <summary>
    ''' Fills at most one plate rectangle. In normal mode it fills the plate at
    ''' CommonAtt.LayoutRow/LayoutPlate, and only when HighlightSelected is True. In custom-text
    ''' mode it fills the plate decoded from CommonAtt.CustomisePlate_Curent_Count. Plates whose
    ''' Operator equals CommonAtt.NotAvailableString get the bExist variant of the brush instead of
    ''' the highlight brush.
    ''' </summary>
    Sub PlateDrawing(gr As Graphics, HighlightSelected As Boolean)
        Dim GraphPLData As New GraphicsData
        Dim i, j As Integer
        Dim p, s As Integer
        ' b is recoloured here but is replaced by a new red brush at the start of the row loop, so
        ' the normal-mode highlight drawn with b is red. ba gets the plate colour at alpha 128 of
        ' 255.
        b.Color = CommonAtt.PlateColour
        ba.Color = Color.FromArgb(128, CommonAtt.PlateColour)
        Try
            ' convert plate to row and plate numvbers.
            FormParent.PlateToNumberToRowPlate(CommonAtt.CustomisePlate_Curent_Count, p, s)
            ' Rows are counted from Tankdata, but plates per row come from GraphicsData.LayoutTank
            ' and the filled rectangles from GraphicsData.DrawData. If the three differ in shape,
            ' the per-plate Catch skips the entry.
            For i = 0 To Tankdata.Tank.Row.Length() - 1
                Try
                    Dim Pn As New Pen(Color.Black, 2)
                    ' The previous brush in b is disposed on every row. After a call covering at
                    ' least one row, b is therefore a red SolidBrush even when no plate was
                    ' highlighted.
                    b.Dispose()
                    b = New SolidBrush(Color.Red)
                    For j = 0 To GraphicsData.LayoutTank.Row(i).PlateArr.Length - 1
                        Try
                            If CommonAtt.CustomisePlateText = False Then
                                ' LayoutRow and LayoutPlate are one-based, hence the subtraction:
                                ' LayoutRow 3 and LayoutPlate 5 select row index 2, plate index 4.
                                If CommonAtt.LayoutRow - 1 = i And CommonAtt.LayoutPlate - 1 = j Then
                                    If HighlightSelected = True Then
                                        If (Tankdata.Tank.Row(i).Plates(j).Operator = Common.CommonAtt.NotAvailableString) Then
                                            gr.FillRectangle(bExist, GraphicsData.DrawData.Row(i).PlateArr(j).PlateRect)
                                        Else
                                            gr.FillRectangle(b, GraphicsData.DrawData.Row(i).PlateArr(j).PlateRect)
                                        End If
                                    End If
                                End If
                            Else
                                ' In custom-text mode HighlightSelected is not consulted; the
                                ' decoded plate is filled with the custom-text variants of the two
                                ' brushes.
                                If p = i And s = j Then
                                    If (Tankdata.Tank.Row(i).Plates(j).Operator = Common.CommonAtt.NotAvailableString) Then
                                        gr.FillRectangle(bExist_CustomText, GraphicsData.DrawData.Row(i).PlateArr(j).PlateRect)
                                    Else
                                        gr.FillRectangle(b_CustomText, GraphicsData.DrawData.Row(i).PlateArr(j).PlateRect)
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                    Pn.Dispose()
                Catch ex As Exception
                    ' An exception outside the per-plate Try, such as a missing LayoutTank row,
                    ' ends the row loop, so later rows get no highlight.
                    Exit For
                End Try
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Draws a hatched, black-outlined square in the corner of one plate named by its TankDatum
    ''' code (TR, TL, BL or BR, case-insensitive). The side is 140 scaled by CommonAtt.Scale. For
    ''' example, Scale 0.5 gives a side of 70, and "BR" on a plate rectangle at (100, 200) sized 400
    ''' × 300 places the square at (430, 430).
    ''' </summary>
    Sub DrawTankPlateRefrence(g As Graphics, Row As Integer, Plate As Integer)
        'Draws the Start Corner Rectangle
        Dim sdb As New System.Drawing.Drawing2D.HatchBrush(CommonAtt.RefHatchStyle, CommonAtt.RefColour, Color.White)
        Dim GraphPLData As New GraphicsData
        Dim sc As String = Tankdata.Tank.Row(Row).Plates(Plate).TankDatum
        Dim r As New System.Drawing.Rectangle  ' Reference Rectangle
        r = New Rectangle
        Dim RS As Integer
        PrintLargeRefs = False
        If PrintLargeRefs = True Then
            If Tankdata.Tank.Row(Row).Plates(Plate).PlateOrientation.ToUpper = "V" Then
                RS = GraphicsData.DrawData.Row(Row).PlateArr(Plate).PlateRect.Width / 4
            Else
                RS = GraphicsData.DrawData.Row(Row).PlateArr(Plate).PlateRect.Height / 4
            End If
        Else
            RS = 140 * CommonAtt.Scale
        End If

        ' A TankDatum outside the four codes leaves r.X and r.Y at 0, so the square is drawn at
        ' the Graphics origin.
        Select Case sc.ToUpper
            Case "TR"
                r.X = GraphicsData.DrawData.Row(Row).PlateArr(Plate).PlateRect.X + GraphicsData.DrawData.Row(Row).PlateArr(Plate).PlateRect.Width - RS
                r.Y = GraphicsData.DrawData.Row(Row).PlateArr(Plate).PlateRect.Y
            Case "TL"
                r.X = GraphicsData.DrawData.Row(Row).PlateArr(Plate).PlateRect.X
                r.Y = GraphicsData.DrawData.Row(Row).PlateArr(Plate).PlateRect.Y
            Case "BL"
                r.X = GraphicsData.DrawData.Row(Row).PlateArr(Plate).PlateRect.X
                r.Y = GraphicsData.DrawData.Row(Row).PlateArr(Plate).PlateRect.Y + GraphicsData.DrawData.Row(Row).PlateArr(Plate).PlateRect.Height - RS
            Case "BR"
                r.X = GraphicsData.DrawData.Row(Row).PlateArr(Plate).PlateRect.X + GraphicsData.DrawData.Row(Row).PlateArr(Plate).PlateRect.Width - RS
                r.Y = GraphicsData.DrawData.Row(Row).PlateArr(Plate).PlateRect.Y + GraphicsData.DrawData.Row(Row).PlateArr(Plate).PlateRect.Height - RS
        End Select
        ' The corner offsets already subtract RS, so once width and height are set the square lies
        ' inside the plate rectangle whenever RS fits within it.
        r.Width = RS
        r.Height = RS
        g.FillRectangle(sdb, r)
        g.DrawRectangle(Pens.Black, r)
        sdb.Dispose()
    End Sub
    ''' <summary>
    ''' Draws an annular plate's reference marker as a hatched wedge: a radius line from (X, Y),
    ''' then an arc of radius 140 × CommonAtt.Scale, which the path closes back to the centre when
    ''' filled. The supplied path gp is cleared, refilled and transformed in place by Mat. After the
    ''' call, gp holds the wedge in transformed coordinates.
    ''' </summary>
    Sub DrawTankAnnularRefrence(g As Graphics, gp As Drawing2D.GraphicsPath, X As Integer, Y As Integer, Mat As Drawing2D.Matrix, AngleDeg As Double, Plate As Integer)
        'Draws the Start Corner Rectangle
        Dim sdb As New System.Drawing.Drawing2D.HatchBrush(CommonAtt.RefHatchStyle, CommonAtt.RefColour, Color.White)
        Dim GraphPLData As New GraphicsData
        Dim r As New System.Drawing.Rectangle  ' Reference Rectangle
        r = New Rectangle
        Dim RS As Integer
        PrintLargeRefs = False
        RS = 140 * CommonAtt.Scale

        ' r is the bounding square of a circle of radius RS centred on (X, Y), as AddArc expects.
        ' The arc therefore starts exactly where the radius line ends, keeping the outline
        ' continuous.
        r.X = X - RS
        r.Y = Y - RS
        r.Width = RS * 2
        r.Height = RS * 2

        gp.Reset()
        ' StartCorner 2 draws the radius to the right and sweeps anticlockwise on screen from 0°.
        ' StartCorner 3 draws it to the left and sweeps clockwise from 180°. Any other value
        ' leaves the path empty, so nothing is filled or outlined.
        Select Case Tankdata.Annular_tracks.Annular(Plate).StartCorner

            Case 2
                gp.AddLine(X, Y, X + RS, Y)
                ' The sweep is 90° plus half of AngleDeg: with AngleDeg 20 the arc covers 100°,
                ' from 0° round to -100°.
                gp.AddArc(r, 0, -90 - CSng(AngleDeg / 2))
            Case 3
                gp.AddLine(X, Y, X - RS, Y)
                gp.AddArc(r, 180, 90 + CSng(AngleDeg / 2))
        End Select

        ' Transform changes gp itself. A caller that reuses the path for another plate depends on
        ' the Reset above to discard this result.
        gp.Transform(Mat)
        g.FillPath(sdb, gp)
        g.DrawPath(Pens.Black, gp)
        sdb.Dispose()
    End Sub

    ''' <summary>
    ''' Runs only when CommonAtt.DrawTracksCheckBox is set. For each plate overlapping the control's
    ''' client area, it fills each non-virtual track, optionally outlines it, and draws the track's
    ''' notches. Track rectangles come from DrawData's TrackArr(z) and the virtual flag from
    ''' Tankdata's Track(z), matched by index.
    ''' </summary>
    Sub TrackDrawing(gr As Graphics, ctrl As Control, DrawTrackBorder As Boolean)
        If GraphicsData.DrawData.Row Is Nothing Then Exit Sub
        Dim GraphPLData As New GraphicsData

        TB.Color = CommonAtt.TrackColour
        If CommonAtt.DrawTracksCheckBox = True Then

            Try
                Dim i, j As Integer
                Dim z As Integer
                For i = 0 To Tankdata.Tank.Row.Length() - 1
                    Try
                        For j = 0 To GraphicsData.DrawData.Row(i).PlateArr.Length() - 1  ' need to draw the notches when zooming out to prevent spaces in tracks.
                            ' These four tests skip plates lying wholly outside 0..ctrl.Width by
                            ' 0..ctrl.Height. A plate only partly on screen, for example Left -50
                            ' and Right 30, is still drawn.
                            If GraphicsData.DrawData.Row(i).PlateArr(j).PlateRect.Right > 0 Then
                                If GraphicsData.DrawData.Row(i).PlateArr(j).PlateRect.Left < ctrl.Width Then
                                    If GraphicsData.DrawData.Row(i).PlateArr(j).PlateRect.Bottom > 0 Then
                                        If GraphicsData.DrawData.Row(i).PlateArr(j).PlateRect.Top < ctrl.Height Then
                                            If Tankdata.Tank.Row(i).Plates(j).Track IsNot Nothing Then
                                                Try
                                                    Dim rStep As Integer = 1
                                                    Dim R1 As Integer = 0
                                                    Dim R2 As Integer = Tankdata.Tank.Row(i).Plates(j).Track.Length() - 1
                                                    ' Later fills cover earlier ones. With PlateToFront,
                                                    ' tracks are walked from last to first so track 0
                                                    ' ends up on top; for 3 tracks the order becomes 2,
                                                    ' 1, 0.
                                                    If CommonAtt.PlateToFront = True Then
                                                        rStep = -1
                                                        R1 = R2
                                                        R2 = 0
                                                    End If
                                                    For z = R1 To R2 Step rStep
                                                        Dim m As Integer

                                                        ' Virtual tracks get no fill or border, but the
                                                        ' notch block below sits outside this test, so their
                                                        ' notches are still drawn.
                                                        If Tankdata.Tank.Row(i).Plates(j).Track(z).IsVirtual = False Then
                                                            Try
                                                                If CommonAtt.Trackfill = True Then
                                                                    gr.FillRectangle(TB, GraphicsData.DrawData.Row(i).PlateArr(j).TrackArr(z).Rect)
                                                                Else
                                                                    gr.FillRectangle(TBT, GraphicsData.DrawData.Row(i).PlateArr(j).TrackArr(z).Rect)
                                                                End If
                                                            Catch ex As Exception
                                                            End Try
                                                            Try
                                                                If DrawTrackBorder = True Then
                                                                    gr.DrawRectangle(TrackPen, GraphicsData.DrawData.Row(i).PlateArr(j).TrackArr(z).Rect.X, GraphicsData.DrawData.Row(i).PlateArr(j).TrackArr(z).Rect.Y, GraphicsData.DrawData.Row(i).PlateArr(j).TrackArr(z).Rect.Width, GraphicsData.DrawData.Row(i).PlateArr(j).TrackArr(z).Rect.Height)
                                                                End If
                                                            Catch ex As Exception
                                                            End Try
                                                        End If

                                                        Try
                                                            If GraphicsData.DrawData.Row(i).PlateArr(j).TrackArr(z).NotArr IsNot Nothing Then
                                                                For m = 0 To GraphicsData.DrawData.Row(i).PlateArr(j).TrackArr(z).NotArr.Length() - 1
                                                                    Try
                                                                        ' Notches are filled with NotBrush only when
                                                                        ' Trackfill is on, whereas their NotPen outline
                                                                        ' depends only on DrawTrackBorder.
                                                                        If CommonAtt.Trackfill = True Then
                                                                            gr.FillRectangle(NotBrush, GraphicsData.DrawData.Row(i).PlateArr(j).TrackArr(z).NotArr(m).NotRect)
                                                                        End If
                                                                    Catch ex As Exception
                                                                    End Try
                                                                    If DrawTrackBorder = True Then
                                                                        Try
                                                                            gr.DrawRectangle(NotPen, GraphicsData.DrawData.Row(i).PlateArr(j).TrackArr(z).NotArr(m).NotRect.X, GraphicsData.DrawData.Row(i).PlateArr(j).TrackArr(z).NotArr(m).NotRect.Y, GraphicsData.DrawData.Row(i).PlateArr(j).TrackArr(z).NotArr(m).NotRect.Width, GraphicsData.DrawData.Row(i).PlateArr(j).TrackArr(z).NotArr(m).NotRect.Height)
                                                                        Catch ex As Exception
                                                                        End Try
                                                                    End If
                                                                Next
                                                            End If
                                                        Catch ex As Exception
                                                        End Try
                                                    Next
                                                Catch ex As Exception
                                                End Try
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    Catch ex As Exception
                    End Try
                Next
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Draws every plate's transverse tracks with the same brushes and pens as TrackDrawing, unless
    ''' CommonAtt.HideTransverse is set. Unlike TrackDrawing, it does no on-screen culling and
    ''' ignores PlateToFront. It checks DrawTracksCheckBox per transverse, so nothing is painted
    ''' while that switch is off.
    ''' </summary>
    Sub TransverseDrawing(gr As Graphics, ctrl As Control, DrawTrackBorder As Boolean)
        If GraphicsData.DrawData.Row Is Nothing Then Exit Sub
        Dim GraphPLData As New GraphicsData
        Dim CL As New ColourClass

        Dim gb As SolidBrush = New SolidBrush(Color.Gray)
        gb.Dispose()
        TB.Color = CommonAtt.TrackColour

        Try
            ' This exit comes after TB has been recoloured, so the brush colour still follows
            ' CommonAtt.TrackColour when transverses are hidden.
            If CommonAtt.HideTransverse = True Then Exit Sub
            Dim i, j, z As Integer
            Dim m As Integer
            ' An exception not caught by an inner Try, such as a missing DrawData row, reaches the
            ' outer Catch and ends drawing for all remaining plates.
            For i = 0 To Tankdata.Tank.Row.Length() - 1
                For j = 0 To GraphicsData.DrawData.Row(i).PlateArr.Length() - 1
                    Dim l As Integer
                    If GraphicsData.DrawData.Row(i).PlateArr(j).TransArr IsNot Nothing Then
                        Try
                            l = GraphicsData.DrawData.Row(i).PlateArr(j).TransArr.Length() - 1
                        Catch ex As Exception
                            Continue For
                        End Try

                        For z = 0 To l
                            If CommonAtt.DrawTracksCheckBox = True Then
                                ' The virtual flag is read from Tankdata's Transverse(z) while the
                                ' rectangle comes from DrawData's TransArr(z). Tankdata needs an
                                ' entry for every TransArr index, otherwise the outer Catch ends
                                ' the pass.
                                If Tankdata.Tank.Row(i).Plates(j).Transverse(z).IsVirtual = False Then
                                    Try
                                        If CommonAtt.Trackfill = True Then
                                            gr.FillRectangle(TB, GraphicsData.DrawData.Row(i).PlateArr(j).TransArr(z).TransRect)
                                        Else
                                            gr.FillRectangle(TBT, GraphicsData.DrawData.Row(i).PlateArr(j).TransArr(z).TransRect)
                                        End If
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        If DrawTrackBorder = True Then
                                            gr.DrawRectangle(TrackPen, GraphicsData.DrawData.Row(i).PlateArr(j).TransArr(z).TransRect.X, GraphicsData.DrawData.Row(i).PlateArr(j).TransArr(z).TransRect.Y, GraphicsData.DrawData.Row(i).PlateArr(j).TransArr(z).TransRect.Width, GraphicsData.DrawData.Row(i).PlateArr(j).TransArr(z).TransRect.Height)
                                        End If
                                    Catch ex As Exception
                                    End Try
                                    ' Here notches sit inside the virtual test, so a virtual
                                    ' transverse shows neither body nor notches. Notches are
                                    ' filled regardless of Trackfill. The Try wraps the whole
                                    ' loop, so one failing notch abandons the rest for that
                                    ' transverse.
                                    If GraphicsData.DrawData.Row(i).PlateArr(j).TransArr(z).NotArr IsNot Nothing Then
                                        Try
                                            For m = 0 To GraphicsData.DrawData.Row(i).PlateArr(j).TransArr(z).NotArr.Length() - 1
                                                gr.FillRectangle(NotBrush, GraphicsData.DrawData.Row(i).PlateArr(j).TransArr(z).NotArr(m).NotRect)
                                                If DrawTrackBorder = True Then
                                                    gr.DrawRectangle(NotPen, GraphicsData.DrawData.Row(i).PlateArr(j).TransArr(z).NotArr(m).NotRect.X, GraphicsData.DrawData.Row(i).PlateArr(j).TransArr(z).NotArr(m).NotRect.Y, GraphicsData.DrawData.Row(i).PlateArr(j).TransArr(z).NotArr(m).NotRect.Width, GraphicsData.DrawData.Row(i).PlateArr(j).TransArr(z).NotArr(m).NotRect.Height)
                                                End If
                                            Next
                                        Catch ex As Exception
                                        End Try
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Used for the zoom box, and only when checkbox1 is True. It fills every track of each visible
    ''' plate with TB, regardless of virtual status or Trackfill, and fills notches with b. It then
    ''' fills every transverse rectangle with TB, without culling.
    ''' </summary>
    Private Sub ZoomBoxTrackDrawing(checkbox1 As Boolean, gr As Graphics, ctrl As Control)
        ' b must already be a SolidBrush here. After PlateDrawing it is the red brush, which this
        ' recolours to the plate colour for the notch fills below.
        b.Color = CommonAtt.PlateColour
        ba.Color = Color.FromArgb(128, CommonAtt.PlateColour)

        If checkbox1 = True Then
            Dim CL As New ColourClass
            Dim GraphPLData As New GraphicsData
            Dim i, j, k As Integer
            Dim x, z As Integer
            Try
                For i = 0 To Tankdata.Tank.Row.Length() - 1
                    Try
                        For j = 0 To GraphicsData.DrawData.Row(i).PlateArr.Length() - 1
                            If GraphicsData.DrawData.Row(i).PlateArr(j).PlateRect.Right > 0 Then
                                If GraphicsData.DrawData.Row(i).PlateArr(j).PlateRect.Left < ctrl.Width Then
                                    If GraphicsData.DrawData.Row(i).PlateArr(j).PlateRect.Bottom > 0 Then
                                        If GraphicsData.DrawData.Row(i).PlateArr(j).PlateRect.Top < ctrl.Height Then
                                            Try
                                                ' A TrackArr of Nothing throws here and the whole
                                                ' plate is skipped. A NotArr of Nothing is caught by
                                                ' the inner Try, so the track itself is still
                                                ' filled.
                                                For k = 0 To GraphicsData.DrawData.Row(i).PlateArr(j).TrackArr.Length() - 1
                                                    gr.FillRectangle(TB, GraphicsData.DrawData.Row(i).PlateArr(j).TrackArr(k).Rect)
                                                    Try
                                                        For z = 0 To GraphicsData.DrawData.Row(i).PlateArr(j).TrackArr(k).NotArr.Length() - 1
                                                            gr.FillRectangle(b, GraphicsData.DrawData.Row(i).PlateArr(j).TrackArr(k).NotArr(z).NotRect)
                                                        Next
                                                    Catch ex As Exception
                                                    End Try
                                                Next
                                            Catch ex As Exception
                                            End Try
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    Catch ex As Exception
                    End Try
                Next
            Catch ex As Exception
            End Try
            ' Transverses are counted from Tankdata's plates rather than from DrawData. A plate
            ' without a Transverse array throws on Length and is skipped by Continue For. Each
            ' rectangle is filled in its own Try, so a missing DrawData entry skips only that one.
            For x = 0 To Tankdata.Tank.Row.Length() - 1
                For y = 0 To Tankdata.Tank.Row(x).Plates.Length() - 1
                    Dim num_of_transverse As Integer
                    Try
                        num_of_transverse = Tankdata.Tank.Row(x).Plates(y).Transverse.Length() - 1
                    Catch ex As Exception
                        Continue For
                    End Try

                    For z = 0 To num_of_transverse
                        Try
                            gr.FillRectangle(TB, GraphicsData.DrawData.Row(x).PlateArr(y).TransArr(z).TransRect)

                        Catch ex As Exception
                        End Try
                    Next
                Next
            Next
        End If

    End Sub

End Class
