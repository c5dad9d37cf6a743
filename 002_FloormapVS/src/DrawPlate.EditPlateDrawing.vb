' Renders the plate-editing view and lays out single plates for a partial DrawPlate class.
' DrawEditPlate paints onto a fresh back-buffer bitmap in layers: the plate body, then tracks,
' transverse strips and their transducer cells coloured by whether comment text exists, then
' defects, defect polygons, prove-up marks, polygon points and picture-reference markers. It then
' hands a clone of the bitmap to the PictureBox. Geometry comes from the shared
' SinglePlateStruct.EditPlate and from TankData, so both must hold the current plate before the
' call. DrawVACPlate and ZoomOutlineSinglePlate take 1-based row and plate numbers, write into
' SinglePlateStruct.PlateCoor, choose the scale by orientation and then fill the plate
' coordinates.
Imports MilaBex

Partial Public Class DrawPlate
    Inherits FillGraphicData

#Region "Edit Plate - Plate Window"
    ''' <summary>
    ''' Draws the whole edit view on a new bitmap sized to Ctrl and shows a clone of it. Each later
    ''' step paints over the earlier ones, so the order below is the stacking order, with picture
    ''' references on top. Row, plate and every rectangle are read from SinglePlateStruct.EditPlate.
    ''' </summary>
    Sub DrawEditPlate(ByVal Ctrl As PictureBox)

        Dim Col As New ColourClass

        ' A new buffer on each call keeps the bitmap the same size as the control. It is disposed
        ' at the end, once a clone has been handed over.
        BackBuffer_EditPlate = New Bitmap(Ctrl.Width, Ctrl.Height)

        '+++++ Get Graphics of bitmap +++++
        Dim g As Graphics = Graphics.FromImage(BackBuffer_EditPlate)
        ' The datum marker is drawn first, so everything drawn after it is painted over it.
        g.Clear(Color.White)

        '+++++ Draw Plate Edit - on Backbuffer +++++
        DrawEditPlateRef(g)

        ' With no comment text, the plate gets bExist when its operator is NotAvailableString and
        ' Nb otherwise, outlined with P. Any comment text gives NotBorderBrush with NotBorderPen.
        ' If the NotComments lookup throws, the plate falls back to Nb with P.
        Try

            '+++++ Plate Data - Comment -_=EXIST=_- ar nëpunës "Image color grey"
            If TankData.NotComments.Row(SinglePlateStruct.EditPlate.Row).Plates(SinglePlateStruct.EditPlate.Plate).Comment = "" Then
                If TankData.Tank.Row(SinglePlateStruct.EditPlate.Row).Plates(SinglePlateStruct.EditPlate.Plate).Operator = Common.CommonAtt.NotAvailableString Then
                    g.FillRectangle(bExist, SinglePlateStruct.EditPlate.PlateDimens)
                Else
                    g.FillRectangle(Nb, SinglePlateStruct.EditPlate.PlateDimens)
                End If

                g.DrawRectangle(P, SinglePlateStruct.EditPlate.PlateDimens.X, SinglePlateStruct.EditPlate.PlateDimens.Y, SinglePlateStruct.EditPlate.PlateDimens.Width, SinglePlateStruct.EditPlate.PlateDimens.Height)
            Else
                '+++++ Plate Data - Comment -_=EXIST=_-
                g.FillRectangle(NotBorderBrush, SinglePlateStruct.EditPlate.PlateDimens)

                '+++++ Plate Data
                g.DrawRectangle(NotBorderPen, SinglePlateStruct.EditPlate.PlateDimens.X, SinglePlateStruct.EditPlate.PlateDimens.Y, SinglePlateStruct.EditPlate.PlateDimens.Width, SinglePlateStruct.EditPlate.PlateDimens.Height)
            End If

        Catch ex As Exception
            g.FillRectangle(Nb, SinglePlateStruct.EditPlate.PlateDimens)
            g.DrawRectangle(P, SinglePlateStruct.EditPlate.PlateDimens.X, SinglePlateStruct.EditPlate.PlateDimens.Y, SinglePlateStruct.EditPlate.PlateDimens.Width, SinglePlateStruct.EditPlate.PlateDimens.Height)
        End Try

        '+++++ Draw Tracks - and Transverse
        Try
            ' FinalTrack holds the loop step here, not an index. An exception anywhere in this
            ' block, such as a missing Track array, skips the remaining tracks and the transverse
            ' strips, but drawing still goes on with the defects below.
            Dim CurrentTrack As Integer, FinalTrack As Integer, trackNumber As Integer
            ' With PlateToFront the tracks are walked from last to first (step -1), otherwise from
            ' first to last (step 1). Since later tracks paint over earlier ones, this decides
            ' which one lies on top where rectangles overlap. Example: four tracks give 3, 2, 1, 0
            ' or 0, 1, 2, 3.
            If Common.CommonAtt.PlateToFront Then
                CurrentTrack = SinglePlateStruct.EditPlate.Track.Length - 1
                FinalTrack = -1
                trackNumber = 0
            Else
                CurrentTrack = 0
                FinalTrack = 1
                trackNumber = SinglePlateStruct.EditPlate.Track.Length - 1
            End If

            For CurrentTrack = CurrentTrack To trackNumber Step FinalTrack

                '+++++ Fill in plate to show tracks
                If Common.CommonAtt.Trackfill Then g.FillRectangle(TB, SinglePlateStruct.EditPlate.Track(CurrentTrack).Rect) Else g.FillRectangle(TBT, SinglePlateStruct.EditPlate.Track(CurrentTrack).Rect)

                '+++++ Margin of Plate Tracks
                g.DrawRectangle(Pens.Black, SinglePlateStruct.EditPlate.Track(CurrentTrack).Rect.X, SinglePlateStruct.EditPlate.Track(CurrentTrack).Rect.Y, SinglePlateStruct.EditPlate.Track(CurrentTrack).Rect.Width, SinglePlateStruct.EditPlate.Track(CurrentTrack).Rect.Height)

                ' Cell geometry comes from EditPlate, but the comment state comes from
                ' TankData.NotComments at the same track and cell index. A cell with no comment
                ' text gets NotBorderBrush and a black edge; a cell with comment text gets
                ' NotCOMMENTBorderBrush and NotBorderPen.
                Try
                    '+++++ Transducers
                    If SinglePlateStruct.EditPlate.Track(CurrentTrack).Nots IsNot Nothing Then
                        For CurrentNot As Integer = 0 To SinglePlateStruct.EditPlate.Track(CurrentTrack).Nots.Length - 1

                            Try

                                If TankData.NotComments.Row(SinglePlateStruct.EditPlate.Row).Plates(SinglePlateStruct.EditPlate.Plate).Track(CurrentTrack).NotsArr(CurrentNot).Comment = "" Then
                                    '+++++ Plate_Track_wNote Comment -_=EXIST=_- ar nëpunës
                                    g.FillRectangle(NotBorderBrush, SinglePlateStruct.EditPlate.Track(CurrentTrack).Nots(CurrentNot).Rect) 'EXIST
                                    g.DrawRectangle(Pens.Black, SinglePlateStruct.EditPlate.Track(CurrentTrack).Nots(CurrentNot).Rect.X, SinglePlateStruct.EditPlate.Track(CurrentTrack).Nots(CurrentNot).Rect.Y, SinglePlateStruct.EditPlate.Track(CurrentTrack).Nots(CurrentNot).Rect.Width, SinglePlateStruct.EditPlate.Track(CurrentTrack).Nots(CurrentNot).Rect.Height)
                                Else

                                    '+++++ Plate_Track
                                    g.FillRectangle(NotCOMMENTBorderBrush, SinglePlateStruct.EditPlate.Track(CurrentTrack).Nots(CurrentNot).Rect) 'EXIST
                                    g.DrawRectangle(NotBorderPen, SinglePlateStruct.EditPlate.Track(CurrentTrack).Nots(CurrentNot).Rect.X, SinglePlateStruct.EditPlate.Track(CurrentTrack).Nots(CurrentNot).Rect.Y, SinglePlateStruct.EditPlate.Track(CurrentTrack).Nots(CurrentNot).Rect.Width, SinglePlateStruct.EditPlate.Track(CurrentTrack).Nots(CurrentNot).Rect.Height)
                                End If

                            Catch ex As Exception
                                ' If the comment lookup throws, the cell is still outlined in
                                ' black and is filled with Nb only when Trackfill is on.
                                If Common.CommonAtt.Trackfill Then g.FillRectangle(Nb, SinglePlateStruct.EditPlate.Track(CurrentTrack).Nots(CurrentNot).Rect)
                                g.DrawRectangle(Pens.Black, SinglePlateStruct.EditPlate.Track(CurrentTrack).Nots(CurrentNot).Rect.X, SinglePlateStruct.EditPlate.Track(CurrentTrack).Nots(CurrentNot).Rect.Y, SinglePlateStruct.EditPlate.Track(CurrentTrack).Nots(CurrentNot).Rect.Width, SinglePlateStruct.EditPlate.Track(CurrentTrack).Nots(CurrentNot).Rect.Height)
                            End Try

                        Next
                    End If
                Catch ex As Exception
                End Try

            Next


            '---------- Draw Transverse
            If Common.CommonAtt.HideTransverse = False Then
                Dim TransverseLength As Integer
                Try
                    ' For an empty array Length - 1 is -1, so the loop below draws no strips.
                    TransverseLength = SinglePlateStruct.EditPlate.Trans.Length - 1
                Catch ex As Exception
                    ' Trans being Nothing makes Length throw. Execution then resumes at
                    ' DrawDefects, just before the DefectDrawing call, so the defects are still
                    ' drawn in this case.
                    GoTo DrawDefects
                End Try

                ' Each transverse strip is filled and outlined the same way as a track, on top of
                ' the tracks.
                For TransverseCounter As Integer = 0 To TransverseLength

                    '+++++ Fill in plate to show tracks
                    If Common.CommonAtt.Trackfill Then g.FillRectangle(TB, SinglePlateStruct.EditPlate.Trans(TransverseCounter).Rect) Else g.FillRectangle(TBT, SinglePlateStruct.EditPlate.Trans(TransverseCounter).Rect)

                    '+++++ Margin of Plate Tracks
                    g.DrawRectangle(Pens.Black, SinglePlateStruct.EditPlate.Trans(TransverseCounter).Rect.X, SinglePlateStruct.EditPlate.Trans(TransverseCounter).Rect.Y, SinglePlateStruct.EditPlate.Trans(TransverseCounter).Rect.Width, SinglePlateStruct.EditPlate.Trans(TransverseCounter).Rect.Height)

                    ' The cell count here comes from the NotComments entry for this strip, not
                    ' from Trans(...).Nots, so the two arrays have to line up. If that entry is
                    ' missing, the strip is left without cells. Unlike track cells, transverse
                    ' cells are filled only when Trackfill is on.
                    Try
                        '+++++ Transducers
                        For CurrentNot As Integer = 0 To TankData.NotComments.Row(SinglePlateStruct.EditPlate.Row).Plates(SinglePlateStruct.EditPlate.Plate).Transverse(TransverseCounter).NotsArr.Length - 1

                            Try

                                If TankData.NotComments.Row(SinglePlateStruct.EditPlate.Row).Plates(SinglePlateStruct.EditPlate.Plate).Transverse(TransverseCounter).NotsArr(CurrentNot).Comment = "" Then
                                    '+++++ Plate_Track_wNote Comment -_=EXIST=_- ar nëpunës
                                    If Common.CommonAtt.Trackfill Then g.FillRectangle(NotBorderBrush, SinglePlateStruct.EditPlate.Trans(TransverseCounter).Nots(CurrentNot).Rect) 'EXIST
                                    g.DrawRectangle(Pens.Black, SinglePlateStruct.EditPlate.Trans(TransverseCounter).Nots(CurrentNot).Rect.X, SinglePlateStruct.EditPlate.Trans(TransverseCounter).Nots(CurrentNot).Rect.Y, SinglePlateStruct.EditPlate.Trans(TransverseCounter).Nots(CurrentNot).Rect.Width, SinglePlateStruct.EditPlate.Trans(TransverseCounter).Nots(CurrentNot).Rect.Height)
                                Else

                                    '+++++ Plate_Track
                                    If Common.CommonAtt.Trackfill Then g.FillRectangle(NotCOMMENTBorderBrush, SinglePlateStruct.EditPlate.Trans(TransverseCounter).Nots(CurrentNot).Rect)

                                    g.DrawRectangle(NotBorderPen, SinglePlateStruct.EditPlate.Trans(TransverseCounter).Nots(CurrentNot).Rect.X, SinglePlateStruct.EditPlate.Trans(TransverseCounter).Nots(CurrentNot).Rect.Y, SinglePlateStruct.EditPlate.Trans(TransverseCounter).Nots(CurrentNot).Rect.Width, SinglePlateStruct.EditPlate.Trans(TransverseCounter).Nots(CurrentNot).Rect.Height)
                                End If

                            Catch ex As Exception
                                If Common.CommonAtt.Trackfill Then g.FillRectangle(Nb, SinglePlateStruct.EditPlate.Trans(TransverseCounter).Nots(CurrentNot).Rect)
                                g.DrawRectangle(Pens.Black, SinglePlateStruct.EditPlate.Trans(TransverseCounter).Nots(CurrentNot).Rect.X, SinglePlateStruct.EditPlate.Trans(TransverseCounter).Nots(CurrentNot).Rect.Y, SinglePlateStruct.EditPlate.Trans(TransverseCounter).Nots(CurrentNot).Rect.Width, SinglePlateStruct.EditPlate.Trans(TransverseCounter).Nots(CurrentNot).Rect.Height)
                            End Try

                        Next
                    Catch ex As Exception
                    End Try
                Next
            End If

        Catch ex As Exception
        End Try

' Defects, defect polygons, prove-up marks and polygon points are drawn outside any Try. An
' exception from them leaves DrawEditPlate before the new image is assigned.
DrawDefects:
        '+++++ DRAW DEFECTS +++++
        DefectDrawing(SinglePlateStruct.EditPlate, g, SinglePlateStruct.EditPlate.Row, SinglePlateStruct.EditPlate.Plate, ColourClass.DefectDrawingColour.Colour, False)

' DrawPolygon takes row and plate from Form1.EditRow and Form1.EditPlate rather than from
' EditPlate. The True argument selects the edit-plate origin.
DrawDefectPolygons:
        '----- 28.11.2018
        DrawPolygon(g, Form1.EditRow, Form1.EditPlate, SinglePlateStruct.EditPlate.Scale, True)

        '+++++ UT_ProveUP +++++
        Dim ProveUpDrawer As New UTProveUP
        ProveUpDrawer.DrawUTProveUP_Plate(g, SinglePlateStruct.EditPlate, SinglePlateStruct.EditPlate.Row, SinglePlateStruct.EditPlate.Plate, True, False)

        '-------------------- Draw Poly Points ------------------------
        Forms.FormParent.DrawPolyPoints(g)

        Try
            ' Picture references are optional and drawn last, so they sit on top. Ring and annular
            ' index 0 with IsAnnular False select the per-plate branch, and any error is
            ' swallowed.
            If Common.CommonAtt.Show_Picture_references Then
                Draw_real_representations(SinglePlateStruct.EditPlate.Row, SinglePlateStruct.EditPlate.Plate, SinglePlateStruct.EditPlate.Scale, g, SinglePlateStruct.EditPlate.PlateRef, SinglePlateStruct.EditPlate.PlateDimens, 0, 0, False)
            End If
        Catch ex As Exception

        End Try

        ' Drawing on the buffer is finished before it is cloned.
        g.Dispose()

        '+++++ Assign to Picture Box +++++
        Dim PreviousEditPlateBmp As Image = Common.CommonAtt.EDITPLATEBMP
        ' The old image is kept aside and disposed only after Ctrl.Image points at the new clone,
        ' so the control is never left holding a disposed bitmap. The clone, not the buffer, is
        ' what stays alive in EDITPLATEBMP.
        Common.CommonAtt.EDITPLATEBMP = BackBuffer_EditPlate.Clone
        Ctrl.Image = Common.CommonAtt.EDITPLATEBMP
        If PreviousEditPlateBmp IsNot Nothing Then PreviousEditPlateBmp.Dispose()

        '+++++ Dispose Backbuffer +++++
        BackBuffer_EditPlate.Dispose()
        BackBuffer_EditPlate = Nothing
    End Sub

    ''' <summary>
    ''' Draws the plate's defect polygons from DefectPoly(0) as closed paths, converted from plate
    ''' units to pixels, filled with a loss colour and labelled with index and loss. Polygons are
    ''' taken from index 1 upward, so index 0 is not drawn. Exit Try on a missing row array or
    ''' polygon list still runs Finally, so the brush and pen are disposed on every path.
    ''' </summary>
    Private Sub DrawPolygon(g As Graphics, Row As Integer, Plate As Integer, Scale As Double, IsEditPlate As Boolean)
        Dim Line1 As Point, Line2 As Point
        Dim B As New SolidBrush(Color.Black)
        Dim P As New Pen(Color.Black)
        Try

            If TankData.Tank.Row Is Nothing Then Exit Try
            If TankData.Tank.Row(Row).Plates(Plate).DefectPoly Is Nothing Then Exit Try

            Dim Col As New ColourClass
            Dim Annular As New AnnularStruct
            ' Length is the last index of the polygon list. With only one entry, the loop from 1
            ' runs zero times.
            Dim Length As Integer = TankData.Tank.Row(Row).Plates(Plate).DefectPoly(0).Poly.Length - 1
            Dim CurrentPolygon As Integer, CurrentPolyPoint As Integer, Loss As Integer
            Dim PolyColour As Color = Nothing


            For CurrentPolygon = 1 To Length
                Dim gpDefectPoly As New Drawing2D.GraphicsPath

                ' Segments join point i to i+1 for i from 0 to Length-3. CloseFigure then joins
                ' the last point reached back to the first. Example: six points give segments 0-1
                ' through 3-4, then 4 back to 0.
                Dim CurrentPolyPoint2 As Integer = TankData.Tank.Row(Row).Plates(Plate).DefectPoly(0).Poly(CurrentPolygon).Poly.Length - 1 - 2
                For CurrentPolyPoint = 0 To CurrentPolyPoint2

                    Dim Origin As Point
                    ' The edit view and the view-plate display use different origins for the same
                    ' plate data.
                    If IsEditPlate Then
                        Origin = Forms.FormParent.GetOriginOfPlate_EditPlate
                    Else
                        Origin = Forms.FormParent.GetOriginOfPlate_ViewPlate(Row, Plate)
                    End If

                    Dim DatumSign As Point = Forms.FormParent.CalculatePolygonPlatePosition(Row, Plate)
                    Dim P1 As Point = TankData.Tank.Row(Row).Plates(Plate).DefectPoly(0).Poly(CurrentPolygon).Poly(CurrentPolyPoint)
                    Dim P2 As Point = TankData.Tank.Row(Row).Plates(Plate).DefectPoly(0).Poly(CurrentPolygon).Poly(CurrentPolyPoint + 1)
                    ' Plate units to pixels. Y is negated because screen Y grows downward, and DatumSign
                    ' multiplies each axis. Example: Origin (100, 200), Scale 0.5, point (40, 60)
                    ' and DatumSign (1, 1) give (120, 170). Results are rounded to whole pixels.
                    Line1 = New Point(Origin.X + (Scale * P1.X * DatumSign.X), Origin.Y + Scale * (-P1.Y * DatumSign.Y))
                    Line2 = New Point(Origin.X + (Scale * P2.X * DatumSign.X), Origin.Y + Scale * (-P2.Y * DatumSign.Y))

                    gpDefectPoly.AddLine(Line1, Line2)

                Next

                gpDefectPoly.CloseFigure()
                ' Only polygons whose loss lies within MinLossThreshold..MaxLossThreshold
                ' inclusive are labelled and filled; the others are only disposed. Example:
                ' thresholds 20 and 60 keep a 35 % polygon and drop a 70 % one.
                Loss = TankData.Tank.Row(Row).Plates(Plate).DefectPoly(0).Poly(CurrentPolygon).Loss

                If Loss >= Common.CommonAtt.MinLossThreshold And Loss <= Common.CommonAtt.MaxLossThreshold Then
                    ' The label is added to the same path, anchored at Line1 (the start of the
                    ' last segment added). FillPath therefore paints the text in the polygon
                    ' colour and DrawPath outlines it.
                    gpDefectPoly.AddString(CurrentPolygon.ToString & ", (" & Loss.ToString & " %)", FontFamily.GenericSansSerif, CType(FontStyle.Regular, Integer), 10, Line1, StringFormat.GenericDefault)
                    g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

                    '==================== Have Two Surface_3D_bool Buttons - TOP / Bottom / Both
                    Select Case Common.CommonAtt.CurrentSurface_3D
                        ' Both keeps every polygon. Bottom drops those whose origin is Top, and
                        ' Top drops those whose origin is Bottom. The path is disposed before
                        ' Continue For because the Dispose at the end of the loop body would be
                        ' skipped.
                        Case Common.SurfaceType.Both
                            '-------------- Color both surfaces
                        Case Common.SurfaceType.Bottom
                            '-------------- Only want bottom surface colored
                            If TankData.Tank.Row(Row).Plates(Plate).DefectPoly(0).Poly(CurrentPolygon).SurfaceOrigin = SurfaceSetting.SurfaceDataSetting.Top Then
                                gpDefectPoly.Dispose()
                                Continue For
                            End If

                        Case Common.SurfaceType.Top
                            '-------------- Only want top surface colored
                            If TankData.Tank.Row(Row).Plates(Plate).DefectPoly(0).Poly(CurrentPolygon).SurfaceOrigin = SurfaceSetting.SurfaceDataSetting.Bottom Then
                                gpDefectPoly.Dispose()
                                Continue For
                            End If

                    End Select

                    If Loss >= Common.CommonAtt.MinLossThreshold AndAlso Loss <= Common.CommonAtt.MaxLossThreshold Or Common.CommonAtt.MaxLossThreshold = 100 Then
                        ' The fill colour depends on both the loss value and the surface the
                        ' polygon came from; the outline stays black.
                        PolyColour = Col.GetSurfaceIdentityColour(Loss, TankData.Tank.Row(Row).Plates(Plate).DefectPoly(0).Poly(CurrentPolygon).SurfaceOrigin, ColourClass.DefectDrawingColour.Colour)
                        B.Color = PolyColour
                        P.Color = Color.Black
                        g.FillPath(B, gpDefectPoly)
                        g.DrawPath(P, gpDefectPoly)

                    End If
                End If

                gpDefectPoly.Dispose()
            Next

        Catch ex As Exception
        Finally
            B.Dispose()
            P.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Builds a 20-pixel circle centred at AnnDefectOrigin offset by (x, -y), so a positive y moves
    ''' up on screen. Example: origin (300, 300), x 40 and y 25 give a rectangle at (330, 265) with
    ''' centre (340, 275). The caller disposes the path.
    ''' </summary>
    Public Function Draw_real_representations_get_shape_annular(x As Integer, y As Integer, scale As Double) As Drawing2D.GraphicsPath
        Dim gpath As New Drawing2D.GraphicsPath
        Dim Rect As New Rectangle
        Dim z As Integer = 10


        Rect.Width = 20
        Rect.Height = 20

        'origin for annular always comes from center pic
        Rect.X = Common.CommonAtt.AnnDefectOrigin.X + x - z
        Rect.Y = Common.CommonAtt.AnnDefectOrigin.Y - y - z
        gpath.AddEllipse(Rect)

        gpath.CloseFigure()

        Return gpath
    End Function

    ''' <summary>
    ''' Builds a 20-pixel circle centred on the plate corner named by PlateRef and moved from that
    ''' corner toward the plate by x horizontally and y vertically. Example: "BR" with PlateRect
    ''' (50, 40, 200, 100), x 30 and y 20 gives a rectangle at (210, 110) with centre (220, 120).
    ''' Any other PlateRef leaves the rectangle at (0, 0). The Single results are converted to whole
    ''' pixels.
    ''' </summary>
    Public Function Draw_real_representations_get_shape(x As Integer, y As Integer, scale As Double, PlateRef As String, PlateRect As RectangleF) As Drawing2D.GraphicsPath
        Dim gpath As New Drawing2D.GraphicsPath
        Dim Rect As New Rectangle
        Dim z As Integer = 10


        Rect.Width = 20
        Rect.Height = 20


        Select Case PlateRef
            Case "BR"
                Rect.X = PlateRect.X + PlateRect.Width - z - x
                Rect.Y = PlateRect.Y + PlateRect.Height - z - y
            Case "BL"
                Rect.X = PlateRect.X - z + x
                Rect.Y = PlateRect.Y + PlateRect.Height - z - y
            Case "TL"
                Rect.X = PlateRect.X - z + x
                Rect.Y = PlateRect.Y - z + y
            Case "TR"
                Rect.X = PlateRect.X + PlateRect.Width - z - x
                Rect.Y = PlateRect.Y - z + y
        End Select
        gpath.AddEllipse(Rect)
        gpath.CloseFigure()

        Return gpath
    End Function


    ''' <summary>
    ''' Marks each stored picture position with a white-outlined circle filled with Image_Ref_brush.
    ''' Positions come from Real_Pictures by ring and annular index when IsAnnular is set, otherwise
    ''' by row and plate. Each position is multiplied by scale and kept as whole pixels before the
    ''' shape is built. A failing position is skipped on its own, and an empty array gives NoRep -1,
    ''' which draws nothing.
    ''' </summary>
    Public Sub Draw_real_representations(row As Integer, plate As Integer, scale As Double, g As Graphics, PlateRef As String, PlateRect As RectangleF, ring_index As Integer, annular_index As Integer, IsAnnular As Boolean)
        If TankData.Tank.Row Is Nothing Then Exit Sub

        Dim P As New Pen(Color.White, 1)
        Dim NoRep, i As Integer, x, y As Integer

        If IsAnnular Then
            If TankData.Real_Pictures.Ring(ring_index).Annular(annular_index).Real_Representation Is Nothing = False Then
                Try
                    ' If Length throws, NoRep 0 makes the loop try index 0 once, and that
                    ' attempt's error is swallowed inside the loop.
                    NoRep = TankData.Real_Pictures.Ring(ring_index).Annular(annular_index).Real_Representation.Length - 1
                Catch ex As Exception
                    NoRep = 0
                End Try

                For i = 0 To NoRep
                    Try
                        x = TankData.Real_Pictures.Ring(ring_index).Annular(annular_index).Real_Representation(i).X * scale
                        y = TankData.Real_Pictures.Ring(ring_index).Annular(annular_index).Real_Representation(i).Y * scale

                        Dim rr As Drawing2D.GraphicsPath
                        rr = Draw_real_representations_get_shape_annular(x, y, scale)
                        g.DrawPath(P, rr)
                        g.FillPath(Forms.FormParent.Image_Ref_brush, rr)
                        rr.Dispose()

                    Catch ex As Exception

                    End Try

                Next
            End If
        Else

            '+++++ Draw Vacuum on Original Plate car1
            If TankData.Real_Pictures.Row(row).Plate(plate).Real_Representation Is Nothing = False Then
                Try
                    NoRep = TankData.Real_Pictures.Row(row).Plate(plate).Real_Representation.Length - 1
                Catch ex As Exception
                    NoRep = 0
                End Try
                For i = 0 To NoRep
                    Try
                        x = TankData.Real_Pictures.Row(row).Plate(plate).Real_Representation(i).X * scale
                        y = TankData.Real_Pictures.Row(row).Plate(plate).Real_Representation(i).Y * scale

                        Dim rr As Drawing2D.GraphicsPath
                        rr = Draw_real_representations_get_shape(x, y, scale, PlateRef, PlateRect)
                        g.DrawPath(P, rr)
                        g.FillPath(Forms.FormParent.Image_Ref_brush, rr)
                        rr.Dispose()

                    Catch ex As Exception

                    End Try

                Next
            End If
        End If
        P.Dispose()
    End Sub



    ''' <summary>
    ''' Marks the plate's datum corner with a 20-pixel circle centred exactly on that corner,
    ''' outlined with a 2-pixel black pen and filled with the configured hatch. An unknown PlateRef
    ''' draws nothing. Example: "TL" with PlateDimens at (50, 40) puts the rectangle at (40, 30).
    ''' </summary>
    Private Sub DrawEditPlateRef(g As Graphics)
        Dim EditPlate As New SinglePlateStruct
        Dim PlateRef As String = SinglePlateStruct.EditPlate.PlateRef
        Dim PlateRect As RectangleF = SinglePlateStruct.EditPlate.PlateDimens

        Dim P As New Pen(Color.Black, 2)
        Dim bSurface As New Drawing2D.HatchBrush(Common.CommonAtt.RefHatchStyle, Common.CommonAtt.RefColour, Color.White)

        Dim Rect As New Rectangle
        Dim Shift As Integer = 10
        Rect.Width = 20
        Rect.Height = 20
        Select Case PlateRef
            '-------------------- BR -----------------------
            Case "BR"
                Rect.X = PlateRect.X + PlateRect.Width - Shift
                Rect.Y = PlateRect.Y + PlateRect.Height - Shift
                ' The fill is drawn after the outline, so it covers the inner half of the 2-pixel
                ' edge.
                g.DrawEllipse(P, Rect)
                g.FillEllipse(bSurface, Rect)

                '-------------------- BL -----------------------
            Case "BL"
                Rect.X = PlateRect.X - Shift
                Rect.Y = PlateRect.Y + PlateRect.Height - Shift
                g.DrawEllipse(P, Rect)
                g.FillEllipse(bSurface, Rect)

                '-------------------- TL -----------------------
            Case "TL"
                Rect.X = PlateRect.X - Shift
                Rect.Y = PlateRect.Y - Shift
                g.DrawEllipse(P, Rect)
                g.FillEllipse(bSurface, Rect)

                '-------------------- TR -----------------------
            Case "TR"
                Rect.X = PlateRect.X + PlateRect.Width - Shift
                Rect.Y = PlateRect.Y - Shift
                g.DrawEllipse(P, Rect)
                g.FillEllipse(bSurface, Rect)

        End Select
        P.Dispose()
        bSurface.Dispose()
    End Sub
#End Region

#Region "Draw released vacs"
    ''' <summary>
    ''' Lays out and draws the bare plate for a 1-based row and plate. PlateCoor keeps the 1-based
    ''' numbers, while the local Row and Plate become 0-based for TankData lookups. Scale is divided
    ''' by 10, so 25 becomes 2.5.
    ''' </summary>
    Sub DrawVACPlate(ByVal Row As Integer, ByVal Plate As Integer, ByVal Ctrl As Control, ByVal Scale As Double)

        SinglePlateStruct.PlateCoor.Row = Row
        SinglePlateStruct.PlateCoor.Plate = Plate
        Row -= 1
        Plate -= 1

        Scale = Scale / 10

        '+++++ Set Scroll bar to 0 for Vertical and Horizontal
        Dim PreviousVScrollBarValue As Integer = SinglePlateStruct.PlateCoor.PreviousVScrollBarValue
        Dim PreviousHScrollBarValue As Integer = SinglePlateStruct.PlateCoor.PreviousHScrollBarValue
        ' The scroll values are zeroed while the plate is laid out and drawn, then restored at the
        ' end, so the caller's scroll position survives. An exception in between still restores
        ' them.
        SinglePlateStruct.PlateCoor.PreviousVScrollBarValue = 0
        SinglePlateStruct.PlateCoor.PreviousHScrollBarValue = 0

        Dim HorScroll As Integer = SinglePlateStruct.PlateCoor.HorScroll
        Dim VertScroll As Integer = SinglePlateStruct.PlateCoor.VertScroll
        SinglePlateStruct.PlateCoor.HorScroll = 0
        SinglePlateStruct.PlateCoor.VertScroll = 0
        Try

        ' Orientation "H" picks the horizontal scale and any other value picks the vertical one.
        ' This comparison is case-sensitive, while PlateOrient is stored upper-cased below.
        If TankData.Tank.Row(SinglePlateStruct.PlateCoor.Row - 1).Plates(SinglePlateStruct.PlateCoor.Plate - 1).PlateOrientation = "H" Then
            SetScaleHor(Ctrl, TankData.Tank.Row(Row).Plates(Plate).PlateLength, Scale, SinglePlateStruct.PlateCoor.Row - 1, SinglePlateStruct.PlateCoor.Plate - 1)
        Else
            SetScaleVert(Ctrl, TankData.Tank.Row(Row).Plates(Plate).PlateLength, Scale, SinglePlateStruct.PlateCoor.Row - 1, SinglePlateStruct.PlateCoor.Plate - 1)
        End If

        SinglePlateStruct.PlateCoor.PlateWidth = TankData.Tank.Row(Row).Plates(Plate).PlateWidth
        SinglePlateStruct.PlateCoor.PlateLen = TankData.Tank.Row(Row).Plates(Plate).PlateLength


        SinglePlateStruct.PlateCoor.PlateRef = TankData.Tank.Row(Row).Plates(Plate).TankDatum.ToUpper
        SinglePlateStruct.PlateCoor.PlateOrient = TankData.Tank.Row(Row).Plates(Plate).PlateOrientation.ToUpper

        ' Resets Vacs to a single default element, dropping any earlier entries before the
        ' coordinates are filled.
        ReDim SinglePlateStruct.PlateCoor.Vacs(0)

        ' FillPlateCoordinates runs after the scale, size, datum and orientation are stored, and
        ' before DrawBarePlate.
        FillPlateCoordinates(Ctrl)

        Dim trackLen As Integer = TankData.Tank.Row(Row).Plates(Plate).Track.Length

        '++++ Draw Bare Plate
        DrawBarePlate(Ctrl)

        Finally
        SinglePlateStruct.PlateCoor.PreviousVScrollBarValue = PreviousVScrollBarValue
        SinglePlateStruct.PlateCoor.PreviousHScrollBarValue = PreviousHScrollBarValue

        SinglePlateStruct.PlateCoor.VertScroll = VertScroll
        SinglePlateStruct.PlateCoor.HorScroll = HorScroll
        End Try
    End Sub
#End Region


#Region "Zoom Outline"
    ''' <summary>
    ''' Repeats DrawVACPlate's layout steps without the scroll reset and without drawing, indexing
    ''' TankData with Row - 1 and Plate - 1. Scale is divided by 10 here as well. A failing datum or
    ''' orientation read is swallowed and leaves the earlier PlateRef or PlateOrient in PlateCoor.
    ''' </summary>
    Sub ZoomOutlineSinglePlate(ByVal Row As Integer, ByVal Plate As Integer, ByVal Ctrl As Control, ByVal Scale As Double)
        SinglePlateStruct.PlateCoor.Row = Row
        SinglePlateStruct.PlateCoor.Plate = Plate

        Scale = Scale / 10

        If TankData.Tank.Row(Row - 1).Plates(Plate - 1).PlateOrientation = "H" Then
            SetScaleHor(Ctrl, TankData.Tank.Row(Row - 1).Plates(Plate - 1).PlateLength, Scale, SinglePlateStruct.PlateCoor.Row - 1, SinglePlateStruct.PlateCoor.Plate - 1)
        Else
            SetScaleVert(Ctrl, TankData.Tank.Row(Row - 1).Plates(Plate - 1).PlateLength, Scale, SinglePlateStruct.PlateCoor.Row - 1, SinglePlateStruct.PlateCoor.Plate - 1)
        End If

        SinglePlateStruct.PlateCoor.PlateWidth = TankData.Tank.Row(Row - 1).Plates(Plate - 1).PlateWidth
        SinglePlateStruct.PlateCoor.PlateLen = TankData.Tank.Row(Row - 1).Plates(Plate - 1).PlateLength

        Try : SinglePlateStruct.PlateCoor.PlateRef = TankData.Tank.Row(Row - 1).Plates(Plate - 1).TankDatum.ToUpper : Catch ex As Exception : End Try
        Try : SinglePlateStruct.PlateCoor.PlateOrient = TankData.Tank.Row(Row - 1).Plates(Plate - 1).PlateOrientation.ToUpper : Catch ex As Exception : End Try

        FillPlateCoordinates(Ctrl)
    End Sub
#End Region
End Class
